''' <summary>
''' Collects text lines in TextBoxX1. WriteLine appends the text plus a CRLF to the existing Text,
''' and each WriteLineFormat overload first formats one to three arguments with String.Format.
''' ClearText empties the box.
''' </summary>
Public Class CompilerOutput

  Public Sub ClearText()
    TextBoxX1.Text = String.Empty
  End Sub
  Public Sub WriteLine(ByVal text As String)
    TextBoxX1.Text += text + vbCrLf
  End Sub
  Public Sub WriteLineFormat(ByVal text As String, arg0 As Object)
    WriteLine(String.Format(text, arg0))
  End Sub
  Public Sub WriteLineFormat(ByVal text As String, arg0 As Object, arg1 As Object)
    WriteLine(String.Format(text, arg0, arg1))
  End Sub
  Public Sub WriteLineFormat(ByVal text As String, arg0 As Object, arg1 As Object, arg2 As Object)
    WriteLine(String.Format(text, arg0, arg1, arg2))
  End Sub

End Class
