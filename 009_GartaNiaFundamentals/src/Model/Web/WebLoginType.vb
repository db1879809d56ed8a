' Names three login clients, web, mobile and Windows client, numbered 1 to 3.
Namespace Model.Web
    Public Enum WebLoginType As Integer
        Web = 1
        Mobile = 2
        WinClient = 3
    End Enum
End Namespace
