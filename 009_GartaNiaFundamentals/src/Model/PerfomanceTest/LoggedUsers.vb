' Serializable result of one scan for logged-in users: the scan time, and a list written as
' LoggedUsersList with LoggedUserInfo items, which ContainsUserName searches.
Namespace Model.PerfomanceTest
    <Serializable()>
    <Xml.Serialization.XmlRoot("LoggedUsers")>
    Public Class LoggedUsers
        Public Property DateScan As Date
        <Xml.Serialization.XmlArray("LoggedUsersList")>
        <Xml.Serialization.XmlArrayItem("LoggedUserInfo", NestingLevel:=0)>
        Public Property LoggedUsersList As New List(Of LoggedUserInfo)

        Public Function ContainsUserName(userName As String) As Boolean
            ' A null or empty name, or an empty list, returns False without scanning.
            If String.IsNullOrEmpty(userName) OrElse Me.LoggedUsersList.Count = 0 Then
                Return False
            Else
                ' Lower-cases both sides, so the match ignores case: "Admin" finds "ADMIN".
                Dim loggedUser = Me.LoggedUsersList.
                    Where(Function(lu) lu.UserName.ToLower = userName.ToLower).
                    ToArray.
                    FirstOrDefault

                If loggedUser Is Nothing Then
                    Return False
                Else
                    Return True
                End If

            End If
        End Function
    End Class
End Namespace
