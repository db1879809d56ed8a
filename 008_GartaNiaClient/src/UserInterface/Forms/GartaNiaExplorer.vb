' Holds the state of the client's main explorer form: the explorers and filter views hosted in its
' tabs, its ribbon buttons, and the bookkeeping for search, drag and drop, alerts and
' offline-document loading. It also declares three shell32 functions for reading files dropped
' from the Windows shell. The form inherits FormBase and implements IMessageFilter, so once it is
' registered with Application.AddMessageFilter it sees queued window messages before they are
' dispatched. Most controls are WithEvents fields, so methods with Handles clauses on them follow
' whichever object is assigned to the field. Shared members keep one value for every instance of
' the form, so a flag set on an earlier instance is read by a later one.
#Region " Imports "

Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports Microsoft.Win32
Imports System.Data.Common
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports System.Messaging

Imports CommonEnums
Imports CommonEnums.GlobalEnums
Imports CommonClasses

Imports Functions

Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.Agenda
Imports GartaNia.Client.UserInterface.Journal
Imports GartaNia.Client.UserInterface.Signing
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.UserInterface.Feature
Imports GartaNia.Client.UserInterface.Setting
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.ExplorerControls
Imports GartaNia.Client.UserInterface.DigitalPost
Imports GartaNia.Client.UserInterface.MailList
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.Portal
Imports DotNetBarRibbonHandler

Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Client.UI.GartaniaTreeView


Imports GartaNia.Client.UserInterface.Security

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Structures
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Synchronize
Imports GartaNia.Client.UserInterface.Forms.FormExchange
Imports Extensions.Mapping

Imports GartaNia.Client.UserInterface.Journal.JournalResponsibleDate
Imports GartaNia.Client.UserInterface.Portal.PortalItemExplorer
Imports GartaNia.Client.UserInterface.Forms.ExternalPublish
Imports GartaNia.Client.UserInterface.BaseClasses

Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.UserInterface.Agenda.AgendaExplorer
Imports DotNetBarRibbonHandler.RibbonCommandClass
Imports System.Runtime.InteropServices

#End Region

Namespace UserInterface.Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "Agenda Browser Explorer"

        ''' <summary>
        ''' Because the field is WithEvents, assigning a new browser detaches Handles-bound methods
        ''' from the old instance and attaches them to the new one. Setting it to Nothing detaches
        ''' them all.
        ''' </summary>
        Friend WithEvents AgendaBrowser As AgendaBrowser

#End Region

#Region "Properties"

#End Region

#Region "CONSTANTS"


        ''' <remarks>If a new number is exceeded the text changes and will show 99+ </remarks>
        Private Const MAX_NOTIFICATION_MARK_NUMBER As Integer = 99

#End Region


#Region "AlertBackgroundWorker"

        ''' <summary>
        ''' List of Alerts which must be shown on the Windows desktop
        ''' </summary>
        ''' <remarks></remarks>
        Private _DesktopAlerts As GartaNiaObjectList(Of AlertDesktopItem)

#End Region

#Region "GartaniaDriveFolder"

        ''' <summary>
        ''' List of paths for <see cref="OrganizationalUnit"></see> with wrong paths for <see cref="Functions.SYSTEM_OBJECT.DSFolder.Get()">Gartania Drive</see>
        ''' </summary>
        ''' <remarks></remarks>
        Private _ListWrongWatchFolder As List(Of String)

#End Region

#Region "Digital Post Explorer"

        ''' <summary>
        ''' The field has the same name as its type, so inside this class an unqualified
        ''' DigitalPostExplorer in an expression means this field, not the type.
        ''' </summary>
        Friend WithEvents DigitalPostExplorer As DigitalPostExplorer

        ''' <summary>
        ''' Filter View for Filters in Digital Post Explorer Tabpage
        ''' </summary>
        ''' <remarks></remarks>
        Friend WithEvents _DigitalPostFilterView As DigitalPost.FilterView

#End Region

#Region "MouseDownRedirectStopList"

        ''' <summary>
        ''' List of controls inside control containers where mouse down events redirection to the parent control must be not performed
        ''' </summary>
        ''' <remarks></remarks>
        Private _MouseDownRedirectStopList As List(Of Control)

