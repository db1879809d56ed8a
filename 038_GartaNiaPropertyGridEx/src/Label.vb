' The labels of the property grid's editors in the language of the client's user: the client (008,
' My/MyApplication.Designer.vb) hands its logged-in user over with SetClientuser; the editors read
' their texts through GetLabel.

Public NotInheritable Class Label
    Private Sub New()
    End Sub

    Private Shared _ClientUser As Global.GartaNia.Fundamentals.Model.Users.User

    ''' <summary>The user whose language the labels are shown in (Nothing: the program's language).</summary>
    Public Shared Sub SetClientuser(user As Global.GartaNia.Fundamentals.Model.Users.User)
        _ClientUser = user
    End Sub

    Public Shared Function GetLabel([alias] As String) As String
        If _ClientUser Is Nothing Then Return Global.GartaNia.Fundamentals.Label.GetLabel([alias])
        Return Global.GartaNia.Fundamentals.Label.GetLabel([alias], _ClientUser)
    End Function
End Class
