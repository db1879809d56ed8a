Imports System.Messaging
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Aspose.Pdf
Imports CommonClasses.Common
Imports DevComponents.DotNetBar
Imports GartaNia.Client.CustomExtenders
Imports GartaNia.Client.Data
Imports GartaNia.Client.SharePoint
Imports GartaNia.Client.UserInterface.BackgroundTasks
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Forms.AdvancedSearch
Imports GartaNia.Client.UserInterface.Forms.AgendaManagement
Imports GartaNia.Client.UserInterface.Forms.BasicDataMaintenance
Imports GartaNia.Client.UserInterface.Forms.Documents.Print
Imports GartaNia.Client.UserInterface.Forms.ProjectManagement
Imports GartaNia.Client.UserInterface.Forms.UserAdministration
Imports CacheHelperFunctions
Imports GartaNia.Client.UserInterface.Forms.OneDrive
Imports ImageHelperFunctions
Imports GartaNia.Client.UserInterface.BaseClasses.Interfaces
Imports ObjectsEx.NewColumns.Device_AllowedMovement
Imports System.Web.Script.Serialization
Imports OpenXmlIntegration
Imports ShellIntegration
Imports GartaNia.Client.UserInterface.Common
Imports GartaNia.Client.UserInterface.DailyPlanerElements
Imports GartaNia.Client.UserInterface.Forms.Settings
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports Aspose.Words
Imports AsposeFunctions
Imports CommonClassesFW
Imports GartaNia.Client.Data.Helpers
Imports GartaNia.Client.Data.Functions
Imports GartaNia.Client.Resources
Imports WebService
Imports Functions
Imports StringHelperFunctions
Imports DevComponents.Editors
Imports SigningEnums

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "Methods"

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()

        Dim resources_GartaNiaExplorer As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(GartaNiaExplorer))

        CType(Media_ExternalUnpublishButton, DevComponents.DotNetBar.ButtonItem).Text = "Unpublish document from"
        Media_SendToOneDriveButton.ButtonDescription = Nothing
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Media_SendToOneDriveButton.HelpPath = ""
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.ButtonItem).Image = My.Resources.Resources.Cloud_32x32
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Media_SendToOneDriveButton.Job = CType(-1, Fundamentals.Enums.Job)
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.BaseItem).Name = "Media_SendToOneDriveButton"
        Media_SendToOneDriveButton.PseudoHotKeys = ""
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.ButtonItem).RibbonWordWrap = False
        CType(Media_SendToOneDriveButton, DevComponents.DotNetBar.ButtonItem).Text = "!Send to OneDrive"
        Media_DeleteButton.ButtonDescription = Nothing
        CType(Media_DeleteButton, DevComponents.DotNetBar.ButtonItem).ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Media_DeleteButton.HelpPath = ""
        CType(Media_DeleteButton, DevComponents.DotNetBar.ButtonItem).Image = CType(resources_GartaNiaExplorer.GetObject("DeleteButtonItem.Image"), System.Drawing.Image)
        CType(Media_DeleteButton, DevComponents.DotNetBar.ButtonItem).ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Media_DeleteButton.Job = CType(-1, Fundamentals.Enums.Job)
        CType(Media_DeleteButton, DevComponents.DotNetBar.BaseItem).Name = "Media_DeleteButton"
        Media_DeleteButton.PseudoHotKeys = ""
        CType(Media_DeleteButton, DevComponents.DotNetBar.ButtonItem).Text = "!Delete"
        Media_CreateRibbonBar.AutoOverflowEnabled = True
        Media_CreateRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Media_CreateRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Media_CreateRibbonBar.ContainerControlProcessDialogKey = True
        Media_CreateRibbonBar.DragDropSupport = True
        Media_CreateRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Media_CreateFolderButton, Media_ImportButton})
        Media_CreateRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Media_CreateRibbonBar.Location = New System.Drawing.Point(3, 0)
        Media_CreateRibbonBar.Name = "Media_CreateRibbonBar"
        Media_CreateRibbonBar.Size = New System.Drawing.Size(130, 94)
        Media_CreateRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Media_CreateRibbonBar.TabIndex = 34
        Media_CreateRibbonBar.Text = "!Create"
        Media_CreateRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Media_CreateRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Media_CreateFolderButton.ButtonDescription = Nothing
        Media_CreateFolderButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Media_CreateFolderButton.HelpPath = ""
        Media_CreateFolderButton.Image = My.Resources.Resources.MediaFolder_32x32
        Media_CreateFolderButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Media_CreateFolderButton.Job = CType(-1, Fundamentals.Enums.Job)
        Media_CreateFolderButton.Name = "Media_CreateFolderButton"
        Media_CreateFolderButton.PseudoHotKeys = ""
        Media_CreateFolderButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftI)
        Media_CreateFolderButton.SubItemsExpandWidth = 14
        Media_CreateFolderButton.Text = "!New media folder"
        Media_ImportButton.ButtonDescription = Nothing
        Media_ImportButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Media_ImportButton.HelpPath = ""
        Media_ImportButton.Image = My.Resources.Resources.MediaItem_Import_32x32
        Media_ImportButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Media_ImportButton.Job = CType(-1, Fundamentals.Enums.Job)
        Media_ImportButton.Name = "Media_ImportButton"
        Media_ImportButton.PseudoHotKeys = ""
        Media_ImportButton.Text = "!Import media"
        DigitalPostRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        DigitalPostRibbonPanel.Controls.Add(Me.DigitalPostHelpRibbonBar)
        DigitalPostRibbonPanel.Controls.Add(Me.DigitalPostDigitalPostRibbonBar)
        DigitalPostRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        DigitalPostRibbonPanel.Location = New System.Drawing.Point(0, 65)
        DigitalPostRibbonPanel.Name = "DigitalPostRibbonPanel"
        DigitalPostRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        DigitalPostRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        DigitalPostRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostRibbonPanel.TabIndex = 15
        DigitalPostRibbonPanel.Visible = False
        DigitalPostHelpRibbonBar.AutoOverflowEnabled = True
        DigitalPostHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostHelpRibbonBar.ContainerControlProcessDialogKey = True
        DigitalPostHelpRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        DigitalPostHelpRibbonBar.DragDropSupport = True
        DigitalPostHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {DigitalPostHelpButtonItem})
        DigitalPostHelpRibbonBar.ItemSpacing = 40
        DigitalPostHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        DigitalPostHelpRibbonBar.Location = New System.Drawing.Point(90, 0)
        DigitalPostHelpRibbonBar.Name = "DigitalPostHelpRibbonBar"
        DigitalPostHelpRibbonBar.Size = New System.Drawing.Size(178, 94)
        DigitalPostHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        DigitalPostHelpRibbonBar.TabIndex = 1
        DigitalPostHelpRibbonBar.Text = "!Help"
        DigitalPostHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostHelpButtonItem.ButtonDescription = Nothing
        DigitalPostHelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        DigitalPostHelpButtonItem.HelpPath = "ngDPDistribution"
        DigitalPostHelpButtonItem.Image = My.Resources.Resources.Help2_32x32
        DigitalPostHelpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        DigitalPostHelpButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        DigitalPostHelpButtonItem.Name = "DigitalPostHelpButtonItem"
        DigitalPostHelpButtonItem.PseudoHotKeys = ""
        DigitalPostHelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        DigitalPostHelpButtonItem.SubItemsExpandWidth = 14
        DigitalPostHelpButtonItem.Text = "!Help"
        DigitalPostHelpButtonItem.Tooltip = "!Help"
        DigitalPostDigitalPostRibbonBar.AutoOverflowEnabled = True
        DigitalPostDigitalPostRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostDigitalPostRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostDigitalPostRibbonBar.ContainerControlProcessDialogKey = True
        DigitalPostDigitalPostRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        DigitalPostDigitalPostRibbonBar.DragDropSupport = True
        DigitalPostDigitalPostRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {DigitalPostNewShipmentButtonItem})
        DigitalPostDigitalPostRibbonBar.ItemSpacing = 40
        DigitalPostDigitalPostRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        DigitalPostDigitalPostRibbonBar.Location = New System.Drawing.Point(3, 0)
        DigitalPostDigitalPostRibbonBar.Name = "DigitalPostDigitalPostRibbonBar"
        DigitalPostDigitalPostRibbonBar.Size = New System.Drawing.Size(178, 94)
        DigitalPostDigitalPostRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        DigitalPostDigitalPostRibbonBar.TabIndex = 0
        DigitalPostDigitalPostRibbonBar.Text = "!Digital post"
        DigitalPostDigitalPostRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostDigitalPostRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        DigitalPostNewShipmentButtonItem.ButtonDescription = Nothing
        DigitalPostNewShipmentButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        DigitalPostNewShipmentButtonItem.Image = My.Resources.Resources.DigitalPost_NewShipment_32x32
        DigitalPostNewShipmentButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        DigitalPostNewShipmentButtonItem.Name = "DigitalPostNewShipmentButtonItem"
        DigitalPostNewShipmentButtonItem.SubItemsExpandWidth = 14
        DigitalPostNewShipmentButtonItem.Text = "!New Shipment"
        DigitalPostNewShipmentButtonItem.Tooltip = "!New Shipment"
        OneDriveRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        OneDriveRibbonPanel.Controls.Add(Me.OneDriveHelpRibbonBar)
        OneDriveRibbonPanel.Controls.Add(Me.OneDriveFunctionsRibbonBar)
        OneDriveRibbonPanel.Controls.Add(Me.OneDriveDocumentRibbonBar)
        OneDriveRibbonPanel.Controls.Add(Me.OneDriveFolderRibbonBar)
        OneDriveRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        OneDriveRibbonPanel.Location = New System.Drawing.Point(0, 65)
        OneDriveRibbonPanel.Name = "OneDriveRibbonPanel"
        OneDriveRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        OneDriveRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        OneDriveRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveRibbonPanel.TabIndex = 14
        OneDriveRibbonPanel.Visible = False
        OneDriveHelpRibbonBar.AutoOverflowEnabled = True
        OneDriveHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveHelpRibbonBar.ContainerControlProcessDialogKey = True
        OneDriveHelpRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        OneDriveHelpRibbonBar.DragDropSupport = True
        OneDriveHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {OneDriveHelpButton})
        OneDriveHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        OneDriveHelpRibbonBar.Location = New System.Drawing.Point(589, 0)
        OneDriveHelpRibbonBar.Name = "OneDriveHelpRibbonBar"
        OneDriveHelpRibbonBar.Size = New System.Drawing.Size(49, 94)
        OneDriveHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        OneDriveHelpRibbonBar.TabIndex = 3
        OneDriveHelpRibbonBar.Text = "!Help"
        OneDriveHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveHelpButton.ButtonDescription = Nothing
        OneDriveHelpButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveHelpButton.HelpPath = Nothing
        OneDriveHelpButton.Image = My.Resources.Resources.OneDrive_Help_32x32
        OneDriveHelpButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveHelpButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveHelpButton.Name = "OneDriveHelpButton"
        OneDriveHelpButton.PseudoHotKeys = ""
        OneDriveHelpButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        OneDriveHelpButton.SubItemsExpandWidth = 14
        OneDriveHelpButton.Text = "!Help"
        OneDriveHelpButton.Tooltip = "!Help"
        OneDriveFunctionsRibbonBar.AutoOverflowEnabled = True
        OneDriveFunctionsRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFunctionsRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFunctionsRibbonBar.ContainerControlProcessDialogKey = True
        OneDriveFunctionsRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        OneDriveFunctionsRibbonBar.DragDropSupport = True
        OneDriveFunctionsRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {OneDriveRefreshButton})
        OneDriveFunctionsRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        OneDriveFunctionsRibbonBar.Location = New System.Drawing.Point(524, 0)
        OneDriveFunctionsRibbonBar.MinimumSize = New System.Drawing.Size(65, 94)
        OneDriveFunctionsRibbonBar.Name = "OneDriveFunctionsRibbonBar"
        OneDriveFunctionsRibbonBar.Size = New System.Drawing.Size(65, 94)
        OneDriveFunctionsRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        OneDriveFunctionsRibbonBar.TabIndex = 2
        OneDriveFunctionsRibbonBar.Text = "!Functions"
        OneDriveFunctionsRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFunctionsRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveRefreshButton.ButtonDescription = Nothing
        OneDriveRefreshButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveRefreshButton.HelpPath = ""
        OneDriveRefreshButton.Image = My.Resources.Resources.OneDrive_Refresh_32x32
        OneDriveRefreshButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveRefreshButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveRefreshButton.Name = "OneDriveRefreshButton"
        OneDriveRefreshButton.PseudoHotKeys = ""
        OneDriveRefreshButton.RibbonWordWrap = False
        OneDriveRefreshButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        OneDriveRefreshButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        OneDriveRefreshButton.Text = "!Refresh"
        OneDriveRefreshButton.Tooltip = "!Refresh"
        OneDriveDocumentRibbonBar.AutoOverflowEnabled = True
        OneDriveDocumentRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveDocumentRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveDocumentRibbonBar.ContainerControlProcessDialogKey = True
        OneDriveDocumentRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        OneDriveDocumentRibbonBar.DragDropSupport = True
        OneDriveDocumentRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {OneDriveDocumentSaveToGartaNiaButton, OneDriveDocumentSaveLinkToGartaNiaButton, OneDriveDocumentShareButton, OneDriveDocumentUpdateOneDriveButton, OneDriveDocumentUpdateGartaNiaButton, OneDriveDocumentUnpublishButton})
        OneDriveDocumentRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        OneDriveDocumentRibbonBar.Location = New System.Drawing.Point(198, 0)
        OneDriveDocumentRibbonBar.Name = "OneDriveDocumentRibbonBar"
        OneDriveDocumentRibbonBar.Size = New System.Drawing.Size(326, 94)
        OneDriveDocumentRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        OneDriveDocumentRibbonBar.TabIndex = 1
        OneDriveDocumentRibbonBar.Text = "!Document"
        OneDriveDocumentRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveDocumentRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveDocumentSaveToGartaNiaButton.ButtonDescription = Nothing
        OneDriveDocumentSaveToGartaNiaButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentSaveToGartaNiaButton.HelpPath = ""
        OneDriveDocumentSaveToGartaNiaButton.Image = My.Resources.Resources.OneDrive_Document_SaveToGartaNia_32x32
        OneDriveDocumentSaveToGartaNiaButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentSaveToGartaNiaButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentSaveToGartaNiaButton.Name = "OneDriveDocumentSaveToGartaNiaButton"
        OneDriveDocumentSaveToGartaNiaButton.PseudoHotKeys = ""
        OneDriveDocumentSaveToGartaNiaButton.Text = "!Save to GartaNia"
        OneDriveDocumentSaveToGartaNiaButton.Tooltip = "!Save to GartaNia"
        OneDriveDocumentSaveLinkToGartaNiaButton.ButtonDescription = Nothing
        OneDriveDocumentSaveLinkToGartaNiaButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentSaveLinkToGartaNiaButton.HelpPath = ""
        OneDriveDocumentSaveLinkToGartaNiaButton.Image = My.Resources.Resources.OneDrive_Save_link_to_gartania_32x32
        OneDriveDocumentSaveLinkToGartaNiaButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentSaveLinkToGartaNiaButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentSaveLinkToGartaNiaButton.Name = "OneDriveDocumentSaveLinkToGartaNiaButton"
        OneDriveDocumentSaveLinkToGartaNiaButton.PseudoHotKeys = ""
        OneDriveDocumentSaveLinkToGartaNiaButton.Text = "!Save link to GartaNia"
        OneDriveDocumentSaveLinkToGartaNiaButton.Tooltip = "!Save link to GartaNia"
        OneDriveDocumentShareButton.AutoExpandOnClick = True
        OneDriveDocumentShareButton.ButtonDescription = Nothing
        OneDriveDocumentShareButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentShareButton.CanCustomize = False
        OneDriveDocumentShareButton.HelpPath = ""
        OneDriveDocumentShareButton.Image = My.Resources.Resources.OneDrive_Document_Share_32x32
        OneDriveDocumentShareButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentShareButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentShareButton.Name = "OneDriveDocumentShareButton"
        OneDriveDocumentShareButton.PseudoHotKeys = ""
        OneDriveDocumentShareButton.RibbonWordWrap = False
        OneDriveDocumentShareButton.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {OneDriveDocumentOpenLinkInOneDriveButton, OneDriveDocumentCopyLinkToClipboardButton, OneDriveDocumentSendLinkByEmailButton})
        OneDriveDocumentShareButton.Text = "!Share link"
        OneDriveDocumentShareButton.Tooltip = "!Share link"
        OneDriveDocumentOpenLinkInOneDriveButton.ButtonDescription = Nothing
        OneDriveDocumentOpenLinkInOneDriveButton.HelpPath = Nothing
        OneDriveDocumentOpenLinkInOneDriveButton.Image = My.Resources.Resources.OneDrive_Open_In_OneDrive_32x32
        OneDriveDocumentOpenLinkInOneDriveButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentOpenLinkInOneDriveButton.Name = "OneDriveDocumentOpenLinkInOneDriveButton"
        OneDriveDocumentOpenLinkInOneDriveButton.PseudoHotKeys = ""
        OneDriveDocumentOpenLinkInOneDriveButton.Text = "!Open in OneDrive"
        OneDriveDocumentCopyLinkToClipboardButton.ButtonDescription = Nothing
        OneDriveDocumentCopyLinkToClipboardButton.HelpPath = Nothing
        OneDriveDocumentCopyLinkToClipboardButton.Image = My.Resources.Resources.OneDrive_CopyToClipboard_32x32
        OneDriveDocumentCopyLinkToClipboardButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentCopyLinkToClipboardButton.Name = "OneDriveDocumentCopyLinkToClipboardButton"
        OneDriveDocumentCopyLinkToClipboardButton.PseudoHotKeys = ""
        OneDriveDocumentCopyLinkToClipboardButton.Text = "!Copy to clipboard"
        OneDriveDocumentSendLinkByEmailButton.ButtonDescription = Nothing
        OneDriveDocumentSendLinkByEmailButton.HelpPath = Nothing
        OneDriveDocumentSendLinkByEmailButton.Image = My.Resources.Resources.OneDrive_SendByEmail_32x32
        OneDriveDocumentSendLinkByEmailButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentSendLinkByEmailButton.Name = "OneDriveDocumentSendLinkByEmailButton"
        OneDriveDocumentSendLinkByEmailButton.PseudoHotKeys = ""
        OneDriveDocumentSendLinkByEmailButton.Text = "!Send by email"
        OneDriveDocumentUpdateOneDriveButton.ButtonDescription = Nothing
        OneDriveDocumentUpdateOneDriveButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentUpdateOneDriveButton.HelpPath = ""
        OneDriveDocumentUpdateOneDriveButton.Image = My.Resources.Resources.OneDrive_Document_UpdateOneDrive_32x32
        OneDriveDocumentUpdateOneDriveButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentUpdateOneDriveButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentUpdateOneDriveButton.Name = "OneDriveDocumentUpdateOneDriveButton"
        OneDriveDocumentUpdateOneDriveButton.PseudoHotKeys = ""
        OneDriveDocumentUpdateOneDriveButton.Text = "!Update OneDrive"
        OneDriveDocumentUpdateOneDriveButton.Tooltip = "!Update OneDrive"
        OneDriveDocumentUpdateGartaNiaButton.ButtonDescription = Nothing
        OneDriveDocumentUpdateGartaNiaButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentUpdateGartaNiaButton.HelpPath = ""
        OneDriveDocumentUpdateGartaNiaButton.Image = My.Resources.Resources.OneDrive_Document_UpdateGartaNia_32x32
        OneDriveDocumentUpdateGartaNiaButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentUpdateGartaNiaButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentUpdateGartaNiaButton.Name = "OneDriveDocumentUpdateGartaNiaButton"
        OneDriveDocumentUpdateGartaNiaButton.PseudoHotKeys = ""
        OneDriveDocumentUpdateGartaNiaButton.Text = "!Update GartaNia"
        OneDriveDocumentUpdateGartaNiaButton.Tooltip = "!Update GartaNia"
        OneDriveDocumentUnpublishButton.ButtonDescription = Nothing
        OneDriveDocumentUnpublishButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveDocumentUnpublishButton.HelpPath = ""
        OneDriveDocumentUnpublishButton.Image = My.Resources.Resources.OneDrive_Document_Unpublish_32x32
        OneDriveDocumentUnpublishButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveDocumentUnpublishButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveDocumentUnpublishButton.Name = "OneDriveDocumentUnpublishButton"
        OneDriveDocumentUnpublishButton.PseudoHotKeys = ""
        OneDriveDocumentUnpublishButton.Text = "!Unpublish"
        OneDriveDocumentUnpublishButton.Tooltip = "!Unpublish"
        OneDriveFolderRibbonBar.AutoOverflowEnabled = True
        OneDriveFolderRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFolderRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFolderRibbonBar.ContainerControlProcessDialogKey = True
        OneDriveFolderRibbonBar.Dock = System.Windows.Forms.DockStyle.Left
        OneDriveFolderRibbonBar.DragDropSupport = True
        OneDriveFolderRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {OneDriveFolderImportToGartaNiaButton, OneDriveFolderUpdateOneDriveButton, OneDriveFolderUpdateGartaNiaButton})
        OneDriveFolderRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        OneDriveFolderRibbonBar.Location = New System.Drawing.Point(3, 0)
        OneDriveFolderRibbonBar.Name = "OneDriveFolderRibbonBar"
        OneDriveFolderRibbonBar.Size = New System.Drawing.Size(195, 94)
        OneDriveFolderRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        OneDriveFolderRibbonBar.TabIndex = 0
        OneDriveFolderRibbonBar.Text = "!Folder"
        OneDriveFolderRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFolderRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        OneDriveFolderImportToGartaNiaButton.ButtonDescription = Nothing
        OneDriveFolderImportToGartaNiaButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveFolderImportToGartaNiaButton.HelpPath = ""
        OneDriveFolderImportToGartaNiaButton.Image = My.Resources.Resources.OneDrive_Folder_ImportToGartaNia_32x32
        OneDriveFolderImportToGartaNiaButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveFolderImportToGartaNiaButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveFolderImportToGartaNiaButton.Name = "OneDriveFolderImportToGartaNiaButton"
        OneDriveFolderImportToGartaNiaButton.PseudoHotKeys = ""
        OneDriveFolderImportToGartaNiaButton.Text = "!Import to GartaNia"
        OneDriveFolderImportToGartaNiaButton.Tooltip = "!Import to GartaNia"
        OneDriveFolderUpdateOneDriveButton.ButtonDescription = Nothing
        OneDriveFolderUpdateOneDriveButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveFolderUpdateOneDriveButton.HelpPath = ""
        OneDriveFolderUpdateOneDriveButton.Image = My.Resources.Resources.OneDrive_Folder_UpdateOneDrive_32x32
        OneDriveFolderUpdateOneDriveButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveFolderUpdateOneDriveButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveFolderUpdateOneDriveButton.Name = "OneDriveFolderUpdateOneDriveButton"
        OneDriveFolderUpdateOneDriveButton.PseudoHotKeys = ""
        OneDriveFolderUpdateOneDriveButton.Text = "!Update OneDrive"
        OneDriveFolderUpdateOneDriveButton.Tooltip = "!Update OneDrive"
        OneDriveFolderUpdateGartaNiaButton.ButtonDescription = Nothing
        OneDriveFolderUpdateGartaNiaButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        OneDriveFolderUpdateGartaNiaButton.HelpPath = ""
        OneDriveFolderUpdateGartaNiaButton.Image = My.Resources.Resources.OneDrive_Folder_UpdateGartaNia_32x32
        OneDriveFolderUpdateGartaNiaButton.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        OneDriveFolderUpdateGartaNiaButton.Job = CType(-1, Fundamentals.Enums.Job)
        OneDriveFolderUpdateGartaNiaButton.Name = "OneDriveFolderUpdateGartaNiaButton"
        OneDriveFolderUpdateGartaNiaButton.PseudoHotKeys = ""
        OneDriveFolderUpdateGartaNiaButton.Text = "!Update GartaNia"
        OneDriveFolderUpdateGartaNiaButton.Tooltip = "!Update GartaNia"
        SigningRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        SigningRibbonPanel.Controls.Add(Me.SigningHelpRibbonBar)
        SigningRibbonPanel.Controls.Add(Me.SigningMainRibbonBar)
        SigningRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        SigningRibbonPanel.Location = New System.Drawing.Point(0, 65)
        SigningRibbonPanel.Name = "SigningRibbonPanel"
        SigningRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        SigningRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        SigningRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningRibbonPanel.TabIndex = 12
        SigningRibbonPanel.Visible = False
        SigningHelpRibbonBar.AutoOverflowEnabled = True
        SigningHelpRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningHelpRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningHelpRibbonBar.ContainerControlProcessDialogKey = True
        SigningHelpRibbonBar.DragDropSupport = True
        SigningHelpRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {SigningFunctionsHelpButtonItem})
        SigningHelpRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        SigningHelpRibbonBar.Location = New System.Drawing.Point(630, 0)
        SigningHelpRibbonBar.Name = "SigningHelpRibbonBar"
        SigningHelpRibbonBar.Size = New System.Drawing.Size(302, 102)
        SigningHelpRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        SigningHelpRibbonBar.TabIndex = 7
        SigningHelpRibbonBar.Text = "!Help"
        SigningHelpRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningHelpRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningFunctionsHelpButtonItem.ButtonDescription = Nothing
        SigningFunctionsHelpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        SigningFunctionsHelpButtonItem.HelpPath = ""
        SigningFunctionsHelpButtonItem.Image = My.Resources.Resources.Help2_32x32
        SigningFunctionsHelpButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        SigningFunctionsHelpButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        SigningFunctionsHelpButtonItem.Name = "SigningFunctionsHelpButtonItem"
        SigningFunctionsHelpButtonItem.PseudoHotKeys = ""
        SigningFunctionsHelpButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        SigningFunctionsHelpButtonItem.SubItemsExpandWidth = 14
        SigningFunctionsHelpButtonItem.Text = "!Help"
        SigningFunctionsHelpButtonItem.Tooltip = "!Help"
        SigningMainRibbonBar.AutoOverflowEnabled = True
        SigningMainRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningMainRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningMainRibbonBar.ContainerControlProcessDialogKey = True
        SigningMainRibbonBar.DragDropSupport = True
        SigningMainRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {SigningFunctionsAbortButtonItem, SigningFunctionsActivitiesButtonItem, SigningFunctionsReactivateButtonItem})
        SigningMainRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        SigningMainRibbonBar.Location = New System.Drawing.Point(544, 0)
        SigningMainRibbonBar.Name = "SigningMainRibbonBar"
        SigningMainRibbonBar.Size = New System.Drawing.Size(302, 102)
        SigningMainRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        SigningMainRibbonBar.TabIndex = 6
        SigningMainRibbonBar.Text = "!Functions"
        SigningMainRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningMainRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        SigningFunctionsAbortButtonItem.ButtonDescription = Nothing
        SigningFunctionsAbortButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        SigningFunctionsAbortButtonItem.HelpPath = ""
        SigningFunctionsAbortButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("SigningFunctionsAbortButtonItem.Image"), System.Drawing.Image)
        SigningFunctionsAbortButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        SigningFunctionsAbortButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        SigningFunctionsAbortButtonItem.Name = "SigningFunctionsAbortButtonItem"
        SigningFunctionsAbortButtonItem.PseudoHotKeys = ""
        SigningFunctionsAbortButtonItem.SubItemsExpandWidth = 14
        SigningFunctionsAbortButtonItem.Text = "!Abort"
        SigningFunctionsAbortButtonItem.Tooltip = "!Abort"
        SigningFunctionsActivitiesButtonItem.ButtonDescription = Nothing
        SigningFunctionsActivitiesButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        SigningFunctionsActivitiesButtonItem.HelpPath = ""
        SigningFunctionsActivitiesButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("SigningFunctionsActivitiesButtonItem.Image"), System.Drawing.Image)
        SigningFunctionsActivitiesButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        SigningFunctionsActivitiesButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        SigningFunctionsActivitiesButtonItem.Name = "SigningFunctionsActivitiesButtonItem"
        SigningFunctionsActivitiesButtonItem.PseudoHotKeys = ""
        SigningFunctionsActivitiesButtonItem.SubItemsExpandWidth = 14
        SigningFunctionsActivitiesButtonItem.Text = "!Activities"
        SigningFunctionsActivitiesButtonItem.Tooltip = "!Activities"
        SigningFunctionsReactivateButtonItem.ButtonDescription = Nothing
        SigningFunctionsReactivateButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        SigningFunctionsReactivateButtonItem.HelpPath = ""
        SigningFunctionsReactivateButtonItem.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        SigningFunctionsReactivateButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        SigningFunctionsReactivateButtonItem.Name = "SigningFunctionsReactivateButtonItem"
        SigningFunctionsReactivateButtonItem.PseudoHotKeys = ""
        SigningFunctionsReactivateButtonItem.RibbonWordWrap = False
        SigningFunctionsReactivateButtonItem.Stretch = True
        SigningFunctionsReactivateButtonItem.SubItemsExpandWidth = 14
        SigningFunctionsReactivateButtonItem.Text = "!Extend deadline"
        SigningFunctionsReactivateButtonItem.Tooltip = "!Reactivate"
        AgendaRibbonPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        AgendaRibbonPanel.Controls.Add(Me.AgendaItemRibbonBar)
        AgendaRibbonPanel.Controls.Add(Me.AgendaMeetingRibbonBar)
        AgendaRibbonPanel.Controls.Add(Me.AgendaFunctionsRibbonBar)
        AgendaRibbonPanel.Controls.Add(Me.AgendaSortingRibbonBar)
        AgendaRibbonPanel.Controls.Add(Me.AgendaCreateRibbonBar)
        AgendaRibbonPanel.Controls.Add(Me.AgendaMeetingManagementRibbonBar)
        AgendaRibbonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        AgendaRibbonPanel.Location = New System.Drawing.Point(0, 65)
        AgendaRibbonPanel.Name = "AgendaRibbonPanel"
        AgendaRibbonPanel.Padding = New System.Windows.Forms.Padding(3, 0, 3, 3)
        AgendaRibbonPanel.Size = New System.Drawing.Size(1273, 97)
        AgendaRibbonPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaRibbonPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaRibbonPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaRibbonPanel.TabIndex = 12
        AgendaRibbonPanel.Visible = False
        AgendaItemRibbonBar.AutoOverflowEnabled = True
        AgendaItemRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemRibbonBar.ContainerControlProcessDialogKey = True
        AgendaItemRibbonBar.DragDropSupport = True
        AgendaItemRibbonBar.Enabled = False
        AgendaItemRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {AgendaItemEditItemContainer})
        AgendaItemRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        AgendaItemRibbonBar.Location = New System.Drawing.Point(544, 0)
        AgendaItemRibbonBar.Name = "AgendaItemRibbonBar"
        AgendaItemRibbonBar.Size = New System.Drawing.Size(302, 102)
        AgendaItemRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        AgendaItemRibbonBar.TabIndex = 6
        AgendaItemRibbonBar.Text = "!Agenda item"
        AgendaItemRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemEditItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemEditItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        AgendaItemEditItemContainer.Name = "AgendaItemEditItemContainer"
        AgendaItemEditItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {AgendaItemCheckOutButtonItem, AgendaItemCheckInButtonItem, AgendaItemUndoCheckOutButtonItem})
        AgendaItemEditItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemEditItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaItemCheckOutButtonItem.ButtonDescription = Nothing
        AgendaItemCheckOutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        AgendaItemCheckOutButtonItem.Enabled = False
        AgendaItemCheckOutButtonItem.HelpPath = ""
        AgendaItemCheckOutButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("AgendaItemCheckOutButtonItem.Image"), System.Drawing.Image)
        AgendaItemCheckOutButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        AgendaItemCheckOutButtonItem.Name = "AgendaItemCheckOutButtonItem"
        AgendaItemCheckOutButtonItem.PseudoHotKeys = ""
        AgendaItemCheckOutButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlW)
        AgendaItemCheckOutButtonItem.Text = "!Check out"
        AgendaItemCheckOutButtonItem.Tooltip = "Check out document"
        AgendaItemCheckInButtonItem.ButtonDescription = Nothing
        AgendaItemCheckInButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        AgendaItemCheckInButtonItem.HelpPath = ""
        AgendaItemCheckInButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("AgendaItemCheckInButtonItem.Image"), System.Drawing.Image)
        AgendaItemCheckInButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        AgendaItemCheckInButtonItem.Name = "AgendaItemCheckInButtonItem"
        AgendaItemCheckInButtonItem.PseudoHotKeys = ""
        AgendaItemCheckInButtonItem.Text = "Check in"
        AgendaItemCheckInButtonItem.Tooltip = "!Check in document"
        AgendaItemUndoCheckOutButtonItem.ButtonDescription = Nothing
        AgendaItemUndoCheckOutButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        AgendaItemUndoCheckOutButtonItem.HelpPath = ""
        AgendaItemUndoCheckOutButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("AgendaItemUndoCheckOutButtonItem.Image"), System.Drawing.Image)
        AgendaItemUndoCheckOutButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        AgendaItemUndoCheckOutButtonItem.Name = "AgendaItemUndoCheckOutButtonItem"
        AgendaItemUndoCheckOutButtonItem.PseudoHotKeys = ""
        AgendaItemUndoCheckOutButtonItem.Text = "!Undo check out"
        AgendaItemUndoCheckOutButtonItem.Tooltip = "Undo document check out"
        AgendaMeetingRibbonBar.AutoOverflowEnabled = True
        AgendaMeetingRibbonBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingRibbonBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingRibbonBar.ContainerControlProcessDialogKey = True
        AgendaMeetingRibbonBar.DragDropSupport = True
        AgendaMeetingRibbonBar.Enabled = False
        AgendaMeetingRibbonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {AgendaMeetingItemContainer})
        AgendaMeetingRibbonBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        AgendaMeetingRibbonBar.Location = New System.Drawing.Point(359, 0)
        AgendaMeetingRibbonBar.Name = "AgendaMeetingRibbonBar"
        AgendaMeetingRibbonBar.Size = New System.Drawing.Size(182, 102)
        AgendaMeetingRibbonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        AgendaMeetingRibbonBar.TabIndex = 6
        AgendaMeetingRibbonBar.Text = "!Meeting"
        AgendaMeetingRibbonBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingRibbonBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingItemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        AgendaMeetingItemContainer.Name = "AgendaMeetingItemContainer"
        AgendaMeetingItemContainer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {AgendaMeetingPresenceButtonItem, AgendaMeetingGetFixedItemsButtonItem, AgendaMeetingModeButtonItem})
        AgendaMeetingItemContainer.TitleMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingItemContainer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        AgendaMeetingPresenceButtonItem.ButtonDescription = Nothing
        AgendaMeetingPresenceButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        AgendaMeetingPresenceButtonItem.HelpPath = Nothing
        AgendaMeetingPresenceButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("AgendaMeetingPresenceButtonItem.Image"), System.Drawing.Image)
        AgendaMeetingPresenceButtonItem.Job = CType(-1, Fundamentals.Enums.Job)
        AgendaMeetingPresenceButtonItem.Name = "AgendaMeetingPresenceButtonItem"
        AgendaMeetingPresenceButtonItem.PseudoHotKeys = ""
        AgendaMeetingPresenceButtonItem.Text = "!Presence"
        AgendaMeetingGetFixedItemsButtonItem.ButtonDescription = Nothing
        AgendaMeetingGetFixedItemsButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        AgendaMeetingGetFixedItemsButtonItem.HelpPath = Nothing
        AgendaMeetingGetFixedItemsButtonItem.Image = CType(resources_GartaNiaExplorer.GetObject("AgendaMeetingGetFixedItemsButtonItem.Image"), System.Drawing.Image)
    End Sub

#End Region

End Class
End Namespace
