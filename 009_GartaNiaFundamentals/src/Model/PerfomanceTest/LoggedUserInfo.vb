' Serializable record of one user name and its login time.
Imports System.Xml

Namespace Model.PerfomanceTest
    <Serializable()>
    <Xml.Serialization.XmlRoot("LoggedUserInfo")>
    Public Class LoggedUserInfo
        Public Property UserName As String = String.Empty
        Public Property DateLogIn As Date = Nothing
    End Class
End Namespace
