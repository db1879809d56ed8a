' Marks a field as added, modified or deleted, with Added as zero.
Namespace Model.MetaForms
    Public Enum FieldState
        Added = 0
        Modified = 1
        Deleted = 2
    End Enum
End Namespace
