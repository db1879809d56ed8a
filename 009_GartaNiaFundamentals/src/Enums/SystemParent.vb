Namespace Enums
    ''' <summary>
    ''' Fixed records the system itself provides. Niet_voorgesteld ("not suggested", ParentId 1) is
    ''' the document type 002 prefers as the default among the allowed types. Written from its
    ''' callers in 002's DocumentHelper.
    ''' </summary>
    Public Enum SystemParent As Integer
        Niet_voorgesteld = 1
    End Enum
End Namespace
