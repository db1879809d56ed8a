Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AtomicActivityPropertiesBaseForm
    Inherits ActivityPropertiesBaseForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ActivityLogGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.LogEntryDefinitionsEditor = New WorkflowActivityLogEntryDefinitions()
        Me.ActivityLogPanel = New System.Windows.Forms.Panel()
        Me.ActivityLogGroupPanel.SuspendLayout()
        Me.ActivityLogPanel.SuspendLayout()
        Me.SuspendLayout()
        'ActivityLogGroupPanel
        Me.ActivityLogGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ActivityLogGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ActivityLogGroupPanel.Controls.Add(Me.LogEntryDefinitionsEditor)
        Me.ActivityLogGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityLogGroupPanel.Location = New System.Drawing.Point(9, 0)
        Me.ActivityLogGroupPanel.Name = "ActivityLogGroupPanel"
        Me.ActivityLogGroupPanel.Size = New System.Drawing.Size(436, 125)
        Me.ActivityLogGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ActivityLogGroupPanel.Style.BackColorGradientAngle = 90
        Me.ActivityLogGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ActivityLogGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderBottomWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ActivityLogGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderLeftWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderRightWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderTopWidth = 1
        Me.ActivityLogGroupPanel.Style.Class = ""
        Me.ActivityLogGroupPanel.Style.CornerDiameter = 4
        Me.ActivityLogGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ActivityLogGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ActivityLogGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ActivityLogGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.ActivityLogGroupPanel.StyleMouseDown.Class = ""
        Me.ActivityLogGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityLogGroupPanel.StyleMouseOver.Class = ""
        Me.ActivityLogGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityLogGroupPanel.TabIndex = 0
        Me.ActivityLogGroupPanel.Text = "Activity log"
        'LogEntryDefinitionsEditor
        Me.LogEntryDefinitionsEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogEntryDefinitionsEditor.Location = New System.Drawing.Point(0, 0)
        Me.LogEntryDefinitionsEditor.Name = "LogEntryDefinitionsEditor"
        Me.LogEntryDefinitionsEditor.Size = New System.Drawing.Size(430, 104)
        Me.LogEntryDefinitionsEditor.TabIndex = 0
        Me.LogEntryDefinitionsEditor.TrackingCreatedDocumentsEnabled = False
        'ActivityLogPanel
        Me.ActivityLogPanel.Controls.Add(Me.ActivityLogGroupPanel)
        Me.ActivityLogPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActivityLogPanel.Location = New System.Drawing.Point(0, 71)
        Me.ActivityLogPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.ActivityLogPanel.Name = "ActivityLogPanel"
        Me.ActivityLogPanel.Padding = New System.Windows.Forms.Padding(9, 0, 9, 0)
        Me.ActivityLogPanel.Size = New System.Drawing.Size(454, 125)
        Me.ActivityLogPanel.TabIndex = 18
        'AtomicActivityPropertiesBaseForm
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 244)
        Me.Controls.Add(Me.ActivityLogPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.LableWidth = 150!
        Me.Name = "AtomicActivityPropertiesBaseForm"
        Me.Text = "Activity properties"
        Me.Controls.SetChildIndex(Me.ActivityLogPanel, 0)
        Me.ActivityLogGroupPanel.ResumeLayout(False)
        Me.ActivityLogPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ActivityLogGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents LogEntryDefinitionsEditor As WorkflowActivityLogEntryDefinitions
    Friend WithEvents ActivityLogPanel As System.Windows.Forms.Panel
End Class
End Namespace
