' Names two designer tab locations, with DefaultLocation as the zero value.
Namespace Model.MetaForms
    Public Enum DesignerTab
        DefaultLocation = 0
        Outlook = 1
    End Enum
End Namespace