#End Region


#Region " Declarations "


        'Variable needed to get possibility create debugging conditions
        Private Const DocumentAreaTableLayoutPanel_NeedDebug As Boolean = False

#End Region

#Region " Declaration of delegates "

        ''' <summary>
        ''' Starts as Nothing, so any code that reads it before a file is assigned has to allow for
        ''' no current file.
        ''' </summary>
        Private _CurrentFile As Fundamentals.Model.File

#End Region

#Region "MediaExplorer"


#End Region

#Region "SigningExplorerNew"
        ''' <summary>
        ''' The new Ribbon Explorer for Signings - all displayed Signings for the current User.
        ''' </summary>
        ''' <remarks></remarks>
        Friend WithEvents _SigningExplorerNew As EnvelopeExplorer

        ''' <summary>
        ''' Filter View for Filters in Signing Explorer Tabpage
        ''' </summary>
        ''' <remarks></remarks>
        Friend WithEvents _SigningFilterView As Signing.FilterView

#End Region

        ''' <summary>
        ''' Nothing until a parent unit is assigned, so code that uses it must handle the case where
        ''' no parent has been chosen yet.
        ''' </summary>
        Private _AutomaticFileCreation_ParentOU As OrganizationalUnit

        ''' <summary>
        ''' If TRUE should show for new document the SharedProperty form
        ''' </summary>
        ''' <remarks></remarks>
        Private _ActivateSharedPropertyForm As Boolean


        ''' <summary>
        ''' if True started GartaNia explorer form from logging form
        ''' </summary>
        ''' <remarks></remarks>
        Private _CalledFromLoggingForm As Boolean

        ''' <summary>
        ''' if True the Template Explorer form should not be created
        ''' </summary>
        ''' <remarks></remarks>
        Private _DoNotCreateNewTemplateExploreForm As Boolean

#Region "Property"

        ''' <summary>
        ''' Indicate that Work OffLine documents processing must be started
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared LoadingDNO As Boolean
        ''' <summary>
        ''' Indicate that all work Offline documents already initialized
        ''' </summary>
        ''' <remarks></remarks>
        Private _DNOProcessed As Boolean
#End Region

