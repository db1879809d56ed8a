' Assigns localized captions, tooltips, descriptions and a few images to the explorer form's
' ribbon tabs, backstage pages and user menu, all inside one private routine. Nearly every string
' comes from Label.GetLabel with a key, so what the user sees is whatever that lookup returns when
' the routine runs. A handful of branches pick wording or visibility from the license, the current
' user's language, id and type, a login-method setting, and a general permission. Helper routines
' for the task panel, start tab, search control, administration panel, recycle bin, digital post
' and media are called at fixed points, so anything they assign lands after the assignments before
' them and before those after them. Order also matters where a tooltip copies a button's own Text.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Keyboard
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.Code
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.UserControls
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Importer
Imports GartaNiaClientControls

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "SetLabels"
    ''' <summary>
    ''' Works tab by tab through the form, writing Text, Tooltip and ButtonDescription from label
    ''' keys. It also reads the provider's current user, the license, the settings table and
    ''' permissions, so those must already be loaded when it is called; an unset current user or
    ''' license makes a member access throw part way through, leaving later controls unlabelled.
    ''' Most lines are independent of each other, but the places where order matters are noted
    ''' below.
    ''' </summary>
    Private Sub SetLabels()

        ' The form title is the provider's application name with its first three characters
        ' removed. A returned name shorter than three characters makes Substring throw
        ' ArgumentOutOfRangeException, so nothing after this line would be labelled. The task
        ' panel captions are handled by the helper called next.
        Me.Text = Fundamentals.Functions.ApplicationNames.GetFormTitleApplicationNameWithCustomerName(My.MyApplication.Provider).Substring(3)
        TaskRibbonPanelLabelRender()

        ' SystemText holds the DotNetBar ribbon's own built-in strings: the minimize and maximize
        ' commands and every caption of the Quick Access Toolbar customize menu and dialog.
        ' Setting them here keeps those library-drawn menus in the same language as the rest of
        ' the form. Several entries share one key; for example, the customize menu label, the
        ' customize text and the dialog caption all use the customize-toolbar label.
        MainRibbon.SystemText.MaximizeRibbonText = Label.GetLabel("@General_MaximizeRibbon")
        MainRibbon.SystemText.MinimizeRibbonText = Label.GetLabel("@General_MinimizeRibbon")
        MainRibbon.SystemText.QatAddItemText = Label.GetLabel("@General_AddToQuickAccessToolbar")
        MainRibbon.SystemText.QatCustomizeMenuLabel = Label.GetLabel("@General_CustomizeQuickAccessToolbar")
        MainRibbon.SystemText.QatCustomizeText = Label.GetLabel("@General_CustomizeQuickAccessToolbar")
        MainRibbon.SystemText.QatDialogAddButton = Label.GetLabel("@Usersettings_Add")
        MainRibbon.SystemText.QatDialogCancelButton = Label.GetLabel("@General_Cancel")
        MainRibbon.SystemText.QatDialogCaption = Label.GetLabel("@General_CustomizeQuickAccessToolbar")
        MainRibbon.SystemText.QatDialogCategoriesLabel = Label.GetLabel("@Usersettings_ChooseCommands")
        MainRibbon.SystemText.QatDialogOkButton = Label.GetLabel("@General_OK")
        MainRibbon.SystemText.QatDialogPlacementCheckbox = Label.GetLabel("@General_PlaceQATBelowRibbon")
        MainRibbon.SystemText.QatDialogRemoveButton = Label.GetLabel("@Usersettings_Remove")
        MainRibbon.SystemText.QatPlaceAboveRibbonText = Label.GetLabel("@General_PlaceQATAboveRibbon")
        MainRibbon.SystemText.QatPlaceBelowRibbonText = Label.GetLabel("@General_PlaceQATBelowRibbon")
        MainRibbon.SystemText.QatRemoveItemText = Label.GetLabel("@General_RemoveFromQAT")

        ' The three navigation buttons get the same key for Text and Tooltip, the pattern most
        ' buttons below follow. Where a tooltip uses a different key than its caption, the lines
        ' are noted individually.
        OrganizationButtonItem.Text = Label.GetLabel("@General_Organization")
        OrganizationButtonItem.Tooltip = Label.GetLabel("@General_Organization")
        AddressBookButtonItem.Text = Label.GetLabel("@AddressBook")
        AddressBookButtonItem.Tooltip = Label.GetLabel("@AddressBook")
        JournalButtonItem.Text = Label.GetLabel("@Journal_Items")
        JournalButtonItem.Tooltip = Label.GetLabel("@Journal_Items")

        'Organization Tab
        OrganisationTab.Text = Label.GetLabel("@General_Organization")
        ' Ribbon bars get a caption plus OverflowButtonText, the caption shown when DotNetBar
        ' collapses the bar into a single overflow button because the ribbon is too narrow to show
        ' its items.
        OrganizationCreateBar.Text = Label.GetLabel("@tree_organizationtree")
        OrganizationCreateBar.OverflowButtonText = Label.GetLabel("@general_tree")
        OrganizationMainActionsBar.Text = Label.GetLabel("@dnwe_documentexplorer")
        OrganizationMainActionsBar.OverflowButtonText = Label.GetLabel("@general_explorer")

        OrganizationActionRibbonBar.Text = Label.GetLabel("@General_Functions")
        UserDefinedMenuABRibbonBar.Text = Label.GetLabel("@MenuBuilder_UserDefinedMenues")
        PropertiesButtonItem.Text = Label.GetLabel("@General_Properties")
        PropertiesButtonItem.Tooltip = Label.GetLabel("@General_Properties")
        DeleteButtonItem.Text = Label.GetLabel("@General_Delete")
        DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        RefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
        RefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        SendToDigitalMailButtonItem.Text = Label.GetLabel("@contextmenu_distributedigitalpost")
        SendToDigitalMailButtonItem.Tooltip = Label.GetLabel("@contextmenu_distributedigitalpost")
        SendToOneDriveButtonItem.Text = Label.GetLabel("@General_SendToOneDrive")
        SendToOneDriveButtonItem.Tooltip = Label.GetLabel("@General_SendToOneDrive")
        ViewLogButtonItem.Text = Label.GetLabel("@Log_ViewLog")
        ViewLogButtonItem.Tooltip = Label.GetLabel("@Log_ViewLog")

        OUCreateButtonItem.Text = Label.GetLabel("@OrganizationalUnit_New")
        OUCreateButtonItem.Tooltip = Label.GetLabel("@OrganizationalUnit_New")
        FileCreateButtonItem.Text = Label.GetLabel("@File_New")
        FileCreateButtonItem.Tooltip = Label.GetLabel("@File_New")
        FileShortCutCreateButton.Text = Label.GetLabel("@File_NewShortCut")
        FileShortCutCreateButton.Tooltip = Label.GetLabel("@File_NewShortCut")
        ' A few items get their image here as well as their text; this one is taken from the
        ' project resources, while others further down come from Client.Images by enum member.
        FileShortCutCreateButton.Image = My.Resources.Resources.FolderShortcut_32x32
        FolderOUCreateButton.Tooltip = Label.GetLabel("@OUFolder_New")
        FolderOUCreateButton.Text = Label.GetLabel("@OUFolder_New")
        FolderFileButtonItem.Text = Label.GetLabel("@File_NewFolder")
        FolderFileButtonItem.Tooltip = Label.GetLabel("@File_NewFolder")
        NewDocumentButton.Text = Label.GetLabel("@general_new")
        ' The new-document drop-down shows a short generic caption, while its tooltip uses a
        ' separate, more specific key.
        NewDocumentButton.Tooltip = Label.GetLabel("@Document_NewDocumentDropDown")
        NewItemsButton.Text = Label.GetLabel("@DNExplorer_NewItems")
        UploadDocumentButton.Text = Label.GetLabel("@Document_UploadDocument")
        UploadDocumentButton.Tooltip = Label.GetLabel("@Document_Import")
        UploadEmailButton.Text = GartaNia.Client.Label.GetLabel("@General_UploadEmail")
        UploadEmailButton.Tooltip = GartaNia.Client.Label.GetLabel("@General_UploadEmail")
        CreateAgendaItemButton.Text = Label.GetLabel("@Agenda_CreateItem")
        CreateAgendaItemButton.Tooltip = Label.GetLabel("@Agenda_CreateItem")
        CreateLetterMergeDocumentButton.Text = Label.GetLabel("@General_LetterMergeDocument")
        CreateLetterMergeDocumentButton.Tooltip = Label.GetLabel("@General_LetterMergeDocument")
        DocumentFromTemplateButton.Text = Label.GetLabel("@Document_CreateFromTemplate")
        DocumentFromTemplateButton.Tooltip = Label.GetLabel("@Document_CreateFromTemplate")
        DocumentShortCutButton.Text = Label.GetLabel("@Document_NewShortCut")
        DocumentShortCutButton.Tooltip = Label.GetLabel("@Document_NewShortCut")
        LinkedDocumentButtonItem.Text = Label.GetLabel("@ContextMenu_ExternalDocumentLink")
        LinkedDocumentButtonItem.Tooltip = Label.GetLabel("@ContextMenu_ExternalDocumentLink")
        DocumentRegistrationButtonItem.Text = Label.GetLabel("@General_DocumentRegistration")
        DocumentRegistrationButtonItem.Tooltip = Label.GetLabel("@General_DocumentRegistration")

        ' Check-in, check-out, show and versions receive their texts first and their tooltips
        ' afterwards. The show button's tooltip comes from the show-document key, not from the key
        ' used for its caption.
        CheckInButtonItem.Text = Label.GetLabel("@Document_CheckIn")
        CheckOutButtonItem.Text = Label.GetLabel("@Document_CheckOut")
        ShowVersionButtonItem.Text = Label.GetLabel("@general_show")
        VersionsButtonItem.Text = Label.GetLabel("@Document_Versions")
        CheckInButtonItem.Tooltip = Label.GetLabel("@Document_CheckIn")
        CheckOutButtonItem.Tooltip = Label.GetLabel("@Document_CheckOut")
        ShowVersionButtonItem.Tooltip = Label.GetLabel("@Document_ShowDocument")
        VersionsButtonItem.Tooltip = Label.GetLabel("@Document_Versions")

        UploadNewVersionButtonItem.Text = Label.GetLabel("@general_uploadnewversion")
        UploadNewVersionButtonItem.Tooltip = Label.GetLabel("@general_uploadnewversion")

        VersionsFormButtonItem.Text = GartaNia.Client.Label.GetLabel("@DNExplorer_VersionHistory")
        VersionsFormButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@DNExplorer_VersionHistory")

        GlobalMenuButtonItem.Text = Label.GetLabel("@general_globalmenu")
        ChangeToPublishDraftRibbonButton.Text = Label.GetLabel("@Document_ConvertToDraft")

        ' Comes only after every check-in, check-out and version caption above has been assigned,
        ' so it works with the final localized texts rather than the designer defaults.
        MakeEqualWidthForCheckinAndCheckoutButtons()


        'AddressbookTab
        AddressBookRibbonTabItem.Text = Label.GetLabel("@AddressBook")
        ABActionRibbonBar.Text = Label.GetLabel("@General_Functions")
        ABCreateRibbonBar.Text = Label.GetLabel("@General_Create")
        ABCreateCompanyButtonItem.Text = Label.GetLabel("@AddressBook_NewCompany")
        ABCreateCompanyButtonItem.Tooltip = Label.GetLabel("@AddressBook_NewCompany")
        ABCreatePersonButtonItem.Text = Label.GetLabel("@AddressBook_NewPerson")
        ABCreatePersonButtonItem.Tooltip = Label.GetLabel("@AddressBook_NewPerson")
        ABCreatePersonToCompanyButtonItem.Text = Label.GetLabel("@Adressbook_CreatePersonToCompany")
        ABCreatePersonToCompanyButtonItem.Tooltip = Label.GetLabel("@Adressbook_CreatePersonToCompany")
        ABCreateAttachCompanyButtonItem.Text = Label.GetLabel("@AddressBook_AttachCompany")
        ABCreateAttachCompanyButtonItem.Tooltip = Label.GetLabel("@AddressBook_AttachCompany")
        ' The attach-company image is looked up by enum member through Client.Images; the
        ' disable-contact, manage-responsible, attach-person and signing images below use the same
        ' lookup.
        ABCreateAttachCompanyButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.AddressBook_AttachCompany)
        ABCreateDetachButtonItem.Text = Label.GetLabel("@AddressBook_DetachContact")
        ABCreateDetachButtonItem.Tooltip = Label.GetLabel("@AddressBook_DetachContact")
        OpenVCardButtonItem.Text = Label.GetLabel("@general_openvcard")
        OpenVCardButtonItem.Tooltip = Label.GetLabel("@general_openvcard")
        ABUserOpenVCardButtonItem.Text = Label.GetLabel("@general_openvcard")
        ABUserOpenVCardButtonItem.Tooltip = Label.GetLabel("@general_openvcard")
        CompanyMergeButtonItem.Text = Label.GetLabel("@adminfunction_mergewithcompany")
        CompanyMergeButtonItem.Tooltip = Label.GetLabel("@adminfunction_mergewithcompany")
        ABCreateGroupButtonItem.Text = Label.GetLabel("@Generla_CreateLocalGroup")
        ABCreateGroupButtonItem.Tooltip = Label.GetLabel("@Generla_CreateLocalGroup")
        ABCreateCompanyFromCVRButtonItem.Text = Label.GetLabel("@General_CreateCompanyFromCVR")
        ABCreateCompanyFromCVRButtonItem.Tooltip = Label.GetLabel("@General_CreateCompanyFromCVR")
        ABDeleteUserButtonItem.Text = Label.GetLabel("@General_DeleteUser")
        ABDeleteUserButtonItem.Tooltip = Label.GetLabel("@General_DeleteUser")
        ' The create-user button's wording depends on the license. With the SelfService module
        ' both text and tooltip use the create-user key; otherwise they use the create-web-user
        ' key. Only the wording changes here: the button is neither hidden nor disabled by this
        ' routine in either case.
        If Common.MyApplication.License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.SelfService) Then
            ABCreateWebUserButtonItem.Text = Label.GetLabel("@General_CreateUser")
            ABCreateWebUserButtonItem.Tooltip = Label.GetLabel("@General_CreateUser")
        Else
            ABCreateWebUserButtonItem.Text = Label.GetLabel("@General_CreateWebUser")
            ABCreateWebUserButtonItem.Tooltip = Label.GetLabel("@General_CreateWebUser")
        End If
        ' Caption and tooltip use different keys here: a short add-user caption on the button and
        ' the fuller add-to-local-group wording in its tooltip.
        ABAddUserToGroupButtonItem.Text = Label.GetLabel("@Part_AddUser")
        ABAddUserToGroupButtonItem.Tooltip = Label.GetLabel("@General_AddUserToLocalGroup")
        ABAttachGroupButtonItem.Text = Label.GetLabel("@AddressBook_AttachGroup")
        ABAttachGroupButtonItem.Tooltip = Label.GetLabel("@AddressBook_AttachGroup")
        ABDetachGroupButtonItem.Text = Label.GetLabel("@AddessBook_DetachGroup")
        ABDetachGroupButtonItem.Tooltip = Label.GetLabel("@AddessBook_DetachGroup")
        AB_NewLetterMailingListButtonItem.Text = Label.GetLabel("@General_CreateLetterMailiingList")
        AB_NewLetterMailingListButtonItem.Tooltip = Label.GetLabel("@General_CreateLetterMailiingList")
        ABPropertiesButtonItem.Text = Label.GetLabel("@General_Properties")
        ABDeleteButtonItem.Text = Label.GetLabel("@General_Delete")
        ABDeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        ABRefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
        ABRefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        ABMoveButtonItem.Text = Label.GetLabel("@General_MoveToLocation")
        ABMoveButtonItem.Tooltip = Label.GetLabel("@General_MoveToLocation")
        ' The enable/disable toggle starts with the disable caption and the disable-user image;
        ' nothing in this routine switches it to an enable variant.
        ABEnableDisableContactButtonItem.Text = Label.GetLabel("@general_disable")
        ABEnableDisableContactButtonItem.Tooltip = Label.GetLabel("@general_disable")
        ABEnableDisableContactButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.AddressBook_DisableUser)

        ' Properties gets its tooltip only at this point; the delete and refresh tooltips are
        ' assigned the same keys they already received a few lines above, so their final value
        ' does not change.
        ABPropertiesButtonItem.Tooltip = Label.GetLabel("@General_Properties")
        ABDeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        ABRefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        ABPrimaryPersonButtonItem.Text = Label.GetLabel("@Addressbook_SetAsPrimaryPerson")
        ABPrimaryPersonButtonItem.Tooltip = Label.GetLabel("@Addressbook_SetAsPrimaryPerson")
        ABHideUserButtonItem.Text = Label.GetLabel("@General_HideUser")
        ABHideUserButtonItem.Tooltip = Label.GetLabel("@General_HideUser")
        ABSetPropertiesForMLContactsButtonItem.Text = Label.GetLabel("@General_SetProperties")
        ABSetPropertiesForMLContactsButtonItem.Tooltip = Label.GetLabel("@General_SetProperties")
        ABUserManageResponsibleRibbonButton.Text = Label.GetLabel("@Help_ManageResponsible")
        ABUserManageResponsibleRibbonButton.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.AddressBook_UserManageResponsible)
        ABSqlViewRibbonBar.Text = Label.GetLabel("@SQL_ViewList")
        ABContactViewsButtonItem.Text = Label.GetLabel("@Explorer_ViewOnContacts")
        ABContactViewsButtonItem.Tooltip = Label.GetLabel("@Explorer_ViewOnContacts")
        ABCompanyViewsButtonItem.Text = Label.GetLabel("@Explorer_ViewOnCompanies")
        ABCompanyViewsButtonItem.Tooltip = Label.GetLabel("@Explorer_ViewOnCompanies")
        ABSendRibbonBar.Text = Label.GetLabel("@General_Send")
        ABSendButtonItem.Text = Label.GetLabel("@General_EmailToContact")
        ABSendButtonItem.Tooltip = Label.GetLabel("@General_EmailToContact")
        AB_SendShortcutButtonItem.Text = Label.GetLabel("@general_sendshortcutto")
        AB_SendShortcutButtonItem.Tooltip = Label.GetLabel("@general_sendshortcutto")

        ' The send-shortcut submenu reuses generic keys (this PC, the email address label, copy
        ' URL), so these items show the same wording as the matching task send-to items further
        ' down.
        AB_SendShortcutToURLButtonItem.Text = Label.GetLabel("@General_CopyURLToClipboard")
        AB_SendShortcutToURLButtonItem.Tooltip = Label.GetLabel("@General_CopyURLToClipboard")
        AB_SendShortcutToFileButtonItem.Text = Label.GetLabel("@ThisPC")
        AB_SendShortcutToFileButtonItem.Tooltip = Label.GetLabel("@ThisPC")
        AB_SendShortcutToEmailButtonItem.Text = Label.GetLabel("@AddressBook_Email")
        AB_SendShortcutToEmailButtonItem.Tooltip = Label.GetLabel("@AddressBook_Email")
        AB_SendShortcutToClipboardButtonItem.Text = Label.GetLabel("@General_SendShortcutCopyClipbpard")
        AB_SendShortcutToClipboardButtonItem.Tooltip = Label.GetLabel("@General_SendShortcutCopyClipbpard")

        ' Each filter button keeps its explanatory text in ButtonDescription and has its Tooltip
        ' overwritten, so the designer's tooltip value is not what is shown after this block.
        ABFilterRibbonBar.Text = Label.GetLabel("@General_Filter")
        ABFilterValidContactsButtonItem.Text = Label.GetLabel("@General_ShowValidContacts")
        ABFilterValidContactsButtonItem.ButtonDescription = Label.GetLabel("@tooltips_filtervalid")

        ABFilterValidContactsButtonItem.Tooltip = ""
        ABFilterContactsWithoutAddressButtonItem.Text = Label.GetLabel("@General_ShowContactsWithoutAddress")
        ABFilterContactsWithoutAddressButtonItem.ButtonDescription = Label.GetLabel("@tooltip_filterwithoutaddress")
        ABFilterContactsWithoutAddressButtonItem.Tooltip = ""
        ABFilterContactsWithoutPrimaryPersonButtonItem.Text = Label.GetLabel("@General_ShowContactsWithoutPrimaryPerson")
        ABFilterContactsWithoutPrimaryPersonButtonItem.ButtonDescription = Label.GetLabel("@tooltip_filterwithoutprimaryperson")
        ABFilterContactsWithoutPrimaryPersonButtonItem.Tooltip = ""
        ABFilterContactsWithoutEmailButtonItem.Text = Label.GetLabel("@General_EntriesWithoutEmail")
        ABFilterContactsWithoutEmailButtonItem.Tooltip = ""
        ABFilterContactsWithoutEmailButtonItem.ButtonDescription = Label.GetLabel("@tooltip_filterwithoutemail")

        ' Both related-items buttons use one key for the caption and a separate key naming the
        ' contact relation for the tooltip.
        ABShowRelatedProjectsButtonItem.Text = Label.GetLabel("@Settings_ShowRelatedFiles")
        ABShowRelatedProjectsButtonItem.Tooltip = Label.GetLabel("@Explorer_ShowFilesRelatedToContact")
        ABShowRelatedDocumentsButtonItem.Text = Label.GetLabel("@General_ShowRelatedDocument")
        ABShowRelatedDocumentsButtonItem.Tooltip = Label.GetLabel("@General_ShowDocumentsRelatedToContact")
        ABModulePermissionsButtonItem.Text = Label.GetLabel("@Permission_ViewPermissions")
        ABAddressBookPermissionsButtonItem.Text = Label.GetLabel("@General_ABPermissions")

        'Journal Tab
        JournalRibbonBar.Text = Label.GetLabel("@General_Functions")
        JournalRibbonTabItem.Text = Label.GetLabel("@Journal_Items")

        AgendaRibbonTabItem.Text = Label.GetLabel("@Agenda_AgendaSystem")

        JournalEditButtonItem.Text = Label.GetLabel("@General_Properties")
        JournalDeleteButtonItem.Text = Label.GetLabel("@General_Delete")
        JournalDeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        JournalRefreshButtonItem.Text = Label.GetLabel("@General_Refresh")
        JournalRefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        ' The journal create button shows the singular journal-item label as its caption, while
        ' its tooltip uses the new-item key.
        JournalCreateButtonItem.Text = Label.GetLabel("@Journal_Item")
        JournalEditButtonItem.Tooltip = Label.GetLabel("@General_Properties")
        JournalDeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        JournalRefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        JournalCreateButtonItem.Tooltip = Label.GetLabel("@JournalItem_New")
        JournalMoveButtonItem.Text = Label.GetLabel("@General_MoveToLocation")
        JournalMoveButtonItem.Tooltip = Label.GetLabel("@General_MoveToLocation")

        'Start Ribbon Tab
        StartButtonLabelsRender()

        ' Start tab captions follow the helper called just above, so any share or print wording it
        ' set for these buttons is replaced here.
        ShareButtonItem.Text = Label.GetLabel("@general_share")
        ShareButtonItem.Tooltip = Label.GetLabel("@general_share")

        ' The print button's caption and tooltip come from different keys, one naming the default
        ' printer and one the generic send-to-printer wording.
        PrintButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_DocToDefaultPrinter")
        PrintButtonItem.Tooltip = Label.GetLabel("@general_sendtoprinter")

        RibbonDesignerButtonItem.Text = Label.GetLabel("@General_RibbonDesigner")
        RibbonDesignerButtonItem.Tooltip = Label.GetLabel("@General_RibbonDesigner")

        ' Shortcut share targets: a file on this PC, a URL on the clipboard, an email, and the
        ' Windows clipboard, each with identical text and tooltip.
        SaveToFileButtonItem.Text = Label.GetLabel("@DNExplorer_ShortcutToPC")
        SaveToFileButtonItem.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToPC")
        SaveToURLButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_ShortcutToClipboard")
        SaveToURLButtonItem.Tooltip = Label.GetLabel("@GartaNiaExplorer_ShortcutToClipboard")
        SendByEmailButtonItem.Text = Label.GetLabel("@DNExplorer_ShortcutToEmail")
        SendByEmailButtonItem.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToEmail")
        CopyToClipBoardButtonItem.Text = Label.GetLabel("@DNExplorer_ShortcutToWindowsClipboard")
        CopyToClipBoardButtonItem.Tooltip = Label.GetLabel("@DNExplorer_ShortcutToWindowsClipboard")


        ' These portal buttons copy their own Text into Tooltip, so each Text assignment must stay
        ' before its Tooltip line; swapping them would put the earlier caption into the tooltip.
        PortalLocatorToContactButtonItem.Text = Label.GetLabel("@General_EmailLocateLink")
        PortalLocatorToContactButtonItem.Tooltip = PortalLocatorToContactButtonItem.Text
        PortalLocatorToWCButtonItem.Text = Label.GetLabel("@genera_copyurlforlocatingonwebtoclipboard")
        PortalLocatorToWCButtonItem.Tooltip = PortalLocatorToWCButtonItem.Text

        PortalLinkToCBButton.Text = Label.GetLabel("@General_CopyDownloadLink")
        PortalLinkToCBButton.Tooltip = PortalLinkToCBButton.Text
        PortalLinkToContactButton.Text = GartaNia.Client.Label.GetLabel("@General_EmailDownloadLink")
        PortalLinkToContactButton.Tooltip = PortalLinkToContactButton.Text


        ' Same copy-from-Text pattern for the PDF portal link buttons, with the same ordering
        ' rule.
        PortalPDFLinkToCBButton.Text = Label.GetLabel("@GartaNiaExplorer_PortalLinkToClipboard")
        PortalPDFLinkToCBButton.Tooltip = PortalPDFLinkToCBButton.Text
        PortalPDFLinkToContactButton.Text = Label.GetLabel("@GartaNiaExplorer_PortalLinkToContact")
        PortalPDFLinkToContactButton.Tooltip = PortalPDFLinkToContactButton.Text

        ' Document send targets mirror the shortcut targets above but act on the document itself,
        ' and add a contact target and an email-template target.
        SendDocumentToFileButtonItem.Text = Label.GetLabel("@DNExplorer_DocumentToPC")
        SendDocumentToFileButtonItem.Tooltip = Label.GetLabel("@DNExplorer_DocumentToPC")
        SendDocumentToEmailButtonItem.Text = Label.GetLabel("@DNExplorer_DocumentToEmail")
        SendDocumentToEmailButtonItem.Tooltip = Label.GetLabel("@DNExplorer_DocumentToEmail")
        SendDocumentToClipboardButtonItem.Text = Label.GetLabel("@DNExplorer_DocToWindowsClipboard")
        SendDocumentToClipboardButtonItem.Tooltip = Label.GetLabel("@DNExplorer_DocToWindowsClipboard")
        SendDocumentToContactButtonItem.Text = Label.GetLabel("@DNExplorer_DocToContact")
        SendDocumentToContactButtonItem.Tooltip = Label.GetLabel("@DNExplorer_DocToContact")
        SendDocumentUsingTemplateButtonItem.Text = Label.GetLabel("@DNExplorer_DocToEmailTemplate")
        SendDocumentUsingTemplateButtonItem.Tooltip = Label.GetLabel("@DNExplorer_DocToEmailTemplate")


        SendNumberToClipboardButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_NumberToClipboard")
        QuickSearchButtonItem.Text = Label.GetLabel("@Search_QuickSearch")
        QuickSearchButtonItem.Tooltip = Label.GetLabel("@Search_QuickSearch")
        ' The signing request button gets its text in ButtonDescription rather than Tooltip, so
        ' the same wording appears there instead of in a plain tooltip.
        RequestSigningButtonItem.Text = Label.GetLabel("@Document_PrepareForSigning")
        RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@Document_PrepareForSigning")
        TaxonomyCreateRibbonBar.Text = Label.GetLabel("@General_Create")
        TaskAddGeneralButtonItem.Text = Label.GetLabel("@Task_CreateTask")
        TaskAddGeneralButtonItem.Tooltip = Label.GetLabel("@Task_CreateTask")
        TaskCreateRibbonBar.Text = Label.GetLabel("@General_Create")
        TaskRelatedItemsRibbonBar.Text = Label.GetLabel("@General_Search")
        ' Search control captions are delegated to this helper before the task send-to items are
        ' labelled.
        SearchControlLabelRender()


        TaskSendToButtonItem.Text = Label.GetLabel("@General_SendShortCutTo")
        TaskSendToButtonItem.Tooltip = Label.GetLabel("@General_SendShortCutTo")
        TaskSendEmailButtonItem.Text = Label.GetLabel("@Task_SendEmail")
        TaskSendEmailButtonItem.Tooltip = Label.GetLabel("@Task_SendEmail")

        ' Task send-to items reuse the generic this-PC, copy-URL, email and Windows-clipboard
        ' keys.
        TaskSendToFileButtonItem.Text = Label.GetLabel("@ThisPC")
        TaskSendToFileButtonItem.Tooltip = Label.GetLabel("@ThisPC")
        TaskSendToURLButtonItem.Text = Label.GetLabel("@General_CopyURLToClipboard")
        TaskSendToURLButtonItem.Tooltip = Label.GetLabel("@General_CopyURLToClipboard")
        TaskSendToEmailButtonItem.Text = Label.GetLabel("@AddressBook_Email")
        TaskSendToEmailButtonItem.Tooltip = Label.GetLabel("@AddressBook_Email")
        TaskSendToClipBoardButtonItem.Text = Label.GetLabel("@General_WindowsClipboard")
        TaskSendToClipBoardButtonItem.Tooltip = Label.GetLabel("@General_WindowsClipboard")
        ' Offline commands: synchronize, update offline, both-ways sync, take offline, sync-all,
        ' and the group button, each with matching text and tooltip.
        SynchronizeButtonItem.Text = Label.GetLabel("@Offline_Synchronize")
        SynchronizeButtonItem.Tooltip = Label.GetLabel("@Offline_Synchronize")
        UpdateOfflineButtonItem.Text = Label.GetLabel("@Offline_UpdateOffline")
        UpdateOfflineButtonItem.Tooltip = Label.GetLabel("@Offline_UpdateOffline")
        BothSidedButtonItem.Text = Label.GetLabel("@Offline_SynchronizeBothWays")
        BothSidedButtonItem.Tooltip = Label.GetLabel("@Offline_SynchronizeBothWays")
        TakeOfflineButtonItem.Text = Label.GetLabel("@Offline_TakeOffline")
        TakeOfflineButtonItem.Tooltip = Label.GetLabel("@Offline_TakeOffline")
        GlobalSynchronozationButtonItem.Text = Label.GetLabel("@Offline_SynchronizeAll")
        GlobalSynchronozationButtonItem.Tooltip = Label.GetLabel("@Offline_SynchronizeAll")
        SynchronizeGroupButtonItem.Text = Label.GetLabel("@Offline_Sync")
        SynchronizeGroupButtonItem.Tooltip = Label.GetLabel("@Offline_Sync")
        SearchTabItem.Text = Label.GetLabel("@General_Search")

        ' External publish actions use three separate keys for publish, republish and unpublish,
        ' each shared by text and tooltip.
        ExternalPublishButtonItem.Text = Label.GetLabel("@ExternalPublish_ExternalPublish")
        ExternalPublishButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_ExternalPublish")
        ExternalPublishDocumentButtonItem.Text = Label.GetLabel("@ExternalPublish_PublishDocumentTo")
        ExternalPublishDocumentButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_PublishDocumentTo")
        ExternalRepublishDocumentButtonItem.Text = Label.GetLabel("@ExternalPublish_RepublishDocumentTo")
        ExternalRepublishDocumentButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_RepublishDocumentTo")
        ExternalUnpublishDocumentButtonItem.Text = Label.GetLabel("@ExternalPublish_UnpublishDocumentFrom")
        ExternalUnpublishDocumentButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_UnpublishDocumentFrom")

        ' The external publish view tab and the button that opens it share one key, so both always
        ' show the same caption.
        EPRibbonTabItem.Text = Label.GetLabel("@ExternalPublish_ExternalPublishView")
        EPButtonItem.Text = Label.GetLabel("@ExternalPublish_ExternalPublishView")
        EPButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_ExternalPublishView")

        EPPrintRibbonBar.Text = Label.GetLabel("@General_Print")
        EPRibbonBar.Text = Label.GetLabel("@ExternalPublish_ExternalPublish")

        EPHelpRibbonBar.Text = Label.GetLabel("@General_Help")
        EPHelpButtonItem.Text = Label.GetLabel("@General_Help")
        EPHelpButtonItem.Tooltip = Label.GetLabel("@General_Help")
        ' GetLabel is given a second argument, the localized external-publish caption, which goes
        ' into the help-description label so the description names this feature. The signing help
        ' button further down builds its description the same way with the signing label.
        EPHelpButtonItem.ButtonDescription = Label.GetLabel("@General_Help_Description", Label.GetLabel("@ExternalPublish_ExternalPublish"))

        ' HelpPath is a fixed literal, not a label key, so it is the same in every language.
        EPHelpButtonItem.HelpPath = "externalpublish"
        EPPrintAsPDFButtonItem.Text = Label.GetLabel("@maillist_printlistaspdf")
        EPPrintAsPDFButtonItem.Tooltip = Label.GetLabel("@maillist_printlistaspdf")
        EPLocateDocumentGartaNiaRibbonButton.Text = Label.GetLabel("@General_LocateDocument")
        EPLocateDocumentGartaNiaRibbonButton.Tooltip = Label.GetLabel("@General_LocateDocument")
        EPLocateDocumentGartaNiaRibbonButton.ButtonDescription = GartaNia.Client.Label.GetLabel("@General_LocateDocument")

        EPRepublishMarkedButtonItem.Text = Label.GetLabel("@ExternalPublish_RepublishMarkedDocuments")
        EPRepublishMarkedButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_RepublishMarkedDocuments")
        EPUnpublishMarkedButtonItem.Text = Label.GetLabel("@ExternalPublish_UnpublishMarkedDocuments")
        EPUnpublishMarkedButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_UnpublishMarkedDocuments")
        EPMakeUnpublishedMarkedButtonItem.Text = Label.GetLabel("@ExternalPublish_MakeMarkedUnpublished")
        EPMakeUnpublishedMarkedButtonItem.Tooltip = Label.GetLabel("@ExternalPublish_MakeMarkedUnpublished")

        ManageTabsButtonItem.Text = Label.GetLabel("@General_ManageTabs")

        SendTaskRibbonBar.Text = Label.GetLabel("@General_Send")
        MinimizeRibbonButtonItem.Text = Label.GetLabel("@General_MinimizeRibbon")
        MinimizeRibbonButtonItem.Tooltip = Label.GetLabel("@General_MinimizeRibbon")
        RecycleBinRibbonBar.Text = Label.GetLabel("@RecycleBin_RecycleBin")
        RecycleBinRibbonTabItem.Text = Label.GetLabel("@RecycleBin_RecycleBin")
        EmptyRecycleBinButtonItem.Text = Label.GetLabel("@RecycleBin_EmptyRecycleBin")
        EmptyRecycleBinButtonItem.Tooltip = Label.GetLabel("@RecycleBin_EmptyRecycleBin")

        ' The empty-bin image is requested at ImageResolution.High, unlike the enum images above
        ' that use the default resolution.
        EmptyRecycleBinButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Recyclebin_EmptyBin, ImageResolution.High)

        RestoreButtonItem.Text = Label.GetLabel("@RecycleBin_RestoreOriginalLocation")
        RestoreButtonItem.Tooltip = Label.GetLabel("@RecycleBin_RestoreOriginalLocation")
        RestoreNewButtonItem.Text = Label.GetLabel("@RecycleBin_RestoreNewLocation")
        RestoreNewButtonItem.Tooltip = Label.GetLabel("@RecycleBin_RestoreNewLocation")

        ' Permanent delete uses the same general delete key as every other delete button, so it is
        ' told apart only by its place in the recycle bin bar.
        DeletePermanentlyButtonItem.Text = Label.GetLabel("@General_Delete")
        DeletePermanentlyButtonItem.Tooltip = Label.GetLabel("@General_Delete")

        ' Runs after the recycle bin captions above, so any text it assigns to those buttons
        ' replaces them; here it is given Nothing as its argument.
        SetRecycleBinButtonsNames(Nothing)

        ' The PDF caption and tooltip are a fixed literal, identical in every language. Its image
        ' is the file-extension icon for ".pdf" at high resolution, the same image given to the
        ' show-as-PDF button on the next line.
        PdfButtonItem.Text = "PDF"
        PdfButtonItem.Tooltip = "PDF"
        PdfButtonItem.Image = Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf", ImageResolution.High)
        ShowAsPdfButtonItem.Image = Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf", ImageResolution.High)
        ' PDF send targets reuse the this-PC, email, Windows-clipboard and contact-by-email keys,
        ' each shared by text and tooltip.
        SendDocumentToPDFFileButtonItem.Text = Label.GetLabel("@ThisPC")
        SendDocumentToPDFFileButtonItem.Tooltip = Label.GetLabel("@ThisPC")
        SendDocumentToPDFEmailButtonItem.Text = Label.GetLabel("@AddressBook_Email")
        SendDocumentToPDFEmailButtonItem.Tooltip = Label.GetLabel("@AddressBook_Email")
        SendDocumentToPDFClipboardButtonItem.Text = Label.GetLabel("@General_WindowsClipboard")
        SendDocumentToPDFClipboardButtonItem.Tooltip = Label.GetLabel("@General_WindowsClipboard")
        SendDocumentToPDFContactButtonItem.Text = Label.GetLabel("@Context_ContactByEmail")
        SendDocumentToPDFContactButtonItem.Tooltip = Label.GetLabel("@Context_ContactByEmail")

        ' The PDF tool items below get only captions; no tooltip is assigned to them in this
        ' routine.
        SharePdfButtonItem.Text = Label.GetLabel("@DNExplorer_ShareAsPDFTo")
        ShowAsPdfButtonItem.Text = Label.GetLabel("@document_showaspdf")
        ConvertToPdfButtonItem.Text = Label.GetLabel("@dnwe_converttopdf")
        CopyAsPdfButtonItem.Text = Label.GetLabel("@DNExplorer_SaveCopyAsPDF")
        ComposePdfButtonItem.Text = Label.GetLabel("@general_composepdf")
        CombinePdfButtonItem.Text = Label.GetLabel("@DNExplorer_CombinePDF")
        CompressPdfButtonItem.Text = Label.GetLabel("@pdf_compress")
        PdfUAButtonItem.Text = Label.GetLabel("@PDFUA_TestAccessibility")
        NewFormFolderButtonItem.Text = Label.GetLabel("@General_NewFormFolder")
        NewFormFolderButtonItem.Tooltip = Label.GetLabel("@General_NewFormFolder")
        NewMediaFolderButtonItem.Text = Label.GetLabel("@General_NewMediaFolder")
        NewMediaFolderButtonItem.Tooltip = Label.GetLabel("@General_NewMediaFolder")

        NewWorkflowFormButtonItem.Text = Label.GetLabel("@general_NewWorkflowForm")
        NewWorkflowFormButtonItem.Tooltip = Label.GetLabel("@general_NewWorkflowForm")

        ' The attach-person image is taken from Client.Images by enum member; its tooltip is
        ' assigned two lines later from the same key as the text.
        AttachPersonButtonItem.Text = Label.GetLabel("@Addressbook_AttachPersonSecond")
        AttachPersonButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.AddressBook_AttachPerson)

        AttachPersonButtonItem.Tooltip = Label.GetLabel("@Addressbook_AttachPersonSecond")

        NewEmailFolderButtonItem.Text = Label.GetLabel("@emailfolder_new")
        NewEmailFolderButtonItem.Tooltip = Label.GetLabel("@emailfolder_new")

        NewAgendaFolderButtonItem.Text = Label.GetLabel("@Agenda_NewFolder")
        NewAgendaFolderButtonItem.Tooltip = Label.GetLabel("@Agenda_NewFolder")

        CreateTaskListButtonItem.Text = Label.GetLabel("@ContextMenu_CreateTaskList")
        CreateTaskListButtonItem.Tooltip = Label.GetLabel("@ContextMenu_CreateTaskList")

        ' The administration panel labels its own controls; that work is delegated here rather
        ' than done inline.
        AdministrationPanel.SetLabels()

        ' Backstage tabs are addressed by their designer names and receive the recent,
        ' administration and help captions.
        SuperTabItem1.Text = Label.GetLabel("@General_Recent")
        SuperTabItem3.Text = Label.GetLabel("@General_Administration")
        SuperTabItem4.Text = Label.GetLabel("@General_Help")

        OptionsNewButtonItem.Text = Label.GetLabel("@General_options")
        ExitNewButtonItem.Text = Label.GetLabel("@General_Exit")

        'Custom View
        CustomExplorerViewButton.Text = Label.GetLabel("@General_ColumnView")
        DefaultSortingButton.Text = Label.GetLabel("@General_DefaultSorting")

        ' The interpolated strings below span a line break inside the literal, so that break is
        ' part of the text. The markup splits each item into a localized heading, a line break,
        ' and a gray second line taken from another key.
        GoToManualsButtonItem.Text = $"{Label.GetLabel("@General_GartaNiaKnowledgeBase")}<br/>
