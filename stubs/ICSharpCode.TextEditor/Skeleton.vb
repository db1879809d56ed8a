Namespace ICSharpCode.TextEditor
    Public Class TextEditorControl
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
Namespace ICSharpCode.TextEditor.Document
    Public Class Dummy
    End Class
End Namespace
