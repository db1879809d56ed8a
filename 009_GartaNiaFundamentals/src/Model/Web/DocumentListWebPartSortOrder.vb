' Gives ascending (0) and descending (1) sort order, each with a label key.
Namespace Model.Web
    Public Enum DocumentListWebPartSortOrder As Integer
        <LabelAttribute("@DNWE_Ascending")>
        Asc = 0

        <LabelAttribute("@DNWE_Descending")>
        Desc = 1
    End Enum
End Namespace
