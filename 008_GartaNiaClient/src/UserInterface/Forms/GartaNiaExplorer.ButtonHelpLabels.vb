' Assigns localized descriptions and help-topic strings to the explorer's ribbon buttons, and
' decides which ribbon state applies to the view that currently has the user's attention.
' SetButtonHelpLabels looks up each text with Label.GetLabel and pairs it with a HelpPath string.
' CheckRibbon tests the visible or focused views in a fixed order and hands the first match,
' together with OUItem or the tree's selected node, to CheckRibbonButtons. RecalcRibbonPanel and
' ExpandRibbonBar relayout ribbon panels and resize a bar to the summed width of its visible
' items. A separate shared function compares the menu id stored in a named ribbon button's Tag
' with a user-defined menu's id.
Imports System.Linq
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Keyboard
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports GartaNia.Client.Enums
Imports GartaNia.Client.Interface
Imports GartaNia.Client.Setting.EnvironmentSettings
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Classes
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Client.UserInterface.DialogForms
Imports GartaNia.Fundamentals
Imports Microsoft.WindowsAPICodePack.Shell
Imports Aspose.Words
Imports GartaNia.Client.Setting
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.enums
Imports System.Net.Mail
Imports System.Windows.Forms

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "SetInterfaceLabels"

        ''' <summary>
        ''' Visar labels för help-systemen
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetButtonHelpLabels()
            'Dokumentmodulen
            'Mappar
            Me.OUCreateButtonItem.ButtonDescription = Label.GetLabel("@Help_NewDepartment")
            ' Each button gets a ButtonDescription looked up from an "@" resource key through
            ' Label.GetLabel and a HelpPath string. Buttons in one functional group share a
            ' HelpPath; for example, all five folder and shortcut creation buttons in this block
            ' use "OrganizationTree".
            Me.OUCreateButtonItem.HelpPath = "OrganizationTree"

            Me.FolderOUCreateButton.ButtonDescription = Label.GetLabel("@Help_NewArchiveCabinet")
            Me.FolderOUCreateButton.HelpPath = "OrganizationTree"

            Me.FileShortCutCreateButton.ButtonDescription = Label.GetLabel("@Help_NewFileShortcut")
            Me.FileShortCutCreateButton.HelpPath = "OrganizationTree"


            Me.FolderFileButtonItem.ButtonDescription = Label.GetLabel("@Help_NewDocumentFolder")
            Me.FolderFileButtonItem.HelpPath = "OrganizationTree"



            Me.NewFormFolderButtonItem.ButtonDescription = Label.GetLabel("@Help_NewFormFolder")
            Me.NewFormFolderButtonItem.HelpPath = "OrganizationTree"

            'Dokument

            Me.NewDocumentButton.ButtonDescription = Label.GetLabel("@Help_ClickToSeeAvailableOptions")
            ' Drop-down parent buttons (new document, PDF, share, external publish and the contact
            ' shortcut send button) all reuse the generic "@Help_ClickToSeeAvailableOptions" key.
            ' Their child items get task-specific keys.
            Me.NewDocumentButton.HelpPath = "CreatingDocument"

            Me.DocumentFromTemplateButton.ButtonDescription = Label.GetLabel("@Help_NewDocumentTemplate")
            Me.DocumentFromTemplateButton.HelpPath = "CreatingDocument"

            Me.UploadDocumentButton.ButtonDescription = Label.GetLabel("@Help_UploadDocument")
            Me.UploadDocumentButton.HelpPath = "CreatingDocument"

            ' "LetterMerge" is also the HelpPath of the contacts tab's mailing-list button, so
            ' both entry points lead to the same help topic.
            Me.CreateLetterMergeDocumentButton.ButtonDescription = Label.GetLabel("@General_CreateDocumentWithLetterMerging")
            Me.CreateLetterMergeDocumentButton.HelpPath = "LetterMerge"

            Me.DocumentShortCutButton.ButtonDescription = Label.GetLabel("@Help_NewDocumentShortcut")
            Me.DocumentShortCutButton.HelpPath = "CreatingDocument"

            Me.LinkedDocumentButtonItem.ButtonDescription = Label.GetLabel("@Help_NewLinkedDocument")
            Me.LinkedDocumentButtonItem.HelpPath = "CreatingDocument"

            Me.NewWorkflowFormButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateWorkflowForm")
            ' The workflow form button sits among the document creation buttons but shares
            ' "OrganizationTree" with the folder buttons, not "CreatingDocument".
            Me.NewWorkflowFormButtonItem.HelpPath = "OrganizationTree"


            Me.CheckOutButtonItem.ButtonDescription = Label.GetLabel("@Document_EditDocument")
            Me.CheckOutButtonItem.HelpPath = "EditDocument"

            Me.CheckInButtonItem.ButtonDescription = Label.GetLabel("@Help_FinishEditing")
            Me.CheckInButtonItem.HelpPath = "EditDocument"

            Me.ShowVersionButtonItem.ButtonDescription = Label.GetLabel("@GartaNiaExplorerHelpSystem_ShowLatestVersion")
            Me.ShowVersionButtonItem.HelpPath = "ShowDocument"

            Me.VersionsButtonItem.ButtonDescription = Label.GetLabel("@Help_ShowVersions")
            Me.VersionsButtonItem.HelpPath = "DocumentVersions"

            ' Properties, Delete and Refresh use the same resource keys and HelpPath values as
            ' their contacts-tab counterparts (ABProperties, ABDelete, ABRefresh), so a change to
            ' one key affects both tabs.
            Me.PropertiesButtonItem.ButtonDescription = Label.GetLabel("@Help_Edit")
            Me.PropertiesButtonItem.HelpPath = ""

            Me.DeleteButtonItem.ButtonDescription = Label.GetLabel("@Help_DeleteSelectedObject")
            Me.DeleteButtonItem.HelpPath = ""

            Me.RefreshButtonItem.ButtonDescription = Label.GetLabel("@Help_Refresh")
            Me.RefreshButtonItem.HelpPath = ""

            Me.ViewLogButtonItem.ButtonDescription = Label.GetLabel("@Help_ViewLog")
            Me.ViewLogButtonItem.HelpPath = "ViewLog"

            'PDF
            Me.PdfButtonItem.ButtonDescription = Label.GetLabel("@Help_ClickToSeeAvailableOptions")
            Me.PdfButtonItem.HelpPath = "SendAsPDF"

            'Send as PDF
            Me.SendDocumentToPDFFileButtonItem.ButtonDescription = Label.GetLabel("@Help_SendPDFToFile")
            ' The four "send as PDF" targets (file, e-mail, clipboard, contacts) and every item in
            ' the share-PDF group below all use the "SendAsPDF" HelpPath.
            Me.SendDocumentToPDFFileButtonItem.HelpPath = "SendAsPDF"

            Me.SendDocumentToPDFEmailButtonItem.ButtonDescription = Label.GetLabel("@Help_SendPDFByEmail")
            Me.SendDocumentToPDFEmailButtonItem.HelpPath = "SendAsPDF"

            Me.SendDocumentToPDFClipboardButtonItem.ButtonDescription = Label.GetLabel("@Help_SendPDFToWindowsClipboard")
            Me.SendDocumentToPDFClipboardButtonItem.HelpPath = "SendAsPDF"

            Me.SendDocumentToPDFContactButtonItem.ButtonDescription = Label.GetLabel("@Help_SendPDFToContactsByEmail")
            Me.SendDocumentToPDFContactButtonItem.HelpPath = "SendAsPDF"

            'Share PDF
            Me.SharePdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_SharePDFViaAvailableOptions")
            Me.SharePdfButtonItem.HelpPath = "SendAsPDF"

            Me.ShowAsPdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_OpenDocsPDFVersion")
            Me.ShowAsPdfButtonItem.HelpPath = "SendAsPDF"

            Me.ConvertToPdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_ConvertToPDF")
            Me.ConvertToPdfButtonItem.HelpPath = "SendAsPDF"

            Me.CopyAsPdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_CopyPDFToLocation")
            Me.CopyAsPdfButtonItem.HelpPath = "SendAsPDF"

            Me.ComposePdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_CombinePDFFile")
            Me.ComposePdfButtonItem.HelpPath = "SendAsPDF"

            Me.CombinePdfButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_CombineSeveralDocsToPDF")
            Me.CombinePdfButtonItem.HelpPath = "SendAsPDF"

            Me.CompressPdfButtonItem.ButtonDescription = Label.GetLabel("@pdf_compress")
            Me.CompressPdfButtonItem.HelpPath = "SendAsPDF"

            'Skicka

            Me.ShareButtonItem.ButtonDescription = Label.GetLabel("@Help_ClickToSeeAvailableOptions")
            Me.ShareButtonItem.HelpPath = ""


            'Skicka fil
            Me.SaveToFileButtonItem.ButtonDescription = Label.GetLabel("@Help_SendSelectedDocumentShortcutsToFile")
            ' "SendShortcuts" is shared by the document shortcut sends here, the URL send, and the
            ' contact shortcut send group further down.
            Me.SaveToFileButtonItem.HelpPath = "SendShortcuts"

            'Skicka e-post
            Me.SendByEmailButtonItem.ButtonDescription = Label.GetLabel("@Help_SendDocumentShortcutsByEmail")
            Me.SendByEmailButtonItem.HelpPath = "SendShortcuts"

            'Kopiera till annan mapp
            Me.CopyToClipBoardButtonItem.ButtonDescription = Label.GetLabel("@Help_SendDocumentShortcutsToWindowsClipboard")
            Me.CopyToClipBoardButtonItem.HelpPath = "SendShortcuts"


            'print document shortcut
            Me.PrintButtonItem.ButtonDescription = Label.GetLabel("@Help_PrintSelectedDocument")
            Me.PrintButtonItem.HelpPath = ""

            'Skicka dokument URL
            Me.SaveToURLButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_SendShortcutURLToWindowsClipb")
            Me.SaveToURLButtonItem.HelpPath = "SendShortcuts"

            'Dokument Skickahjälp
            Me.SendNumberToClipboardButtonItem.ButtonDescription = Label.GetLabel("@ExplorerHelpSystem_SendItemNumberToWindowsclipb")
            Me.SendNumberToClipboardButtonItem.HelpPath = ""

            'Ladda ner
            Me.SendDocumentToFileButtonItem.ButtonDescription = Label.GetLabel("@Help_SendSelectedDocumentsToFile")
            ' The document send targets (file, e-mail, e-mail template, clipboard, contacts) share
            ' "SendDocument", which is kept apart from the shortcut variants above.
            Me.SendDocumentToFileButtonItem.HelpPath = "SendDocument"
            'E-post
            Me.SendDocumentToEmailButtonItem.ButtonDescription = Label.GetLabel("@Help_SendSelectedDocumentsByEmail")
            Me.SendDocumentToEmailButtonItem.HelpPath = "SendDocument"

            'Email using template
            Me.SendDocumentUsingTemplateButtonItem.ButtonDescription = Label.GetLabel("@General_SendSelectedDocumentsViaEmailTemplate")
            Me.SendDocumentUsingTemplateButtonItem.HelpPath = "SendDocument"

            'Kopiera till annal mapp
            Me.SendDocumentToClipboardButtonItem.ButtonDescription = Label.GetLabel("@Help_SendSelectedDocumentsToWindowsClipboard")
            Me.SendDocumentToClipboardButtonItem.HelpPath = "SendDocument"
            'Skicka Kontakt
            Me.SendDocumentToContactButtonItem.ButtonDescription = Label.GetLabel("@Help_SendDocumentsToContactsByEmail")
            Me.SendDocumentToContactButtonItem.HelpPath = "SendDocument"

            'Extern publicering hjälpknapp createButton
            Me.ExternalPublishButtonItem.ButtonDescription = Label.GetLabel("@Help_ClickToSeeAvailableOptions")
            Me.ExternalPublishButtonItem.HelpPath = "ExternalPublish"

            'Nyheter
            Me.ExternalPublishDocumentButtonItem.ButtonDescription = Label.GetLabel("@Help_PublishDocument")
            Me.ExternalPublishDocumentButtonItem.HelpPath = "ExternalPublish"

            Me.ExternalRepublishDocumentButtonItem.ButtonDescription = Label.GetLabel("@Help_RepublishDocument")
            Me.ExternalRepublishDocumentButtonItem.HelpPath = "ExternalPublish"

            Me.ExternalUnpublishDocumentButtonItem.ButtonDescription = Label.GetLabel("@Help_UnpublishDocument")
            Me.ExternalUnpublishDocumentButtonItem.HelpPath = "ExternalPublish"

            'Sign

            Me.RequestSigningButtonItem.ButtonDescription = Label.GetLabel("@Sign_StartSigningProcess")
            Me.RequestSigningButtonItem.HelpPath = "StartSigningProcess"

            'hjälp knapp
            Me.SigningFunctionsHelpButtonItem.HelpPath = "envelopestatus"
            ' The signing help button receives only a HelpPath here; its ribbon bar caption comes
            ' from the general help label.
            Me.SigningHelpRibbonBar.Text = Label.GetLabel("@General_Help")

            'Contacts

            'Skapa person
            Me.ABCreatePersonButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateNewPerson")
            ' The three contact creation buttons (person, company, person under company) share
            ' "CreateNewContacts".
            Me.ABCreatePersonButtonItem.HelpPath = "CreateNewContacts"

            'Skapa företag
            Me.ABCreateCompanyButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateNewCompany")
            Me.ABCreateCompanyButtonItem.HelpPath = "CreateNewContacts"

            'Skapa person till företag
            Me.ABCreatePersonToCompanyButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateNewPersonUnderExistingCompany")
            Me.ABCreatePersonToCompanyButtonItem.HelpPath = "CreateNewContacts"

            'Ny grupp
            Me.ABCreateGroupButtonItem.ButtonDescription = Label.GetLabel("@Help_LocalGroups")
            ' Group, web-user, delete-user, add-to-group, attach-group, detach-group and hide-user
            ' buttons all use "GartaNiaUsers".
            Me.ABCreateGroupButtonItem.HelpPath = "GartaNiaUsers"


            'Ny webanvändare
            'Skapa nya webbanvändare
            Me.ABCreateWebUserButtonItem.ButtonDescription = Label.GetLabel("@General_CreateNewWebUsers")
            Me.ABCreateWebUserButtonItem.HelpPath = "GartaNiaUsers"

            Me.ABDeleteUserButtonItem.ButtonDescription = Label.GetLabel("@General_DeleteUser")
            Me.ABDeleteUserButtonItem.HelpPath = "GartaNiaUsers"

            Me.AB_NewLetterMailingListButtonItem.ButtonDescription = Label.GetLabel("@General_CreateLetterMailiingList")
            Me.AB_NewLetterMailingListButtonItem.HelpPath = "LetterMerge"

            Me.ABPropertiesButtonItem.ButtonDescription = Label.GetLabel("@Help_Edit")
            Me.ABPropertiesButtonItem.HelpPath = ""

            Me.ABDeleteButtonItem.ButtonDescription = Label.GetLabel("@Help_DeleteSelectedObject")
            Me.ABDeleteButtonItem.HelpPath = ""

            Me.ABRefreshButtonItem.ButtonDescription = Label.GetLabel("@Help_Refresh")
            Me.ABRefreshButtonItem.HelpPath = ""

            Me.ABMoveButtonItem.ButtonDescription = Label.GetLabel("@Help_MoveSelectedItem")
            Me.ABMoveButtonItem.HelpPath = ""

            Me.OpenVCardButtonItem.ButtonDescription = Label.GetLabel("@Help_VCard")
            Me.OpenVCardButtonItem.HelpPath = "VCard"

            'Show company merge form
            Me.CompanyMergeButtonItem.ButtonDescription = Label.GetLabel("@Help_JoinCompanies")
            Me.CompanyMergeButtonItem.HelpPath = "JoinCompanies"

            ''Koppla person
            Me.AttachPersonButtonItem.ButtonDescription = Label.GetLabel("@Help_AttachPerson")
            Me.AttachPersonButtonItem.HelpPath = "AttachPerson"
            'Koppla till
            Me.AttachPersonButtonItem.ButtonDescription = Label.GetLabel("@Help_AttachPerson")
            Me.AttachPersonButtonItem.HelpPath = "AttachPerson"


            'Skapa Genvägskopplad PErson
            Me.ABCreateAttachCompanyButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateShortcutToCompany")
            ' Creating a shortcut-linked company and detaching from a company reuse the
            ' "AttachPerson" topic of the attach buttons above.
            Me.ABCreateAttachCompanyButtonItem.HelpPath = "AttachPerson"

            'Koppla bort
            Me.ABCreateDetachButtonItem.ButtonDescription = Label.GetLabel("@Help_UnlinkContactFromSpecificCompany")
            Me.ABCreateDetachButtonItem.HelpPath = "AttachPerson"


            'Primary Person
            Me.ABPrimaryPersonButtonItem.ButtonDescription = Label.GetLabel("@Help_PrimaryContact")
            Me.ABPrimaryPersonButtonItem.HelpPath = "PrimaryPerson"

            Me.ABShowRelatedProjectsButtonItem.ButtonDescription = Label.GetLabel("@Help_RelatedProjects")
            ' Related projects and related documents share one "RelatedFiles" topic.
            Me.ABShowRelatedProjectsButtonItem.HelpPath = "RelatedFiles"

            Me.ABShowRelatedDocumentsButtonItem.ButtonDescription = Label.GetLabel("@General_DisplayRelatedDocuments")
            Me.ABShowRelatedDocumentsButtonItem.HelpPath = "RelatedFiles"

            Me.ABAddUserToGroupButtonItem.ButtonDescription = Label.GetLabel("@Help_AddUser")
            Me.ABAddUserToGroupButtonItem.HelpPath = "GartaNiaUsers"

            ' Bifoga Grupp
            Me.ABAttachGroupButtonItem.ButtonDescription = Label.GetLabel("@Help_AttachGroupToGroup")
            Me.ABAttachGroupButtonItem.HelpPath = "GartaNiaUsers"

            'Koppla från
            'Ta bort användare från grupp
            Me.ABDetachGroupButtonItem.ButtonDescription = Label.GetLabel("@Help_DetachGroup")
            Me.ABDetachGroupButtonItem.HelpPath = "GartaNiaUsers"

            'Dolda användare
            Me.ABHideUserButtonItem.ButtonDescription = Label.GetLabel("@Help_HideUsers")
            Me.ABHideUserButtonItem.HelpPath = "GartaNiaUsers"

            Me.ABEnableDisableContactButtonItem.ButtonDescription = Label.GetLabel("@Help_DisableUser")
            Me.ABEnableDisableContactButtonItem.HelpPath = "DisableContacts"

            ' Only the description is assigned for this button; its HelpPath is left at whatever
            ' value it already had.
            Me.ABSetPropertiesForMLContactsButtonItem.ButtonDescription = Label.GetLabel("@General_SetsPropertiesOnAllContacts")
            'Sätt Egenskaper på alla kontakter

            'Användbara som ansvariga m.m. : ja nej
            'Tooltip

            Me.ABUserManageResponsibleRibbonButton.ButtonDescription = Label.GetLabel("@General_ManageUsersInPickersTooltip")
            Me.ABUserManageResponsibleRibbonButton.HelpPath = "manageusersinpickers" & ChrW(&H200B) & ChrW(&H200B) & ChrW(&H200B) & ChrW(&H200B) & ChrW(&H200B) & ChrW(&H200B) & ChrW(&H200B)

            ' ''Lista SQL-vyer på kontakter 
            Me.ABContactViewsButtonItem.ButtonDescription = Label.GetLabel("@Help_CreateSQLOnPerson")
            ' The person and company SQL-view buttons take different resource keys but the same
            ' "SqlView" topic.
            Me.ABContactViewsButtonItem.HelpPath = "SqlView"

            ' ''Lista SQL-vyer på kontakter 
            Me.ABCompanyViewsButtonItem.ButtonDescription = Label.GetLabel("@Help_SQLOnCompanies")
            Me.ABCompanyViewsButtonItem.HelpPath = "SqlView"

            ''fliken kontakter hjälpknapp email, send 
            ''Send button
            Me.ABSendButtonItem.ButtonDescription = Label.GetLabel("@Help_EmailToContact")
            ' The contact e-mail button has its own topic, separate from the shortcut send group
            ' that follows.
            Me.ABSendButtonItem.HelpPath = "SendEmailToGartaNiaContacts"

            ''Kontakt genväg Skicka ribbon 
            Me.AB_SendShortcutButtonItem.ButtonDescription = Label.GetLabel("@Help_ClickToSeeAvailableOptions")
            ' This parent and its three children (file, e-mail, clipboard) mirror the document
            ' shortcut send group and share its "SendShortcuts" topic.
            Me.AB_SendShortcutButtonItem.HelpPath = "SendShortcuts"

            Me.AB_SendShortcutToFileButtonItem.ButtonDescription = Label.GetLabel("@Help_ContactShortcutToFile")
            Me.AB_SendShortcutToFileButtonItem.HelpPath = "SendShortcuts"

            Me.AB_SendShortcutToEmailButtonItem.ButtonDescription = Label.GetLabel("@Help_SendContactShortcutByEmail")
            Me.AB_SendShortcutToEmailButtonItem.HelpPath = "SendShortcuts"

            Me.AB_SendShortcutToClipboardButtonItem.ButtonDescription = Label.GetLabel("@Help_SendContactShortcutToWindowsClipboard")
            Me.AB_SendShortcutToClipboardButtonItem.HelpPath = "SendShortcuts"

            ''Fliken sök


            Me.SearchDetailedViewButtonItem.ButtonDescription = Label.GetLabel("@Help_SearchResultsDetailedView")
            ' Detailed and list result views share "SearchOverview".
            Me.SearchDetailedViewButtonItem.HelpPath = "SearchOverview"
            Me.SearchListViewButtonItem.ButtonDescription = Label.GetLabel("@Help_DisplaySearchResultsListView")
            Me.SearchListViewButtonItem.HelpPath = "SearchOverview"

            ''''Visa alla sparade sökningar 
            Me.SearchListAllButtonItem.ButtonDescription = Label.GetLabel("@Help_ShowAllSavedSearches")
            Me.SearchListAllButtonItem.HelpPath = "SavingSearchCriteria"

            Me.PrintSearchResultsButtonItem.HelpPath = "SearchResults"
            ' Here HelpPath is assigned before the description. This description is replaced by
            ' the assignment at the end of the method, so the "@Help_PrintResultsToMSExcel" text
            ' is the one that remains.
            Me.PrintSearchResultsButtonItem.ButtonDescription = Label.GetLabel("@General_ExportResultsToExcel")

            ' Only the HelpPath is set for the statistics button; no description is assigned in
            ' this method.
            Me.SearchStatisticsButtonItem.HelpPath = "SearchResults"

            'OBS! Denna hanteras uppe vid knapparnas createButtons. Grupp: Sökresultat. HelpPath: ViewSearchResult.

            'Snabbsök
            Me.QuickSearchButtonItem.ButtonDescription = Label.GetLabel("@Help_QuickSearchForm")
            Me.QuickSearchButtonItem.HelpPath = "QuickSearch"

            'Hjälp        
            SearchHelpRibbonBar.Text = Label.GetLabel("@General_Help")
            ' Each module help button receives Text, Tooltip, a description and a HelpPath. The
            ' description passes a second looked-up label (the module name) as an extra argument
            ' to Label.GetLabel, so one "@General_Help_Description" entry serves search, OneDrive
            ' and digital post.
            SearchHelpButtonItem.Text = Label.GetLabel("@General_Help")
            SearchHelpButtonItem.Tooltip = Label.GetLabel("@General_Help")
            SearchHelpButtonItem.ButtonDescription = Label.GetLabel("@General_Help_Description", Label.GetLabel("@General_Search"))
            SearchHelpButtonItem.HelpPath = "basicmodulessearch"

            'Ribbon menu>OneDrive>Help (Include also DP distribution and sharepoint search)
            Me.OneDriveHelpRibbonBar.Text = Label.GetLabel("@General_Help")
            ' OneDrive help follows the same pattern as search help, with "@General_OneDrive" as
            ' the inserted module name.
            Me.OneDriveHelpButton.Text = Label.GetLabel("@General_Help")
            Me.OneDriveHelpButton.Tooltip = Label.GetLabel("@General_Help")
            Me.OneDriveHelpButton.ButtonDescription = Label.GetLabel("@General_Help_Description", Label.GetLabel("@General_OneDrive"))
            Me.OneDriveHelpButton.HelpPath = "onedrive"
            'Ribbon button - avancerad -> digital post
            DigitalPostHelpRibbonBar.Text = Label.GetLabel("@General_Help")
            ' Digital-post help follows the same pattern, using the distribution label as the
            ' module name and "ngDPDistribution" as the topic.
            DigitalPostHelpButtonItem.Text = Label.GetLabel("@general_help")
            DigitalPostHelpButtonItem.Tooltip = Label.GetLabel("@general_help")
            DigitalPostHelpButtonItem.ButtonDescription = Label.GetLabel("@General_Help_Description", Label.GetLabel("@General_DistributionToDigitMail"))
            DigitalPostHelpButtonItem.HelpPath = "ngDPDistribution"


            ' This runs last and overwrites the PrintSearchResultsButtonItem description set
            ' earlier, so the order of these two assignments decides which text the user sees.
            PrintSearchResultsButtonItem.ButtonDescription = Label.GetLabel("@Help_PrintResultsToMSExcel")
        End Sub

#End Region

#Region "Menu"

#Region "RibbonTabMenPanel Checker"

        ''' <summary>
        ''' Plain wrapper over the _LastUsedTab field; reading or writing it has no other side
        ''' effect.
        ''' </summary>
        Public Property LastUsedTab As RibbonTabItem
            Get
                Return _LastUsedTab
            End Get
            Set(ByVal value As RibbonTabItem)
                _LastUsedTab = value
            End Set
        End Property

        ''' <summary>
        ''' Används för att nollställa alla knappar och slippa disabla dem.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CheckRibbon()
            'Kolla vilken flik som är aktiv och hämta rätt node beroende på fliken.

            'Kolla OUTree            
            If Not Me.CurrentOUTreeExplorer Is Nothing Then
                ' Each branch skips its view when InvokeRequired is true. A call from a non-UI
                ' thread therefore falls through these checks instead of reading control state
                ' across threads.
                If Not Me.CurrentOUTreeExplorer.InvokeRequired Then
                    If Me.CurrentOUTreeExplorer.Visible Then
                        If Not Me.OUItem Is Nothing Then
                            'Kolla DocumentList
                            Me.CheckRibbonButtons(Nothing, Me.OUItem, Nothing, False)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The checks run in priority order and the first match returns. An organization tree
            ' explorer that is visible with an OUItem set wins over everything else, then the
            ' media explorer selection. With both a media selection and the media explorer
            ' visible, this earlier branch is the one taken, and it passes OUItem as well as the
            ' tree node.
            If IsMediaExplorerSelected() = True Then
                CheckRibbonButtons(Me.MediaExplorer, Me.OUItem, Me.OUTree.SelectedNode, False)
                Exit Sub
            End If

            'Kolla MediaExplorer
            If Not Me.MediaExplorer Is Nothing Then
                If Not Me.MediaExplorer.InvokeRequired Then
                    If Me.MediaExplorer.Visible Then
                        ' A visible media explorer with no selection reported passes the tree's
                        ' selected node but no OUItem.
                        CheckRibbonButtons(Me.MediaExplorer, Nothing, Me.OUTree.SelectedNode, False)
                        Exit Sub
                    End If
                End If
            End If

            'Kolla om JournalTreeExplorer är synlig
            If Not Me.JournalTreeExplorer Is Nothing Then
                If Not Me.JournalTreeExplorer.InvokeRequired Then
                    ' The journal grid counts only while its grid has focus and an OUItem exists.
                    ' A focused grid without an item falls through to the next check.
                    If Me.JournalTreeExplorer.HierarchyItemDataGridView.Focused And Not Me.OUItem Is Nothing Then
                        Me.CheckRibbonButtons(Nothing, Me.OUItem, Nothing, False)
                        Exit Sub
                    End If
                End If
            End If

            'kolla om sökresultat listan är synlig
            If Not Me._ListSearchResults Is Nothing Then
                If Not Me._ListSearchResults.InvokeRequired Then
                    ' The search result list is passed as the source together with OUItem, but
                    ' only while its grid is focused.
                    If Me._ListSearchResults.GridIsFocused And Not Me.OUItem Is Nothing Then
                        Me.CheckRibbonButtons(Me._ListSearchResults, Me.OUItem, Nothing, False)
                        Exit Sub
                    End If
                End If
            End If

            If Not Me.OUTree Is Nothing Then
                If Not Me.OUTree.InvokeRequired Then
                    ' A focused organization tree passes just its selected node. With no node
                    ' selected, control continues to the start-up page checks.
                    If Me.OUTree.Focused = True Then
                        If Not Me.OUTree.SelectedNode Is Nothing Then
                            Me.CheckRibbonButtons(Nothing, Nothing, Me.OUTree.SelectedNode, False)
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' The recently used documents list is tested before the recently used files list. When
            ' either list is active but has zero selected rows, CheckRibbonButtons is not called
            ' at all, so the ribbon keeps its previous state.
            If Not Me.StartUpPage Is Nothing AndAlso Not Me.StartUpPage.InvokeRequired AndAlso Me.StartUpPage.MostRecentlyUsedDocument.IsActive Then
                If Me.StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    CheckRibbonButtons(Me.StartUpPage, Me.OUItem, Nothing, False)
                End If
            ElseIf Not Me.StartUpPage Is Nothing AndAlso Not Me.StartUpPage.InvokeRequired AndAlso Me.StartUpPage.MostRecentlyUsedFile.IsActive Then
                If Me.StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                    CheckRibbonButtons(Me.StartUpPage, Me.OUItem, Nothing, False)
                End If
            Else
                ' Reached only when none of the views above matched; everything is passed as
                ' Nothing.
                CheckRibbonButtons(Nothing, Nothing, Nothing, False)
            End If
        End Sub

#End Region

        Public Sub RecalcRibbon(ByVal setMinimumSize As Boolean, ByVal expandRibbonAnyway As Boolean)
        End Sub

        Public Sub RecalcRibbonPanel(ByVal ribbonPanel As DevComponents.DotNetBar.RibbonPanel, ByVal ribbonBarToCollapce As DevComponents.DotNetBar.RibbonBar, ByVal setMinimumSize As Boolean, ByVal expandRibbonAnyway As Boolean, Optional ByVal fixButtonSize As Boolean = True)

            ' Child bars are recalculated only for the address and organization panels. Other
            ' panels go straight to the panel-wide layout below.
            If ribbonPanel Is Me.AddressRibbonPanel OrElse ribbonPanel Is Me.OrganizationRibbonPanel Then
                For i As Integer = ribbonPanel.Controls.Count - 1 To 0 Step -1
                    Dim ribbonBarTemp As DevComponents.DotNetBar.RibbonBar = TryCast(ribbonPanel.Controls(i), DevComponents.DotNetBar.RibbonBar)
                    If ribbonBarTemp IsNot Nothing Then
                        ' Bars with a non-Nothing Tag are skipped, so setting a Tag on a RibbonBar
                        ' excludes it from this per-bar recalculation.
                        If ribbonBarTemp.Tag Is Nothing Then
                            Call ribbonBarTemp.RecalcLayout()
                        End If
                    End If
                Next
            End If

            ' The panel is laid out and repainted before the main ribbon recalculates, so the
            ' ribbon works from the panel's updated bar sizes.
            ribbonPanel.PerformLayout()
            ribbonPanel.Refresh()
            Me.MainRibbon.RecalcLayout()
            Me.MainRibbon.Refresh()

        End Sub

        'Skickar in menuId
        Private Shared Function UserDefinedMenuButton_CheckNeedRefeelSubItemsByMenu(ByVal itemContainer As DevComponents.DotNetBar.ItemContainer, ByVal menu As UserDefinedMenu, ByVal buttonName As String) As Boolean

            ' An empty or missing button name returns True before the menu is inspected, so
            ' callers are told to refill whenever no button name is supplied.
            If String.IsNullOrEmpty(buttonName) Then
                Return True
            End If
            ' A missing menu, or a menu with no list items, returns False: there is nothing to
            ' refill with.
            If menu Is Nothing OrElse menu.ListItems.Count = 0 Then 'Om menuId = 0 så görs det något annat
                Return False
            End If

            ' The value -1 stands for "no stored id". When no matching button, or no integer Tag,
            ' is found, the final comparison is against -1. It then returns True for any menu
            ' whose MenuId is not -1.
            Dim userDefinedMenuButtonMenuId = -1


            If itemContainer Is Nothing OrElse itemContainer.SubItems.Count = 0 Then
                Return False
            End If

            ' Sub-items are scanned in order and the first GartaNiaRibbonButton whose Name equals
            ' buttonName ends the search, whether or not it carries an id.
            For i As Integer = 0 To itemContainer.SubItems.Count - 1
                Dim Item = itemContainer.SubItems.Item(i)
                If Item IsNot Nothing AndAlso TypeOf Item Is GartaNia.Client.GartaNiaRibbonButton Then
                    Dim userDefinedMenuButton = TryCast(Item, GartaNia.Client.GartaNiaRibbonButton)

                    If userDefinedMenuButton IsNot Nothing Then
                        If userDefinedMenuButton.Name = buttonName Then
                            If userDefinedMenuButton.Tag Is Nothing OrElse Not TypeOf userDefinedMenuButton.Tag Is Integer Then
                                'Om men:knappen sparar inte id:t på senast valda menyn
                                Exit For
                            Else
                                'Om man sparar id:t på senast valda menyn (för den klassiska knappen)
                                Int32.TryParse(userDefinedMenuButton.Tag.ToString, userDefinedMenuButtonMenuId)
                                ' The Tag has already been checked to hold an Integer, so parsing
                                ' its ToString always succeeds. For example, a Tag of 5 yields
                                ' userDefinedMenuButtonMenuId = 5.
                                Exit For
                            End If
                        End If
                    End If

                End If
            Next

            ' The function returns True when the stored id differs from the menu's id. Example:
            ' Tag 5 with MenuId 5 gives False (no refill); Tag 5 with MenuId 7 gives True.
            Return userDefinedMenuButtonMenuId <> menu.MenuId

        End Function


        'Alla ribbon-flikar har ett ItemContainer med bottenknapp som förändrar layout orientation.
        Public Shared Sub ExpandRibbonBar(ByVal ribbonBar As DevComponents.DotNetBar.RibbonBar, ByVal setMinimumSize As Boolean, Optional ByVal needFixButtonSize As Boolean = True)

            ' The width is built up from the visible items plus margins. Example: two visible
            ' buttons 40 and 60 wide with Margin.All = 3 give 40+3+60+3 = 106, plus 2×3 = 112.
            ' Padding.All returns -1 when the four margins differ, which would lower each added
            ' amount by one.
            Dim totalWidth As Integer = 0

            Dim item As Object = Nothing
            ' Items are visited from last to first. The sum does not depend on the order, but
            ' hidden items are shrunk in the same pass.
            For i As Integer = ribbonBar.Items.Count - 1 To 0 Step -1
                item = ribbonBar.Items.Item(i)
                'För att lösa 21435 flyttar de flesta knappar till en itemContainer. Subitems till Itemcontainer är inte synliga men expandera har loopat igenom dessa allt för många gånger.
                'Detta creates ett dödläge, kasta fel vid skifta flikar.
                If TypeOf item Is DevComponents.DotNetBar.ItemContainer Then
                    ' Only ItemContainer and ButtonItem entries are measured. Any other item type
                    ' adds nothing to totalWidth.
                    Dim itemContainer As DevComponents.DotNetBar.ItemContainer = CType(item, DevComponents.DotNetBar.ItemContainer)
                    If itemContainer.Visible Then

                        ' Vertical and horizontal containers are measured by different helpers.
                        ' Each returned width adds one margin, the same as a button.
                        If itemContainer.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical Then
                            totalWidth += ExpandItemContainer(itemContainer) + ribbonBar.Margin.All
                        Else
                            totalWidth += ExpandGorizontalItemContainer(itemContainer) + ribbonBar.Margin.All
                        End If

                    Else
                        ' Hidden containers are shrunk to zero, minimum size first, so that they
                        ' take no space in the bar's layout.
                        itemContainer.MinimumSize = New Size(0, 0)
                        itemContainer.Size = New System.Drawing.Size(0, 0)
                        itemContainer.Refresh()
                    End If

                ElseIf TypeOf item Is DevComponents.DotNetBar.ButtonItem Then
                    Dim button As DevComponents.DotNetBar.ButtonItem = TryCast(item, DevComponents.DotNetBar.ButtonItem)

                    If button.Visible Then
                        ' FixButtonSize runs before the width is read, so the added width reflects
                        ' the adjusted button size when needFixButtonSize is True.
                        If needFixButtonSize Then

                            FixButtonSize(button)
                        End If
                        totalWidth += button.Size.Width + ribbonBar.Margin.All
                    Else
                        ' Hidden buttons get both Size and FixedSize set to zero, so a fixed size
                        ' cannot keep reserving space.
                        button.Size = New System.Drawing.Size(0, 0)
                        button.FixedSize = New System.Drawing.Size(0, 0)
                    End If
                End If
            Next

            ' Two extra margins are added for the bar's outer edges.
            totalWidth += (ribbonBar.Margin.All * 2)

            If setMinimumSize Then
                ' The minimum is cleared first so the bar can shrink below its previous minimum.
                ' It is then pinned to the new width, with height 0 left unconstrained.
                ribbonBar.MinimumSize = New Size(0, 0)
                If ribbonBar.Size.Width <> totalWidth Then
                    ribbonBar.Size = New System.Drawing.Size(totalWidth, ribbonBar.Size.Height)
                End If
                ribbonBar.MinimumSize = New Size(ribbonBar.Size.Width, 0)

            End If
            ' MaximumSize and Size are set whether or not setMinimumSize is True, so the bar
            ' always ends up exactly totalWidth wide at its current height.
            ribbonBar.MaximumSize = New Size(totalWidth, ribbonBar.Size.Height)
            ribbonBar.Size = New System.Drawing.Size(totalWidth, ribbonBar.Size.Height)
            ribbonBar.Refresh()
            ' The cached content size is reset before RecalcLayout, so the layout is computed from
            ' the new width instead of a stale cached measurement.
            ribbonBar.ResetCachedContentSize()
            ribbonBar.RecalcLayout()
            ribbonBar.ResumeLayout()
            ribbonBar.Refresh()

        End Sub

#End Region

    End Class
End Namespace
