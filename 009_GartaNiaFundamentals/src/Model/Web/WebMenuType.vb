' Picks vertical (0, the default) or horizontal (1) menu layout.
Namespace Model.Web
    Public Enum WebMenuType As Integer
        Vertical = 0
        Horizontal = 1
    End Enum
End Namespace