#Region " Timer"
        ''' <summary>
        ''' Timer which is used to show GartaNiaExplorer in front of Outlook window 
        ''' that was the active window whin icon in system tray was clicked
        ''' In order to fix the Scenario:
        ''' 1. Open Outlook and GartaNia client
        ''' 2. Focus into GartaNia client and close it
        ''' 3. Now click of the icon in ststem tray brings GartaNia client to top of Outlook which is bad
        ''' </summary>
        ''' <remarks></remarks>
        Private timerFront As System.Windows.Forms.Timer

#Region " ClearDocumentByDNOTimer "
#End Region

#End Region

#Region " Declarations of global variables "


#Region " Property "


#End Region

#Region " Controls and state "

        ''' <summary>
        ''' The Search qualifier names the type in the Search namespace, as distinct from this field
        ''' of the same name. The field stays Nothing until a form is assigned.
        ''' </summary>
        Private AddressBookSearchForm As Search.AddressBookSearchForm
        Private _ABPermission As ClientObjects.Permission
        Private _CheckABRibbonButtonsManager As General.ExecutingManager
        Friend WithEvents DnDImagePanel As Panel
        Friend WithEvents DnDPictureBox As PictureBox
        Friend WithEvents DnDInfoLabelPanel As Panel
        Friend WithEvents DnDInfoLabel As DevComponents.DotNetBar.Controls.ReflectionLabel
        ''' <summary>
        ''' Both flags default to False. They are independent Booleans, so both can be True at once
        ''' unless the code that sets them keeps them exclusive.
        ''' </summary>
        Private IsOneFileDnD As Boolean
        Private IsFolderDnD As Boolean
        ''' <summary>
        ''' A Public Const is copied into the compiled code of every project that uses it, so
        ''' changing this value also requires rebuilding those projects.
        ''' </summary>
        Public Const SEND_TO_TERM As String = "SendTo"
        ''' <summary>
        ''' The value 8 matches the Ctrl bit of DragEventArgs.KeyState. For example, a KeyState of 9
        ''' (left button 1 plus Ctrl 8) gives 9 And 8 = 8, which is nonzero, so Ctrl counts as held.
        ''' </summary>
        Private Const CtrlPressed As Integer = 8
        ''' <summary>
        ''' The value 4 matches the Shift bit of DragEventArgs.KeyState. With the left button and
        ''' Shift down, KeyState is 5, and 5 And 4 = 4, so Shift counts as held.
        ''' </summary>
        Private Const ShiftPressed As Integer = 4
        Private AutoScrollMRUFileExplorer As MostRecentlyUsedFile
        Private _dropTarget As AsyncDropTarget
        Private _SearchMailListUserPreferences As SearchMailListUserPreferences
        ''' <summary>
        ''' The id defaults to 0 and the name to Nothing. They are two separate fields, so code that
        ''' changes one has to change the other to keep them describing the same view.
        ''' </summary>
        Private _SearchResultViewId As Integer
        Private _SearchResultViewName As String
        Private _LastSearch As Fundamentals.Model.Search
        Private _SupressSearchOnSearchCriteriaTypeChange As Boolean
        Private Const OUTLOOK_COLOR_STYLE_NAME As String = "OutlookColorStyleName"
        ''' <summary>
        ''' Inside this class the name TaskList refers to this field, so the task-list model type
        ''' has to be written with its full namespace, as on the dictionary field below.
        ''' </summary>
        Friend WithEvents TaskList As Task.TaskExplorer
        Friend WithEvents AlertExplorer As Alert.AlertExplorer
        Friend WithEvents NotificationExplorer As Task.NotificationExplorer
        ''' <summary>
        ''' Keyed by an Integer. The field starts as Nothing, so the dictionary must be created
        ''' before the first lookup or add.
        ''' </summary>
        Private _CasheTaskListDictionary As GartaNiaDictionary(Of Integer, Fundamentals.Model.Notification.TaskList)
        ''' <summary>
        ''' This is nullable: Nothing means not yet decided, which is different from an explicit
        ''' False. Read it with HasValue or GetValueOrDefault, because Value throws
        ''' InvalidOperationException while it is Nothing.
        ''' </summary>
        Private _IgnorePermissionsForShortcuts As Boolean?
        Private _LastSelectedFileNumber As String
        ''' <summary>
        ''' Follows the same three-state rule as _IgnorePermissionsForShortcuts: Nothing, True or
        ''' False.
        ''' </summary>
        Private _Debug_CheckRibbonButtons_NeedTrack As Boolean?
        ''' <summary>
        ''' Because it is Shared, one list serves every instance of the form, and it stays Nothing
        ''' until some code creates it.
        ''' </summary>
        Private Shared NodeTypeListForCompare As List(Of Fundamentals.Enums.NodeType)
        ''' <summary>
        ''' This is the container for non-visual components in the standard designer pattern.
        ''' Disposing the container disposes every component added to it.
        ''' </summary>
        Private components As System.ComponentModel.IContainer
        ''' <summary>
        ''' The ribbon buttons from here down are WithEvents, so their Handles clauses bind by field
        ''' name. Renaming a field without updating the Handles clauses that refer to it stops the
        ''' project compiling.
        ''' </summary>
        Friend WithEvents SendDocumentUsingTemplateButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToClipboardButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToEmailButtonItem As GartaNiaRibbonButton
        Friend WithEvents ExternalPublishButtonItem As GartaNiaRibbonButton
        Friend WithEvents ExternalPublishDocumentButtonItem As GartaNiaRibbonButton
        Friend WithEvents ExternalRepublishDocumentButtonItem As GartaNiaRibbonButton
        Friend WithEvents ExternalUnpublishDocumentButtonItem As GartaNiaRibbonButton
        Friend WithEvents SharePdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToPDFFileButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToPDFEmailButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToPDFClipboardButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendDocumentToPDFContactButtonItem As GartaNiaRibbonButton
        Friend WithEvents ShowAsPdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents ConvertToPdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents CopyAsPdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents ComposePdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents CombinePdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents CompressPdfButtonItem As GartaNiaRibbonButton
        Friend WithEvents PdfUAButtonItem As GartaNiaRibbonButton
        Friend WithEvents SaveToURLButtonItem As GartaNiaRibbonButton
        Friend WithEvents NewWorkflowFormButtonItem As GartaNiaRibbonButton
        Friend WithEvents SignwithNemIDButtonItem As GartaNiaRibbonButton
        Friend WithEvents SignwithBankIDButtonItem As GartaNiaRibbonButton
        Friend WithEvents SignelectronicallyButtonItem As GartaNiaRibbonButton
        Friend WithEvents CreateAndSendFormButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendFormButtonItem As GartaNiaRibbonButton
        Friend WithEvents QuickSearchButtonItem As GartaNiaRibbonButton
        Friend WithEvents ControlContainerItem6 As ControlContainerItem
        Friend WithEvents OrganizationSearchItemContainer2 As ItemContainer
        Friend WithEvents SendNumberToClipboardButtonItem As GartaNiaRibbonButton
        Friend WithEvents EmptySpaceLabelItem1 As LabelItem
        Friend WithEvents EmptySpaceLabelItem2 As LabelItem
        Friend WithEvents PrintButtonItem As GartaNiaRibbonButton
        ''' <summary>
        ''' These three are typed as the plain DotNetBar ButtonItem rather than
        ''' GartaNiaRibbonButton, so members specific to GartaNiaRibbonButton need a cast. The same
        ''' applies to the two ButtonItems further down.
        ''' </summary>
        Friend WithEvents PortalLinkToCBButton As ButtonItem
        Friend WithEvents PortalLocatorToWCButtonItem As ButtonItem
        Friend WithEvents PortalLocatorToContactButtonItem As ButtonItem
        Friend WithEvents PortalLinkToContactButton As GartaNiaRibbonButton
        Friend WithEvents PortalPDFLinkToCBButton As GartaNiaRibbonButton
        Friend WithEvents PortalPDFLinkToContactButton As GartaNiaRibbonButton
        Friend WithEvents UploadNewVersionButtonItem As GartaNiaRibbonButton
        Friend WithEvents VersionsFormButtonItem As GartaNiaRibbonButton
        Friend WithEvents ChangeToPublishDraftRibbonButton As GartaNiaRibbonButton
        Friend WithEvents PublishVersionRibbonButton As GartaNiaRibbonButton
        Friend WithEvents SearchPanelEx As PanelEx
        Friend WithEvents MainTableLayoutPanel As TableLayoutPanel
        Friend WithEvents TopTableLayoutPanel As TableLayoutPanel
        Friend WithEvents ABCreateCompanyFromCVRButtonItem As GartaNiaRibbonButton
        Friend WithEvents SendToOneDriveButtonItem As GartaNiaRibbonButton
        Friend WithEvents OneDriveFolderRibbonBar As RibbonBar
        Friend WithEvents OneDriveFolderImportToGartaNiaButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveFolderUpdateOneDriveButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveFolderUpdateGartaNiaButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveHelpRibbonBar As RibbonBar
        Friend WithEvents OneDriveHelpButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveFunctionsRibbonBar As RibbonBar
        Friend WithEvents OneDriveDocumentRibbonBar As RibbonBar
        Friend WithEvents OneDriveDocumentSaveToGartaNiaButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentSaveLinkToGartaNiaButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentShareButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentOpenLinkInOneDriveButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentCopyLinkToClipboardButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentSendLinkByEmailButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentUpdateOneDriveButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentUpdateGartaNiaButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveDocumentUnpublishButton As GartaNiaRibbonButton
        Friend WithEvents OneDriveRefreshButton As GartaNiaRibbonButton
        Friend WithEvents DigitalPostRibbonPanel As RibbonPanel
        Friend WithEvents DigitalPostRibbonTabItem As RibbonTabItem
        Friend WithEvents DigitalPostPanel As NavigationPanePanel
        Friend WithEvents DigitalPostButtonItem As GartaNiaRibbonButton
        Friend WithEvents DigitalPostHelpRibbonBar As RibbonBar
        Friend WithEvents DigitalPostDigitalPostRibbonBar As RibbonBar
        Friend WithEvents DigitalPostNewShipmentButtonItem As GartaNiaRibbonButton
        Friend WithEvents SeeVideosButtonItem As ButtonItem
        Friend WithEvents PortalLinkButtonItem As ButtonItem
        Friend WithEvents MediaTabItem As RibbonTabItem
        Friend WithEvents MediaRibbonPanel As RibbonPanel
        Friend WithEvents Media_CreateRibbonBar As RibbonBar
        Friend WithEvents Media_CreateFolderButton As GartaNiaRibbonButton
        ''' <summary>
        ''' Public and Shared, so one selected button is seen by every instance and by any caller.
        ''' It starts as Nothing.
        ''' </summary>
        Public Shared SelectedControl As GartaNiaRibbonButton
        Private TransferedParentFileControlSearchPanel As PanelEx
        ''' <summary>
        ''' Shared across all instances and False until some code sets it.
        ''' </summary>
        Public Shared MouseIsOutOfForm As Boolean
        Public Shared StyleCommandExist As Boolean
        Private JournalListItem As Fundamentals.Model.HierachyItems.HierarchyItem
        ''' <summary>
        ''' Inside this class an unqualified Notification in an expression means this field. Members
        ''' of the Fundamentals.Model.Notification namespace are therefore written with that prefix,
        ''' as on the task-list dictionary above.
        ''' </summary>
        Private Notification As Fundamentals.Model.Notification.Notification
        Private DocumentFlow As Fundamentals.Model.DocumentFlow
        Friend WithEvents JournalTreeExplorer As UserInterface.HierarchyItemExplorer
        Friend WithEvents MailListDocumentExplorer As OU.OUTreeExplorer
        Friend WithEvents EPElementsExplorer As ExternalPublish.ExternalPublishedElementsExplorer
        Friend WithEvents SettingExplorer As SettingExplorer
        Friend WithEvents AgendaExplorer As UserInterface.AgendaExplorer
        ''' <summary>
        ''' These three strings start as Nothing, so any check on them must handle Nothing as well
        ''' as assigned text.
        ''' </summary>
        Private ItemNumber As String
        Private ActionType As String
        Private ObjectType As String
        ''' <summary>
        ''' The DNO parent and template ids default to 0, and the parent type defaults to its enum's
        ''' zero value. An unset field therefore cannot be told apart from one explicitly set to
        ''' zero.
        ''' </summary>
        Private DNOParentId As Integer
        Private DNOParentType As Fundamentals.Enums.NodeType
        Private DNOTemplateId As Integer
        Private _RecordId As String
        ''' <summary>
        ''' The record id and this version id are Strings, unlike the Integer DNO ids above, so
        ''' comparing them with numeric ids needs a conversion.
        ''' </summary>
        Private DocumentVersionId As String
        ''' <summary>
        ''' Declared Friend, so any class in the same assembly can read or set it. It defaults to
        ''' False.
        ''' </summary>
        Friend IsFirstInstance As Boolean
        Private HierarchyItems As GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
        ''' <summary>
        ''' 28 (hex 1C) is the Windows WM_ACTIVATEAPP message, sent when the active window changes
        ''' between applications. Its wParam is nonzero when this application is being activated and
        ''' zero when it is being deactivated. Compare Message.Msg against this constant.
        ''' </summary>
        Public Const WM_ACTIVATEAPP As Integer = 28
        Private SearchContactList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.Contact)
        ''' <summary>
        ''' These are public fields rather than properties, so any caller can replace the preference
        ''' objects directly and no change notification is raised.
        ''' </summary>
        Public AddressBookPreferences As AddressBookUserPreferences
        Public TaskPreferences As TaskUserPreferences
        Private AlertNotificationContainer As Alert.AlertNotificationContainer
        Friend WithEvents _SearchFilterFlowControl As Search.SearchFilterFlowControl
        Private _LocateInOUInProgress As Boolean
        Private _SuppressSearch As Boolean
        ''' <summary>
        ''' FormWindowState defaults to Normal (value 0), so if nothing is ever stored here,
        ''' restoring from it gives Normal rather than Minimized or Maximized.
        ''' </summary>
        Private _OfflineGartaNiaWindowState As FormWindowState
        ''' <summary>
        ''' Nullable: Nothing means not yet read, which is distinct from an explicit False.
        ''' </summary>
        Private _IsExplorerViewUserSetting As Boolean?
        Private _GlobalMenu As Fundamentals.Model.Menu.UserDefinedMenu
        ''' <summary>
        ''' Follows the same three-state rule: check HasValue before reading Value.
        ''' </summary>
        Private _EnableCustomViews As Boolean?
        ''' <summary>
        ''' Visual Basic names ignore case, so SuperToolTip and the type SuperTooltip are the same
        ''' identifier. In expressions inside this class the name means this field.
        ''' </summary>
        Private SuperToolTip As SuperTooltip

