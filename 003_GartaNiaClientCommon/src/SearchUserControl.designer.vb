<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchUserControl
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
        Me.FileLocationTitleNumberSearchLabelX = New DevComponents.DotNetBar.LabelX()
        Me.FileLocationTitleNumberTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.FileLocationTitleNumberButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CaseTitleSearchButton = New DevComponents.DotNetBar.ButtonItem()
        Me.AccountSearchButton = New DevComponents.DotNetBar.ButtonItem()
        Me.QuickSearchButton = New DevComponents.DotNetBar.ButtonItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileLocationTitleNumberSearchLabelX
        '
        Me.FileLocationTitleNumberSearchLabelX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FileLocationTitleNumberSearchLabelX.AutoSize = True
        Me.FileLocationTitleNumberSearchLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileLocationTitleNumberSearchLabelX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FileLocationTitleNumberSearchLabelX.Location = New System.Drawing.Point(0, 2)
        Me.FileLocationTitleNumberSearchLabelX.Margin = New System.Windows.Forms.Padding(0)
        Me.FileLocationTitleNumberSearchLabelX.Name = "FileLocationTitleNumberSearchLabelX"
        Me.FileLocationTitleNumberSearchLabelX.Size = New System.Drawing.Size(84, 18)
        Me.FileLocationTitleNumberSearchLabelX.TabIndex = 11
        Me.FileLocationTitleNumberSearchLabelX.Text = "!Search contact"
        '
        'FileLocationTitleNumberTextBoxX
        '
        Me.FileLocationTitleNumberTextBoxX.Border.Class = "TextBoxBorder"
        Me.FileLocationTitleNumberTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileLocationTitleNumberTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileLocationTitleNumberTextBoxX.Location = New System.Drawing.Point(84, 0)
        Me.FileLocationTitleNumberTextBoxX.Margin = New System.Windows.Forms.Padding(0)
        Me.FileLocationTitleNumberTextBoxX.Name = "FileLocationTitleNumberTextBoxX"
        Me.FileLocationTitleNumberTextBoxX.Size = New System.Drawing.Size(182, 23)
        Me.FileLocationTitleNumberTextBoxX.TabIndex = 9
        '
        'FileLocationTitleNumberButtonX
        '
        Me.FileLocationTitleNumberButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.FileLocationTitleNumberButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.FileLocationTitleNumberButtonX.Enabled = False
        Me.FileLocationTitleNumberButtonX.Image = My.Resources.Resources.Search_16x16
        Me.FileLocationTitleNumberButtonX.Location = New System.Drawing.Point(269, 0)
        Me.FileLocationTitleNumberButtonX.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.FileLocationTitleNumberButtonX.Name = "FileLocationTitleNumberButtonX"
        Me.FileLocationTitleNumberButtonX.Size = New System.Drawing.Size(32, 23)
        Me.FileLocationTitleNumberButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.FileLocationTitleNumberButtonX.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CaseTitleSearchButton, Me.AccountSearchButton, Me.QuickSearchButton})
        Me.FileLocationTitleNumberButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.FileLocationTitleNumberButtonX.TabIndex = 10
        '
        'CaseTitleSearchButton
        '
        Me.CaseTitleSearchButton.Name = "CaseTitleSearchButton"
        Me.CaseTitleSearchButton.Text = "Case title or number"
        '
        'AccountSearchButton
        '
        Me.AccountSearchButton.Name = "AccountSearchButton"
        Me.AccountSearchButton.Text = "Account"
        '
        'QuickSearchButton
        '
        Me.QuickSearchButton.Name = "QuickSearchButton"
        Me.QuickSearchButton.Text = "Quick search"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.FileLocationTitleNumberSearchLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FileLocationTitleNumberButtonX, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FileLocationTitleNumberTextBoxX, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(301, 23)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'SearchUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "SearchUserControl"
        Me.Size = New System.Drawing.Size(301, 23)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents FileLocationTitleNumberSearchLabelX As DevComponents.DotNetBar.LabelX
    Private WithEvents FileLocationTitleNumberTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents FileLocationTitleNumberButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents CaseTitleSearchButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AccountSearchButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents QuickSearchButton As DevComponents.DotNetBar.ButtonItem
End Class
