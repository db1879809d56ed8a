' A user control for editing text as markup or plain text: callers load content through SetText,
' and the OK and Cancel buttons report the outcome through the NewTextEntered or TextEditCancelled
' events. Input counts as markup only when it is wrapped exactly in "<html>" and "</html>". Other
' input is either converted with a given font and color, or loaded as plain text.
Imports DevComponents.DotNetBar

Public Class SimpleHtmlTextSelector

    Public Sub SetText(ByVal text As String)
        ' The checks are case-sensitive, so leading or trailing whitespace or "<HTML>" sends the
        ' text down the plain-text path, as does Nothing or an empty string.
        If Not String.IsNullOrEmpty(text) AndAlso text.StartsWith("<html>") AndAlso text.EndsWith("</html>") Then
            RtfHtmlTextEditor.Html = text
        Else
            RtfHtmlTextEditor.SimpleText = text
        End If
    End Sub

    Public Sub SetText(ByVal text As String, ByVal font As Font, ByVal color As Color)
        If Not String.IsNullOrEmpty(text) AndAlso text.StartsWith("<html>") AndAlso text.EndsWith("</html>") Then
            RtfHtmlTextEditor.Html = text
        Else
            ' With no font, the color argument is ignored and the text loads as plain text.
            If Not font Is Nothing Then
                RtfHtmlTextEditor.Html = Convertor.ConvertToHTML(text, font, color)
            Else
                RtfHtmlTextEditor.SimpleText = text
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        ' Both the plain and the markup form of the current content are passed, so the handler can
        ' keep whichever it needs.
        RaiseEvent NewTextEntered(RtfHtmlTextEditor.SimpleText, RtfHtmlTextEditor.Html)
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        RaiseEvent TextEditCancelled()
    End Sub

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetLabels()
    End Sub

    Public Event NewTextEntered(ByVal newSimpleText As String, ByVal newHtmlText As String)

    Public Event TextEditCancelled()

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim oKey As New KeyEventArgs(keyData)

        ' KeyCode drops modifier bits, so Shift+Enter or Ctrl+Enter also insert a line break.
        ' Returning True marks the key as handled and skips base processing.
        If oKey.KeyCode = Keys.Enter Then
            RtfHtmlTextEditor.InsertLineBreak()
            Return True
        Else
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub SetLabels()
        ' Button captions come from label keys at load time rather than from designer text.
        Me.ButtonOk.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Ok")
        Me.ButtonCancel.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Cancel")
    End Sub

End Class
