' Lists document-list sort keys from zero, each tagged with a LabelAttribute resource key for its
' label.
Namespace Model.Web
    Public Enum DocumentListWebPartOrderBy As Integer
        <LabelAttribute("@general_title")>
        Title = 0

        <LabelAttribute("@general_lastedited")>
        LastEdited = 1

        <LabelAttribute("@general_created")>
        Created = 2
    End Enum
End Namespace