#End Region

#Region "Background Worker"

        ''' <summary>
        ''' Shared worker to load the setting form
        ''' </summary>
        ''' <remarks></remarks>
        Friend Shared WithEvents SettingBackgroundWorker As System.ComponentModel.BackgroundWorker

        ''' <summary>
        ''' Shared worker reference to Indicate the Setting Form Node can be loaded
        ''' </summary>
        ''' <remarks>It must be shared, because it is filled in earlier created copy of this class</remarks>
        Public Shared SettingBackgroundWorker_CanWork As Boolean 'LOADSETTING

#End Region

        ''' <summary>
        ''' Defaults to False and keeps its value until code changes it explicitly.
        ''' </summary>
        Private _ForceClose As Boolean

#Region "CustomBackgroundWorker"
#End Region

#End Region

#Region " Managesearches using multiple favourites"

        ''' <summary>
        ''' Server UserAD to show feature advertisement for current User
        ''' </summary>
        ''' <remarks></remarks>
        Private ServerFeatureAdControl As ServerFeatureAd

#End Region

#Region "FavouriteView"
        Friend WithEvents FavViewMenuItem As DevComponents.DotNetBar.ButtonItem

        ''' <summary>
        ''' All six view items are WithEvents, so one handler can list all of their Click events in
        ''' a single Handles clause.
        ''' </summary>
        Friend WithEvents FavViewAllButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents FavViewBusButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents FavViewArchButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents FavViewCasesButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents FavViewFoldersButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents FavViewDocsButtonItem As DevComponents.DotNetBar.ButtonItem

#End Region

#Region " Shell drag and drop "

        ''' <summary>
        ''' Passing True registers the window so the shell sends it WM_DROPFILES when files are
        ''' dropped on it, and passing False stops this. The hwnd must be the form's Handle, which
        ''' exists only after the window handle has been created.
        ''' </summary>
        Private Declare Ansi Function DragAcceptFiles Lib "shell32.dll" (ByVal hwnd As IntPtr, ByVal accept As Boolean) As Long
        ''' <summary>
        ''' Passing -1 as ifile returns the number of dropped files; for example, with three files
        ''' it returns 3, and the valid indexes are 0 to 2. Passing Nothing as fname returns the
        ''' path length without its terminating null, so the buffer needs that length plus 1.
        ''' Because of the Ansi declaration, the StringBuilder is filled with ANSI characters.
        ''' </summary>
        Private Declare Ansi Function DragQueryFile Lib "shell32.dll" (ByVal hdrop As IntPtr, ByVal ifile As Integer, ByVal fname As StringBuilder, ByVal fnsize As Integer) As Integer
        ''' <summary>
        ''' Frees the drop handle. Call it once, after the last DragQueryFile on that handle,
        ''' because the handle is invalid afterwards.
        ''' </summary>
        Private Declare Ansi Sub DragFinish Lib "Shell32.dll" (ByVal hdrop As IntPtr)

#End Region


    End Class

End Namespace
