Namespace UI.TreeView
''' <summary>
''' Standard tree view preset to fill its parent, with no border and no drag-drop.
''' </summary>
Public Class TreeView

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
End Namespace
