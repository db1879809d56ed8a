<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QueryEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.IntelliListView = New System.Windows.Forms.ListView
        Me.columnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.HighlightTextEditor = New Global.HighlightTextEditor.QueryCommander.Editor.HighlightTextEditor
        Me.SuspendLayout()
        '
        'IntelliListView
        '
        Me.IntelliListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.columnHeader1})
        Me.IntelliListView.FullRowSelect = True
        Me.IntelliListView.HideSelection = False
        Me.IntelliListView.LabelWrap = False
        Me.IntelliListView.Location = New System.Drawing.Point(209, 168)
        Me.IntelliListView.MultiSelect = False
        Me.IntelliListView.Name = "IntelliListView"
        Me.IntelliListView.Size = New System.Drawing.Size(200, 136)
        Me.IntelliListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.IntelliListView.TabIndex = 1
        Me.IntelliListView.TabStop = False
        Me.IntelliListView.UseCompatibleStateImageBehavior = False
        Me.IntelliListView.View = System.Windows.Forms.View.SmallIcon
        Me.IntelliListView.Visible = False
        '
        'columnHeader1
        '
        Me.columnHeader1.Width = 200
        '
        'HighlightTextEditor
        '
        Me.HighlightTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HighlightTextEditor.Encoding = Nothing
        Me.HighlightTextEditor.Location = New System.Drawing.Point(0, 0)
        Me.HighlightTextEditor.Name = "HighlightTextEditor"
        Me.HighlightTextEditor.ShowEOLMarkers = True
        Me.HighlightTextEditor.ShowInvalidLines = False
        Me.HighlightTextEditor.ShowSpaces = True
        Me.HighlightTextEditor.ShowTabs = True
        Me.HighlightTextEditor.ShowVRuler = True
        Me.HighlightTextEditor.Size = New System.Drawing.Size(423, 334)
        Me.HighlightTextEditor.TabIndex = 0
        '
        'QueryEditor
        '
        Me.Controls.Add(Me.IntelliListView)
        Me.Controls.Add(Me.HighlightTextEditor)
        Me.Name = "QueryEditor"
        Me.Size = New System.Drawing.Size(423, 334)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HighlightTextEditor As Global.HighlightTextEditor.QueryCommander.Editor.HighlightTextEditor
    Friend WithEvents IntelliListView As System.Windows.Forms.ListView
    Friend WithEvents columnHeader1 As System.Windows.Forms.ColumnHeader

End Class
