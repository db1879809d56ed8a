' Names login checks by account, by IP or both; Both's 3 equals ByAccount Or ByIP.
Namespace Model.Web
    Public Enum WebLoginAction As Integer
        ByAccount = 1
        ByIP = 2
        Both = 3
    End Enum
End Namespace