<font color=""Gray"">{Label.GetLabel("@General_BrowseKnowledgeBase")}</font>"
        ' The knowledge-base address passed as CommandParameter depends on the current user's
        ' language: Danish selects the first address, and every other language value selects the
        ' second.
        If Client.Common.MyApplication.Provider.CurrentUser.Language = Languages.Danish Then
            GoToManualsButtonItem.CommandParameter = "https://manuals.example/knowledgebase-dk"
        Else
            GoToManualsButtonItem.CommandParameter = "https://manuals.example/knowledgebase-uk"
        End If
        ' Same two-line heading and gray description layout as the knowledge-base item.
        ContactUsButtonItem.Text = $"{Label.GetLabel("@General_ContactUs")}<br/>
<font color=""Gray"">{Label.GetLabel("@General_VisitHelpdeskPage")}</font>"


        StartNetviewerButtonItem.Text = $"{Label.GetLabel("@General_StartTeamViewer")}<br/>
<font color=""Gray"">{Label.GetLabel("@General_InitiateSession")}</font>"
        SeeVideosButtonItem.Text = $"{Label.GetLabel("@General_GartaNiaVideoGuide")}<br/>
<font color=""Gray"">{Label.GetLabel("@General_VisitVideoGuide")}</font>"

        ABAdvancedSearchRibbonBar.Text = Label.GetLabel("@general_search")
        ABAdvancedSearchButtonItem.Text = Label.GetLabel("@general_search")
        SearchStatisticsButtonItem.Text = Label.GetLabel("@general_showstatistics")
        SearchStatisticsButtonItem.ButtonDescription = Label.GetLabel("@General_SearchStatisticsTooltip")
        SearchStatisticsRibbonBar.Text = Label.GetLabel("@General_Statistic")

        ' A current user id of -1 shows the fixed literal caption on the user settings button; any
        ' other id shows the user's own UserName.
        If Common.MyApplication.Provider.CurrentUser.UserId = -1 Then
            ButtonUserBasicSettings.Text = "Gartania Administrator"
        Else
            ButtonUserBasicSettings.Text = Common.MyApplication.Provider.CurrentUser.UserName
        End If

        ' User-menu label items wrap their localized text in <u> markup, so each renders
        ' underlined.
        ChangePasswordLabelItem.Text = "<u>" & Label.GetLabel("@General_ChangePassword") & "</u>"

        ' AndAlso short-circuits, so the login-method setting is read only for Admin users. When
        ' that setting's Standard value equals the Windows login member, the change-password
        ' container and its separator are removed from the user menu. CType assumes the setting
        ' value is a DropDownValueNew and throws InvalidCastException for any other type.
        If (Common.MyApplication.Provider.CurrentUser.UserType = UserType.Admin) AndAlso (CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.AdministratorLoginMethod).Value, DropDownValueNew).Value(TypeSetting.Standard) = CInt(PlatformLoginMethodTypes.Windows_login)) Then
            RemoveUserMenuSubItem(ChangePasswordItemContainer, SeparatorItemContainer1, Nothing)
        End If

        SwitchAccountLabelItem.Text = "<u>" & Label.GetLabel("@general_logout") & "</u>"

        EditHDLabelItem.Text = "<u>" & Label.GetLabel("@General_EditHomeDirectory") & "</u>"
        UserOptionsLabelItem.Text = "<u>" & Label.GetLabel("@general_options") & "</u>"
        EditEmailsLabelItem.Text = "<u>" & Label.GetLabel("@General_EditEmails") & "</u>"

        ' Users with the profile-image permission get an edit caption when an image already exists
        ' and an add caption when it does not. Users without it have the image item container and
        ' its separator hidden, so no caption is needed for them.
        If Client.CommonFunctions.GeneralPermission.HasPermission([Function].General_Options_Editprofileimage) Then
            If CurrrentUserBasicSettingsImageExists() Then
                ChangeCurrrentUserImageLabelItem.Text = "<u>" & Label.GetLabel("@General_EditProfilePicture") & "</u>"
            Else
                ChangeCurrrentUserImageLabelItem.Text = "<u>" & Label.GetLabel("@General_AddProfilePicture") & "</u>"
            End If
        Else
            ChangeCurrrentUserImageItemContainer.Visible = False
            ChangeCurrrentUserImageSeparatorItemContainer.Visible = False
        End If

        ' This block decides the final edit-emails caption, replacing the one assigned a few lines
        ' above. It checks the same profile-image permission: users holding it see the edit-emails
        ' wording, all others the show-emails wording.
        If Client.CommonFunctions.GeneralPermission.HasPermission([Function].General_Options_Editprofileimage) Then
            EditEmailsLabelItem.Text = "<u>" & Label.GetLabel("@General_EditEmails") & "</u>"
        Else
            EditEmailsLabelItem.Text = "<u>" & Label.GetLabel("@General_ShowEmails") & "</u>"
        End If

        ' The user settings image button shows whatever image the helper returns for the current
        ' user.
        ButtonBasicSettingsImage.Image = GetCurrrentUserBasicSettingsImage()

        AgendaButtonItem.Text = Label.GetLabel("@Agenda_AgendaSystem")
        AgendaButtonItem.Tooltip = Label.GetLabel("@Agenda_AgendaSystem")

        AgendaCreateRibbonBar.Text = Label.GetLabel("@General_Create")
        AgendaFolderAddGartaNiaRibbonButton.Text = Label.GetLabel("@General_NewFolder")
        AgendaFolderAddGartaNiaRibbonButton.Tooltip = Label.GetLabel("@General_NewFolder")
        AgendaCommitteeAddGartaNiaRibbonButton.Text = Label.GetLabel("@Agenda_NewCommittee")
        AgendaCommitteeAddGartaNiaRibbonButton.Tooltip = Label.GetLabel("@Agenda_NewCommittee")

        AgendaMeetingCreateButtonItem.Text = Label.GetLabel("@Agenda_NewMeeting")
        AgendaMeetingCreateButtonItem.Tooltip = Label.GetLabel("@Agenda_NewMeeting")
        AgendaItemCreateButtonItem.Text = Label.GetLabel("@Agenda_NewItem")
        AgendaItemCreateButtonItem.Tooltip = Label.GetLabel("@Agenda_NewItem")

        ' Agenda sorting offers sort-by-name plus move up and move down, each with matching text
        ' and tooltip.
        AgendaSortingRibbonBar.Text = Label.GetLabel("@General_Sorting")
        AgendaSortByNameGartaNiaRibbonButton.Text = Label.GetLabel("@General_SortByNameAZ")
        AgendaSortByNameGartaNiaRibbonButton.Tooltip = Label.GetLabel("@General_SortByNameAZ")
        AgendaSortMoveUpGartaNiaRibbonButton.Text = Label.GetLabel("@General_MoveUp")
        AgendaSortMoveUpGartaNiaRibbonButton.Tooltip = Label.GetLabel("@General_MoveUp")
        AgendaSortMoveDownGartaNiaRibbonButton.Text = Label.GetLabel("@General_MoveDown")
        AgendaSortMoveDownGartaNiaRibbonButton.Tooltip = Label.GetLabel("@General_MoveDown")

        AgendaFunctionsRibbonBar.Text = Label.GetLabel("@General_Functions")
        AgendaFunctionsPropertiesButtonItem.Text = Label.GetLabel("@general_properties")
        AgendaFunctionsPropertiesButtonItem.Tooltip = Label.GetLabel("@general_properties")
        AgendaFunctionsDeleteButtonItem.Text = Label.GetLabel("@general_delete")
        AgendaFunctionsDeleteButtonItem.Tooltip = Label.GetLabel("@general_delete")
        AgendaFunctionsRefreshButtonItem.Text = Label.GetLabel("@general_refresh")
        AgendaFunctionsRefreshButtonItem.Tooltip = Label.GetLabel("@general_refresh")

        AgendaFunctionsMoveButtonItem.Text = Label.GetLabel("@General_Move")
        AgendaFunctionsMoveButtonItem.Tooltip = Label.GetLabel("@general_move")

        ' Presence, meeting mode and fixed-items buttons get captions only; none of them is given
        ' a tooltip here.
        AgendaMeetingRibbonBar.Text = Label.GetLabel("@General_Meeting")
        AgendaMeetingPresenceButtonItem.Text = Label.GetLabel("@General_Presence")
        AgendaMeetingModeButtonItem.Text = Label.GetLabel("@Agenda_MeetingMode")

        AgendaMeetingGetFixedItemsButtonItem.Text = Label.GetLabel("@Agenda_GetFixedItems")

        AgendaItemRibbonBar.Text = Label.GetLabel("@Agenda_AgendaItem")

        AgendaItemCheckInButtonItem.Text = Label.GetLabel("@Document_CheckIn")
        AgendaItemCheckInButtonItem.Tooltip = Label.GetLabel("@Document_CheckIn")
        AgendaItemCheckOutButtonItem.Text = Label.GetLabel("@Document_CheckOut")
        AgendaItemCheckOutButtonItem.Tooltip = Label.GetLabel("@Document_CheckOut")

        AgendaItemUndoCheckOutButtonItem.Text = Label.GetLabel("@Document_UndoCheckOut")
        AgendaItemUndoCheckOutButtonItem.Tooltip = Label.GetLabel("@Document_UndoCheckOut")

        ' The preview drop-down and its two choices, document and properties, get captions only.
        DocumentPreviewButtonItem.Text = Label.GetLabel("@General_PreviewAs")
        DocumentPreviewDocumentButtonItem.Text = Label.GetLabel("@General_Document")
        DocumentPreviewPropertiesButtonItem.Text = Label.GetLabel("@General_Properties")

        AgendaLockAgendaButtonItem.Text = Label.GetLabel("@Agenda_Lock")
        AgendaLockAgendaButtonItem.Tooltip = Label.GetLabel("@Agenda_Lock")

        AgendaGenerateAgendaButtonItem.Text = Label.GetLabel("@Agenda_Generate")
        AgendaGenerateAgendaButtonItem.Tooltip = Label.GetLabel("@Agenda_Generate")

        ' The common generate button reuses the mail-room generate key rather than an
        ' agenda-specific one.
        AgendaGenerateCommonButtonItem.Text = Label.GetLabel("@MailRoom_Generate")
        AgendaGenerateCommonButtonItem.Tooltip = Label.GetLabel("@MailRoom_Generate")

        AgendaGenerateAppendixButtonItem.Text = Label.GetLabel("@Agenda_GenerateAppendix")
        AgendaGenerateAppendixButtonItem.Tooltip = Label.GetLabel("@Agenda_GenerateAppendix")


        AgendaStartMeetingButtonItem.Text = Label.GetLabel("@Agenda_StartMeeting")
        AgendaStartMeetingButtonItem.Tooltip = Label.GetLabel("@Agenda_StartMeeting")

        AgendaGenerateMinutesButtonItem.Text = Label.GetLabel("@Agenda_GenerateMinutes")
        AgendaGenerateMinutesButtonItem.Tooltip = Label.GetLabel("@Agenda_GenerateMinutes")

        AgendaGenerateProformaAgendaButtonItem.Text = Label.GetLabel("@Agenda_GenerateProforma")
        AgendaGenerateProformaAgendaButtonItem.Tooltip = Label.GetLabel("@Agenda_GenerateProforma")
        ' The three proforma buttons use the ".pdf" file-extension image at the default
        ' resolution, not the high resolution used for the PDF ribbon buttons above; the publish
        ' button below does the same.
        AgendaGenerateProformaAgendaButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf")

        AgendaGenerateProformaAppendixButtonItem.Text = Label.GetLabel("@Agenda_GenerateProformaAppendix")
        AgendaGenerateProformaAppendixButtonItem.Tooltip = Label.GetLabel("@Agenda_GenerateProformaAppendix")
        AgendaGenerateProformaAppendixButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf")


        AgendaGenerateProformaMinutesButtonItem.Text = Label.GetLabel("@Agenda_GenerateProformaMinutes")
        AgendaGenerateProformaMinutesButtonItem.Tooltip = Label.GetLabel("@Agenda_GenerateProformaMinutes")
        AgendaGenerateProformaMinutesButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf")

        AgendaUnlockAgendaGartaNiaRibbonButton.Text = Label.GetLabel("@Agenda_Unlock")
        AgendaUnlockAgendaGartaNiaRibbonButton.Tooltip = Label.GetLabel("@Agenda_Unlock")

        AgendaJournalizeDecisionsButtonItem.Text = Label.GetLabel("@Agenda_JournalizeDecisions")
        AgendaJournalizeDecisionsButtonItem.Tooltip = Label.GetLabel("@Agenda_JournalizeDecisions")
        AgendaPublishButtonItem.Text = Label.GetLabel("@General_Publish")
        AgendaPublishButtonItem.Tooltip = Label.GetLabel("@General_Publish")
        AgendaPublishButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.FileExtension, ".pdf")

        AgendaMeetingManagementRibbonBar.Text = Label.GetLabel("@Agenda_MeetingManagement")

        ' The signing tab and the button that opens it share the signing key.
        SigningRibbonTabItem.Text = Label.GetLabel("@General_Signing")
        SigningButtonItem.Text = Label.GetLabel("@General_Signing")
        SigningButtonItem.Tooltip = Label.GetLabel("@General_Signing")
        SigningButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Sign)
        SigningMainRibbonBar.Text = Label.GetLabel("@General_Functions")
        SignwithBankIDButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_SignWithBankId")
        SignwithNemIDButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_SignWithNEMId")
        SignelectronicallyButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_SignElectronically")
        ' The void button carries a short caption in Text and Tooltip and a longer explanation
        ' from its own key in ButtonDescription.
        SigningFunctionsAbortButtonItem.Text = Label.GetLabel("@General_Void")
        SigningFunctionsAbortButtonItem.Tooltip = Label.GetLabel("@General_Void")
        SigningFunctionsAbortButtonItem.ButtonDescription = Label.GetLabel("@General_Void_ToolTip")

        SigningFunctionsAbortButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Sign_Abort, ImageResolution.High)
        SigningFunctionsActivitiesButtonItem.Text = Label.GetLabel("@General_Activities")
        SigningFunctionsActivitiesButtonItem.Tooltip = Label.GetLabel("@General_Activities")

        SigningFunctionsActivitiesButtonItem.ButtonDescription = Label.GetLabel("@General_Activities_Descr")

        SigningFunctionsActivitiesButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Sign_ShowActivities, ImageResolution.High)

        ' The reactivate button's text and tooltip use the extend-deadline key, while its
        ' description uses the extend-expiration-date key.
        SigningFunctionsReactivateButtonItem.Text = Label.GetLabel("@Sign_ExtendDeadlineLabel")
        SigningFunctionsReactivateButtonItem.Tooltip = Label.GetLabel("@Sign_ExtendDeadlineLabel")

        SigningFunctionsReactivateButtonItem.ButtonDescription = Label.GetLabel("@Sign_ExtendExpirationDate")


        ' This image comes from the project resources rather than from the Client.Images lookup
        ' used by the neighbouring signing buttons.
        SigningFunctionsReactivateButtonItem.Image = My.Resources.ExtendDeadline_32x32
        SigningFunctionsHelpButtonItem.Text = Label.GetLabel("@General_Help")
        SigningFunctionsHelpButtonItem.Tooltip = Label.GetLabel("@General_Help")
        SigningFunctionsHelpButtonItem.ButtonDescription = Label.GetLabel("@General_Help_Description", Label.GetLabel("@Sign_Signing"))
        SigningFunctionsHelpButtonItem.Image = Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.Help, ImageResolution.High)

        ' Caption and tooltip come from different keys: an explorer-specific caption and a general
        ' create-and-send tooltip.
        CreateAndSendFormButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_CreateAndSendForm")

        CreateAndSendFormButtonItem.Tooltip = Client.Label.GetLabel("@General_CreateAndSendForm")

        SendFormButtonItem.Text = Client.Label.GetLabel("@DocExplorerCheckRibbon_SendForm")

        ' The tooltip copies the caption, so the Text assignment has to remain first.
        PortalLinkButtonItem.Text = Client.Label.GetLabel("@General_PortalLink")
        PortalLinkButtonItem.Tooltip = PortalLinkButtonItem.Text

        ' Digital post and media labelling run last, so their assignments are applied after
        ' everything above and take precedence for any control they also touch.
        SetLabels_DigitalPost()
        SetLabels_Media()

    End Sub
#End Region

End Class
End Namespace
