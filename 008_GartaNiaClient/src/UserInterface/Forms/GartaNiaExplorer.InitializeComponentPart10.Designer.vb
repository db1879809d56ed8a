Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses
Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        Me.TaskPanel.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.TaskPanel.ParentItem = Me.TaskButtonItem
        Me.TaskPanel.Size = New System.Drawing.Size(312, 532)
        Me.TaskPanel.TabIndex = 6
        '
        'TaskButtonItem
        '
        Me.TaskButtonItem.ButtonDescription = Nothing
        Me.TaskButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.TaskButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.TaskButtonItem.HelpPath = ""
        Me.TaskButtonItem.Image = CType(resources.GetObject("TaskButtonItem.Image"), System.Drawing.Image)
        Me.TaskButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.TaskButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.TaskButtonItem.Name = "TaskButtonItem"
        Me.TaskButtonItem.OptionGroup = "navBar"
        Me.TaskButtonItem.PseudoHotKeys = ""
        Me.TaskButtonItem.Text = "Tasks"
        '
        'AddressBookPanel
        '
        Me.AddressBookPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AddressBookPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.AddressBookPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddressBookPanel.Location = New System.Drawing.Point(1, 1)
        Me.AddressBookPanel.Name = "AddressBookPanel"
        Me.AddressBookPanel.Padding = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.AddressBookPanel.ParentItem = Me.AddressBookButtonItem
        Me.AddressBookPanel.Size = New System.Drawing.Size(312, 532)
        Me.AddressBookPanel.TabIndex = 3
        '
        'AddressBookButtonItem
        '
        Me.AddressBookButtonItem.ButtonDescription = Nothing
        Me.AddressBookButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.AddressBookButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.AddressBookButtonItem.HelpPath = ""
        Me.AddressBookButtonItem.Image = CType(resources.GetObject("AddressBookButtonItem.Image"), System.Drawing.Image)
        Me.AddressBookButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.AddressBookButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.AddressBookButtonItem.Name = "AddressBookButtonItem"
        Me.AddressBookButtonItem.OptionGroup = "navBar"
        Me.AddressBookButtonItem.PseudoHotKeys = ""
        Me.AddressBookButtonItem.Text = "Address book"
        '
        'MailListPanel
        '
        Me.MailListPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MailListPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.MailListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MailListPanel.Location = New System.Drawing.Point(1, 1)
        Me.MailListPanel.Name = "MailListPanel"
        Me.MailListPanel.ParentItem = Me.MailListButtonItem
        Me.MailListPanel.Size = New System.Drawing.Size(312, 532)
        Me.MailListPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.MailListPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.MailListPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.MailListPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.MailListPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.MailListPanel.Style.GradientAngle = 90
        Me.MailListPanel.TabIndex = 7
        '
        'MailListButtonItem
        '
        Me.MailListButtonItem.ButtonDescription = Nothing
        Me.MailListButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.MailListButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.MailListButtonItem.HelpPath = ""
        Me.MailListButtonItem.Image = CType(resources.GetObject("MailListButtonItem.Image"), System.Drawing.Image)
        Me.MailListButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.MailListButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.MailListButtonItem.Name = "MailListButtonItem"
        Me.MailListButtonItem.OptionGroup = "navBar"
        Me.MailListButtonItem.PseudoHotKeys = ""
        Me.MailListButtonItem.Text = "MailList"
        '
        'EPNavigationPanePanel
        '
        Me.EPNavigationPanePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.EPNavigationPanePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.EPNavigationPanePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EPNavigationPanePanel.Location = New System.Drawing.Point(1, 1)
        Me.EPNavigationPanePanel.Name = "EPNavigationPanePanel"
        Me.EPNavigationPanePanel.ParentItem = Me.EPButtonItem
        Me.EPNavigationPanePanel.Size = New System.Drawing.Size(312, 532)
        Me.EPNavigationPanePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.EPNavigationPanePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.EPNavigationPanePanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.EPNavigationPanePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.EPNavigationPanePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.EPNavigationPanePanel.Style.GradientAngle = 90
        Me.EPNavigationPanePanel.TabIndex = 8
        '
        'EPButtonItem
        '
        Me.EPButtonItem.ButtonDescription = Nothing
        Me.EPButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.EPButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.EPButtonItem.HelpPath = ""
        Me.EPButtonItem.Image = CType(resources.GetObject("EPButtonItem.Image"), System.Drawing.Image)
        Me.EPButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.EPButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.EPButtonItem.Name = "EPButtonItem"
        Me.EPButtonItem.OptionGroup = "navBar"
        Me.EPButtonItem.PseudoHotKeys = ""
        Me.EPButtonItem.Text = "External publish view"
        '
        'OneDrivePanel
        '
        Me.OneDrivePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.OneDrivePanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.OneDrivePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OneDrivePanel.Location = New System.Drawing.Point(1, 1)
        Me.OneDrivePanel.Name = "OneDrivePanel"
        Me.OneDrivePanel.ParentItem = Me.OneDriveButtonItem
        Me.OneDrivePanel.Size = New System.Drawing.Size(312, 532)
        Me.OneDrivePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.OneDrivePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.OneDrivePanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.OneDrivePanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.OneDrivePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.OneDrivePanel.Style.GradientAngle = 90
        Me.OneDrivePanel.TabIndex = 7
        '
        'OneDriveButtonItem
        '
        Me.OneDriveButtonItem.ButtonDescription = Nothing
        Me.OneDriveButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.OneDriveButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.OneDriveButtonItem.HelpPath = ""
        Me.OneDriveButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.OneDriveButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.OneDriveButtonItem.Name = "OneDriveButtonItem"
        Me.OneDriveButtonItem.OptionGroup = "navBar"
        Me.OneDriveButtonItem.PseudoHotKeys = ""
        Me.OneDriveButtonItem.Text = "!OneDrive"
        '
        'SigningPanel
        '
        Me.SigningPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SigningPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.SigningPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SigningPanel.Location = New System.Drawing.Point(1, 1)
        Me.SigningPanel.Name = "SigningPanel"
        Me.SigningPanel.ParentItem = Me.SigningButtonItem
        Me.SigningPanel.Size = New System.Drawing.Size(312, 532)
        Me.SigningPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.SigningPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.SigningPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.SigningPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.SigningPanel.Style.GradientAngle = 90
        Me.SigningPanel.TabIndex = 9
        '
        'SigningButtonItem
        '
        Me.SigningButtonItem.ButtonDescription = Nothing
        Me.SigningButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.SigningButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.SigningButtonItem.HelpPath = ""
        Me.SigningButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.SigningButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SigningButtonItem.Name = "SigningButtonItem"
        Me.SigningButtonItem.OptionGroup = "navBar"
        Me.SigningButtonItem.PseudoHotKeys = ""
        Me.SigningButtonItem.Text = "!Signing"
        '
        'AgendaPanel
        '
        Me.AgendaPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AgendaPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.AgendaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AgendaPanel.Location = New System.Drawing.Point(1, 1)
        Me.AgendaPanel.Name = "AgendaPanel"
        Me.AgendaPanel.ParentItem = Me.AgendaButtonItem
        Me.AgendaPanel.Size = New System.Drawing.Size(312, 532)
        Me.AgendaPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.AgendaPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.AgendaPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.AgendaPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.AgendaPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.AgendaPanel.Style.GradientAngle = 90
        Me.AgendaPanel.TabIndex = 7
        '
        'AgendaButtonItem
        '
        Me.AgendaButtonItem.ButtonDescription = Nothing
        Me.AgendaButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.AgendaButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.AgendaButtonItem.HelpPath = ""
        Me.AgendaButtonItem.Image = CType(resources.GetObject("AgendaButtonItem.Image"), System.Drawing.Image)
        Me.AgendaButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.AgendaButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.AgendaButtonItem.Name = "AgendaButtonItem"
        Me.AgendaButtonItem.OptionGroup = "navBar"
        Me.AgendaButtonItem.PseudoHotKeys = ""
        Me.AgendaButtonItem.Text = "!Agenda"
        '
        'DigitalPostPanel
        '
        Me.DigitalPostPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.DigitalPostPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.DigitalPostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DigitalPostPanel.Location = New System.Drawing.Point(1, 1)
        Me.DigitalPostPanel.Name = "DigitalPostPanel"
        Me.DigitalPostPanel.ParentItem = Me.DigitalPostButtonItem
        Me.DigitalPostPanel.Size = New System.Drawing.Size(312, 532)
        Me.DigitalPostPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.DigitalPostPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.DigitalPostPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.DigitalPostPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.DigitalPostPanel.Style.GradientAngle = 90
        Me.DigitalPostPanel.TabIndex = 35
        '
        'DigitalPostButtonItem
        '
        Me.DigitalPostButtonItem.ButtonDescription = Nothing
        Me.DigitalPostButtonItem.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.DigitalPostButtonItem.CustomColorName = OUTLOOK_COLOR_STYLE_NAME
        Me.DigitalPostButtonItem.HelpPath = Nothing
        Me.DigitalPostButtonItem.Image = My.Resources.Resources.DigitalPost_16x16
        Me.DigitalPostButtonItem.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.DigitalPostButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.DigitalPostButtonItem.Name = "DigitalPostButtonItem"
        Me.DigitalPostButtonItem.OptionGroup = "navBar"
        Me.DigitalPostButtonItem.PseudoHotKeys = ""
        Me.DigitalPostButtonItem.Text = "!Digital post"
        '
        'ButtonItem4
        '
        Me.ButtonItem4.ButtonDescription = Nothing
        Me.ButtonItem4.HelpPath = ""
        Me.ButtonItem4.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ButtonItem4.Name = "ButtonItem4"
        Me.ButtonItem4.PseudoHotKeys = ""
        Me.ButtonItem4.Text = "Locate action"
        '
        'ButtonItem1
        '
        Me.ButtonItem1.AutoExpandOnClick = True
        Me.ButtonItem1.ButtonDescription = Nothing
        Me.ButtonItem1.CanCustomize = False
        Me.ButtonItem1.HelpPath = ""
        Me.ButtonItem1.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.ButtonItem1.ImagePaddingHorizontal = 2
        Me.ButtonItem1.ImagePaddingVertical = 2
        Me.ButtonItem1.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ButtonItem1.Name = "ButtonItem1"
        Me.ButtonItem1.PseudoHotKeys = ""
        Me.ButtonItem1.ShowSubItems = False
        Me.ButtonItem1.Text = "&File"
        '
        'ButtonItem3
        '
        Me.ButtonItem3.AutoExpandOnClick = True
        Me.ButtonItem3.ButtonDescription = Nothing
        Me.ButtonItem3.CanCustomize = False
        Me.ButtonItem3.HelpPath = ""
        Me.ButtonItem3.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Underline
        Me.ButtonItem3.ImagePaddingHorizontal = 2
        Me.ButtonItem3.ImagePaddingVertical = 2
        Me.ButtonItem3.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ButtonItem3.Name = "ButtonItem3"
        Me.ButtonItem3.PseudoHotKeys = ""
        Me.ButtonItem3.ShowSubItems = False
        Me.ButtonItem3.Text = "&File"
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = True
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'ControlContainerItem6
        '
        Me.ControlContainerItem6.AllowItemResize = True
        Me.ControlContainerItem6.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem6.Name = "ControlContainerItem6"
        '
        'OrganizationSearchItemContainer2
        '
        Me.OrganizationSearchItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationSearchItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.OrganizationSearchItemContainer2.Name = "OrganizationSearchItemContainer2"
        Me.OrganizationSearchItemContainer2.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationSearchItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 1
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.DocumentAreaTableLayoutPanel, 0, 0)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(321, 166)
        Me.MainTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 1
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(957, 567)
        Me.MainTableLayoutPanel.TabIndex = 24
        '
        'ShowAdvTimer
        '
        Me.ShowAdvTimer.Interval = 200
        '
        'GartaNiaExplorer
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1283, 735)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.MainNavigationPane)
        Me.Controls.Add(Me.OrganizationActionRibbonBar)
        Me.Controls.Add(Me.MainRibbon)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(721, 300)
        Me.Name = "GartaNiaExplorer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GartaNia"
        Me.MainRibbon.ResumeLayout(False)
        Me.MainRibbon.PerformLayout()
        Me.MailListRibbonPanel.ResumeLayout(False)
        Me.OrganizationRibbonPanel.ResumeLayout(False)
        Me.MediaRibbonPanel.ResumeLayout(False)
        Me.DigitalPostRibbonPanel.ResumeLayout(False)
        Me.OneDriveRibbonPanel.ResumeLayout(False)
        Me.SigningRibbonPanel.ResumeLayout(False)
        Me.AgendaRibbonPanel.ResumeLayout(False)
        Me.EPRibbonPanel.ResumeLayout(False)
        Me.RecycleBinRibbonPanel.ResumeLayout(False)
        Me.TaskRibbonPanel.ResumeLayout(False)
        Me.SearchRibbonPanel.ResumeLayout(False)
        Me.TaxonomiRibbonPanel.ResumeLayout(False)
        Me.AddressRibbonPanel.ResumeLayout(False)
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel3.ResumeLayout(False)
        Me.SuperTabControlPanel3.PerformLayout()
        Me.SuperTabControlPanel4.ResumeLayout(False)
        CType(Me.OUTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DocumentAreaTableLayoutPanel.ResumeLayout(False)
        Me.LayoutControlForViewBarAndCrumbBar.ResumeLayout(False)
        CType(Me.ShowHideViewBarPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopTableLayoutPanel.ResumeLayout(False)
        CType(Me.ViewBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainNavigationPane.ResumeLayout(False)
        Me.OrganizationPanel.ResumeLayout(False)
        CType(Me.MainContextMenuBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationPanePanel1.ResumeLayout(False)
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
