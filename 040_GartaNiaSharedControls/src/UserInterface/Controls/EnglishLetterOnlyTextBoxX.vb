' Filters typed characters so that only digits, control keys such as Backspace, and ASCII letters
' A–Z and a–z reach the text box; anything else is marked handled and dropped.
Namespace UserInterface.Controls
Public Class EnglishLetterOnlyTextBoxX
    Inherits TextBoxX
    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
            '––– Allow Eng Letters
            If e.KeyChar < Chr(97) OrElse e.KeyChar > Chr(122) Then
                If e.KeyChar < Chr(65) OrElse e.KeyChar > Chr(90) Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub
End Class
End Namespace
