<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportWizardEmailInfoControl
    Inherits Client.UserInterface.BaseClasses.GartaNiaBaseControl

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                Try
                    ClearInfoControlItems()
                Catch
                End Try
            End If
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
        Me.WarningLabel = New DevComponents.DotNetBar.LabelX()
        Me.LayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.AutoSize = True
        Me.LayoutPanel.ColumnCount = 1
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.Controls.Add(Me.WarningLabel, 0, 0)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel.Location = New System.Drawing.Point(10, 0)
        Me.LayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 1
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.Size = New System.Drawing.Size(192, 20)
        Me.LayoutPanel.TabIndex = 0
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WarningLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WarningLabel.Image = Global.GartaNia.Client.Common.My.Resources.Resources.warning_16x16
        Me.WarningLabel.Location = New System.Drawing.Point(0, 0)
        Me.WarningLabel.Margin = New System.Windows.Forms.Padding(0)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(192, 20)
        Me.WarningLabel.TabIndex = 0
        Me.WarningLabel.Text = "!Email(s) has already ben archived"
        Me.WarningLabel.WordWrap = True
        '
        'ImportWizardEmailInfoControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.LayoutPanel)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ImportWizardEmailInfoControl"
        Me.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Size = New System.Drawing.Size(202, 20)
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents WarningLabel As DevComponents.DotNetBar.LabelX

End Class
