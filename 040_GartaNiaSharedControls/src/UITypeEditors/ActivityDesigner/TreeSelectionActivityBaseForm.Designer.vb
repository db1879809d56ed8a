Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeSelectionActivityBaseForm
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
        Me.CaptionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TreeControlPanel = New System.Windows.Forms.Panel()
        Me.CustomPropertiesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CustomPropertiesTableLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CaptionLabelX
        '
        Me.CaptionLabelX.AutoSize = True
        Me.CaptionLabelX.BackgroundStyle.Class = ""
        Me.CaptionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CustomPropertiesTableLayoutPanel.SetColumnSpan(Me.CaptionLabelX, 2)
        Me.CaptionLabelX.Location = New System.Drawing.Point(3, 3)
        Me.CaptionLabelX.Name = "CaptionLabelX"
        Me.CaptionLabelX.Size = New System.Drawing.Size(68, 15)
        Me.CaptionLabelX.TabIndex = 0
        Me.CaptionLabelX.Text = "Label caption"
        '
        'TreeControlPanel
        '
        Me.TreeControlPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CustomPropertiesTableLayoutPanel.SetColumnSpan(Me.TreeControlPanel, 2)
        Me.TreeControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeControlPanel.Location = New System.Drawing.Point(0, 21)
        Me.TreeControlPanel.Margin = New System.Windows.Forms.Padding(0, 0, 20, 0)
        Me.TreeControlPanel.Name = "TreeControlPanel"
        Me.TreeControlPanel.Size = New System.Drawing.Size(416, 280)
        Me.TreeControlPanel.TabIndex = 1
        '
        'CustomPropertiesTableLayoutPanel
        '
        Me.CustomPropertiesTableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CustomPropertiesTableLayoutPanel.ColumnCount = 2
        Me.CustomPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.CustomPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.CaptionLabelX, 0, 0)
        Me.CustomPropertiesTableLayoutPanel.Controls.Add(Me.TreeControlPanel, 0, 1)
        Me.CustomPropertiesTableLayoutPanel.Location = New System.Drawing.Point(9, 73)
        Me.CustomPropertiesTableLayoutPanel.Name = "CustomPropertiesTableLayoutPanel"
        Me.CustomPropertiesTableLayoutPanel.RowCount = 2
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.CustomPropertiesTableLayoutPanel.Size = New System.Drawing.Size(436, 301)
        Me.CustomPropertiesTableLayoutPanel.TabIndex = 1
        '
        'TreeSelectionActivityBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.CustomPropertiesTableLayoutPanel)
        Me.MinimumSize = New System.Drawing.Size(350, 450)
        Me.Name = "TreeSelectionActivityBaseForm"
        Me.Text = "FormCaption"
        Me.Controls.SetChildIndex(Me.CustomPropertiesTableLayoutPanel, 0)
        Me.CustomPropertiesTableLayoutPanel.ResumeLayout(False)
        Me.CustomPropertiesTableLayoutPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CaptionLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TreeControlPanel As System.Windows.Forms.Panel
    Friend WithEvents CustomPropertiesTableLayoutPanel As System.Windows.Forms.TableLayoutPanel

End Class
End Namespace
