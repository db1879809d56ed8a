Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports CommonClassesFW
Imports CommonEnums
Imports System.Linq
Imports GartaNia.Client.Common
Imports GartaNia.Client.CustomViews
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.DotNetBar
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Communication
Imports GartaNia.Fundamentals.GartaniaExplorer
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.GUI
Imports GartaNia.Fundamentals.Localization
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Calculation
Imports GartaNia.Fundamentals.Model.GartaNiaBrowserObjects
Imports GartaNia.Fundamentals.Model.Interfaces
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Searching
Imports GartaNia.Fundamentals.Model.SerchItem
Imports GartaNia.Fundamentals.Model.Taxonomy
Imports GartaNia.Fundamentals.Model.Tree
Imports GartaNia.Fundamentals.Structures
Imports GartaNia.Functions
Imports GartaNia.Functions.TreeViewDragEvents
Imports GartaNia.Client.UserInterface.Forms.GartaNiaExplorerInternal
Imports GartaNia.Client.Assistant.AssistantClasses
Imports GartaNia.Client.UserInterface.ApplicationControls
Imports FormControlsWrapper = GartaNia.Client.ApplicationContext.FormControlsWrapper
Imports GartaNia.Client.Assistant.OpenXMLIntegration
Imports GartaNia.Client.Document
Imports GartaNia.Client.MailMerge
Imports GartaNia.Client.UserInterface.ExternalPublishing
Imports GartaNia.Client.Documents
Imports GartaNia.Client.DocumentOwner
Imports GartaNia.Fundamentals.Cashing
Imports GartaNia.Fundamentals.Model.Tree.TreeFactory
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports ContactHelperFunctions = TaxonomyHelperFunctions.ContactHelperFunctions
Imports Contractors.ClientLib
Imports DevComponents.AdvTree
Imports GartaNia.Aspose
Imports GartaNia.Client.OneDrive
Imports System.Drawing
Imports GartaNia.Client.UserInterface.Email
Imports GartaNia.Client.Signing
Imports GartaNia.Client.UI.GartaniaTreeView

#Region " Explorer "


Namespace UserInterface.Forms

    ''' <summary>
    '''   Main form of application.
    ''' </summary>
    Partial Public Class GartaNiaExplorer : Inherits BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " deklarations "

#Region " variables "


        Public GartaniaDriveContentChanged As Boolean = True ' file folder sync between client and server is needed
        Private ReadOnly GartaniaDriveLockObject As Object = New Object

        Private _ActivateTemplateExplorer As Boolean = False

        Private _DoNotActivateExplorer As Boolean = False

        ''' <summary>
        '''   Used by logging window for logging now
        ''' </summary>

        ''' <summary>
        '''   if OU tree or explorer has got focus after last tab click
        ''' </summary>
        Private _FocusOuTree As Boolean = False

        ''' <summary>
        '''   if explorer has got focus after last tab click
        ''' </summary>
        Private _FocusOUTreeExplorer As Boolean = False

        ''' <summary>
        ''' The organisation tab is the starting value until another tab is used.
        ''' </summary>
        Private _LastUsedTab As DevComponents.DotNetBar.RibbonTabItem = OrganisationTab

#Region " currently used ribbon bars "


        Private AllTab_CheckedChanged_ProcessingFlag As Boolean = False

#End Region

#End Region

        ''' <summary>
        ''' Starts empty and is filled per dependence entry. A key can be added only once, so
        ''' repeated entries must update the existing value.
        ''' </summary>
        Friend GroupDependenceList As Dictionary(Of DependenceEntry, UseStatus) =
                                          New Dictionary(Of DependenceEntry, UseStatus)


        Friend LetterMailingListDependenceList As Dictionary(Of DependenceEntry, UseStatus) =
                                                       New _
                                                       Dictionary(Of DependenceEntry, UseStatus)

        Friend ContactDependenceList As Dictionary(Of DependenceEntry, Boolean) =
                                             New Dictionary(Of DependenceEntry, Boolean)

        Private DefaultCompanyIcon As Image = My.Resources.company_16x16

        Private DefaultCompanyShortcutIcon As Image = Images.GetBitmap(Fundamentals.Enums.Images.company, ImageResolution.Small)

        Private DefaultPersonIcon As Image = My.Resources.User_16x16

        Public DefaultPrimaryPersonIcon As Image = My.Resources.User1_Preferences_16x16

        Private DefaultPersonShortcutIcon As Image = Images.GetBitmap(Fundamentals.Enums.Images.person, ImageResolution.Small)

        Private LettermailingFilter_CheckedIcon As Image = My.Resources.User_16x16

        ''' <summary>
        ''' The unchecked filter icon is a black-and-white copy of the checked icon.
        ''' </summary>
        Private LettermailingFilter_UnCheckedIcon As Image = ImageHelperFunctions.Image.ConvertToBlackAndWhite(My.Resources.User_16x16, False)

        Private _AB_RefreshAllowed As Boolean = True


        Private _AB_IsLocked As Boolean = False

        Public ExtensionsMergedAutomatically As Boolean = False

        Public OpenImportWizard As Boolean = True

        Public ShiftPressedBeforeMsgBox As Boolean = False


