<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWizardEmailInfoControlItem
    Inherits Client.UserInterface.BaseClasses.GartaNiaBaseControl

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ViewInGartaNiaLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.EmailSubjectLabel = New DevComponents.DotNetBar.LabelX()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.AutoSize = True
        Me.LayoutPanel.ColumnCount = 2
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayoutPanel.Controls.Add(Me.ViewInGartaNiaLinkLabel, 1, 0)
        Me.LayoutPanel.Controls.Add(Me.EmailSubjectLabel, 0, 0)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel.Location = New System.Drawing.Point(10, 0)
        Me.LayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 1
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.Size = New System.Drawing.Size(649, 13)
        Me.LayoutPanel.TabIndex = 0
        '
        'ViewInGartaNiaLinkLabel
        '
        Me.ViewInGartaNiaLinkLabel.ActiveLinkColor = System.Drawing.Color.Maroon
        Me.ViewInGartaNiaLinkLabel.AutoSize = True
        Me.ViewInGartaNiaLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.ViewInGartaNiaLinkLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewInGartaNiaLinkLabel.LinkColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(108, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.ViewInGartaNiaLinkLabel.Location = New System.Drawing.Point(550, 0)
        Me.ViewInGartaNiaLinkLabel.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.ViewInGartaNiaLinkLabel.Name = "ViewInGartaNiaLinkLabel"
        Me.ViewInGartaNiaLinkLabel.Size = New System.Drawing.Size(96, 13)
        Me.ViewInGartaNiaLinkLabel.TabIndex = 9
        Me.ViewInGartaNiaLinkLabel.TabStop = True
        Me.ViewInGartaNiaLinkLabel.Text = "!View in GartaNia"
        Me.ViewInGartaNiaLinkLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EmailSubjectLabel
        '
        Me.EmailSubjectLabel.BackColor = System.Drawing.Color.Transparent
        Me.EmailSubjectLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EmailSubjectLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailSubjectLabel.Location = New System.Drawing.Point(0, 0)
        Me.EmailSubjectLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.EmailSubjectLabel.MaximumSize = New System.Drawing.Size(550, 0)
        Me.EmailSubjectLabel.MinimumSize = New System.Drawing.Size(550, 0)
        Me.EmailSubjectLabel.Name = "EmailSubjectLabel"
        Me.EmailSubjectLabel.Size = New System.Drawing.Size(550, 13)
        Me.EmailSubjectLabel.TabIndex = 0
        Me.EmailSubjectLabel.Text = "!Email subject"
        '
        'ImportWizardEmailInfoControlItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.LayoutPanel)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ImportWizardEmailInfoControlItem"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Size = New System.Drawing.Size(659, 13)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents EmailSubjectLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents ViewInGartaNiaLinkLabel As System.Windows.Forms.LinkLabel

End Class
