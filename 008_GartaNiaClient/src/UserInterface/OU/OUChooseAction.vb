' Holds the cancel-button click handler for this form, whose body is empty.
Namespace UserInterface.OU
Public Class OUChooseAction

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click

    End Sub
End Class
End Namespace
