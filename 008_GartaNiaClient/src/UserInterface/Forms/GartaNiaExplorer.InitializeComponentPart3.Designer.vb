Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits UserInterface.BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        '
        'SendDocumentToEmailButtonItem
        '
        Me.SendDocumentToEmailButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendDocumentToEmailButtonItem.Name = "SendDocumentToEmailButtonItem"
        Me.SendDocumentToEmailButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToEmailButtonItem.Text = "!Document to e-mail"
        '
        'SendDocumentUsingTemplateButtonItem
        '
        Me.SendDocumentUsingTemplateButtonItem.ButtonDescription = Nothing
        Me.SendDocumentUsingTemplateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SendDocumentUsingTemplateButtonItem.HelpPath = Nothing
        Me.SendDocumentUsingTemplateButtonItem.Image = My.Resources.Resources.mailTemplate_32x32
        Me.SendDocumentUsingTemplateButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendDocumentUsingTemplateButtonItem.Name = "SendDocumentUsingTemplateButtonItem"
        Me.SendDocumentUsingTemplateButtonItem.PseudoHotKeys = ""
        Me.SendDocumentUsingTemplateButtonItem.Text = "!Document to e-mail template"
        '
        'SendDocumentToClipboardButtonItem
        '
        Me.SendDocumentToClipboardButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToClipboardButtonItem.HelpPath = ""
        Me.SendDocumentToClipboardButtonItem.Image = My.Resources.Resources.Clipboard_32x32
        Me.SendDocumentToClipboardButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendDocumentToClipboardButtonItem.Name = "SendDocumentToClipboardButtonItem"
        Me.SendDocumentToClipboardButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToClipboardButtonItem.Text = "!Document to Windows Clipboard"
        '
        'SendDocumentToContactButtonItem
        '
        Me.SendDocumentToContactButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToContactButtonItem.HelpPath = ""
        Me.SendDocumentToContactButtonItem.Image = My.Resources.Resources.Contact_32x32
        Me.SendDocumentToContactButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendDocumentToContactButtonItem.Name = "SendDocumentToContactButtonItem"
        Me.SendDocumentToContactButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToContactButtonItem.Text = "!Document to contact"
        '
        'PrintButtonItem
        '
        Me.PrintButtonItem.ButtonDescription = Nothing
        Me.PrintButtonItem.HelpPath = ""
        Me.PrintButtonItem.Image = My.Resources.Resources.Printer_32x32
        Me.PrintButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.PrintButtonItem.Name = "PrintButtonItem"
        Me.PrintButtonItem.PseudoHotKeys = ""
        Me.PrintButtonItem.Text = "!Document to default printer"
        '
        'ExternalPublishButtonItem
        '
        Me.ExternalPublishButtonItem.AutoExpandOnClick = True
        Me.ExternalPublishButtonItem.BeginGroup = True
        Me.ExternalPublishButtonItem.ButtonDescription = Nothing
        Me.ExternalPublishButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExternalPublishButtonItem.HelpPath = ""
        Me.ExternalPublishButtonItem.Image = My.Resources.Resources.DocumentRegistration_32x32
        Me.ExternalPublishButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ExternalPublishButtonItem.Name = "ExternalPublishButtonItem"
        Me.ExternalPublishButtonItem.PseudoHotKeys = ""
        Me.ExternalPublishButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ExternalPublishDocumentButtonItem, Me.ExternalRepublishDocumentButtonItem, Me.ExternalUnpublishDocumentButtonItem})
        Me.ExternalPublishButtonItem.Text = "External Publish"
        '
        'ExternalPublishDocumentButtonItem
        '
        Me.ExternalPublishDocumentButtonItem.AutoExpandOnClick = True
        Me.ExternalPublishDocumentButtonItem.ButtonDescription = Nothing
        Me.ExternalPublishDocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExternalPublishDocumentButtonItem.CanCustomize = False
        Me.ExternalPublishDocumentButtonItem.HelpPath = ""
        Me.ExternalPublishDocumentButtonItem.Image = CType(resources.GetObject("ExternalPublishDocumentButtonItem.Image"), System.Drawing.Image)
        Me.ExternalPublishDocumentButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ExternalPublishDocumentButtonItem.Name = "ExternalPublishDocumentButtonItem"
        Me.ExternalPublishDocumentButtonItem.PseudoHotKeys = ""
        Me.ExternalPublishDocumentButtonItem.Text = "Publish document to"
        '
        'ExternalRepublishDocumentButtonItem
        '
        Me.ExternalRepublishDocumentButtonItem.AutoExpandOnClick = True
        Me.ExternalRepublishDocumentButtonItem.ButtonDescription = Nothing
        Me.ExternalRepublishDocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExternalRepublishDocumentButtonItem.HelpPath = ""
        Me.ExternalRepublishDocumentButtonItem.Image = CType(resources.GetObject("ExternalRepublishDocumentButtonItem.Image"), System.Drawing.Image)
        Me.ExternalRepublishDocumentButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ExternalRepublishDocumentButtonItem.Name = "ExternalRepublishDocumentButtonItem"
        Me.ExternalRepublishDocumentButtonItem.PseudoHotKeys = ""
        Me.ExternalRepublishDocumentButtonItem.Text = "Republish document to"
        '
        'ExternalUnpublishDocumentButtonItem
        '
        Me.ExternalUnpublishDocumentButtonItem.AutoExpandOnClick = True
        Me.ExternalUnpublishDocumentButtonItem.ButtonDescription = Nothing
        Me.ExternalUnpublishDocumentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ExternalUnpublishDocumentButtonItem.HelpPath = ""
        Me.ExternalUnpublishDocumentButtonItem.Image = CType(resources.GetObject("ExternalUnpublishDocumentButtonItem.Image"), System.Drawing.Image)
        Me.ExternalUnpublishDocumentButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.ExternalUnpublishDocumentButtonItem.Name = "ExternalUnpublishDocumentButtonItem"
        Me.ExternalUnpublishDocumentButtonItem.PseudoHotKeys = ""
        Me.ExternalUnpublishDocumentButtonItem.Text = "Unpublish document from"
        '
        'SendToDigitalMailButtonItem
        '
        Me.SendToDigitalMailButtonItem.ButtonDescription = Nothing
        Me.SendToDigitalMailButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SendToDigitalMailButtonItem.HelpPath = ""
        Me.SendToDigitalMailButtonItem.Image = My.Resources.Resources.DigitalPost_32x32
        Me.SendToDigitalMailButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SendToDigitalMailButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendToDigitalMailButtonItem.Name = "SendToDigitalMailButtonItem"
        Me.SendToDigitalMailButtonItem.PseudoHotKeys = ""
        Me.SendToDigitalMailButtonItem.RibbonWordWrap = False
        Me.SendToDigitalMailButtonItem.Text = "!Distribute to digital mail"
        '
        'SendToOneDriveButtonItem
        '
        Me.SendToOneDriveButtonItem.ButtonDescription = Nothing
        Me.SendToOneDriveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SendToOneDriveButtonItem.HelpPath = ""
        Me.SendToOneDriveButtonItem.Image = My.Resources.Resources.Cloud_32x32
        Me.SendToOneDriveButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.SendToOneDriveButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendToOneDriveButtonItem.Name = "SendToOneDriveButtonItem"
        Me.SendToOneDriveButtonItem.PseudoHotKeys = ""
        Me.SendToOneDriveButtonItem.RibbonWordWrap = False
        Me.SendToOneDriveButtonItem.Text = "!Send to OneDrive"
        '
        'RequestSigningButtonItem
        '
        Me.RequestSigningButtonItem.AutoExpandOnClick = True
        Me.RequestSigningButtonItem.ButtonDescription = Nothing
        Me.RequestSigningButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RequestSigningButtonItem.CanCustomize = False
        Me.RequestSigningButtonItem.Enabled = False
        Me.RequestSigningButtonItem.HelpPath = ""
        Me.RequestSigningButtonItem.Image = CType(resources.GetObject("RequestSigningButtonItem.Image"), System.Drawing.Image)
        Me.RequestSigningButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RequestSigningButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.RequestSigningButtonItem.Name = "RequestSigningButtonItem"
        Me.RequestSigningButtonItem.PseudoHotKeys = ""
        Me.RequestSigningButtonItem.RibbonWordWrap = False
        Me.RequestSigningButtonItem.Stretch = True
        Me.RequestSigningButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SignelectronicallyButtonItem, Me.SignwithNemIDButtonItem, Me.SignwithBankIDButtonItem, Me.CreateAndSendFormButtonItem, Me.SendFormButtonItem})
        Me.RequestSigningButtonItem.Text = "Hurtigsøgning"
        '
        'SignelectronicallyButtonItem
        '
        Me.SignelectronicallyButtonItem.ButtonDescription = Nothing
        Me.SignelectronicallyButtonItem.HelpPath = Nothing
        Me.SignelectronicallyButtonItem.Image = My.Resources.Resources.SignElectronically_32X32
        Me.SignelectronicallyButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SignelectronicallyButtonItem.Name = "SignelectronicallyButtonItem"
        Me.SignelectronicallyButtonItem.PseudoHotKeys = ""
        Me.SignelectronicallyButtonItem.Text = "!Sign electronically"
        Me.SignelectronicallyButtonItem.Visible = False
        '
        'SignwithNemIDButtonItem
        '
        Me.SignwithNemIDButtonItem.ButtonDescription = Nothing
        Me.SignwithNemIDButtonItem.HelpPath = Nothing
        Me.SignwithNemIDButtonItem.Image = My.Resources.Resources.SignNemID_32X32
        Me.SignwithNemIDButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SignwithNemIDButtonItem.Name = "SignwithNemIDButtonItem"
        Me.SignwithNemIDButtonItem.PseudoHotKeys = ""
        Me.SignwithNemIDButtonItem.Text = "!Sign with NemID"
        Me.SignwithNemIDButtonItem.Visible = False
        '
        'SignwithBankIDButtonItem
        '
        Me.SignwithBankIDButtonItem.ButtonDescription = Nothing
        Me.SignwithBankIDButtonItem.HelpPath = Nothing
        Me.SignwithBankIDButtonItem.Image = My.Resources.Resources.SignBankID_32X32
        Me.SignwithBankIDButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SignwithBankIDButtonItem.Name = "SignwithBankIDButtonItem"
        Me.SignwithBankIDButtonItem.PseudoHotKeys = ""
        Me.SignwithBankIDButtonItem.Text = "!Sign with BankID"
        Me.SignwithBankIDButtonItem.Visible = False
        '
        'CreateAndSendFormButtonItem
        '
        Me.CreateAndSendFormButtonItem.ButtonDescription = Nothing
        Me.CreateAndSendFormButtonItem.CanCustomize = False
        Me.CreateAndSendFormButtonItem.HelpPath = Nothing
        Me.CreateAndSendFormButtonItem.Image = My.Resources.Resources.CreateSendNewForm_32x32
        Me.CreateAndSendFormButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.CreateAndSendFormButtonItem.Name = "CreateAndSendFormButtonItem"
        Me.CreateAndSendFormButtonItem.PseudoHotKeys = ""
        Me.CreateAndSendFormButtonItem.Text = "!Create and send form"
        Me.CreateAndSendFormButtonItem.Visible = False
        '
        'SendFormButtonItem
        '
        Me.SendFormButtonItem.ButtonDescription = Nothing
        Me.SendFormButtonItem.CanCustomize = False
        Me.SendFormButtonItem.HelpPath = Nothing
        Me.SendFormButtonItem.Image = My.Resources.Resources.SendForm_32x32
        Me.SendFormButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.SendFormButtonItem.Name = "SendFormButtonItem"
        Me.SendFormButtonItem.PseudoHotKeys = ""
        Me.SendFormButtonItem.Text = "!Send form"
        Me.SendFormButtonItem.Visible = False
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonDescription = Nothing
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.HelpPath = ""
        Me.RefreshButtonItem.Image = CType(resources.GetObject("RefreshButtonItem.Image"), System.Drawing.Image)
        Me.RefreshButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RefreshButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.PseudoHotKeys = ""
        Me.RefreshButtonItem.RibbonWordWrap = False
        Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        Me.RefreshButtonItem.Text = "Refresh"
        Me.RefreshButtonItem.Tooltip = "Refresh"
        '
        'RibbonDesignerButtonItem
        '
        Me.RibbonDesignerButtonItem.ButtonDescription = Nothing
        Me.RibbonDesignerButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RibbonDesignerButtonItem.CanCustomize = False
        Me.RibbonDesignerButtonItem.HelpPath = ""
        Me.RibbonDesignerButtonItem.Image = CType(resources.GetObject("RibbonDesignerButtonItem.Image"), System.Drawing.Image)
        Me.RibbonDesignerButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.RibbonDesignerButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.RibbonDesignerButtonItem.Name = "RibbonDesignerButtonItem"
        Me.RibbonDesignerButtonItem.PseudoHotKeys = ""
        Me.RibbonDesignerButtonItem.RibbonWordWrap = False
        Me.RibbonDesignerButtonItem.Text = "!Ribbon designer"
        Me.RibbonDesignerButtonItem.Visible = False
        '
        'QuickSearchButtonItem
        '
        Me.QuickSearchButtonItem.ButtonDescription = Nothing
        Me.QuickSearchButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.QuickSearchButtonItem.HelpPath = ""
        Me.QuickSearchButtonItem.Image = My.Resources.Resources.Search_32x32
        Me.QuickSearchButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.QuickSearchButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.QuickSearchButtonItem.Name = "QuickSearchButtonItem"
        Me.QuickSearchButtonItem.PseudoHotKeys = ""
        Me.QuickSearchButtonItem.RibbonWordWrap = False
        Me.QuickSearchButtonItem.Stretch = True
        Me.QuickSearchButtonItem.Text = "Hurtigsøgning"
        '
        'UserMenuOrgItemContainer
        '
        Me.UserMenuOrgItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserMenuOrgItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.UserMenuOrgItemContainer.Name = "UserMenuOrgItemContainer"
        Me.UserMenuOrgItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.GlobalMenuButtonItem, Me.UserDefinedOrgButtonItem})
        Me.UserMenuOrgItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserMenuOrgItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'GlobalMenuButtonItem
        '
        Me.GlobalMenuButtonItem.AutoExpandOnClick = True
        Me.GlobalMenuButtonItem.ButtonDescription = Nothing
        Me.GlobalMenuButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.GlobalMenuButtonItem.HelpPath = ""
        Me.GlobalMenuButtonItem.Image = CType(resources.GetObject("GlobalMenuButtonItem.Image"), System.Drawing.Image)
        Me.GlobalMenuButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.GlobalMenuButtonItem.Name = "GlobalMenuButtonItem"
        Me.GlobalMenuButtonItem.PseudoHotKeys = ""
        Me.GlobalMenuButtonItem.Text = "!Global menu"
        '
        'UserDefinedOrgButtonItem
        '
        Me.UserDefinedOrgButtonItem.AutoExpandOnClick = True
        Me.UserDefinedOrgButtonItem.ButtonDescription = Nothing
        Me.UserDefinedOrgButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.UserDefinedOrgButtonItem.HelpPath = ""
        Me.UserDefinedOrgButtonItem.Image = CType(resources.GetObject("UserDefinedOrgButtonItem.Image"), System.Drawing.Image)
        Me.UserDefinedOrgButtonItem.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.UserDefinedOrgButtonItem.Name = "UserDefinedOrgButtonItem"
        Me.UserDefinedOrgButtonItem.PseudoHotKeys = ""
        Me.UserDefinedOrgButtonItem.Text = "Menu"
        '
        'MediaRibbonPanel
        '
        Me.MediaRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MediaRibbonPanel.Controls.Add(Me.Media_ActionRibbonBar)
        Me.MediaRibbonPanel.Controls.Add(Me.Media_EditRibbonBar)
        Me.MediaRibbonPanel.Controls.Add(Me.Media_CreateRibbonBar)
        Me.MediaRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MediaRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.MediaRibbonPanel.Name = "MediaRibbonPanel"
        Me.MediaRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.MediaRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.MediaRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MediaRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MediaRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MediaRibbonPanel.TabIndex = 8
        Me.MediaRibbonPanel.Visible = False
        '
        'Media_ActionRibbonBar
        '
        Me.Media_ActionRibbonBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Media_ActionRibbonBar.AutoOverflowEnabled = True
        Me.Media_ActionRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_ActionRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_ActionRibbonBar.ContainerControlProcessDialogKey = True
        Me.Media_ActionRibbonBar.DragDropSupport = True
        Me.Media_ActionRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_ViewButton, Me.Media_SortButton, Me.Media_SlideShowItemContainer})
        Me.Media_ActionRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.Media_ActionRibbonBar.Location = New System.Drawing.Point(443, 0)
        Me.Media_ActionRibbonBar.Name = "Media_ActionRibbonBar"
        Me.Media_ActionRibbonBar.Size = New System.Drawing.Size(291, 94)
        Me.Media_ActionRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Media_ActionRibbonBar.TabIndex = 39
        Me.Media_ActionRibbonBar.Text = "!Action"
        Me.Media_ActionRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_ActionRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'Media_ViewButton
        '
        Me.Media_ViewButton.AutoExpandOnClick = True
        Me.Media_ViewButton.ButtonDescription = Nothing
        Me.Media_ViewButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ViewButton.HelpPath = ""
        Me.Media_ViewButton.Image = My.Resources.Resources.Media_View_32x32
        Me.Media_ViewButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_ViewButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ViewButton.Name = "Media_ViewButton"
        Me.Media_ViewButton.PseudoHotKeys = ""
        Me.Media_ViewButton.RibbonWordWrap = False
        Me.Media_ViewButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_View_MediumIconsButton, Me.Media_View_LargeIconsButton, Me.Media_View_FilmstripButton})
        Me.Media_ViewButton.Text = "!View"
        '
        'Media_View_MediumIconsButton
        '
        Me.Media_View_MediumIconsButton.Name = "Media_View_MediumIconsButton"
        Me.Media_View_MediumIconsButton.Text = "!Medium icons"
        '
        'Media_View_LargeIconsButton
        '
        Me.Media_View_LargeIconsButton.Name = "Media_View_LargeIconsButton"
        Me.Media_View_LargeIconsButton.Text = "!Large icons"
        '
        'Media_View_FilmstripButton
        '
        Me.Media_View_FilmstripButton.Name = "Media_View_FilmstripButton"
        Me.Media_View_FilmstripButton.Text = "!Filmstrip"
        '
        'Media_SortButton
        '
        Me.Media_SortButton.AutoExpandOnClick = True
        Me.Media_SortButton.ButtonDescription = Nothing
        Me.Media_SortButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_SortButton.HelpPath = ""
        Me.Media_SortButton.Image = My.Resources.Resources.MediaItem_Sort_32x32
        Me.Media_SortButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_SortButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_SortButton.Name = "Media_SortButton"
        Me.Media_SortButton.PseudoHotKeys = ""
        Me.Media_SortButton.RibbonWordWrap = False
        Me.Media_SortButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_SortByNameButton, Me.Media_SortByDateTakenButton, Me.Media_SortByCreatedButton, Me.Media_SortByLastEditedButton, Me.Media_SortAscendingButton, Me.Media_SortDescendingButton})
        Me.Media_SortButton.Text = "!Sort by"
        '
        'Media_SortByNameButton
        '
        Me.Media_SortByNameButton.AutoCheckOnClick = True
        Me.Media_SortByNameButton.Checked = True
        Me.Media_SortByNameButton.Name = "Media_SortByNameButton"
        Me.Media_SortByNameButton.Text = "!Name"
        '
        'Media_SortByDateTakenButton
        '
        Me.Media_SortByDateTakenButton.AutoCheckOnClick = True
        Me.Media_SortByDateTakenButton.Name = "Media_SortByDateTakenButton"
        Me.Media_SortByDateTakenButton.Text = "!Date taken"
        '
        'Media_SortByCreatedButton
        '
        Me.Media_SortByCreatedButton.AutoCheckOnClick = True
        Me.Media_SortByCreatedButton.Name = "Media_SortByCreatedButton"
        Me.Media_SortByCreatedButton.Text = "!Created"
        '
        'Media_SortByLastEditedButton
        '
        Me.Media_SortByLastEditedButton.AutoCheckOnClick = True
        Me.Media_SortByLastEditedButton.Name = "Media_SortByLastEditedButton"
        Me.Media_SortByLastEditedButton.Text = "!Last edited"
        '
        'Media_SortAscendingButton
        '
        Me.Media_SortAscendingButton.AutoCheckOnClick = True
        Me.Media_SortAscendingButton.BeginGroup = True
        Me.Media_SortAscendingButton.Checked = True
        Me.Media_SortAscendingButton.Name = "Media_SortAscendingButton"
        Me.Media_SortAscendingButton.Text = "!Ascending"
        '
        'Media_SortDescendingButton
        '
        Me.Media_SortDescendingButton.AutoCheckOnClick = True
        Me.Media_SortDescendingButton.Name = "Media_SortDescendingButton"
        Me.Media_SortDescendingButton.Text = "!Descending"
        '
        'Media_SlideShowItemContainer
        '
        Me.Media_SlideShowItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_SlideShowItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.Media_SlideShowItemContainer.Name = "Media_SlideShowItemContainer"
        Me.Media_SlideShowItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_StartSlideShowButton, Me.Media_FullScreenSlideShowButton, Me.Media_SlideShowPropertiesButton})
        Me.Media_SlideShowItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_SlideShowItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'Media_StartSlideShowButton
        '
        Me.Media_StartSlideShowButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_StartSlideShowButton.Image = My.Resources.Resources.MediaItem_Start_SlideShow_16x16
        Me.Media_StartSlideShowButton.Name = "Media_StartSlideShowButton"
        Me.Media_StartSlideShowButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.ShiftF5)
        Me.Media_StartSlideShowButton.Text = "!Start slideshow"
        '
        'Media_FullScreenSlideShowButton
        '
        Me.Media_FullScreenSlideShowButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_FullScreenSlideShowButton.Image = My.Resources.Resources.MediaItem_FullscreenSlideshow_16x16
        Me.Media_FullScreenSlideShowButton.Name = "Media_FullScreenSlideShowButton"
        Me.Media_FullScreenSlideShowButton.Text = "!Fullscreen slideshow"
        '
        'Media_SlideShowPropertiesButton
        '
        Me.Media_SlideShowPropertiesButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_SlideShowPropertiesButton.Image = My.Resources.Resources.Slideshow_Properties_16x16
        Me.Media_SlideShowPropertiesButton.Name = "Media_SlideShowPropertiesButton"
        Me.Media_SlideShowPropertiesButton.Text = "!Slideshow properties"
        '
        'Media_RefreshButton
        '
        Me.Media_RefreshButton.ButtonDescription = Nothing
        Me.Media_RefreshButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_RefreshButton.HelpPath = ""
        Me.Media_RefreshButton.Image = CType(resources.GetObject("RefreshButtonItem.Image"), System.Drawing.Image)
        Me.Media_RefreshButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_RefreshButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_RefreshButton.Name = "Media_RefreshButton"
        Me.Media_RefreshButton.PseudoHotKeys = ""
        Me.Media_RefreshButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftI)
        Me.Media_RefreshButton.SubItemsExpandWidth = 14
        Me.Media_RefreshButton.Text = "!Refresh"
        '
        'Media_EditRibbonBar
        '
        Me.Media_EditRibbonBar.AutoOverflowEnabled = True
        Me.Media_EditRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_EditRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_EditRibbonBar.ContainerControlProcessDialogKey = True
        Me.Media_EditRibbonBar.DragDropSupport = True
        Me.Media_EditRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_CheckOutButton, Me.Media_CheckInButton, Me.Media_ShowButton, Me.Media_PropertiesButton, Me.Media_VersionsButton, Me.Media_DeleteButton, Me.Media_ShareButton, Me.Media_RefreshButton})
        Me.Media_EditRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.Media_EditRibbonBar.Location = New System.Drawing.Point(135, 0)
        Me.Media_EditRibbonBar.Name = "Media_EditRibbonBar"
        Me.Media_EditRibbonBar.Size = New System.Drawing.Size(349, 94)
        Me.Media_EditRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Media_EditRibbonBar.TabIndex = 35
        Me.Media_EditRibbonBar.Text = "!Media"
        Me.Media_EditRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Media_EditRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'Media_CheckOutButton
        '
        Me.Media_CheckOutButton.ButtonDescription = Nothing
        Me.Media_CheckOutButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_CheckOutButton.HelpPath = ""
        Me.Media_CheckOutButton.Image = CType(resources.GetObject("CheckOutButtonItem.Image"), System.Drawing.Image)
        Me.Media_CheckOutButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_CheckOutButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_CheckOutButton.Name = "Media_CheckOutButton"
        Me.Media_CheckOutButton.PseudoHotKeys = ""
        Me.Media_CheckOutButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftI)
        Me.Media_CheckOutButton.SubItemsExpandWidth = 14
        Me.Media_CheckOutButton.Text = "!Edit"
        '
        'Media_CheckInButton
        '
        Me.Media_CheckInButton.ButtonDescription = Nothing
        Me.Media_CheckInButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_CheckInButton.HelpPath = ""
        Me.Media_CheckInButton.Image = CType(resources.GetObject("CheckInButtonItem.Image"), System.Drawing.Image)
        Me.Media_CheckInButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_CheckInButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_CheckInButton.Name = "Media_CheckInButton"
        Me.Media_CheckInButton.PseudoHotKeys = ""
        Me.Media_CheckInButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftI)
        Me.Media_CheckInButton.SubItemsExpandWidth = 14
        Me.Media_CheckInButton.Text = "!Finish editing"
        '
        'Media_ShowButton
        '
        Me.Media_ShowButton.ButtonDescription = Nothing
        Me.Media_ShowButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ShowButton.HelpPath = ""
        Me.Media_ShowButton.Image = My.Resources.Resources.View_32x32
        Me.Media_ShowButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_ShowButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShowButton.Name = "Media_ShowButton"
        Me.Media_ShowButton.PseudoHotKeys = ""
        Me.Media_ShowButton.Text = "!Show"
        '
        'Media_PropertiesButton
        '
        Me.Media_PropertiesButton.ButtonDescription = Nothing
        Me.Media_PropertiesButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_PropertiesButton.HelpPath = ""
        Me.Media_PropertiesButton.Image = CType(resources.GetObject("PropertiesButtonItem.Image"), System.Drawing.Image)
        Me.Media_PropertiesButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_PropertiesButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_PropertiesButton.Name = "Media_PropertiesButton"
        Me.Media_PropertiesButton.PseudoHotKeys = ""
        Me.Media_PropertiesButton.Text = "!Properties"
        '
        'Media_VersionsButton
        '
        Me.Media_VersionsButton.AutoExpandOnClick = True
        Me.Media_VersionsButton.ButtonDescription = Nothing
        Me.Media_VersionsButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_VersionsButton.CanCustomize = False
        Me.Media_VersionsButton.HelpPath = ""
        Me.Media_VersionsButton.Image = CType(resources.GetObject("VersionsButtonItem.Image"), System.Drawing.Image)
        Me.Media_VersionsButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_VersionsButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_VersionsButton.Name = "Media_VersionsButton"
        Me.Media_VersionsButton.PseudoHotKeys = ""
        Me.Media_VersionsButton.RibbonWordWrap = False
        Me.Media_VersionsButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_VersionsFormButton, Me.Media_UploadNewVersionButton, Me.Media_ChangeToPublishDraftButton})
        Me.Media_VersionsButton.Text = "Versions"
        Me.Media_VersionsButton.Tooltip = "Versions"
        '
        'Media_VersionsFormButton
        '
        Me.Media_VersionsFormButton.ButtonDescription = Nothing
        Me.Media_VersionsFormButton.HelpPath = Nothing
        Me.Media_VersionsFormButton.Image = My.Resources.Resources.History_32x32
        Me.Media_VersionsFormButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_VersionsFormButton.Name = "Media_VersionsFormButton"
        Me.Media_VersionsFormButton.PseudoHotKeys = ""
        Me.Media_VersionsFormButton.Text = "!Versions form"
        '
        'Media_UploadNewVersionButton
        '
        Me.Media_UploadNewVersionButton.ButtonDescription = Nothing
        Me.Media_UploadNewVersionButton.HelpPath = Nothing
        Me.Media_UploadNewVersionButton.Image = My.Resources.Resources.Versions_32x32
        Me.Media_UploadNewVersionButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_UploadNewVersionButton.Name = "Media_UploadNewVersionButton"
        Me.Media_UploadNewVersionButton.PseudoHotKeys = ""
        Me.Media_UploadNewVersionButton.Text = "!Upload new version"
        '
        'Media_ChangeToPublishDraftButton
        '
        Me.Media_ChangeToPublishDraftButton.ButtonDescription = Nothing
        Me.Media_ChangeToPublishDraftButton.HelpPath = Nothing
        Me.Media_ChangeToPublishDraftButton.Image = My.Resources.Resources.Versions_32x32
        Me.Media_ChangeToPublishDraftButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ChangeToPublishDraftButton.Name = "Media_ChangeToPublishDraftButton"
        Me.Media_ChangeToPublishDraftButton.PseudoHotKeys = ""
        Me.Media_ChangeToPublishDraftButton.Text = "!Change to publish/Change to draft"
        '
        'Media_ShareButton
        '
        Me.Media_ShareButton.AutoExpandOnClick = True
        Me.Media_ShareButton.ButtonDescription = Nothing
        Me.Media_ShareButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ShareButton.CanCustomize = False
        Me.Media_ShareButton.HelpPath = ""
        Me.Media_ShareButton.Image = CType(resources.GetObject("ShareButtonItem.Image"), System.Drawing.Image)
        Me.Media_ShareButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.Media_ShareButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareButton.Name = "Media_ShareButton"
        Me.Media_ShareButton.PseudoHotKeys = ""
        Me.Media_ShareButton.RibbonWordWrap = False
        Me.Media_ShareButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_ShareShortcutToPcButton, Me.Media_ShareShortcutToEmailButton, Me.Media_ShareShortcutToClipboardButton, Me.Media_ShareUrlToClipboardButton, Me.Medi_SharePortlaLinkButton, Me.Media_ShareNumberToClipboardButton, Me.Media_ShareToPcButton, Me.Media_ShareToEmailButton, Me.Media_ShareToEmailTemplateButton, Me.Media_ShareToWindowsClipboardButton, Me.Media_ShareToContactButton, Me.Media_ShareToPrinterButton, Me.Media_ExternalPublishButton, Me.Media_SendToOneDriveButton})
        Me.Media_ShareButton.Text = "!Share"
        '
        'Media_ShareShortcutToPcButton
        '
        Me.Media_ShareShortcutToPcButton.ButtonDescription = Nothing
        Me.Media_ShareShortcutToPcButton.HelpPath = ""
        Me.Media_ShareShortcutToPcButton.Image = My.Resources.Resources.ShortcutToPC_32x32
        Me.Media_ShareShortcutToPcButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareShortcutToPcButton.Name = "Media_ShareShortcutToPcButton"
        Me.Media_ShareShortcutToPcButton.PseudoHotKeys = ""
        Me.Media_ShareShortcutToPcButton.Text = "!Shortcut to PC"
        '
        'Media_ShareShortcutToEmailButton
        '
        Me.Media_ShareShortcutToEmailButton.ButtonDescription = Nothing
        Me.Media_ShareShortcutToEmailButton.HelpPath = ""
        Me.Media_ShareShortcutToEmailButton.Image = My.Resources.Resources.mailShortcut_32x32
        Me.Media_ShareShortcutToEmailButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareShortcutToEmailButton.Name = "Media_ShareShortcutToEmailButton"
        Me.Media_ShareShortcutToEmailButton.PseudoHotKeys = ""
        Me.Media_ShareShortcutToEmailButton.Text = "!Shortcut to e-mail"
        '
        'Media_ShareShortcutToClipboardButton
        '
        Me.Media_ShareShortcutToClipboardButton.ButtonDescription = Nothing
        Me.Media_ShareShortcutToClipboardButton.HelpPath = ""
        Me.Media_ShareShortcutToClipboardButton.Image = My.Resources.Resources.ClipboardShortcut_32x32
        Me.Media_ShareShortcutToClipboardButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareShortcutToClipboardButton.Name = "Media_ShareShortcutToClipboardButton"
        Me.Media_ShareShortcutToClipboardButton.PseudoHotKeys = ""
        Me.Media_ShareShortcutToClipboardButton.Text = "!Shortcut to Windows clipboard"
        '
        'Media_ShareUrlToClipboardButton
        '
        Me.Media_ShareUrlToClipboardButton.ButtonDescription = Nothing
        Me.Media_ShareUrlToClipboardButton.HelpPath = ""
        Me.Media_ShareUrlToClipboardButton.Image = My.Resources.Resources.Link_32x32
        Me.Media_ShareUrlToClipboardButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareUrlToClipboardButton.Name = "Media_ShareUrlToClipboardButton"
        Me.Media_ShareUrlToClipboardButton.PseudoHotKeys = ""
        Me.Media_ShareUrlToClipboardButton.Text = "!Shortcut URL to clipboard"
        Me.Media_ShareUrlToClipboardButton.Visible = False
        '
        'Medi_SharePortlaLinkButton
        '
        Me.Medi_SharePortlaLinkButton.Image = My.Resources.Resources.portallink_32x32
        Me.Medi_SharePortlaLinkButton.Name = "Medi_SharePortlaLinkButton"
        Me.Medi_SharePortlaLinkButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_SharePortalLinkToClipboardButton, Me.Media_SharePortalLinkToContactButton, Me.Media_SharePortalLocateLinkToClipboardButton, Me.Media_SharePortalLocateLinkToContactButton})
        Me.Medi_SharePortlaLinkButton.Text = "Portal Link"
        '
        'Media_SharePortalLinkToClipboardButton
        '
        Me.Media_SharePortalLinkToClipboardButton.Image = My.Resources.Resources.portallink_32x32
        Me.Media_SharePortalLinkToClipboardButton.Name = "Media_SharePortalLinkToClipboardButton"
        Me.Media_SharePortalLinkToClipboardButton.Text = "Portal link to Windows clipboard"
        '
        'Media_SharePortalLinkToContactButton
        '
        Me.Media_SharePortalLinkToContactButton.ButtonDescription = Nothing
        Me.Media_SharePortalLinkToContactButton.HelpPath = Nothing
        Me.Media_SharePortalLinkToContactButton.Image = My.Resources.Resources.Contact_32x32
        Me.Media_SharePortalLinkToContactButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_SharePortalLinkToContactButton.Name = "Media_SharePortalLinkToContactButton"
        Me.Media_SharePortalLinkToContactButton.PseudoHotKeys = ""
        Me.Media_SharePortalLinkToContactButton.Text = "Portal link to contact"
        '
        'Media_SharePortalLocateLinkToClipboardButton
        '
        Me.Media_SharePortalLocateLinkToClipboardButton.Image = My.Resources.Resources.portallink_32x32
        Me.Media_SharePortalLocateLinkToClipboardButton.Name = "Media_SharePortalLocateLinkToClipboardButton"
        Me.Media_SharePortalLocateLinkToClipboardButton.Text = "Portal locate link to Windows clipboard"
        '
        'Media_SharePortalLocateLinkToContactButton
        '
        Me.Media_SharePortalLocateLinkToContactButton.Image = My.Resources.Resources.Contact_32x32
        Me.Media_SharePortalLocateLinkToContactButton.Name = "Media_SharePortalLocateLinkToContactButton"
        Me.Media_SharePortalLocateLinkToContactButton.Text = "Portal locate link to Contact"
        '
        'Media_ShareNumberToClipboardButton
        '
        Me.Media_ShareNumberToClipboardButton.BeginGroup = True
        Me.Media_ShareNumberToClipboardButton.ButtonDescription = Nothing
        Me.Media_ShareNumberToClipboardButton.HelpPath = ""
        Me.Media_ShareNumberToClipboardButton.Image = My.Resources.Resources.NumberToClipboard_32x32
        Me.Media_ShareNumberToClipboardButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareNumberToClipboardButton.Name = "Media_ShareNumberToClipboardButton"
        Me.Media_ShareNumberToClipboardButton.PseudoHotKeys = ""
        Me.Media_ShareNumberToClipboardButton.Text = "!Number to Windows Clipboard"
        '
        'Media_ShareToPcButton
        '
        Me.Media_ShareToPcButton.BeginGroup = True
        Me.Media_ShareToPcButton.ButtonDescription = Nothing
        Me.Media_ShareToPcButton.HelpPath = ""
        Me.Media_ShareToPcButton.Image = My.Resources.Resources.PC_32x32
        Me.Media_ShareToPcButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToPcButton.Name = "Media_ShareToPcButton"
        Me.Media_ShareToPcButton.PseudoHotKeys = ""
        Me.Media_ShareToPcButton.Text = "!Document to PC"
        '
        'Media_ShareToEmailButton
        '
        Me.Media_ShareToEmailButton.ButtonDescription = Nothing
        Me.Media_ShareToEmailButton.HelpPath = ""
        Me.Media_ShareToEmailButton.Image = My.Resources.Resources.mail2_32x32
        Me.Media_ShareToEmailButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToEmailButton.Name = "Media_ShareToEmailButton"
        Me.Media_ShareToEmailButton.PseudoHotKeys = ""
        Me.Media_ShareToEmailButton.Text = "!Document to e-mail"
        '
        'Media_ShareToEmailTemplateButton
        '
        Me.Media_ShareToEmailTemplateButton.ButtonDescription = Nothing
        Me.Media_ShareToEmailTemplateButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ShareToEmailTemplateButton.HelpPath = Nothing
        Me.Media_ShareToEmailTemplateButton.Image = My.Resources.Resources.mailTemplate_32x32
        Me.Media_ShareToEmailTemplateButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToEmailTemplateButton.Name = "Media_ShareToEmailTemplateButton"
        Me.Media_ShareToEmailTemplateButton.PseudoHotKeys = ""
        Me.Media_ShareToEmailTemplateButton.Text = "!Document to e-mail template"
        '
        'Media_ShareToWindowsClipboardButton
        '
        Me.Media_ShareToWindowsClipboardButton.ButtonDescription = Nothing
        Me.Media_ShareToWindowsClipboardButton.HelpPath = ""
        Me.Media_ShareToWindowsClipboardButton.Image = My.Resources.Resources.Clipboard_32x32
        Me.Media_ShareToWindowsClipboardButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToWindowsClipboardButton.Name = "Media_ShareToWindowsClipboardButton"
        Me.Media_ShareToWindowsClipboardButton.PseudoHotKeys = ""
        Me.Media_ShareToWindowsClipboardButton.Text = "!Document to Windows Clipboard"
        '
        'Media_ShareToContactButton
        '
        Me.Media_ShareToContactButton.ButtonDescription = Nothing
        Me.Media_ShareToContactButton.HelpPath = ""
        Me.Media_ShareToContactButton.Image = My.Resources.Resources.Contact_32x32
        Me.Media_ShareToContactButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToContactButton.Name = "Media_ShareToContactButton"
        Me.Media_ShareToContactButton.PseudoHotKeys = ""
        Me.Media_ShareToContactButton.Text = "!Document to contact"
        '
        'Media_ShareToPrinterButton
        '
        Me.Media_ShareToPrinterButton.ButtonDescription = Nothing
        Me.Media_ShareToPrinterButton.HelpPath = ""
        Me.Media_ShareToPrinterButton.Image = My.Resources.Resources.Printer_32x32
        Me.Media_ShareToPrinterButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ShareToPrinterButton.Name = "Media_ShareToPrinterButton"
        Me.Media_ShareToPrinterButton.PseudoHotKeys = ""
        Me.Media_ShareToPrinterButton.Text = "!Document to default printer"
        '
        'Media_ExternalPublishButton
        '
        Me.Media_ExternalPublishButton.AutoExpandOnClick = True
        Me.Media_ExternalPublishButton.BeginGroup = True
        Me.Media_ExternalPublishButton.ButtonDescription = Nothing
        Me.Media_ExternalPublishButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ExternalPublishButton.HelpPath = ""
        Me.Media_ExternalPublishButton.Image = My.Resources.Resources.DocumentRegistration_32x32
        Me.Media_ExternalPublishButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ExternalPublishButton.Name = "Media_ExternalPublishButton"
        Me.Media_ExternalPublishButton.PseudoHotKeys = ""
        Me.Media_ExternalPublishButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Media_ExternalPublishToButton, Me.Media_ExternalRepublishButton, Me.Media_ExternalUnpublishButton})
        Me.Media_ExternalPublishButton.Text = "External Publish"
        '
        'Media_ExternalPublishToButton
        '
        Me.Media_ExternalPublishToButton.AutoExpandOnClick = True
        Me.Media_ExternalPublishToButton.ButtonDescription = Nothing
        Me.Media_ExternalPublishToButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ExternalPublishToButton.CanCustomize = False
        Me.Media_ExternalPublishToButton.HelpPath = ""
        Me.Media_ExternalPublishToButton.Image = My.Resources.Resources.ExternalPublish_16x16
        Me.Media_ExternalPublishToButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ExternalPublishToButton.Name = "Media_ExternalPublishToButton"
        Me.Media_ExternalPublishToButton.PseudoHotKeys = ""
        Me.Media_ExternalPublishToButton.Text = "Publish document to"
        '
        'Media_ExternalRepublishButton
        '
        Me.Media_ExternalRepublishButton.AutoExpandOnClick = True
        Me.Media_ExternalRepublishButton.ButtonDescription = Nothing
        Me.Media_ExternalRepublishButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ExternalRepublishButton.HelpPath = ""
        Me.Media_ExternalRepublishButton.Image = My.Resources.Resources.ExternalRepublish_16x16
        Me.Media_ExternalRepublishButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ExternalRepublishButton.Name = "Media_ExternalRepublishButton"
        Me.Media_ExternalRepublishButton.PseudoHotKeys = ""
        Me.Media_ExternalRepublishButton.Text = "Republish document to"
        '
        'Media_ExternalUnpublishButton
        '
        Me.Media_ExternalUnpublishButton.AutoExpandOnClick = True
        Me.Media_ExternalUnpublishButton.ButtonDescription = Nothing
        Me.Media_ExternalUnpublishButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.Media_ExternalUnpublishButton.HelpPath = ""
        Me.Media_ExternalUnpublishButton.Image = My.Resources.Resources.ExternalUnpublish_16x16
        Me.Media_ExternalUnpublishButton.Job = CType(-1, GartaNia.Fundamentals.Enums.Job)
        Me.Media_ExternalUnpublishButton.Name = "Media_ExternalUnpublishButton"
        Me.Media_ExternalUnpublishButton.PseudoHotKeys = ""
    End Sub

End Class
End Namespace
