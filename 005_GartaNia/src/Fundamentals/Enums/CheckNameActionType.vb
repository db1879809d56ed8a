Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0; Create is 1 and Copy is 2.
    ''' </summary>
    <Label("")>
    Public Enum CheckNameActionType
        Create = 1
        Copy
    End Enum
End Namespace
