' Names the four sides, numbered 1 to 4 clockwise from Top, each with a label key.
Namespace Model.Web
    Public Enum SideType As Integer
        <LabelAttribute("@General_Top")>
        Top = 1

        <LabelAttribute("@General_Right")>
        Right = 2

        <LabelAttribute("@General_Bottom")>
        Bottom = 3

        <LabelAttribute("@General_Left")>
        Left = 4
    End Enum
End Namespace
