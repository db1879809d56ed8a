' Declares two enums: a left or centred layout alignment with label keys, and seven site types
' numbered 1 to 7.
Namespace Model.Web
    Public Enum WebSiteThemeLayoutAlignmentType
        <LabelAttribute("@general_left")>
        Left = 0
        <LabelAttribute("@dnwe_center")>
        Center = 1
    End Enum

    Public Enum WebSiteType
        Page = 1
        MasterPage = 2
        Space = 3
        PageTemplate = 4
        SpaceTemplate = 5
        LoginForm = 6
        GlobalPage = 7
    End Enum
End Namespace