#Region " drag and drop "

        ' in some cases (change event, drop event) we need to disable drag over
        Public CancelDragOver As Boolean = False
        Public ShowMsgAboutExtensionChange As Boolean = False
#Region "Explorer AutoScroll on D&D outside Explorer"

        Public AutoScrollRowIndex As Double = 0
        Public AutoScrollDirection As Integer = 1
        ''' <summary>
        ''' Created here but only used once auto-scroll during drag and drop starts it.
        ''' </summary>
        Private AutoScrollTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()
#End Region

        Public TempoLogControll As Boolean = True
        Public DndTempoLog As List(Of String) = New List(Of String)
        Public DnDItemsCount As Integer = 0

#End Region

        ''' <summary>
        '''   Indicates whether operation which is not user triggered (e.g. opening meeting series) is running
        ''' </summary>
        Private _isAsyncOperation As Boolean = False

        ''' <summary>
        '''   Indicates whether async drop is initialized (in a way, a flag)
        ''' </summary>
        Private _asyncDropTargetInitialized As Boolean = False

        ''' <summary>
        '''   True if start of GartaNia is Offline, False - Online
        ''' </summary>
        Private _StartOfflineGartaNia As Boolean = False

        ''' <summary>
        ''' These indices select the detailed or the list search result view and must stay 0 and 1
        ''' respectively.
        ''' </summary>
        Public ReadOnly DETAILED_SEARCH_RESULT_VIEW_INDEX As System.Int32 = 0 ' Detailed

        Public ReadOnly LIST_SEARCH_RESULT_VIEW_INDEX As System.Int32 = 1 ' List

        Public SearchResultHierarhyItems As New  _
            GartaNiaObjectList(Of GartaNia.Fundamentals.Model.HierachyItems.HierarchyItem)


        Private _SettingSearchResultMaximumNumber As SearchResultNumber = SearchResultNumber.Fifty

        ''' <summary>
        '''   we use this to detect the first tab change action
        ''' </summary>
        ''' <remarks>set to true, when we run a search</remarks>
        Private IsFirstSearchTabClick As Boolean = True

        ''' <summary>
        '''   we use this to detect the first run search click from search sidebar
        ''' </summary>
        ''' <remarks>set to false, when search is run</remarks>
        Private FirstSearchRunFromPanel As Boolean = True

        Private m_ColorSelected As Boolean = False

        Private m_ManagerStyle As DevComponents.DotNetBar.eStyle = DevComponents.DotNetBar.eStyle.Office2010Silver


        Private _IsNewDocumentButtonEnabled As Boolean = False

        Private _IsNewFileFolderButtonEnabled As Boolean = False

        ''' <summary>
        '''   If this thread needs to rerun this sub, then _SuspendRibbonButtonChecks is greater than 0.
        '''   In her name we will wait for sub termination, and run again if needed.
        '''   Even if CheckRibbonButtons is called recursively, the name is ok.
        ''' </summary>
        Private SuspendRibbonButtonChecksCounter As Integer = 0

        ''' <summary>
        '''   Ignore all next CheckRibbonButtons calls
        ''' </summary>
        Private _IgnoreCheckRibbonButtons As Boolean = False

        ''' <summary>
        ''' The state starts as Unknown until the first enabled change sets it.
        ''' </summary>
        Private SmEnabledChanged As GartaNiaExplorer.SemaforeEnabledChanged = _
            GartaNiaExplorer.SemaforeEnabledChanged.Unknown

        ''' <summary>
        ''' Entries are stored in lower case, so a control name must be lower-cased before it is
        ''' looked up here.
        ''' </summary>
        Private SetEnabledControlsExcludeControls As List(Of String) = New List(Of String) _
                ({"ABFilterRibbonBar".ToLower()})

        ''' <summary>
        '''   name of string which is last item set in OU TREE, if OU item tree has been clicked last
        ''' </summary>
        Private _LastSelectedOUItemTitle As String = String.Empty

        ''' <summary>
        '''   true if the journal panel is active
        ''' </summary>
        Private IsJournalPanelActive As Boolean = False

        Dim MinimizeToTray As Boolean = False
        Public EditPictureItemInProgress As Boolean = False

        Private RefreshTree As Boolean = True

        Private MouseOutOfDNTimer As New System.Windows.Forms.Timer

        Public IsDnoLoaded As Boolean = False

        Public ViewTabIsPined As Boolean = False

        Public FileViewNonDefaultSelected As Boolean = False
        Public DocumentViewNonDefaultSelected As Boolean = False

        Public AreEventsAllowed As Boolean = True

        Public IsItemShortcut As Boolean = False
        Public CurrShortcutId As Int64 = 0

        Public ScreenPositionInfoFile As String = "DNScreenOnPrimary.inf"
        Public ViewBarIsShown As Boolean = False

        Private _RespondToSelect As Boolean = True

        ''' <summary>
        '''   , if synchronization demand on start demanded (and performed) than set var to false
        ''' </summary>
        Private _AskForSynchronization_Start As Boolean = True

        ''' <summary>
        '''   , if synchronization demand on close demanded (and performed) than set var to false
        ''' </summary>
        Private _AskForSynchronization_Exit As Boolean = True

        Private _DetailedSearchView As Boolean = True

        Private _ExistListSearchResult As Boolean = False

        ''' <summary>
        '''   If true search list is an active tab
        ''' </summary>
        ''' <remarks></remarks>
        Private _IsSearchListActive As Boolean = False

        ''' <summary>
        ''' Indicates whether font size in GartaNia bigger than default font size
        ''' </summary>
        ''' <remarks></remarks>
        Private _IsBigFontUsed As Boolean = False

        ''' <summary>
        '''   1 or 2 - offline client (remembered size) -1 - standard values from online client
        ''' </summary>
        Private _OfflineGartaNiaSize As Size = New Size(-1, -1)

        Private _NeedPerformHiddenOnLoadActions As Boolean = False

        ''' <summary>
        ''' Perform actions to be performed before closing the main form of GartaNia. E.g. final questions, windows hiding. Don't make any actions for UI update. Don't clear references. These actions will be done in the OnExitFinish procedure.
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>

        ''' <summary>
        ''' True if the main Explorer form was shown.
        ''' </summary>
        ''' <remarks></remarks>


        ''' <summary>
        '''   Set to true once explorer is about to close
        ''' </summary>

        ''' <summary>
        ''' Indicates whether explorer is being logged out. Logging out is not same as closing.
        ''' </summary>

        Private _Identifier As String = String.Empty

        Private _Created As Date = Date.MinValue

        ''' <summary>
        '''   indicates if the DNo files are opened in the current gartania instance
        ''' </summary>
        Dim OpenDNOInSameClient As Boolean = True

        Dim SelectedRowsCollection As List(Of SelectedRow) = New List(Of SelectedRow)

        Private _IsFormListLoaded As Boolean = False


#End Region

#Region " constructor "

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            ShowOnScreen()

            Me.Icon = Common.MyApplication.GetGartaNiaIcon

            GartaNia.Fundamentals.Model.Settings.SharedProvider = Common.MyApplication.Provider

            Me.GartaNiaNotifyIcon = New GartaNiaNotifyIcon(components)

            ' The count is raised for every constructed explorer, including those whose setup is
            ' skipped below.
            My.MyApplication.InstancesCount += 1

            Common.MyApplication.GartaNiaOpenForms.Add(Me)

            ' there is possibility that login form will switch account to TeamServer and any changes in explorer would cause error when user avigates between tabs.
            If Not My.Application.SecurityLoginNeeded Then
                SetButtonHelpLabels()
                AfterCreate()
                ' The settings control is created only once, so a later call does not replace an
                ' existing one.
                If BasicSettingsControlContainer.Control Is Nothing Then
                    BasicSettingsControlContainer.Control = New BasicSettingsControl
                End If
                AddHandler MouseOutOfDNTimer.Tick, AddressOf MouseOutOfDNTimer_Tick
                ' The timer fires every 10 ms once started. Starting it happens outside this
                ' constructor.
                MouseOutOfDNTimer.Interval = 10
            End If
        End Sub

        Private Sub MouseOutOfDNTimer_Tick(sender As Object, e As EventArgs)
            ' The test uses the client area in screen coordinates, so the title bar and borders
            ' count as outside the form.
            MouseIsOutOfForm = Not MyBase.RectangleToScreen(MyBase.ClientRectangle).Contains(MousePosition)
            If OUTreeExplorer IsNot Nothing Then
                OUTreeExplorer.CheckMouseLeave()
            End If
        End Sub

        Public Sub AfterCreate()
            ClearAllCaches()

            SetLabels()

            ApplyExternalPublishMarkedButtonsTwoLineText()

            Me.SetImagesForButtonsRelatedToTabItems()

            ' set hotkeys for basic tabs
            Model.HotKeys.HotKey.ReloadSettingAndUserPreferencesHotKeys(Common.MyApplication.Provider)
            SetHotKeys()

            Common.MyApplication.MainRibbon = MainRibbon

            Dim Size As Size
            Using MeasureGraphics As System.Drawing.Graphics = Me.CreateGraphics()
                Size = System.Windows.Forms.TextRenderer.MeasureText(MeasureGraphics, "a", Me.Font)
            End Using

            ' One character "a" measuring 15 pixels or wider in the form font is the threshold for
            ' treating the UI as using an enlarged font.
            If Size.Width >= 15 Then
                ' GartaNia is rendered with 110% font 
                Me.IsBigFontUsed = True
            End If

            ' A saved width or height of zero or less keeps the designer size.
            If Common.MyApplication.ApplicationUserPreferences.GartaNiaWidth > 0 Then Me.Width = Common.MyApplication.ApplicationUserPreferences.GartaNiaWidth

            If Common.MyApplication.ApplicationUserPreferences.GartaNiaHeight > 0 Then Me.Height = Common.MyApplication.ApplicationUserPreferences.GartaNiaHeight

            GeneralPermissionStart()

            UserStart()

            ContactStart()

            CommandLines = My.Application.CommandLineArgs

            If My.Application.ExistsInCommandLineKey(My.MyApplication.CommandLineKeys.Style, CommandLines) Then
                buttonChangeStyle.Visible = True
            End If

            ' The global renderer must be an Office2007Renderer or a class derived from it,
            ' otherwise this CType throws. Without a renderer, colour-table changes are not
            ' followed.
            If DevComponents.DotNetBar.Rendering.GlobalManager.Renderer IsNot Nothing Then
                AddHandler CType(DevComponents.DotNetBar.Rendering.GlobalManager.Renderer, DevComponents.DotNetBar.Rendering.Office2007Renderer).ColorTableChanged,
                        AddressOf ApplyGridBackgroundColor
            End If

            Dim StyleToBeSet As DevComponents.DotNetBar.eStyle =
                    CommonFunctions.ConvertStyleToDevComponentsStyle(
                        Common.MyApplication.ApplicationUserPreferences.Style)

            ' The style is applied first with an empty colour so that the saved tint below can
            ' override it. Reversing the two steps would let the style reset the tint.
            ChangeStyle(StyleToBeSet, Color.Empty)
            If Not Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
                DevComponents.DotNetBar.StyleManager.ColorTint = Common.MyApplication.ApplicationUserPreferences.StyleColor
            End If

            ' Only a saved non-Normal state is applied. A saved Normal state leaves the form's
            ' current state as it is.
            If Common.MyApplication.ApplicationUserPreferences.GartaNiaWindowState <> Fundamentals.Enums.FormWindowState.Normal Then Me.WindowState = Common.MyApplication.ApplicationUserPreferences.GartaNiaWindowState.ToFormsState
            Select Case Me.WindowState
                Case System.Windows.Forms.FormWindowState.Normal, System.Windows.Forms.FormWindowState.Minimized
                    ' center the window on the primary screen
                    Me.Left = CInt(Math.Ceiling((SystemInformation.PrimaryMonitorSize.Width - Me.Width) / 2))
                    Me.Top = CInt(Math.Ceiling((SystemInformation.PrimaryMonitorSize.Height - Me.Height) / 2))
            End Select

            ' The handler only fires on later colour-table changes, so it is called once here with
            ' no sender to apply the current colours.
            ApplyGridBackgroundColor(Nothing, Nothing)

            If Common.MyApplication.ApplicationUserPreferences IsNot Nothing Then
                MainRibbon.Expanded = Common.MyApplication.ApplicationUserPreferences.RibbonExpanded
                ' The minimize button is kept as the inverse of the ribbon's expanded state.
                MinimizeRibbonButtonItem.Checked = Not MainRibbon.Expanded
                ' A saved panel width below 35 collapses the navigation pane instead of being
                ' applied as a size.
                If Common.MyApplication.ApplicationUserPreferences.OutlookPanelWidth < 35 Then
                    MainNavigationPane.Expanded = False
                Else
                    MainNavigationPane.Size = New Size(Common.MyApplication.ApplicationUserPreferences.OutlookPanelWidth, MainNavigationPane.Size.Height)
                End If
            End If

            CheckPreviewButtons()

            CheckStyleButtons(Nothing)

            Invalidate()

            SetReminderSound()

            SetHotkeysForExplorer()

            ActivateOrgTab()

            MainRibbon.Refresh()

            ' Registering the form as a message filter routes application messages through its
            ' IMessageFilter implementation before normal dispatch.
            Windows.Forms.Application.AddMessageFilter(Me)

            DragAcceptFiles(Handle, True)

            My.Application.GartaNiaExplorer = Me

            IsFirstInstance = True

            MainRibbonSelectedRibbonTabChanged()

            HideNotAllowedButtons()

            ButtonItem_PermissionsChanged()

            AddressBookPreferences =
                DirectCast(PreferencesCache.GetPreferenceByType(UserPreferencesEnum.addressBook),
                           AddressBookUserPreferences)

            TaskPreferences =
                DirectCast(PreferencesCache.GetPreferenceByType(UserPreferencesEnum.Task), TaskUserPreferences)

            MailListCheckLicenseAndPermissions()

            GartaNiaExplorerNotifyIcon.Icon = Me.Icon

            'Ribbon button are enabled/visible
            DisableTaxonomyButtons()
            DisableTaskButons()
            DisableAgendaButtons()

            RecalcRibbon(True, True)
            RecalcRibbonPanel(AddressRibbonPanel, Nothing, True, False, True)
            RecalcRibbonPanel(TaskRibbonPanel, Nothing, True, False, True)
            RecalcRibbonPanel(EPRibbonPanel, Nothing, True, False, True)

            Dim value As String = Setting.Values.GetTeamViewerStartParameter(Common.MyApplication.Provider.CurrentUser.Language)
            ' Without a start parameter the button is disabled rather than run with an empty
            ' parameter.
            If Not String.IsNullOrEmpty(value) Then
                StartNetviewerButtonItem.CommandParameter = value
            Else
                StartNetviewerButtonItem.Enabled = False
            End If

            With My.Application
                .ExplorerManager.TreeViewIndentSynchronizeWithSettings()
                If OUTree IsNot Nothing Then
                    ' The tree is only re-indented when its indent differs from the synchronised
                    ' setting.
                    If OUTree.Indent <> .ExplorerManager.TreeViewIndent Then
                        OUTree.UpdateIndent(Me, New TreeViewIndentChangesArguments(.ExplorerManager.TreeViewIndent))
                    End If
                End If
            End With

            ' checks if Agenda or Meeting type can not be there
            SetupAgendaMeetingButtons()

            ' the view bar should be hidden when GartaNia is loaded
            ViewBar.Visible = False
            ' the show/hide picturebox should have the right image on load
            SetShowHideViewBarPictureBoxPicture()

            'AlertNotification for Task start
            AlertNotificationsButtonItem.AutoCollapseOnClick = False
            AlertNotificationsButtonItem.Visible = True

            AlertNotificationContainer = New AlertNotificationContainer()
            AddHandler AlertNotificationContainer.OpenTaskTab, AddressOf OnAlertNotificationTaskTabOpen
            AddHandler AlertNotificationContainer.ClosePopup, AddressOf OnAlertNotificationClosePopup
            AddHandler AlertNotificationContainer.ControlSizeChanged, AddressOf OnAlertNotificationControlSizeChanged
            'AlertNotification for Task end

        End Sub

        Private Sub ApplyExternalPublishMarkedButtonsTwoLineText()

            SetButtonTextWithMiddleBreakLine(EPRepublishMarkedButtonItem)
            SetButtonTextWithMiddleBreakLine(EPUnpublishMarkedButtonItem)
            SetButtonTextWithMiddleBreakLine(EPMakeUnpublishedMarkedButtonItem)

        End Sub

        Private Sub SetButtonTextWithMiddleBreakLine(ByVal button As DevComponents.DotNetBar.ButtonItem)
            ' A missing button is ignored so that hidden or removed items do not stop the caption
            ' setup.
            If button IsNot Nothing Then button.Text = InsertBreakLineInMiddle(button.Text)
        End Sub

        ''' <summary>
        ''' Breaks text into two lines approx. evenly
        ''' </summary>
        ''' <param name="text">text to be broken into two lines</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function InsertBreakLineInMiddle(ByVal text As String) As String
            ' Null, empty or whitespace-only text comes back unchanged and is not trimmed.
            If String.IsNullOrWhiteSpace(text) Then Return text

            ' Replace line breaks with spaces and trim
            Dim LineToProcess As String = text.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Trim

            ' Remove multiple spaces
            While LineToProcess.Contains("  ")
                LineToProcess = LineToProcess.Replace("  ", " ")
            End While

            ' This is last space before middle of line. We try to keep words together.
            Dim PrevBreak As Int32 = LineToProcess.LastIndexOf(" "c, LineToProcess.Length \ 2)
            ' This is first space after middle of line
            Dim FollBreak As Int32 = LineToProcess.IndexOf(" "c, LineToProcess.Length \ 2)


            ' With no space at all, the text stays on one line but has been trimmed and
            ' normalised.
            If PrevBreak < 0 AndAlso FollBreak < 0 Then
                ' No space in text
                Return LineToProcess
            Else

                Dim BreakPos As Int32
                If PrevBreak < 0 Then
                    BreakPos = FollBreak
                ElseIf FollBreak < 0 Then
                    BreakPos = PrevBreak
                Else
                    ' The middle index minus PrevBreak is compared with FollBreak minus the middle
                    ' index, and a tie goes to PrevBreak. In the example 12 - 11 = 1 is not more
                    ' than 18 - 12 = 6, so the result is "Publish all" and "marked items" on two
                    ' lines.
                    If LineToProcess.Length \ 2 - PrevBreak <= FollBreak - LineToProcess.Length \ 2 Then
                        ' PrevBreak is closer to the middle
                        BreakPos = PrevBreak
                    Else
                        BreakPos = FollBreak
                    End If
                End If

                ' The character at BreakPos is a single space after the collapsing loop, so
                ' BreakPos + 1 drops exactly that space. Trim calls remove any other whitespace at
                ' the cut.
                Return LineToProcess.Substring(0, BreakPos).TrimEnd + vbCrLf + LineToProcess.Substring(BreakPos + 1).TrimStart
            End If

        End Function

        Private Sub ClearAllCaches()
            CacheCleaner.ClearAllCaches()
            ' The general caches and the permission cache are cleared together so that no
            ' permission survives from an earlier session.
            Common.PermissionCashe.ClearCashe()
        End Sub

        Private Sub DisableTaxonomyButtons()

            JournalDeleteButtonItem.Enabled = False
            JournalEditButtonItem.Enabled = False
            JournalMoveButtonItem.Enabled = False
            JournalCreateButtonItem.Enabled = False
        End Sub

        Private Sub DisableTaskButons()
            TaskEditButtonItem.Enabled = False
            TaskDeleteButtonItem.Enabled = False
            TaskSendToButtonItem.Enabled = False
            TaskSendEmailButtonItem.Enabled = False
            TaskMoveButtonItem.Enabled = False

            TaskLocateDocumentButtonItem.Enabled = False
            TaskLocateFileButtonItem.Enabled = False
            TaskShowRelatedDocumentButtonItem.Enabled = False
            TaskShowRelatedDocumentPropertiesButtonItem.Enabled = False
            TaskShowRelatedFilePropertiesButtonItem.Enabled = False
        End Sub

        ''' <summary>
        ''' If one of CheckIn/CheckOut button is smaller (by width of button) than the second one, than make it bigger (by adjusting ImagePaddingHorisontal attribut).
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub MakeEqualWidthForCheckinAndCheckoutButtons()
            ' A 1x1 bitmap gives a Graphics object for measuring that does not depend on the
            ' form's window.
            Using MeasureBitmap As New Bitmap(1, 1), G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MeasureBitmap)
                Dim Size1 As Size = System.Drawing.Size.Round(G.MeasureString(CheckInButtonItem.Text, OrganizationMainActionsBar.Font))
                Dim Size2 As Size = System.Drawing.Size.Round(G.MeasureString(CheckOutButtonItem.Text, OrganizationMainActionsBar.Font))

                ' When both captions measure the same width, neither padding is changed.
                If Size1.Width > Size2.Width Then
                    ' The narrower button's current width is its text width when the text is wider
                    ' than the image. Otherwise it is the image width plus the current padding.
                    Dim Width2 As Integer = If(Size2.Width > CheckOutButtonItem.Image.Width, Size2.Width, CheckOutButtonItem.Image.Width + CheckOutButtonItem.ImagePaddingHorizontal)
                    ' The padding grows the narrower button to the wider text plus 6 pixels.
                    ' Example: texts of 60 and 40 with a 32-pixel image give Width2 = 40 and
                    ' padding 60 + 6 - 40 = 26.
                    Dim NewPaddingHorisontal As Integer = Size1.Width + 6 - Width2
                    CheckOutButtonItem.ImagePaddingHorizontal = NewPaddingHorisontal
                ElseIf Size1.Width < Size2.Width Then
                    Dim Width1 As Integer = If(Size1.Width > CheckInButtonItem.Image.Width, Size1.Width, CheckInButtonItem.Image.Width + CheckInButtonItem.ImagePaddingHorizontal)
                    Dim NewPaddingHorisontal As Integer = Size2.Width + 6 - Width1
                    CheckInButtonItem.ImagePaddingHorizontal = NewPaddingHorisontal
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Sets labels language for Ribbon bar buttons
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub StartButtonLabelsRender()

            AboutButtonItem.Text = Label.GetLabel("@Application_AboutGartaNia")

            OptionsButtonItem.Text = Label.GetLabel("@General_options")
            ' Ribbon/Application Tab
            ExitGartaNiaButtonItem.Text = Label.GetLabel("@General_Exit")
            ' Ribbon/Address Book Search Tab
            ABDeleteSearchButtonItem.Text = Label.GetLabel("@General_Delete")
            ABDeleteSearchButtonItem.Tooltip = Label.GetLabel("@General_Delete")
            ABRefreshSearchButtonItem.Text = Label.GetLabel("@General_Refresh")
            ABRefreshSearchButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
            ABRunSearchButtonItem.Text = Label.GetLabel("@General_RunSearch")
            ABRunSearchButtonItem.Tooltip = Label.GetLabel("@General_RunSearch")

            ABSearchRibbonBar.Text = Label.GetLabel("@general_savedsearches")
        End Sub

        Private Sub HideNotAllowedButtons()

            AdministrationPanel.HideNotAllowedButtons(CommonFunctions.GeneralPermission)

            'Ribbon - Address Panel
            ABSendButtonItem.Visible = True
            ABSendRibbonBar.Visible = True
            ' Ribbon - Journal Panel
            JournalButtonItem.Visible =
                CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.JournalFunction_IsJournalUsed)

            AddressBookButtonItem.Visible =
                CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AddressBookFunction_IsAddressBookUsed)

            ExternalPublishButtonItem.Visible = My.Application.License.HasModule(LicenseType.ExternalPublish) _
                                                OrElse My.Application.License.HasModule(LicenseType.FileEmbedder) _
                                                OrElse My.Application.License.HasModule(LicenseType.ReportEmbedder)
            ' The tab needs a licence for at least one of the three publishing modules and also
            ' the module permission. The button above needs only the licence.
            EPRibbonTabItem.Visible = ExternalPublishButtonItem.Visible AndAlso
                CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.ModuleExternalPublishing_IsModuleExternalPublishingAllowed)

            EPButtonItem.Visible = EPRibbonTabItem.Visible
            ' Enabling depends on the licence and the upload permission, not on whether the tab is
            ' visible.
            EPMakeUnpublishedMarkedButtonItem.Enabled = ExternalPublishButtonItem.Visible AndAlso
                CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.ModuleExternalPublishing_NewDocumentUploadPermitted)

            'Ribbon - File Panel
            NewFormFolderButtonItem.Visible = True

            'Pdf
            PdfButtonItem.Visible = My.Application.License.HasModule(LicenseType.HasPdfModule)
            SetEnabledControlsWithChildren(PdfButtonItem, False, False, True, True)

            'Ribbon - SQL 
            ABSqlViewRibbonBar.Visible = My.Application.License.HasModule(LicenseType.SQLReporting)

            ' show all Ribbon tabs
            AddressBookRibbonTabItem.Visible = AddressBookButtonItem.Visible
            JournalRibbonTabItem.Visible = JournalButtonItem.Visible

            Dim IsCollaborative As Boolean = Not Common.MyApplication.Provider.LoggedUserUsed
            ' The letter-merge button is shown only when the provider is not using the logged-in
            ' user.
            CreateLetterMergeDocumentButton.Visible = IsCollaborative


            'remove  Change password, Switch account, Edit HD for Vintage license
            If Not Common.MyApplication.License.HasModule(LicenseType.SecuritySyntheticYear) Then
                SeparatorItemContainer1.Visible = False
                ChangePasswordLabelItem.Visible = False
                ChangePasswordItemContainer.Visible = False

                SeparatorItemContainer2.Visible = False
                SwitchAccountLabelItem.Visible = False
                SwitchAccountItemContainer.Visible = False

                SeparatorItemContainer3.Visible = False
                EditHDLabelItem.Visible = False
                EditHDItemContainer.Visible = False
            End If

            'remove Edit HD button only
            If Not CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.SystemFunction_IsAdmin) Then
                SeparatorItemContainer3.Visible = False
                EditHDLabelItem.Visible = False
                EditHDItemContainer.Visible = False
            End If

            SendDocumentUsingTemplateButtonItem.Visible = True

            'Agenda
            AgendaButtonItem.Visible = My.Application.License.HasModule(LicenseType.Agenda)
            AgendaRibbonTabItem.Visible = AgendaButtonItem.Visible
            NewAgendaFolderButtonItem.Visible = My.Application.License.HasModule(LicenseType.Agenda)

            'Sign
            SigningButtonItem.Visible = True
            SigningRibbonTabItem.Visible = SigningButtonItem.Visible

            'OneDrive
            OneDriveButtonItem.Visible = My.Application.License.HasModule(LicenseType.OneDrive)
            OneDriveRibbonTabItem.Visible = OneDriveButtonItem.Visible
            SendToOneDriveButtonItem.Visible = My.Application.License.HasModule(LicenseType.OneDrive)

            'DigitalPost
            DigitalPostButtonItem.Visible = My.Application.License.HasModule(LicenseType.DigitalPost)
            DigitalPostRibbonTabItem.Visible = DigitalPostButtonItem.Visible

            DigitalPostControlsVisibilityCheck()
        End Sub

#End Region

    End Class

End Namespace

#End Region
