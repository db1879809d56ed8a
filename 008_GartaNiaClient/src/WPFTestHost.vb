''' <summary>
''' Handles its own Load event through a handler attached with Handles Me.Load.
''' </summary>
Public Class WPFTestHost
    Private Sub WPFTestHost_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub
End Class
