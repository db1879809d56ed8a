Namespace UserInterface.Search
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickSearch
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.QuickSearchPanel = New System.Windows.Forms.Panel()
        Me.SearchItemGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.SearchForLabel = New System.Windows.Forms.Label()
        Me.SearchParameterOptionsTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.NumberRadioButton = New GartaNia.Client.Controls.RadioButton()
        Me.FreeTextRadioButton = New GartaNia.Client.Controls.RadioButton()
        Me.IdentityRadioButton = New GartaNia.Client.Controls.RadioButton()
        Me.SearchItemTextPanel = New DevComponents.DotNetBar.PanelEx()
        Me.SearchTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.SearchButton = New GartaNia.Client.UserInterface.Part.CustomSearchButton()
        Me.AddressBookSearchButton = New DevComponents.DotNetBar.ButtonX()
        Me.DocumentSearchButton = New DevComponents.DotNetBar.ButtonX()
        Me.FileSearchButton = New DevComponents.DotNetBar.ButtonX()
        Me.QuickSearchPanel.SuspendLayout()
        Me.SearchItemGroupPanel.SuspendLayout()
        Me.SearchParameterOptionsTableLayoutPanel.SuspendLayout()
        Me.SearchItemTextPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'QuickSearchPanel
        '
        Me.QuickSearchPanel.Controls.Add(Me.SearchItemGroupPanel)
        Me.QuickSearchPanel.Location = New System.Drawing.Point(6, 3)
        Me.QuickSearchPanel.Name = "QuickSearchPanel"
        Me.QuickSearchPanel.Size = New System.Drawing.Size(355, 141)
        Me.QuickSearchPanel.TabIndex = 0
        '
        'SearchItemGroupPanel
        '
        Me.SearchItemGroupPanel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SearchItemGroupPanel.CanvasColor = System.Drawing.Color.Transparent
        Me.SearchItemGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.SearchItemGroupPanel.Controls.Add(Me.SearchForLabel)
        Me.SearchItemGroupPanel.Controls.Add(Me.SearchParameterOptionsTableLayoutPanel)
        Me.SearchItemGroupPanel.Controls.Add(Me.SearchItemTextPanel)
        Me.SearchItemGroupPanel.Controls.Add(Me.AddressBookSearchButton)
        Me.SearchItemGroupPanel.Controls.Add(Me.DocumentSearchButton)
        Me.SearchItemGroupPanel.Controls.Add(Me.FileSearchButton)
        '
        '
        '
        Me.SearchItemGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.SearchItemGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchItemGroupPanel.DrawTitleBox = False
        Me.SearchItemGroupPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchItemGroupPanel.Name = "SearchItemGroupPanel"
        Me.SearchItemGroupPanel.Size = New System.Drawing.Size(355, 141)
        '
        '
        '
        Me.SearchItemGroupPanel.Style.BackColor = System.Drawing.Color.Transparent
        Me.SearchItemGroupPanel.Style.BackColor2 = System.Drawing.Color.Transparent
        Me.SearchItemGroupPanel.Style.BackColorGradientAngle = 90
        Me.SearchItemGroupPanel.Style.BorderBottomWidth = 1
        Me.SearchItemGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.SearchItemGroupPanel.Style.BorderLeftWidth = 1
        Me.SearchItemGroupPanel.Style.BorderRightWidth = 1
        Me.SearchItemGroupPanel.Style.BorderTopWidth = 1
        Me.SearchItemGroupPanel.Style.CornerDiameter = 1
        Me.SearchItemGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.SearchItemGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.SearchItemGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.SearchItemGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.SearchItemGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchItemGroupPanel.TabIndex = 0
        '
        'SearchForLabel
        '
        Me.SearchForLabel.AutoSize = True
        Me.SearchForLabel.Location = New System.Drawing.Point(7, 9)
        Me.SearchForLabel.Name = "SearchForLabel"
        Me.SearchForLabel.Size = New System.Drawing.Size(66, 15)
        Me.SearchForLabel.TabIndex = 0
        Me.SearchForLabel.Text = "!Search for:"
        '
        'SearchParameterOptionsTableLayoutPanel
        '
        Me.SearchParameterOptionsTableLayoutPanel.ColumnCount = 3
        Me.SearchParameterOptionsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SearchParameterOptionsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SearchParameterOptionsTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.SearchParameterOptionsTableLayoutPanel.Controls.Add(Me.NumberRadioButton, 0, 0)
        Me.SearchParameterOptionsTableLayoutPanel.Controls.Add(Me.FreeTextRadioButton, 2, 0)
        Me.SearchParameterOptionsTableLayoutPanel.Controls.Add(Me.IdentityRadioButton, 1, 0)
        Me.SearchParameterOptionsTableLayoutPanel.Location = New System.Drawing.Point(7, 72)
        Me.SearchParameterOptionsTableLayoutPanel.Name = "SearchParameterOptionsTableLayoutPanel"
        Me.SearchParameterOptionsTableLayoutPanel.RowCount = 1
        Me.SearchParameterOptionsTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SearchParameterOptionsTableLayoutPanel.Size = New System.Drawing.Size(337, 26)
        Me.SearchParameterOptionsTableLayoutPanel.TabIndex = 0
        '
        'NumberRadioButton
        '
        Me.NumberRadioButton.AutoSize = True
        '
        '
        '
        Me.NumberRadioButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NumberRadioButton.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.NumberRadioButton.Checked = True
        Me.NumberRadioButton.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NumberRadioButton.CheckValue = "Y"
        Me.NumberRadioButton.EnabledItem = False
        Me.NumberRadioButton.FocusCuesEnabled = False
        Me.NumberRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.NumberRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 21, 3)
        Me.NumberRadioButton.Name = "NumberRadioButton"
        Me.NumberRadioButton.ParentTabControlPanel = Nothing
        Me.NumberRadioButton.Size = New System.Drawing.Size(96, 18)
        Me.NumberRadioButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.NumberRadioButton.TabIndex = 0
        Me.NumberRadioButton.Text = "!Case number"
        Me.NumberRadioButton.Value = 0
        '
        'FreeTextRadioButton
        '
        Me.FreeTextRadioButton.AutoSize = True
        '
        '
        '
        Me.FreeTextRadioButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FreeTextRadioButton.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.FreeTextRadioButton.EnabledItem = False
        Me.FreeTextRadioButton.FocusCuesEnabled = False
        Me.FreeTextRadioButton.Location = New System.Drawing.Point(213, 3)
        Me.FreeTextRadioButton.Name = "FreeTextRadioButton"
        Me.FreeTextRadioButton.ParentTabControlPanel = Nothing
        Me.FreeTextRadioButton.Size = New System.Drawing.Size(72, 18)
        Me.FreeTextRadioButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.FreeTextRadioButton.TabIndex = 2
        Me.FreeTextRadioButton.Text = "!Free text"
        Me.FreeTextRadioButton.Value = 0
        '
        'IdentityRadioButton
        '
        Me.IdentityRadioButton.AutoSize = True
        '
        '
        '
        Me.IdentityRadioButton.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IdentityRadioButton.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.IdentityRadioButton.EnabledItem = False
        Me.IdentityRadioButton.FocusCuesEnabled = False
        Me.IdentityRadioButton.Location = New System.Drawing.Point(123, 3)
        Me.IdentityRadioButton.Margin = New System.Windows.Forms.Padding(3, 3, 21, 3)
        Me.IdentityRadioButton.Name = "IdentityRadioButton"
        Me.IdentityRadioButton.ParentTabControlPanel = Nothing
        Me.IdentityRadioButton.Size = New System.Drawing.Size(66, 18)
        Me.IdentityRadioButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.IdentityRadioButton.TabIndex = 1
        Me.IdentityRadioButton.Text = "!Identity"
        Me.IdentityRadioButton.Value = 0
        '
        'SearchItemTextPanel
        '
        Me.SearchItemTextPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchItemTextPanel.Controls.Add(Me.SearchTextBox)
        Me.SearchItemTextPanel.Controls.Add(Me.SearchButton)
        '
        '
        '
        Me.SearchItemTextPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.SearchItemTextPanel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchItemTextPanel.Location = New System.Drawing.Point(9, 104)
        Me.SearchItemTextPanel.Name = "SearchItemTextPanel"
        Me.SearchItemTextPanel.Padding = New System.Windows.Forms.Padding(1)
        Me.SearchItemTextPanel.Size = New System.Drawing.Size(336, 29)
        '
        '
        '
        Me.SearchItemTextPanel.Style.BackColor1.Color = System.Drawing.Color.White
        Me.SearchItemTextPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.SearchItemTextPanel.Style.BorderColor.Color = System.Drawing.Color.Gray
        Me.SearchItemTextPanel.TabIndex = 0
        '
        'SearchTextBox
        '
        Me.SearchTextBox.AcceptsTab = True
        '
        '
        '
        Me.SearchTextBox.Border.Class = "RibbonFileMenuColumnTwoContainer"
        Me.SearchTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SearchTextBox.ErrorProviderControl = Me.SearchTextBox
        Me.SearchTextBox.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchTextBox.Location = New System.Drawing.Point(5, 6)
        Me.SearchTextBox.Margin = New System.Windows.Forms.Padding(1)
        Me.SearchTextBox.MaximumSize = New System.Drawing.Size(2000, 20)
        Me.SearchTextBox.Name = "SearchTextBox"
        Me.SearchTextBox.ProcessOnPressF12 = False
        Me.SearchTextBox.Size = New System.Drawing.Size(302, 17)
        Me.SearchTextBox.TabIndex = 0
        Me.SearchTextBox.TrimTextAtLostFocus = True
        Me.SearchTextBox.UserFriendlyName = ""
        '
        'SearchButton
        '
        Me.SearchButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SearchButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SearchButton.BackColor = System.Drawing.Color.White
        Me.SearchButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SearchButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.SearchButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SearchButton.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SearchButton.ForeColor = System.Drawing.Color.Transparent
        Me.SearchButton.Image = My.Resources.Resources.Search_16x16
        Me.SearchButton.Location = New System.Drawing.Point(313, 1)
        Me.SearchButton.Margin = New System.Windows.Forms.Padding(0)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Padding = New System.Windows.Forms.Padding(0, 0, 3, 1)
        Me.SearchButton.Size = New System.Drawing.Size(22, 27)
        Me.SearchButton.TabIndex = 0
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'AddressBookSearchButton
        '
        Me.AddressBookSearchButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AddressBookSearchButton.AutoCheckOnClick = True
        Me.AddressBookSearchButton.BackColor = System.Drawing.Color.Transparent
        Me.AddressBookSearchButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AddressBookSearchButton.Image = My.Resources.Resources.Contact_Picture_16x16
        Me.AddressBookSearchButton.Location = New System.Drawing.Point(239, 31)
        Me.AddressBookSearchButton.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.AddressBookSearchButton.Name = "AddressBookSearchButton"
        Me.AddressBookSearchButton.Size = New System.Drawing.Size(106, 30)
        Me.AddressBookSearchButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.AddressBookSearchButton.TabIndex = 2
        Me.AddressBookSearchButton.Text = "!Address book"
        '
        'DocumentSearchButton
        '
        Me.DocumentSearchButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DocumentSearchButton.AutoCheckOnClick = True
        Me.DocumentSearchButton.BackColor = System.Drawing.Color.Transparent
        Me.DocumentSearchButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.DocumentSearchButton.Image = My.Resources.Resources.Document_16x16
        Me.DocumentSearchButton.Location = New System.Drawing.Point(124, 31)
        Me.DocumentSearchButton.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentSearchButton.Name = "DocumentSearchButton"
        Me.DocumentSearchButton.Size = New System.Drawing.Size(106, 30)
        Me.DocumentSearchButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.DocumentSearchButton.TabIndex = 1
        Me.DocumentSearchButton.Text = "!Document"
        '
        'FileSearchButton
        '
        Me.FileSearchButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.FileSearchButton.AutoCheckOnClick = True
        Me.FileSearchButton.BackColor = System.Drawing.Color.Transparent
        Me.FileSearchButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.FileSearchButton.Image = My.Resources.Resources.FolderClosed_16x16
        Me.FileSearchButton.Location = New System.Drawing.Point(9, 31)
        Me.FileSearchButton.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileSearchButton.Name = "FileSearchButton"
        Me.FileSearchButton.Size = New System.Drawing.Size(106, 30)
        Me.FileSearchButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeMobile2014
        Me.FileSearchButton.TabIndex = 0
        Me.FileSearchButton.Text = "!Case"
        '
        'QuickSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(366, 169)
        Me.Controls.Add(Me.QuickSearchPanel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QuickSearch"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "QuickSearch"
        Me.QuickSearchPanel.ResumeLayout(False)
        Me.SearchItemGroupPanel.ResumeLayout(False)
        Me.SearchItemGroupPanel.PerformLayout()
        Me.SearchParameterOptionsTableLayoutPanel.ResumeLayout(False)
        Me.SearchParameterOptionsTableLayoutPanel.PerformLayout()
        Me.SearchItemTextPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QuickSearchPanel As System.Windows.Forms.Panel
    Friend WithEvents FreeTextRadioButton As Controls.RadioButton
    Friend WithEvents IdentityRadioButton As Controls.RadioButton
    Friend WithEvents NumberRadioButton As Controls.RadioButton
    Friend WithEvents SearchItemGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Private WithEvents AddressBookSearchButton As DevComponents.DotNetBar.ButtonX
    Private WithEvents DocumentSearchButton As DevComponents.DotNetBar.ButtonX
    Private WithEvents FileSearchButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SearchItemTextPanel As DevComponents.DotNetBar.PanelEx
    Private WithEvents SearchTextBox As Controls.TextBoxTrim
    Friend WithEvents SearchButton As UserInterface.Part.CustomSearchButton
    Friend WithEvents SearchParameterOptionsTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SearchForLabel As System.Windows.Forms.Label
End Class
End Namespace
