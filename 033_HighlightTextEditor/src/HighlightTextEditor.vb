Namespace QueryCommander.Editor
    ''' <summary>
    ''' The query editor's text control: the ICSharpCode text editor with the caret calls the
    ''' QueryEditor makes (SelectionStart, SetPosition, GetPositionFromCharIndex) and its key
    ''' presses raised as CustomKeyPressEvent.
    ''' </summary>
    Public Class HighlightTextEditor
        Inherits ICSharpCode.TextEditor.TextEditorControl

        Public Event CustomKeyPressEvent As System.Windows.Forms.KeyEventHandler

        Public Sub New()
            AddHandler ActiveTextAreaControl.TextArea.KeyDown, Sub(sender, e) RaiseEvent CustomKeyPressEvent(sender, e)
        End Sub

        Public ReadOnly Property SelectionStart As Integer
            Get
                Return ActiveTextAreaControl.TextArea.SelectionStart
            End Get
        End Property

        Public Sub SetPosition(ByVal index As Integer)
            ActiveTextAreaControl.TextArea.Select(index, 0)
        End Sub

        Public Function GetPositionFromCharIndex(ByVal index As Integer) As System.Drawing.Point
            Return ActiveTextAreaControl.TextArea.GetPositionFromCharIndex(index)
        End Function
    End Class
End Namespace
