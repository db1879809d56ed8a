Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuControl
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
        Me.MenuPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonX2 = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonX4 = New DevComponents.DotNetBar.ButtonX()
        Me.SearchUserControl1 = New GartaNia.Client.Common.SearchUserControl()
        Me.SearchUserControl2 = New GartaNia.Client.Common.SearchUserControl()
        Me.ComboBoxEx1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.ComboItem3 = New DevComponents.Editors.ComboItem()
        Me.MenuPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuPanel
        '
        Me.MenuPanel.ColumnCount = 8
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MenuPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MenuPanel.Controls.Add(Me.ButtonX1, 0, 0)
        Me.MenuPanel.Controls.Add(Me.ButtonX2, 1, 0)
        Me.MenuPanel.Controls.Add(Me.ButtonX4, 4, 0)
        Me.MenuPanel.Controls.Add(Me.SearchUserControl1, 5, 0)
        Me.MenuPanel.Controls.Add(Me.SearchUserControl2, 6, 0)
        Me.MenuPanel.Controls.Add(Me.ComboBoxEx1, 2, 0)
        Me.MenuPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuPanel.Location = New System.Drawing.Point(0, 0)
        Me.MenuPanel.Name = "MenuPanel"
        Me.MenuPanel.RowCount = 1
        Me.MenuPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MenuPanel.Size = New System.Drawing.Size(968, 30)
        Me.MenuPanel.TabIndex = 21
        '
        'ButtonX1
        '
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.AutoSize = True
        Me.ButtonX1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonX1.Image = Global.GartaNia.Client.Common.My.Resources.Resources.Cabinet_16x16
        Me.ButtonX1.Location = New System.Drawing.Point(3, 3)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(118, 22)
        Me.ButtonX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonX1.TabIndex = 0
        Me.ButtonX1.Text = "!Archive cabinet"
        '
        'ButtonX2
        '
        Me.ButtonX2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX2.AutoSize = True
        Me.ButtonX2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonX2.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonX2.Image = Global.GartaNia.Client.Common.My.Resources.Resources.FolderClosed_16x16
        Me.ButtonX2.Location = New System.Drawing.Point(127, 3)
        Me.ButtonX2.Name = "ButtonX2"
        Me.ButtonX2.Size = New System.Drawing.Size(75, 22)
        Me.ButtonX2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonX2.TabIndex = 1
        Me.ButtonX2.Text = "!New file"
        '
        'ButtonX4
        '
        Me.ButtonX4.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX4.AutoSize = True
        Me.ButtonX4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ButtonX4.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonX4.Image = Global.GartaNia.Client.Common.My.Resources.Resources.Properties_16x16
        Me.ButtonX4.Location = New System.Drawing.Point(608, 3)
        Me.ButtonX4.Name = "ButtonX4"
        Me.ButtonX4.Size = New System.Drawing.Size(88, 22)
        Me.ButtonX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ButtonX4.TabIndex = 3
        Me.ButtonX4.Text = "!Properties"
        '
        'SearchUserControl1
        '
        Me.SearchUserControl1.BackColor = System.Drawing.Color.Transparent
        Me.SearchUserControl1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchUserControl1.Label = ""
        Me.SearchUserControl1.Location = New System.Drawing.Point(703, 4)
        Me.SearchUserControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SearchUserControl1.Name = "SearchUserControl1"
        Me.SearchUserControl1.Size = New System.Drawing.Size(170, 21)
        Me.SearchUserControl1.TabIndex = 4
        '
        'SearchUserControl2
        '
        Me.SearchUserControl2.BackColor = System.Drawing.Color.Transparent
        Me.SearchUserControl2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchUserControl2.Label = ""
        Me.SearchUserControl2.Location = New System.Drawing.Point(881, 4)
        Me.SearchUserControl2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SearchUserControl2.Name = "SearchUserControl2"
        Me.SearchUserControl2.Size = New System.Drawing.Size(170, 21)
        Me.SearchUserControl2.TabIndex = 5
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.ItemHeight = 17
        Me.ComboBoxEx1.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3})
        Me.ComboBoxEx1.Location = New System.Drawing.Point(208, 3)
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Size = New System.Drawing.Size(187, 23)
        Me.ComboBoxEx1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.ComboBoxEx1.TabIndex = 6
        '
        'ComboItem1
        '
        Me.ComboItem1.Image = Global.GartaNia.Client.Common.My.Resources.Resources.FolderWithDoc_16x16
        Me.ComboItem1.Text = "New folder"
        '
        'ComboItem2
        '
        Me.ComboItem2.Image = Global.GartaNia.Client.Common.My.Resources.Resources.FolderWithDoc_16x16
        Me.ComboItem2.Text = "New file folder"
        '
        'ComboItem3
        '
        Me.ComboItem3.Image = Global.GartaNia.Client.Common.My.Resources.Resources.MediaFolder_16x16
        Me.ComboItem3.Text = "New picture folder"
        '
        'MenuControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MenuPanel)
        Me.Name = "MenuControl"
        Me.Size = New System.Drawing.Size(968, 30)
        Me.MenuPanel.ResumeLayout(False)
        Me.MenuPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuPanel As TableLayoutPanel
    Friend WithEvents ButtonX1 As ButtonX
    Friend WithEvents ButtonX2 As ButtonX
    Friend WithEvents ButtonX4 As ButtonX
    Friend WithEvents SearchUserControl1 As SearchUserControl
    Friend WithEvents SearchUserControl2 As SearchUserControl
    Friend WithEvents ComboBoxEx1 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ButtonItem1 As ButtonItem
    Friend WithEvents ButtonItem2 As ButtonItem
    Friend WithEvents ButtonItem3 As ButtonItem
    Friend WithEvents ButtonItem4 As ButtonItem
End Class
