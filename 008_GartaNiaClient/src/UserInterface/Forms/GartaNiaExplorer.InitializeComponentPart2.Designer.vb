Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements Forms.IHiddableForm
    Implements System.Windows.Forms.IMessageFilter
    Implements Forms.IHotKeysDefinable

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))
        '
        'MailListImportRibbonBar
        '
        Me.MailListImportRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MailListImportRibbonBar.TabIndex = 4
        Me.MailListImportRibbonBar.Text = "Import"
        Me.MailListImportRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListImportRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MailListImportToMailListButtonItem
        '
        Me.MailListImportToMailListButtonItem.ButtonDescription = Nothing
        Me.MailListImportToMailListButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MailListImportToMailListButtonItem.HelpPath = ""
        Me.MailListImportToMailListButtonItem.Image = CType(resources.GetObject("MailListImportToMailListButtonItem.Image"), System.Drawing.Image)
        Me.MailListImportToMailListButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.MailListImportToMailListButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.MailListImportToMailListButtonItem.Name = "MailListImportToMailListButtonItem"
        Me.MailListImportToMailListButtonItem.PseudoHotKeys = ""
        Me.MailListImportToMailListButtonItem.Text = "Import to MailList"
        '
        'MailListMessagesRibbonBar
        '
        Me.MailListMessagesRibbonBar.AutoOverflowEnabled = True
        Me.MailListMessagesRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListMessagesRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListMessagesRibbonBar.ContainerControlProcessDialogKey = True
        Me.MailListMessagesRibbonBar.DragDropSupport = True
        Me.MailListMessagesRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MailListMessagesFailedButtonItem})
        Me.MailListMessagesRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MailListMessagesRibbonBar.Location = New System.Drawing.Point(184, 0)
        Me.MailListMessagesRibbonBar.Name = "MailListMessagesRibbonBar"
        Me.MailListMessagesRibbonBar.Size = New System.Drawing.Size(80, 100)
        Me.MailListMessagesRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MailListMessagesRibbonBar.TabIndex = 7
        Me.MailListMessagesRibbonBar.Text = "!Messages"
        Me.MailListMessagesRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListMessagesRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MailListMessagesFailedButtonItem
        '
        Me.MailListMessagesFailedButtonItem.ButtonDescription = Nothing
        Me.MailListMessagesFailedButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MailListMessagesFailedButtonItem.HelpPath = ""
        Me.MailListMessagesFailedButtonItem.Image = My.Resources.Resources.DigitalPost_32x32
        Me.MailListMessagesFailedButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.MailListMessagesFailedButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.MailListMessagesFailedButtonItem.Name = "MailListMessagesFailedButtonItem"
        Me.MailListMessagesFailedButtonItem.PseudoHotKeys = ""
        Me.MailListMessagesFailedButtonItem.Text = "!Failed messages"
        '
        'MailListHelpRibbonBar
        '
        Me.MailListHelpRibbonBar.AutoOverflowEnabled = True
        Me.MailListHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListHelpRibbonBar.ContainerControlProcessDialogKey = True
        Me.MailListHelpRibbonBar.DragDropSupport = True
        Me.MailListHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.MailListHelpButtonItem})
        Me.MailListHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MailListHelpRibbonBar.Location = New System.Drawing.Point(275, 0)
        Me.MailListHelpRibbonBar.Name = "MailListHelpRibbonBar"
        Me.MailListHelpRibbonBar.Size = New System.Drawing.Size(57, 100)
        Me.MailListHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.MailListHelpRibbonBar.TabIndex = 6
        Me.MailListHelpRibbonBar.Text = "!Help"
        Me.MailListHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MailListHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'MailListHelpButtonItem
        '
        Me.MailListHelpButtonItem.ButtonDescription = Nothing
        Me.MailListHelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MailListHelpButtonItem.HelpPath = "MailLists"
        Me.MailListHelpButtonItem.Image = CType(resources.GetObject("MailListHelpButtonItem.Image"), System.Drawing.Image)
        Me.MailListHelpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.MailListHelpButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.MailListHelpButtonItem.Name = "MailListHelpButtonItem"
        Me.MailListHelpButtonItem.PseudoHotKeys = ""
        Me.MailListHelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.MailListHelpButtonItem.SubItemsExpandWidth = 14
        Me.MailListHelpButtonItem.Text = "!Help"
        Me.MailListHelpButtonItem.Tooltip = "!Help"
        '
        'OrganizationRibbonPanel
        '
        Me.OrganizationRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.OrganizationRibbonPanel.Controls.Add(Me.OrganizationCreateBar)
        Me.OrganizationRibbonPanel.Controls.Add(Me.OrganizationMainActionsBar)
        Me.OrganizationRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OrganizationRibbonPanel.Location = New System.Drawing.Point(0, 65)
        Me.OrganizationRibbonPanel.Name = "OrganizationRibbonPanel"
        Me.OrganizationRibbonPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.OrganizationRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        Me.OrganizationRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationRibbonPanel.TabIndex = 1
        '
        'OrganizationCreateBar
        '
        Me.OrganizationCreateBar.AutoOverflowEnabled = True
        Me.OrganizationCreateBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationCreateBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationCreateBar.ContainerControlProcessDialogKey = True
        Me.OrganizationCreateBar.DragDropSupport = True
        Me.OrganizationCreateBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.NewItemsButton, Me.NewDocumentButton})
        Me.OrganizationCreateBar.ItemSpacing = 40
        Me.OrganizationCreateBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.OrganizationCreateBar.Location = New System.Drawing.Point(3, 3)
        Me.OrganizationCreateBar.MinimumSize = New System.Drawing.Size(314, 0)
        Me.OrganizationCreateBar.Name = "OrganizationCreateBar"
        Me.OrganizationCreateBar.Size = New System.Drawing.Size(314, 91)
        Me.OrganizationCreateBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.OrganizationCreateBar.TabIndex = 36
        Me.OrganizationCreateBar.Text = "!Organization tree"
        Me.OrganizationCreateBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationCreateBar.TitleStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.OrganizationCreateBar.TitleStyle.TextColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OrganizationCreateBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationCreateBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'NewItemsButton
        '
        Me.NewItemsButton.AutoExpandOnClick = True
        Me.NewItemsButton.ButtonDescription = "Click to expand "
        Me.NewItemsButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewItemsButton.HelpPath = ""
        Me.NewItemsButton.Image = CType(resources.GetObject("NewItemsButton.Image"), System.Drawing.Image)
        Me.NewItemsButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.NewItemsButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewItemsButton.Name = "NewItemsButton"
        Me.NewItemsButton.PseudoHotKeys = ""
        Me.NewItemsButton.RibbonWordWrap = False
        Me.NewItemsButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.OUCreateButtonItem, Me.FolderOUCreateButton, Me.FileCreateButtonItem, Me.FileShortCutCreateButton, Me.FolderFileButtonItem, Me.NewMediaFolderButtonItem, Me.NewFormFolderButtonItem, Me.NewEmailFolderButtonItem, Me.NewAgendaFolderButtonItem})
        Me.NewItemsButton.Text = "New items"
        Me.NewItemsButton.Tooltip = "New file"
        '
        'OUCreateButtonItem
        '
        Me.OUCreateButtonItem.ButtonDescription = "Create department in selected location"
        Me.OUCreateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.OUCreateButtonItem.HelpPath = ""
        Me.OUCreateButtonItem.Image = My.Resources.Resources.OU_32x32
        Me.OUCreateButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.OUCreateButtonItem.Name = "OUCreateButtonItem"
        Me.OUCreateButtonItem.PseudoHotKeys = ""
        Me.OUCreateButtonItem.Text = "New organizational unit"
        Me.OUCreateButtonItem.Tooltip = "New organization unit"
        '
        'FolderOUCreateButton
        '
        Me.FolderOUCreateButton.ButtonDescription = "Create archive cabinet in selected location"
        Me.FolderOUCreateButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FolderOUCreateButton.HelpPath = ""
        Me.FolderOUCreateButton.Image = My.Resources.Resources.OU_Folder_32x32
        Me.FolderOUCreateButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.FolderOUCreateButton.Name = "FolderOUCreateButton"
        Me.FolderOUCreateButton.PseudoHotKeys = ""
        Me.FolderOUCreateButton.Text = "New OU Folder"
        Me.FolderOUCreateButton.Tooltip = "New folder"
        '
        'FileCreateButtonItem
        '
        Me.FileCreateButtonItem.ButtonDescription = Nothing
        Me.FileCreateButtonItem.HelpPath = ""
        Me.FileCreateButtonItem.Image = My.Resources.Resources.FolderClosed_32x32
        Me.FileCreateButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.FileCreateButtonItem.Name = "FileCreateButtonItem"
        Me.FileCreateButtonItem.PseudoHotKeys = ""
        Me.FileCreateButtonItem.Text = "File"
        Me.FileCreateButtonItem.Tooltip = "New file"
        '
        'FileShortCutCreateButton
        '
        Me.FileShortCutCreateButton.ButtonDescription = Nothing
        Me.FileShortCutCreateButton.HelpPath = ""
        Me.FileShortCutCreateButton.Image = My.Resources.Resources.FolderShortcut_32x32
        Me.FileShortCutCreateButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.FileShortCutCreateButton.Name = "FileShortCutCreateButton"
        Me.FileShortCutCreateButton.PseudoHotKeys = ""
        Me.FileShortCutCreateButton.Text = "Short cut"
        Me.FileShortCutCreateButton.Tooltip = "New file shortcut"
        '
        'FolderFileButtonItem
        '
        Me.FolderFileButtonItem.ButtonDescription = Nothing
        Me.FolderFileButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.FolderFileButtonItem.HelpPath = ""
        Me.FolderFileButtonItem.Image = My.Resources.Resources.FolderWithDoc_32x32
        Me.FolderFileButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.FolderFileButtonItem.Name = "FolderFileButtonItem"
        Me.FolderFileButtonItem.PseudoHotKeys = ""
        Me.FolderFileButtonItem.Text = "New File folder"
        '
        'NewMediaFolderButtonItem
        '
        Me.NewMediaFolderButtonItem.ButtonDescription = Nothing
        Me.NewMediaFolderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewMediaFolderButtonItem.HelpPath = ""
        Me.NewMediaFolderButtonItem.Image = My.Resources.Resources.MediaFolder_32x32
        Me.NewMediaFolderButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewMediaFolderButtonItem.Name = "NewMediaFolderButtonItem"
        Me.NewMediaFolderButtonItem.PseudoHotKeys = ""
        Me.NewMediaFolderButtonItem.Text = "!New media folder"
        '
        'NewFormFolderButtonItem
        '
        Me.NewFormFolderButtonItem.ButtonDescription = Nothing
        Me.NewFormFolderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewFormFolderButtonItem.HelpPath = ""
        Me.NewFormFolderButtonItem.Image = My.Resources.Resources.folder_window_32x32
        Me.NewFormFolderButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewFormFolderButtonItem.Name = "NewFormFolderButtonItem"
        Me.NewFormFolderButtonItem.PseudoHotKeys = ""
        Me.NewFormFolderButtonItem.Text = "New form folder"
        '
        'NewEmailFolderButtonItem
        '
        Me.NewEmailFolderButtonItem.ButtonDescription = Nothing
        Me.NewEmailFolderButtonItem.HelpPath = Nothing
        Me.NewEmailFolderButtonItem.Image = My.Resources.Resources.email_folder_32x32
        Me.NewEmailFolderButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewEmailFolderButtonItem.Name = "NewEmailFolderButtonItem"
        Me.NewEmailFolderButtonItem.PseudoHotKeys = ""
        Me.NewEmailFolderButtonItem.Text = "!New e-mail folder"
        '
        'NewAgendaFolderButtonItem
        '
        Me.NewAgendaFolderButtonItem.ButtonDescription = Nothing
        Me.NewAgendaFolderButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewAgendaFolderButtonItem.HelpPath = ""
        Me.NewAgendaFolderButtonItem.Image = My.Resources.Resources.Folder_Agendaitem_32x32
        Me.NewAgendaFolderButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewAgendaFolderButtonItem.Name = "NewAgendaFolderButtonItem"
        Me.NewAgendaFolderButtonItem.PseudoHotKeys = ""
        Me.NewAgendaFolderButtonItem.Text = "!New Agenda folder"
        '
        'NewDocumentButton
        '
        Me.NewDocumentButton.AutoExpandOnClick = True
        Me.NewDocumentButton.ButtonDescription = Nothing
        Me.NewDocumentButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewDocumentButton.HelpPath = ""
        Me.NewDocumentButton.Image = CType(resources.GetObject("NewDocumentButton.Image"), System.Drawing.Image)
        Me.NewDocumentButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.NewDocumentButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewDocumentButton.Name = "NewDocumentButton"
        Me.NewDocumentButton.PseudoHotKeys = ""
        Me.NewDocumentButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DocumentFromTemplateButton, Me.UploadDocumentButton, Me.DocumentRegistrationButtonItem, Me.CreateLetterMergeDocumentButton, Me.DocumentShortCutButton, Me.LinkedDocumentButtonItem, Me.UploadEmailButton, Me.CreateAgendaItemButton, Me.NewWorkflowFormButtonItem})
        Me.NewDocumentButton.Text = "New"
        Me.NewDocumentButton.Tooltip = "New document"
        '
        'DocumentFromTemplateButton
        '
        Me.DocumentFromTemplateButton.ButtonDescription = Nothing
        Me.DocumentFromTemplateButton.HelpPath = ""
        Me.DocumentFromTemplateButton.Image = My.Resources.Resources.DocumentFromTemplate_32x32
        Me.DocumentFromTemplateButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.DocumentFromTemplateButton.Name = "DocumentFromTemplateButton"
        Me.DocumentFromTemplateButton.PseudoHotKeys = ""
        Me.DocumentFromTemplateButton.Text = "From template"
        Me.DocumentFromTemplateButton.Tooltip = "Create document from template"
        '
        'UploadDocumentButton
        '
        Me.UploadDocumentButton.ButtonDescription = Nothing
        Me.UploadDocumentButton.HelpPath = ""
        Me.UploadDocumentButton.Image = My.Resources.Resources.DocumentImport_32x32
        Me.UploadDocumentButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.UploadDocumentButton.Name = "UploadDocumentButton"
        Me.UploadDocumentButton.PseudoHotKeys = ""
        Me.UploadDocumentButton.Text = "Upload"
        Me.UploadDocumentButton.Tooltip = "Upload document from file"
        '
        'DocumentRegistrationButtonItem
        '
        Me.DocumentRegistrationButtonItem.ButtonDescription = Nothing
        Me.DocumentRegistrationButtonItem.HelpPath = Nothing
        Me.DocumentRegistrationButtonItem.Image = My.Resources.Resources.DocumentRegistration_32x32
        Me.DocumentRegistrationButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.DocumentRegistrationButtonItem.Name = "DocumentRegistrationButtonItem"
        Me.DocumentRegistrationButtonItem.PseudoHotKeys = ""
        Me.DocumentRegistrationButtonItem.Text = "!Document registration"
        '
        'CreateLetterMergeDocumentButton
        '
        Me.CreateLetterMergeDocumentButton.ButtonDescription = Nothing
        Me.CreateLetterMergeDocumentButton.HelpPath = ""
        Me.CreateLetterMergeDocumentButton.Image = My.Resources.Resources.LetterMerge_Main_32x32
        Me.CreateLetterMergeDocumentButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CreateLetterMergeDocumentButton.Name = "CreateLetterMergeDocumentButton"
        Me.CreateLetterMergeDocumentButton.PseudoHotKeys = ""
        Me.CreateLetterMergeDocumentButton.Text = "CreateLetterMergeDocument"
        Me.CreateLetterMergeDocumentButton.Tooltip = "CreateLetterMergeDocumentButton"
        '
        'DocumentShortCutButton
        '
        Me.DocumentShortCutButton.BeginGroup = True
        Me.DocumentShortCutButton.ButtonDescription = Nothing
        Me.DocumentShortCutButton.HelpPath = ""
        Me.DocumentShortCutButton.Image = My.Resources.Resources.DocumentShortcut_32x32
        Me.DocumentShortCutButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.DocumentShortCutButton.Name = "DocumentShortCutButton"
        Me.DocumentShortCutButton.PseudoHotKeys = ""
        Me.DocumentShortCutButton.Text = "Short cut"
        Me.DocumentShortCutButton.Tooltip = "Create document shortcut"
        '
        'LinkedDocumentButtonItem
        '
        Me.LinkedDocumentButtonItem.ButtonDescription = Nothing
        Me.LinkedDocumentButtonItem.HelpPath = ""
        Me.LinkedDocumentButtonItem.Image = My.Resources.Resources.document_connection_32x32
        Me.LinkedDocumentButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.LinkedDocumentButtonItem.Name = "LinkedDocumentButtonItem"
        Me.LinkedDocumentButtonItem.PseudoHotKeys = ""
        Me.LinkedDocumentButtonItem.Text = "External document"
        '
        'UploadEmailButton
        '
        Me.UploadEmailButton.ButtonDescription = Nothing
        Me.UploadEmailButton.HelpPath = ""
        Me.UploadEmailButton.Image = My.Resources.Resources.mail2_32x32
        Me.UploadEmailButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.UploadEmailButton.Name = "UploadEmailButton"
        Me.UploadEmailButton.PseudoHotKeys = ""
        Me.UploadEmailButton.Text = "!Upload e-mail"
        Me.UploadEmailButton.Tooltip = "!Upload e-mail"
        '
        'CreateAgendaItemButton
        '
        Me.CreateAgendaItemButton.ButtonDescription = Nothing
        Me.CreateAgendaItemButton.HelpPath = ""
        Me.CreateAgendaItemButton.Image = My.Resources.Resources.AgendaItem_32x32
        Me.CreateAgendaItemButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CreateAgendaItemButton.Name = "CreateAgendaItemButton"
        Me.CreateAgendaItemButton.PseudoHotKeys = ""
        Me.CreateAgendaItemButton.Text = "!Create agenda item"
        Me.CreateAgendaItemButton.Tooltip = "!Create agenda item"
        '
        'NewWorkflowFormButtonItem
        '
        Me.NewWorkflowFormButtonItem.AutoExpandOnClick = True
        Me.NewWorkflowFormButtonItem.ButtonDescription = Nothing
        Me.NewWorkflowFormButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.NewWorkflowFormButtonItem.HelpPath = ""
        Me.NewWorkflowFormButtonItem.Image = My.Resources.Resources.Form_32x32
        Me.NewWorkflowFormButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.NewWorkflowFormButtonItem.Name = "NewWorkflowFormButtonItem"
        Me.NewWorkflowFormButtonItem.PseudoHotKeys = ""
        Me.NewWorkflowFormButtonItem.Text = "NewWorkflowForm"
        '
        'OrganizationMainActionsBar
        '
        Me.OrganizationMainActionsBar.AutoOverflowEnabled = False
        Me.OrganizationMainActionsBar.AutoSizeItems = False
        Me.OrganizationMainActionsBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationMainActionsBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationMainActionsBar.CanCustomize = False
        Me.OrganizationMainActionsBar.ContainerControlProcessDialogKey = True
        Me.OrganizationMainActionsBar.DragDropSupport = True
        Me.OrganizationMainActionsBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CheckOutButtonItem, Me.CheckInButtonItem, Me.ShowVersionButtonItem, Me.PropertiesButtonItem, Me.VersionsButtonItem, Me.DeleteButtonItem, Me.PdfButtonItem, Me.ShareButtonItem, Me.RequestSigningButtonItem, Me.RefreshButtonItem, Me.RibbonDesignerButtonItem, Me.QuickSearchButtonItem, Me.UserMenuOrgItemContainer})
        Me.OrganizationMainActionsBar.ItemSpacing = 5
        Me.OrganizationMainActionsBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.OrganizationMainActionsBar.Location = New System.Drawing.Point(319, 3)
        Me.OrganizationMainActionsBar.Name = "OrganizationMainActionsBar"
        Me.OrganizationMainActionsBar.ResizeItemsToFit = False
        Me.OrganizationMainActionsBar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OrganizationMainActionsBar.Size = New System.Drawing.Size(948, 91)
        Me.OrganizationMainActionsBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.OrganizationMainActionsBar.TabIndex = 34
        Me.OrganizationMainActionsBar.Text = "!Document explorer"
        Me.OrganizationMainActionsBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationMainActionsBar.TitleStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.OrganizationMainActionsBar.TitleStyle.TextColor = System.Drawing.SystemColors.ControlDarkDark
        Me.OrganizationMainActionsBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OrganizationMainActionsBar.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Bottom
        '
        'CheckOutButtonItem
        '
        Me.CheckOutButtonItem.ButtonDescription = Nothing
        Me.CheckOutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CheckOutButtonItem.HelpPath = ""
        Me.CheckOutButtonItem.Image = CType(resources.GetObject("CheckOutButtonItem.Image"), System.Drawing.Image)
        Me.CheckOutButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CheckOutButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CheckOutButtonItem.Name = "CheckOutButtonItem"
        Me.CheckOutButtonItem.PseudoHotKeys = ""
        Me.CheckOutButtonItem.RibbonWordWrap = False
        Me.CheckOutButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlW)
        Me.CheckOutButtonItem.Text = "Check out"
        Me.CheckOutButtonItem.Tooltip = "Check out document"
        '
        'CheckInButtonItem
        '
        Me.CheckInButtonItem.ButtonDescription = Nothing
        Me.CheckInButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CheckInButtonItem.HelpPath = ""
        Me.CheckInButtonItem.Image = CType(resources.GetObject("CheckInButtonItem.Image"), System.Drawing.Image)
        Me.CheckInButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.CheckInButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CheckInButtonItem.Name = "CheckInButtonItem"
        Me.CheckInButtonItem.PseudoHotKeys = ""
        Me.CheckInButtonItem.RibbonWordWrap = False
        Me.CheckInButtonItem.Text = "Check in"
        Me.CheckInButtonItem.Tooltip = "Check in document"
        Me.CheckInButtonItem.Visible = False
        '
        'ShowVersionButtonItem
        '
        Me.ShowVersionButtonItem.AutoCollapseOnClick = False
        Me.ShowVersionButtonItem.ButtonDescription = Nothing
        Me.ShowVersionButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ShowVersionButtonItem.HelpPath = ""
        Me.ShowVersionButtonItem.Image = My.Resources.Resources.View_32x32
        Me.ShowVersionButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ShowVersionButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ShowVersionButtonItem.Name = "ShowVersionButtonItem"
        Me.ShowVersionButtonItem.PseudoHotKeys = ""
        Me.ShowVersionButtonItem.RibbonWordWrap = False
        Me.ShowVersionButtonItem.ShowSubItems = False
        Me.ShowVersionButtonItem.Text = "!View"
        Me.ShowVersionButtonItem.Tooltip = "Show active version"
        '
        'PropertiesButtonItem
        '
        Me.PropertiesButtonItem.ButtonDescription = Nothing
        Me.PropertiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PropertiesButtonItem.HelpPath = ""
        Me.PropertiesButtonItem.Image = CType(resources.GetObject("PropertiesButtonItem.Image"), System.Drawing.Image)
        Me.PropertiesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PropertiesButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PropertiesButtonItem.Name = "PropertiesButtonItem"
        Me.PropertiesButtonItem.PseudoHotKeys = ""
        Me.PropertiesButtonItem.RibbonWordWrap = False
        Me.PropertiesButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlE)
        Me.PropertiesButtonItem.Text = "Properties"
        Me.PropertiesButtonItem.Tooltip = "Properties"
        '
        'VersionsButtonItem
        '
        Me.VersionsButtonItem.AutoExpandOnClick = True
        Me.VersionsButtonItem.ButtonDescription = Nothing
        Me.VersionsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.VersionsButtonItem.CanCustomize = False
        Me.VersionsButtonItem.HelpPath = ""
        Me.VersionsButtonItem.Image = CType(resources.GetObject("VersionsButtonItem.Image"), System.Drawing.Image)
        Me.VersionsButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.VersionsButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.VersionsButtonItem.Name = "VersionsButtonItem"
        Me.VersionsButtonItem.PseudoHotKeys = ""
        Me.VersionsButtonItem.RibbonWordWrap = False
        Me.VersionsButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.VersionsFormButtonItem, Me.UploadNewVersionButtonItem, Me.ChangeToPublishDraftRibbonButton})
        Me.VersionsButtonItem.Text = "Versions"
        Me.VersionsButtonItem.Tooltip = "Versions"
        '
        'VersionsFormButtonItem
        '
        Me.VersionsFormButtonItem.ButtonDescription = Nothing
        Me.VersionsFormButtonItem.HelpPath = Nothing
        Me.VersionsFormButtonItem.Image = My.Resources.Resources.History_32x32
        Me.VersionsFormButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.VersionsFormButtonItem.Name = "VersionsFormButtonItem"
        Me.VersionsFormButtonItem.PseudoHotKeys = ""
        Me.VersionsFormButtonItem.Text = "!Versions form"
        '
        'UploadNewVersionButtonItem
        '
        Me.UploadNewVersionButtonItem.ButtonDescription = Nothing
        Me.UploadNewVersionButtonItem.HelpPath = Nothing
        Me.UploadNewVersionButtonItem.Image = My.Resources.Resources.Export_32x32
        Me.UploadNewVersionButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.UploadNewVersionButtonItem.Name = "UploadNewVersionButtonItem"
        Me.UploadNewVersionButtonItem.PseudoHotKeys = ""
        Me.UploadNewVersionButtonItem.Text = "!Upload new version"
        '
        'ChangeToPublishDraftRibbonButton
        '
        Me.ChangeToPublishDraftRibbonButton.ButtonDescription = Nothing
        Me.ChangeToPublishDraftRibbonButton.HelpPath = Nothing
        Me.ChangeToPublishDraftRibbonButton.Image = My.Resources.Resources.Versions_32x32
        Me.ChangeToPublishDraftRibbonButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ChangeToPublishDraftRibbonButton.Name = "ChangeToPublishDraftRibbonButton"
        Me.ChangeToPublishDraftRibbonButton.PseudoHotKeys = ""
        Me.ChangeToPublishDraftRibbonButton.Text = "!Change to publish/Change to draft"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonDescription = Nothing
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.HelpPath = ""
        Me.DeleteButtonItem.Image = CType(resources.GetObject("DeleteButtonItem.Image"), System.Drawing.Image)
        Me.DeleteButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.DeleteButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.DeleteButtonItem.KeyTips = "D"
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.PseudoHotKeys = ""
        Me.DeleteButtonItem.RibbonWordWrap = False
        Me.DeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DeleteButtonItem.Text = "Delete"
        Me.DeleteButtonItem.Tooltip = "Delete"
        '
        'PdfButtonItem
        '
        Me.PdfButtonItem.AutoExpandOnClick = True
        Me.PdfButtonItem.ButtonDescription = Nothing
        Me.PdfButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.PdfButtonItem.CanCustomize = False
        Me.PdfButtonItem.HelpPath = ""
        Me.PdfButtonItem.Image = CType(resources.GetObject("PdfButtonItem.Image"), System.Drawing.Image)
        Me.PdfButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.PdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PdfButtonItem.Name = "PdfButtonItem"
        Me.PdfButtonItem.PseudoHotKeys = ""
        Me.PdfButtonItem.RibbonWordWrap = False
        Me.PdfButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SharePdfButtonItem, Me.ShowAsPdfButtonItem, Me.ConvertToPdfButtonItem, Me.CopyAsPdfButtonItem, Me.ComposePdfButtonItem, Me.CombinePdfButtonItem, Me.CompressPdfButtonItem, Me.PdfUAButtonItem})
        Me.PdfButtonItem.Text = "PDF"
        '
        'SharePdfButtonItem
        '
        Me.SharePdfButtonItem.ButtonDescription = Nothing
        Me.SharePdfButtonItem.CanCustomize = False
        Me.SharePdfButtonItem.HelpPath = Nothing
        Me.SharePdfButtonItem.Image = My.Resources.Resources.Share_32x32
        Me.SharePdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SharePdfButtonItem.Name = "SharePdfButtonItem"
        Me.SharePdfButtonItem.PseudoHotKeys = ""
        Me.SharePdfButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SendDocumentToPDFFileButtonItem, Me.SendDocumentToPDFEmailButtonItem, Me.SendDocumentToPDFClipboardButtonItem, Me.SendDocumentToPDFContactButtonItem, Me.PortalPDFLinkToCBButton, Me.PortalPDFLinkToContactButton})
        Me.SharePdfButtonItem.Text = "!Share as PDF to"
        '
        'SendDocumentToPDFFileButtonItem
        '
        Me.SendDocumentToPDFFileButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToPDFFileButtonItem.HelpPath = ""
        Me.SendDocumentToPDFFileButtonItem.Image = My.Resources.Resources.PC_32x32
        Me.SendDocumentToPDFFileButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendDocumentToPDFFileButtonItem.Name = "SendDocumentToPDFFileButtonItem"
        Me.SendDocumentToPDFFileButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToPDFFileButtonItem.Text = "!This PC"
        '
        'SendDocumentToPDFEmailButtonItem
        '
        Me.SendDocumentToPDFEmailButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToPDFEmailButtonItem.HelpPath = ""
        Me.SendDocumentToPDFEmailButtonItem.Image = My.Resources.Resources.mail2_32x32
        Me.SendDocumentToPDFEmailButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendDocumentToPDFEmailButtonItem.Name = "SendDocumentToPDFEmailButtonItem"
        Me.SendDocumentToPDFEmailButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToPDFEmailButtonItem.Text = "Send by email"
        '
        'SendDocumentToPDFClipboardButtonItem
        '
        Me.SendDocumentToPDFClipboardButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToPDFClipboardButtonItem.HelpPath = ""
        Me.SendDocumentToPDFClipboardButtonItem.Image = My.Resources.Resources.Clipboard_32x32
        Me.SendDocumentToPDFClipboardButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendDocumentToPDFClipboardButtonItem.Name = "SendDocumentToPDFClipboardButtonItem"
        Me.SendDocumentToPDFClipboardButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToPDFClipboardButtonItem.Text = "Copy to clipboard"
        '
        'SendDocumentToPDFContactButtonItem
        '
        Me.SendDocumentToPDFContactButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToPDFContactButtonItem.HelpPath = ""
        Me.SendDocumentToPDFContactButtonItem.Image = My.Resources.Resources.Contact_32x32
        Me.SendDocumentToPDFContactButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendDocumentToPDFContactButtonItem.Name = "SendDocumentToPDFContactButtonItem"
        Me.SendDocumentToPDFContactButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToPDFContactButtonItem.Text = "Send to contact"
        '
        'PortalPDFLinkToCBButton
        '
        Me.PortalPDFLinkToCBButton.ButtonDescription = Nothing
        Me.PortalPDFLinkToCBButton.HelpPath = Nothing
        Me.PortalPDFLinkToCBButton.Image = My.Resources.Resources.portallink_32x32
        Me.PortalPDFLinkToCBButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PortalPDFLinkToCBButton.Name = "PortalPDFLinkToCBButton"
        Me.PortalPDFLinkToCBButton.PseudoHotKeys = ""
        Me.PortalPDFLinkToCBButton.Text = "Portal link to Windows clipboard"
        '
        'PortalPDFLinkToContactButton
        '
        Me.PortalPDFLinkToContactButton.ButtonDescription = Nothing
        Me.PortalPDFLinkToContactButton.HelpPath = Nothing
        Me.PortalPDFLinkToContactButton.Image = My.Resources.Resources.Contact_32x32
        Me.PortalPDFLinkToContactButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PortalPDFLinkToContactButton.Name = "PortalPDFLinkToContactButton"
        Me.PortalPDFLinkToContactButton.PseudoHotKeys = ""
        Me.PortalPDFLinkToContactButton.Text = "Portal link to contact"
        '
        'ShowAsPdfButtonItem
        '
        Me.ShowAsPdfButtonItem.ButtonDescription = Nothing
        Me.ShowAsPdfButtonItem.HelpPath = ""
        Me.ShowAsPdfButtonItem.Image = My.Resources.Resources.PDF_32x32
        Me.ShowAsPdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ShowAsPdfButtonItem.Name = "ShowAsPdfButtonItem"
        Me.ShowAsPdfButtonItem.PseudoHotKeys = ""
        Me.ShowAsPdfButtonItem.Text = "!Show document as PDF"
        '
        'ConvertToPdfButtonItem
        '
        Me.ConvertToPdfButtonItem.ButtonDescription = Nothing
        Me.ConvertToPdfButtonItem.HelpPath = ""
        Me.ConvertToPdfButtonItem.Image = My.Resources.Resources.ConvertToPDF_32
        Me.ConvertToPdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ConvertToPdfButtonItem.Name = "ConvertToPdfButtonItem"
        Me.ConvertToPdfButtonItem.PseudoHotKeys = ""
        Me.ConvertToPdfButtonItem.Text = "!Publish as PDF"
        '
        'CopyAsPdfButtonItem
        '
        Me.CopyAsPdfButtonItem.ButtonDescription = Nothing
        Me.CopyAsPdfButtonItem.HelpPath = ""
        Me.CopyAsPdfButtonItem.Image = My.Resources.Resources.CopyAsPdf_32x32
        Me.CopyAsPdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CopyAsPdfButtonItem.Name = "CopyAsPdfButtonItem"
        Me.CopyAsPdfButtonItem.PseudoHotKeys = ""
        Me.CopyAsPdfButtonItem.Text = "!Copy as new PDF"
        '
        'ComposePdfButtonItem
        '
        Me.ComposePdfButtonItem.ButtonDescription = Nothing
        Me.ComposePdfButtonItem.HelpPath = ""
        Me.ComposePdfButtonItem.Image = My.Resources.Resources.ComposedPdf_32x32
        Me.ComposePdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ComposePdfButtonItem.Name = "ComposePdfButtonItem"
        Me.ComposePdfButtonItem.PseudoHotKeys = ""
        Me.ComposePdfButtonItem.Text = "!Compose PDF"
        '
        'CombinePdfButtonItem
        '
        Me.CombinePdfButtonItem.ButtonDescription = Nothing
        Me.CombinePdfButtonItem.HelpPath = ""
        Me.CombinePdfButtonItem.Image = My.Resources.Resources.Documents_Combine_32x32
        Me.CombinePdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CombinePdfButtonItem.Name = "CombinePdfButtonItem"
        Me.CombinePdfButtonItem.PseudoHotKeys = ""
        Me.CombinePdfButtonItem.Text = "!Combine PDF"
        '
        'CompressPdfButtonItem
        '
        Me.CompressPdfButtonItem.ButtonDescription = Nothing
        Me.CompressPdfButtonItem.HelpPath = ""
        Me.CompressPdfButtonItem.Image = My.Resources.Resources.CompressPdf_32x32
        Me.CompressPdfButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CompressPdfButtonItem.Name = "CompressPdfButtonItem"
        Me.CompressPdfButtonItem.PseudoHotKeys = ""
        Me.CompressPdfButtonItem.Text = "!Compress PDF"
        '
        'PdfUAButtonItem
        '
        Me.PdfUAButtonItem.ButtonDescription = Nothing
        Me.PdfUAButtonItem.HelpPath = ""
        Me.PdfUAButtonItem.Image = My.Resources.Resources.PDF_32x32
        Me.PdfUAButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PdfUAButtonItem.Name = "PdfUAButtonItem"
        Me.PdfUAButtonItem.PseudoHotKeys = ""
        Me.PdfUAButtonItem.Text = "!Test Accessibility PDF/UA"
        '
        'ShareButtonItem
        '
        Me.ShareButtonItem.AutoExpandOnClick = True
        Me.ShareButtonItem.ButtonDescription = Nothing
        Me.ShareButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ShareButtonItem.CanCustomize = False
        Me.ShareButtonItem.HelpPath = ""
        Me.ShareButtonItem.Image = CType(resources.GetObject("ShareButtonItem.Image"), System.Drawing.Image)
        Me.ShareButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ShareButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.ShareButtonItem.Name = "ShareButtonItem"
        Me.ShareButtonItem.PseudoHotKeys = ""
        Me.ShareButtonItem.RibbonWordWrap = False
        Me.ShareButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveToFileButtonItem, Me.SendByEmailButtonItem, Me.CopyToClipBoardButtonItem, Me.SaveToURLButtonItem, Me.PortalLinkButtonItem, Me.SendNumberToClipboardButtonItem, Me.SendDocumentToFileButtonItem, Me.SendDocumentToEmailButtonItem, Me.SendDocumentUsingTemplateButtonItem, Me.SendDocumentToClipboardButtonItem, Me.SendDocumentToContactButtonItem, Me.PrintButtonItem, Me.ExternalPublishButtonItem, Me.SendToDigitalMailButtonItem, Me.SendToOneDriveButtonItem})
        Me.ShareButtonItem.Text = "!Share"
        '
        'SaveToFileButtonItem
        '
        Me.SaveToFileButtonItem.ButtonDescription = Nothing
        Me.SaveToFileButtonItem.HelpPath = ""
        Me.SaveToFileButtonItem.Image = My.Resources.Resources.ShortcutToPC_32x32
        Me.SaveToFileButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SaveToFileButtonItem.Name = "SaveToFileButtonItem"
        Me.SaveToFileButtonItem.PseudoHotKeys = ""
        Me.SaveToFileButtonItem.Text = "!Shortcut to PC"
        '
        'SendByEmailButtonItem
        '
        Me.SendByEmailButtonItem.ButtonDescription = Nothing
        Me.SendByEmailButtonItem.HelpPath = ""
        Me.SendByEmailButtonItem.Image = My.Resources.Resources.mailShortcut_32x32
        Me.SendByEmailButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendByEmailButtonItem.Name = "SendByEmailButtonItem"
        Me.SendByEmailButtonItem.PseudoHotKeys = ""
        Me.SendByEmailButtonItem.Text = "!Shortcut to e-mail"
        '
        'CopyToClipBoardButtonItem
        '
        Me.CopyToClipBoardButtonItem.ButtonDescription = Nothing
        Me.CopyToClipBoardButtonItem.HelpPath = ""
        Me.CopyToClipBoardButtonItem.Image = My.Resources.Resources.ClipboardShortcut_32x32
        Me.CopyToClipBoardButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.CopyToClipBoardButtonItem.Name = "CopyToClipBoardButtonItem"
        Me.CopyToClipBoardButtonItem.PseudoHotKeys = ""
        Me.CopyToClipBoardButtonItem.Text = "!Shortcut to Windows clipboard"
        '
        'SaveToURLButtonItem
        '
        Me.SaveToURLButtonItem.ButtonDescription = Nothing
        Me.SaveToURLButtonItem.HelpPath = ""
        Me.SaveToURLButtonItem.Image = My.Resources.Resources.Link_32x32
        Me.SaveToURLButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SaveToURLButtonItem.Name = "SaveToURLButtonItem"
        Me.SaveToURLButtonItem.PseudoHotKeys = ""
        Me.SaveToURLButtonItem.Text = "!Shortcut URL to clipboard"
        Me.SaveToURLButtonItem.Visible = False
        '
        'PortalLinkButtonItem
        '
        Me.PortalLinkButtonItem.Image = My.Resources.Resources.portallink_32x32
        Me.PortalLinkButtonItem.Name = "PortalLinkButtonItem"
        Me.PortalLinkButtonItem.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.PortalLinkToCBButton, Me.PortalLinkToContactButton, Me.PortalLocatorToWCButtonItem, Me.PortalLocatorToContactButtonItem})
        Me.PortalLinkButtonItem.Text = "Portal Link"
        '
        'PortalLinkToCBButton
        '
        Me.PortalLinkToCBButton.Image = My.Resources.Resources.portallink_32x32
        Me.PortalLinkToCBButton.Name = "PortalLinkToCBButton"
        Me.PortalLinkToCBButton.Text = "Portal link to Windows clipboard"
        '
        'PortalLinkToContactButton
        '
        Me.PortalLinkToContactButton.ButtonDescription = Nothing
        Me.PortalLinkToContactButton.HelpPath = Nothing
        Me.PortalLinkToContactButton.Image = My.Resources.Resources.Contact_32x32
        Me.PortalLinkToContactButton.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.PortalLinkToContactButton.Name = "PortalLinkToContactButton"
        Me.PortalLinkToContactButton.PseudoHotKeys = ""
        Me.PortalLinkToContactButton.Text = "Portal link to contact"
        '
        'PortalLocatorToWCButtonItem
        '
        Me.PortalLocatorToWCButtonItem.Image = My.Resources.Resources.portallink_32x32
        Me.PortalLocatorToWCButtonItem.Name = "PortalLocatorToWCButtonItem"
        Me.PortalLocatorToWCButtonItem.Text = "Portal locate link to Windows clipboard"
        '
        'PortalLocatorToContactButtonItem
        '
        Me.PortalLocatorToContactButtonItem.Image = My.Resources.Resources.Contact_32x32
        Me.PortalLocatorToContactButtonItem.Name = "PortalLocatorToContactButtonItem"
        Me.PortalLocatorToContactButtonItem.Text = "Portal locate link to Contact"
        '
        'SendNumberToClipboardButtonItem
        '
        Me.SendNumberToClipboardButtonItem.BeginGroup = True
        Me.SendNumberToClipboardButtonItem.ButtonDescription = Nothing
        Me.SendNumberToClipboardButtonItem.HelpPath = ""
        Me.SendNumberToClipboardButtonItem.Image = My.Resources.Resources.NumberToClipboard_32x32
        Me.SendNumberToClipboardButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendNumberToClipboardButtonItem.Name = "SendNumberToClipboardButtonItem"
        Me.SendNumberToClipboardButtonItem.PseudoHotKeys = ""
        Me.SendNumberToClipboardButtonItem.Text = "!Number to Windows Clipboard"
        '
        'SendDocumentToFileButtonItem
        '
        Me.SendDocumentToFileButtonItem.BeginGroup = True
        Me.SendDocumentToFileButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToFileButtonItem.HelpPath = ""
        Me.SendDocumentToFileButtonItem.Image = My.Resources.Resources.PC_32x32
        Me.SendDocumentToFileButtonItem.Job = GartaNia.Fundamentals.Enums.Job.All
        Me.SendDocumentToFileButtonItem.Name = "SendDocumentToFileButtonItem"
        Me.SendDocumentToFileButtonItem.PseudoHotKeys = ""
        Me.SendDocumentToFileButtonItem.Text = "!Document to PC"
        '
        'SendDocumentToEmailButtonItem
        '
        Me.SendDocumentToEmailButtonItem.ButtonDescription = Nothing
        Me.SendDocumentToEmailButtonItem.HelpPath = ""
        Me.SendDocumentToEmailButtonItem.Image = My.Resources.Resources.mail2_32x32
    End Sub

End Class

End Namespace
