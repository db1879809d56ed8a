Namespace UserInterface.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectParentNodeForAttachment
    Inherits GartaNia.Client.UserInterface.Dialogs.SelectGartaNiaItemBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'SelectParentNodeForAttachment
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.DoubleBuffered = True
        Me.Name = "SelectParentNodeForAttachment"
        Me.Text = "!SelectParentNodeForAttachment"
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents VersionColumn As DevComponents.AdvTree.ColumnHeader
    Public WithEvents LastEditedDateColumn As DevComponents.AdvTree.ColumnHeader
    Public WithEvents LastEditedByColumn As DevComponents.AdvTree.ColumnHeader
    Public WithEvents DocumentsSuperTooltip As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents ExplorerTreeViewPathSelector As DevComponents.DotNetBar.CrumbBar
    Friend WithEvents CreateNewFileButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CreateNewFolderButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CreateNewDocumentFolderButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CreateNewMediaFolderButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CreateNewEmailFolderButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents CreateNewAgendaFolderButton As GartaNia.Client.GartaNiaRibbonButton
    Friend WithEvents SearchOUFileControl As GartaNia.Client.UserInterface.Search.MultipleMoveSearchOUFile

End Class
End Namespace
