' Lists menu item targets 0 to 6, each with a label key; None is zero, the default.
Namespace Model.Web
    Public Enum WebMenuItemType As Integer
        <LabelAttribute("@General_None")>
        None = 0

        <LabelAttribute("@scan_url")>
        Url = 1

        <LabelAttribute("@dnwe_filespace")>
        Space = 2

        <LabelAttribute("@General_Document")>
        Document = 3

        <LabelAttribute("@General_SpacePage")>
        SpaceTemplatePage = 4

        <LabelAttribute("@General_SpacePage")>
        SpacePage = 5

        <LabelAttribute("@DNWE_GlobalPage")>
        GlobalPage = 6
    End Enum
End Namespace
