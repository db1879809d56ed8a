' Lists part sort orders; None is zero and so is the default value.
Namespace Model.Part
    Public Enum PartSortingTypeEnum
        None = 0
        NameAsc = 1
        NameDesc = 2
        PartTypeAsc = 3
        PartTypeDesc = 4
    End Enum
End Namespace
