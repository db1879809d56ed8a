' A dialog for editing one block of text. The caller assigns EditedText before showing the dialog
' and reads it back when DialogResult is OK. Load localizes the captions and caps the text length.
' The OK handler runs ValidateAll, which checks only that cap, and then either closes with OK or
' lets the user choose between editing further and leaving without saving.
Imports DevComponents.DotNetBar


Namespace UserInterface.Localize
Public Class LabelTextEditor
    Public Property EditedText() As String
        Get
            ' Reads the rich text box directly, so the value is whatever the box holds at that
            ' moment, even after the dialog was cancelled.
            Return MainRichTextBox.Text
        End Get
        Set(ByVal value As String)
            MainRichTextBox.Text = value
        End Set
    End Property
    Private Sub LabelTextEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ControlLabelRender()
        ' This cap must match the limit in ValidateAll, or the two checks disagree.
        MainRichTextBox.MaxLength = 1000000
    End Sub
    Private Sub ControlLabelRender()
        Text = Label.GetLabel("@General_EditText")
        OKButtonX.Text = Label.GetLabel("@General_OK")
        CancelButtonX.Text = Label.GetLabel("@General_Cancel")
        OKButtonX.Tooltip = Label.GetLabel("@General_OK")
        CancelButtonX.Tooltip = Label.GetLabel("@General_Cancel")
    End Sub
    Private Sub OKButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonX.Click
        Dim msg As String = String.Empty
        If Not ValidateAll(msg) Then
            ' Starting at Cancel means a failure with an empty message closes the dialog instead
            ' of leaving it open.
            Dim result As MsgBoxResult = MsgBoxResult.Cancel
            If (Not String.IsNullOrEmpty(msg)) Then
                result = MsgBox(msg, MsgBoxStyle.OkCancel, Nothing)
            End If
            ' Choosing OK in the message box leaves the editor open. Cancel closes it without
            ' DialogResult.OK, so the caller should ignore the text.
            If result = MsgBoxResult.Cancel Then
                Close()
                Return
            End If
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub CancelButtonX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonX.Click
        Me.Close()
    End Sub
    Private Function ValidateAll(ByRef errorMsg As String) As Boolean
        ' Empty text always passes validation.
        If Not String.IsNullOrEmpty(MainRichTextBox.Text) Then
            If MainRichTextBox.Text.Length > 1000000 Then
                errorMsg = Label.GetLabel("@General_TextCannotContainMore", 1000000.ToString) + vbNewLine + Label.GetLabel("@General_PressCancelToCloseWithoutSave")
                Return False
            End If
        End If
        Return True
    End Function
End Class
End Namespace
