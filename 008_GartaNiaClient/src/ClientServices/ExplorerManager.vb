' Relays calls from client components to the main explorer window on
' My.Application.GartaNiaExplorer, and a few to the template or meta forms explorers. Most members
' forward one call and either test the window for Nothing or require it. A smaller set holds logic
' of its own: GetSelectedItem picks one view's selection through an ordered fallback chain,
' LocateOUItem loads an item and checks permissions before handing off to LocateItem, and
' Search_LoadComboBoxes fills the search combos while window events are off. GetAllExplorers scans
' every open form for explorers and feeds UpdateExplorersView, UpdateListOfDocumentFormats and
' SelectOUGridItemInExplorer. Two cached values, the list-view flag and the tree indent, keep
' their own reload and change-event rules. SaveExplorerView runs three steps in order: it saves
' the preference, updates the cached flag, then refreshes every explorer.
Imports System.Collections.Generic
Imports GartaNia.Client.ClientInterfaces
Imports System.Threading.Tasks

Namespace ClientServices
    ''' <summary>
    ''' Relays requests from client components to the main explorer window,
    ''' My.Application.GartaNiaExplorer, which may be Nothing. Members that check for it return the
    ''' type's default (Nothing, False, 0) or do nothing when it is missing. Members that call it
    ''' without a check require the window to exist.
    ''' </summary>
    Public Class ExplorerManager
        Implements IExplorerManager

        ''' <summary>
        ''' Returns whatever list the window hands back. No new list is built here, so callers must
        ''' handle Nothing as well as an empty list.
        ''' </summary>
        Public Function AB_GetSelectedUsersIds() As List(Of Integer) Implements IExplorerManager.AB_GetSelectedUsersIds
            ' The function's return variable starts as Nothing, so without a window the caller
            ' gets Nothing.
            AB_GetSelectedUsersIds = Nothing
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                AB_GetSelectedUsersIds = My.Application.GartaNiaExplorer.AB_GetSelectedUsersIds()
            End If
        End Function

        ''' <summary>
        ''' The two AB_LocateContact overloads differ only in the argument. One takes the contact
        ''' object and the other its integer id. Both pass it on unchanged and neither tests the
        ''' window first.
        ''' </summary>
        Public Sub AB_LocateContact(contact As Fundamentals.Model.AddressBook.Contact) Implements IExplorerManager.AB_LocateContact
            My.Application.GartaNiaExplorer.AB_LocateContact(contact)
        End Sub

        Public Sub AB_LocateContact(contactId As Integer) Implements IExplorerManager.AB_LocateContact
            My.Application.GartaNiaExplorer.AB_LocateContact(contactId)
        End Sub

        ''' <summary>
        ''' Passes the user id through unchanged. When the window is Nothing, the member access
        ''' throws a NullReferenceException back to the caller.
        ''' </summary>
        Public Sub AB_LocateUser(userId As Integer) Implements IExplorerManager.AB_LocateUser
            My.Application.GartaNiaExplorer.AB_LocateUser(userId)
        End Sub

        ''' <summary>
        ''' Removal and selection below both take a bare integer id. The window decides which
        ''' explorer item that id refers to.
        ''' </summary>
        Public Sub AB_RemoveExplorerItem(id As Integer) Implements IExplorerManager.AB_RemoveExplorerItem
            My.Application.GartaNiaExplorer.AB_RemoveExplorerItem(id)
        End Sub

        Public Sub AB_SelectExplorerItem(id As Integer) Implements IExplorerManager.AB_SelectExplorerItem
            My.Application.GartaNiaExplorer.AB_SelectExplorerItem(id)
        End Sub

        ''' <summary>
        ''' The AndAlso chain stops at the first missing object. CurrentContactGroupExplorer is
        ''' therefore never read from a missing window, and its view type is never read from a
        ''' missing explorer.
        ''' </summary>
        Public Function GetAbExplorerViewtype() As Fundamentals.Enums.AB_ExplorerViewType Implements IExplorerManager.GetAbExplorerViewtype
            If My.Application.GartaNiaExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer.CurrentContactGroupExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer IsNot Nothing Then
                Return My.Application.GartaNiaExplorer.CurrentContactGroupExplorer.AB_ExplorerViewType
            Else
                ' Return Nothing in a function of enum type yields the enum's zero value. The
                ' caller gets that value whenever no contact group explorer is current.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Both the setting item and refreshGrid reach the window unchanged. Without a window the
        ''' request is dropped, not stored for later.
        ''' </summary>
        Public Sub UpdateViewForAllAbExplorers(newValue As Fundamentals.Model.Setting.SettingDropDownItemNew, refreshGrid As Boolean) Implements IExplorerManager.UpdateViewForAllAbExplorers
            If My.Application.GartaNiaExplorer IsNot Nothing Then
                My.Application.GartaNiaExplorer.UpdateViewForAllAbExplorers(newValue, refreshGrid)
            End If
        End Sub

        Public Function ABGetDefaultImageByContactTypeIdAndTableId(tableId As Fundamentals.Enums.TableId, resolution As Fundamentals.Enums.ImageResolution) As System.Drawing.Bitmap Implements IExplorerManager.ABGetDefaultImageByContactTypeIdAndTableId
            ' The images come from shared members of the GartaNiaExplorer type, so the window check
            ' only gates the call. Without a window the function ends without Return and gives
            ' Nothing.
            If My.Application.GartaNiaExplorer IsNot Nothing Then
                Return Client.UserInterface.Forms.GartaNiaExplorer.ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
            End If

        End Function

        ''' <summary>
        ''' Same gate as the default-image lookup above. It is keyed in addition by contactTypeId
        ''' and is typed as Image rather than Bitmap.
        ''' </summary>
        Public Function ABGetImageByContactTypeIdAndTableId(contactTypeId As Integer, tableId As Fundamentals.Enums.TableId, resolution As Fundamentals.Enums.ImageResolution) As System.Drawing.Image Implements IExplorerManager.ABGetImageByContactTypeIdAndTableId
            If My.Application.GartaNiaExplorer IsNot Nothing Then
                Return Client.UserInterface.Forms.GartaNiaExplorer.ABGetImageByContactTypeIdAndTableId(contactTypeId, tableId, resolution)
            End If
        End Function

        ''' <summary>
        ''' The window builds the node from the search arguments. This class only gates the call,
        ''' and the caller gets Nothing when no window exists.
        ''' </summary>
        Public Function ABGetSearchResultNode(pSearchArguments As Client.UserInterface.Contact.SearchArguments) As DevComponents.AdvTree.Node Implements IExplorerManager.ABGetSearchResultNode
            If My.Application.GartaNiaExplorer IsNot Nothing Then
                Return My.Application.GartaNiaExplorer.ABGetSearchResultNode(pSearchArguments)
            End If
        End Function

        ''' <summary>
        ''' Reads My.Application.TemplateExplorer rather than the main window, so the main window's
        ''' presence makes no difference here.
        ''' </summary>
        Public Function TemplateGetSearchResultNode(pSearchArguments As Client.UserInterface.Forms.TemplateSearchArguments) As DevComponents.AdvTree.Node Implements IExplorerManager.TemplateGetSearchResultNode
            ' Requires the template explorer to exist. Unlike the address book variant above,
            ' there is no check.
            Return My.Application.TemplateExplorer.TemplateGetSearchResultNode(pSearchArguments)
        End Function

        Public Sub ABRefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Implements IExplorerManager.ABRefreshButtonItem_Click
            ' Unchecked: requires the main explorer window.
            My.Application.GartaNiaExplorer.ABRefreshButtonItem_Click(sender, e)
        End Sub

        Public ReadOnly Property OneDriveExplorer As UserInterface.OneDrive.OneDriveExplorer Implements IExplorerManager.OneDriveExplorer
            Get
                ' The answer does not depend on which windows are open, so no OneDrive explorer is
                ' ever obtained through this property.
                Return Nothing
            End Get
        End Property

        Public Sub OneDriveDocument_LocateInGartaNia() Implements IExplorerManager.OneDriveDocument_LocateInGartaNia
            With My.Application.GartaNiaExplorer
            End With
        End Sub

        ''' <summary>
        ''' No condition is passed. The window evaluates its own state to decide the view bar's
        ''' enabled state, and the call requires the window.
        ''' </summary>
        Public Sub EnableViewBarByCondition() Implements IExplorerManager.EnableViewBarByCondition
            My.Application.GartaNiaExplorer.EnableViewBarByCondition()
        End Sub

        ''' <summary>
        ''' Overload without a Job. node and openInSearchTab go to the window's matching overload
        ''' unchanged.
        ''' </summary>
        Public Sub ActivateSearchPanel(node As Fundamentals.Model.Nodes.NodeBase, openInSearchTab As Boolean) Implements IExplorerManager.ActivateSearchPanel
            My.Application.GartaNiaExplorer.ActivateSearchPanel(node, openInSearchTab)
        End Sub

        ''' <summary>
        ''' Same as the overload above, with a Job passed along for the window to act on. Both
        ''' overloads call the window without a test.
        ''' </summary>
        Public Sub ActivateSearchPanel(node As Fundamentals.Model.Nodes.NodeBase, job As Fundamentals.Enums.Job, openInSearchTab As Boolean) Implements IExplorerManager.ActivateSearchPanel
            My.Application.GartaNiaExplorer.ActivateSearchPanel(node, job, openInSearchTab)
        End Sub

        ''' <summary>
        ''' Hands the control to the window to place in its document area.
        ''' HideExplorerInDocumentArea further down takes a control the same way.
        ''' </summary>
        Public Sub AddExplorerToDocumentArea(ByVal control As Control) Implements IExplorerManager.AddExplorerToDocumentArea
            My.Application.GartaNiaExplorer.AddExplorerToDocumentArea(control)
        End Sub

        Public Property ForceClose() As Boolean Implements IExplorerManager.ForceClose
            Get
                ' The getter gives False without a window. The setter below does not check and
                ' requires one.
                If My.Application.GartaNiaExplorer IsNot Nothing Then
                    Return My.Application.GartaNiaExplorer.ForceClose
                End If
            End Get
            Set(value As Boolean)
                My.Application.GartaNiaExplorer.ForceClose = value
            End Set
        End Property

        ''' <summary>
        ''' Same split as ForceClose. The getter ends without Return and gives Nothing when there is
        ''' no window, while the setter assigns straight through and requires one.
        ''' </summary>
        Public Property AddressBookPreferences() As Fundamentals.Model.Preferences.AddressBookUserPreferences Implements IExplorerManager.AddressBookPreferences
            Get
                If My.Application.GartaNiaExplorer IsNot Nothing Then
                    Return My.Application.GartaNiaExplorer.AddressBookPreferences
                End If
            End Get
            Set(value As Fundamentals.Model.Preferences.AddressBookUserPreferences)
                My.Application.GartaNiaExplorer.AddressBookPreferences = value
            End Set
        End Property

        ''' <summary>
        ''' Read from and written to My.Application, so both directions work whether or not the main
        ''' window exists. Nothing is accepted and passed through on set.
        ''' </summary>
        Public Property AdministrationExplorer() As Client.UserInterface.Forms.AdministrationExplorer Implements IExplorerManager.AdministrationExplorer
            Get
                Return My.Application.AdministrationExplorer
            End Get
            Set(value As Client.UserInterface.Forms.AdministrationExplorer)
                My.Application.AdministrationExplorer = value
            End Set
        End Property

        ''' <summary>
        ''' The alert explorer belongs to the window. This property only exposes it and gives
        ''' Nothing explicitly in the Else branch.
        ''' </summary>
        Public ReadOnly Property AlertExplorer() As Client.UserInterface.Alert.AlertExplorer Implements IExplorerManager.AlertExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return (My.Application.GartaNiaExplorer).AlertExplorer
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same shape as AlertExplorer, for the window's notification explorer.
        ''' </summary>
        Public ReadOnly Property NotificationExplorer() As Client.UserInterface.Task.NotificationExplorer Implements IExplorerManager.NotificationExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return (My.Application.GartaNiaExplorer).NotificationExplorer
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Both accessors test the window. A value assigned while no window exists is lost, and a
        ''' later read returns Nothing. GetSelectedItem reads this property near the end of its
        ''' chain.
        ''' </summary>
        Public Property AllSearches() As Client.UserInterface.Search.ListAllSearchesControl Implements IExplorerManager.AllSearches
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.AllSearches
                End If
            End Get
            Set(value As Client.UserInterface.Search.ListAllSearchesControl)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.AllSearches = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' documentExtension is passed on unchanged. The window chooses what to ask the user.
        ''' </summary>
        Public Function AskUserToShowDocument(documentExtension As String) As GartaNia.UserInterface.Forms.MsgBoxForm.Jobs Implements IExplorerManager.AskUserToShowDocument
            ' Without a window the function gives the zero value of Jobs, not a user answer.
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.AskUserToShowDocument(documentExtension)
            End If
        End Function

        Public Function CanDeleteOUItem(OUItem As Client.UserInterface.OU.OUItem) As Boolean Implements ClientInterfaces.IExplorerManager.CanDeleteOUItem

            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' Nothing is passed as the second argument. Without a window the function returns
                ' False.
                Return My.Application.GartaNiaExplorer.CanDeleteOUItem(OUItem, Nothing)
            End If
        End Function

        Public Function CanViewPropertiesOfItem(ouitem As Client.UserInterface.OU.OUItem) As Boolean Implements IExplorerManager.CanViewPropertiesOfItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' Nothing is passed as the second argument, as in CanDeleteOUItem above.
                Return My.Application.GartaNiaExplorer.CanViewPropertiesOfItem(ouitem, Nothing)
            End If

            ' Reached only when the window is missing.
            Return False
        End Function


        ''' <summary>
        ''' Read-only view of the window's cached document type list.
        ''' ClearCasheDocumentTypeListWithMailList further down asks the window to drop that cache.
        ''' </summary>
        Public ReadOnly Property CasheDocumentTypeListWithMailList() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType) Implements IExplorerManager.CasheDocumentTypeListWithMailList
            Get
                If Not (My.Application.GartaNiaExplorer) Is Nothing Then
                    Return (My.Application.GartaNiaExplorer).CasheDocumentTypeListWithMailList
                End If
            End Get
        End Property

        Public Function CheckIfThereAreMandatoryFieldsAndFillLists(ByVal documentTypeId As Integer) As Boolean Implements ClientInterfaces.IExplorerManager.CheckIfThereAreMandatoryFieldsAndFillLists
            ' A helper is built for each call against the shared application provider, so no
            ' explorer window is needed.
            Dim mandatoryFieldsHelper As New GartaNia.Functions.MandatoryFieldsHelper(GartaNia.Client.Common.MyApplication.Provider)
            Dim FillOUHasChoise As Boolean = False
            ' Both False flags are fixed values; only the Boolean result reaches the caller.
            Return mandatoryFieldsHelper.CheckIfThereAreMandatoryFieldsAndFillLists(documentTypeId, False, False, FillOUHasChoise)
        End Function

        ''' <summary>
        ''' Asks the window to recheck its ribbon. Without a window nothing happens, unlike
        ''' CheckRibbon_AB just below, which requires the window.
        ''' </summary>
        Public Sub CheckRibbon() Implements ClientInterfaces.IExplorerManager.CheckRibbon
            If Not (My.Application.GartaNiaExplorer) Is Nothing Then
                My.Application.GartaNiaExplorer.CheckRibbon()
            End If
        End Sub

        Public Sub CheckRibbon_AB() Implements IExplorerManager.CheckRibbon_AB
            ' Forwards to CheckABRibbonButtons and requires the window.
            My.Application.GartaNiaExplorer.CheckABRibbonButtons()
        End Sub

        ''' <summary>
        ''' sender, OUitem and node reach the window unchanged and only the fourth argument is
        ''' fixed. Without a window the call does nothing.
        ''' </summary>
        Public Sub CheckRibbonButtons(ByVal sender As Object, ByVal OUitem As Client.UserInterface.OU.OUItem, ByVal node As DevComponents.AdvTree.Node) Implements ClientInterfaces.IExplorerManager.CheckRibbonButtons
            If Not (My.Application.GartaNiaExplorer) Is Nothing Then
                ' The fourth argument is always False from this entry point.
                My.Application.GartaNiaExplorer.CheckRibbonButtons(sender, OUitem, node, False)
            End If
        End Sub

        Public Sub CheckSynchronizeButton() Implements ClientInterfaces.IExplorerManager.CheckSynchronizeButton

        End Sub


        Public Sub ClearCasheDocumentTypeListWithMailList() Implements IExplorerManager.ClearCasheDocumentTypeListWithMailList
            ' The cache-clearing members below call the window without a check.
            My.Application.GartaNiaExplorer.ClearCasheDocumentTypeListWithMailList()
        End Sub

        Public Sub ClearCacheDocumentFlowTypeList() Implements IExplorerManager.ClearCacheDocumentFlowTypeList
            My.Application.GartaNiaExplorer.ClearCacheDocumentFlowTypeList()
        End Sub

        Public Sub ClearCacheDocumentFlowResponseTypeList() Implements IExplorerManager.ClearCacheDocumentFlowResponseTypeList
            My.Application.GartaNiaExplorer.ClearCacheDocumentFlowResponseTypeList()
        End Sub


        Public Sub ClearCasheTaskList() Implements IExplorerManager.ClearCasheTaskList
            My.Application.GartaNiaExplorer.ClearCasheTaskList()
        End Sub

        ''' <summary>
        ''' Getter and setter both test the window, so a set without one is ignored. The values here
        ''' are Boolean per DependenceEntry, unlike the UseStatus dictionaries of
        ''' GroupDependenceList and LetterMailingListDependenceList.
        ''' </summary>
        Public Property ContactDependenceList() As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Boolean) Implements IExplorerManager.ContactDependenceList
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.ContactDependenceList
                End If
            End Get
            Set(ByVal value As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Boolean))
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.ContactDependenceList = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Settable counterpart of the window's ContactGroupExplorer. GetSelectedItem reads its
        ''' ItemsGridView focus, while CurrentContactGroupExplorer supplies the selection there.
        ''' </summary>
        Public Property ContactGroupExplorer() As Client.UserInterface.Contact.ContactGroupExplorer Implements IExplorerManager.ContactGroupExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.ContactGroupExplorer
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Contact.ContactGroupExplorer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.ContactGroupExplorer = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives the window's contact type tree, or Nothing without a window. Setting it without a
        ''' window is ignored.
        ''' </summary>
        Public Property ContactTree() As Client.UI.GartaniaTreeView.ContactTypeTreeView Implements IExplorerManager.ContactTree
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.ContactTree
                End If
            End Get
            Set(ByVal value As Client.UI.GartaniaTreeView.ContactTypeTreeView)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.ContactTree = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' row defaults to -1 and is passed on as is, so the window decides what -1 selects.
        ''' Without a window the function ends without Return and gives Nothing.
        ''' </summary>
        Public Function ConvertStartUpDocumentToOUItem(Optional ByVal row As Integer = -1) As Client.UserInterface.OU.OUItem Implements IExplorerManager.ConvertStartUpDocumentToOUItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.ConvertStartUpDocumentToOUItem(row)
            End If
        End Function

        ''' <summary>
        ''' Same as ConvertStartUpDocumentToOUItem, but for the start-up file list.
        ''' </summary>
        Public Function ConvertStartUpFileToOUItem(Optional ByVal row As Integer = -1) As Client.UserInterface.OU.OUItem Implements IExplorerManager.ConvertStartUpFileToOUItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.ConvertStartUpFileToOUItem(row)
            End If
        End Function

        ''' <summary>
        ''' Checked get and set over the window's NotifyIcon used for copy, cut and paste.
        ''' </summary>
        Public Property CopyCutPasteNotifyIcon() As System.Windows.Forms.NotifyIcon Implements IExplorerManager.CopyCutPasteNotifyIcon
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CopyCutPasteNotifyIcon
                End If
            End Get
            Set(ByVal value As System.Windows.Forms.NotifyIcon)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.CopyCutPasteNotifyIcon = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Checked get and set over the window's own GartaNiaNotifyIcon type.
        ''' </summary>
        Public Property GartaNiaNotifyIcon() As Gartania.Client.UserInterface.Forms.GartaNiaNotifyIcon Implements IExplorerManager.GartaNiaNotifyIcon
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.GartaNiaNotifyIcon
                End If
            End Get
            Set(ByVal value As Gartania.Client.UserInterface.Forms.GartaNiaNotifyIcon)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.GartaNiaNotifyIcon = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any creation happens inside the window. Without a window nothing is created and the
        ''' caller gets Nothing, so the result must be tested before use.
        ''' </summary>
        Public Function CreateTaskExplorerIfNotExists(refreshTaskExplorerManager As UserInterface.General.ExecutingManager) As UserInterface.Task.TaskExplorer Implements IExplorerManager.CreateTaskExplorerIfNotExists
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.CreateTaskExplorerIfNotExists(refreshTaskExplorerManager)
            End If
        End Function

        ''' <summary>
        ''' Same rule as CreateTaskExplorerIfNotExists, for the notification explorer and its
        ''' ExecutingManager.
        ''' </summary>
        Public Function CreateNotificationExplorerIfNotExists(refreshNotificationExplorerManager As UserInterface.General.ExecutingManager) As UserInterface.Task.NotificationExplorer Implements IExplorerManager.CreateNotificationExplorerIfNotExists
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.CreateNotificationExplorerIfNotExists(refreshNotificationExplorerManager)
            End If
        End Function

        Public Sub SetRefreshTaskListManager(refreshTaskExplorerManager As UserInterface.General.ExecutingManager) Implements IExplorerManager.SetRefreshTaskListManager
            ' Forwards to SetRefreshExplorerManager and requires the window.
            My.Application.GartaNiaExplorer.SetRefreshExplorerManager(refreshTaskExplorerManager)
        End Sub

        ''' <summary>
        ''' Gives the window's current ShowVersionButtonItemView, or Nothing without a window.
        ''' OrganizationEditRibbonBarRecalcLayout below takes two values of this type as its start
        ''' and end arguments.
        ''' </summary>
        Public Function ShowVersionButtonItemViewGetCurrent() As UserInterface.Forms.ShowVersionButtonItemView Implements IExplorerManager.ShowVersionButtonItemViewGetCurrent
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.ShowVersionButtonItemViewGetCurrent()
            End If
        End Function

        ''' <summary>
        ''' Both views go to the window unchanged, and the window must exist.
        ''' </summary>
        Public Sub OrganizationEditRibbonBarRecalcLayout(showVersionButtonItemViewStart As UserInterface.Forms.ShowVersionButtonItemView, showVersionButtonItemViewEnd As UserInterface.Forms.ShowVersionButtonItemView) Implements IExplorerManager.OrganizationEditRibbonBarRecalcLayout
            My.Application.GartaNiaExplorer.OrganizationEditRibbonBarRecalcLayout(showVersionButtonItemViewStart, showVersionButtonItemViewEnd)
        End Sub

        Public Property IgnoreCheckRibbonButtons() As Boolean Implements IExplorerManager.IgnoreCheckRibbonButtons
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.IgnoreCheckRibbonButtons
                End If
            End Get
            Set(ByVal value As Boolean)
                ' The getter checks for the window; the setter does not.
                My.Application.GartaNiaExplorer.IgnoreCheckRibbonButtons = value
            End Set
        End Property

        ''' <summary>
        ''' The getter asks the window each time, so the value is whatever the window holds as
        ''' current at that moment. Nothing is kept in this class.
        ''' </summary>
        Public Property CurrentContactGroupExplorer() As Client.UserInterface.Contact.ContactGroupExplorer Implements IExplorerManager.CurrentContactGroupExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentContactGroupExplorer
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Contact.ContactGroupExplorer)
            End Set
        End Property

        ''' <summary>
        ''' Read through from the window on every access. The setter keeps no value of its own.
        ''' </summary>
        Public Property CurrentExplorer() As Client.UserInterface.BaseClasses.ExplorerBase Implements IExplorerManager.CurrentExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentExplorer
                End If
            End Get
            Set(ByVal value As Client.UserInterface.BaseClasses.ExplorerBase)
            End Set
        End Property

        ''' <summary>
        ''' Calls the window's CurrentOUTreeExplorer and gives Nothing without a window.
        ''' GetSelectedItem tries this explorer first in its fallback chain.
        ''' </summary>
        Public ReadOnly Property CurrentOUTreeExplorer() As Client.UserInterface.OU.OUTreeExplorer Implements IExplorerManager.CurrentOUTreeExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentOUTreeExplorer()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Read-only, checked read of the window's current HierarchyItemExplorer.
        ''' </summary>
        Public ReadOnly Property CurrentHierarchyItemExplorer() As Client.UserInterface.HierarchyItemExplorer Implements IExplorerManager.CurrentHierarchyItemExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentHierarchyItemExplorer()
                End If
            End Get
        End Property

        ''' <summary>
        ''' GetSelectedItem reads this property and needs it visible with TaskDataGridView focused
        ''' before it returns its TaskItem.
        ''' </summary>
        Public Property CurrentTaskList() As Client.UserInterface.Task.TaskExplorer Implements IExplorerManager.CurrentTaskList
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentTaskList
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Task.TaskExplorer)
            End Set
        End Property


        ''' <summary>
        ''' GetSelectedItem returns this explorer's TaskItem whenever it is visible, with no focus
        ''' test.
        ''' </summary>
        Public Property CurrentNotificationFolderExplorer() As Client.UserInterface.Task.NotificationFolderExplorer Implements IExplorerManager.CurrentNotificationFolderExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CurrentNotificationFolderExplorer
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Task.NotificationFolderExplorer)
            End Set
        End Property

        ''' <summary>
        ''' Passes the item and the explorer it came from to the window, which decides the action.
        ''' The window must exist.
        ''' </summary>
        Public Sub Document_AskAction(ByVal OUItem As Client.UserInterface.OU.OUItem, ByVal explorer As Client.UserInterface.BaseClasses.ExplorerBase) Implements ClientInterfaces.IExplorerManager.Document_AskAction
            My.Application.GartaNiaExplorer.Document_AskAction(OUItem, explorer)
        End Sub

        ''' <summary>
        ''' The window's result comes back as a DialogResult. The fourth argument is always False
        ''' from this entry point.
        ''' </summary>
        Public Function Document_CheckOut(ByVal OUItem As Client.UserInterface.OU.OUItem, ByVal tree As Client.UI.GartaniaTreeView.GartaniaTreeView, ByVal explorer As Client.UserInterface.BaseClasses.ExplorerBase) As System.Windows.Forms.DialogResult Implements IExplorerManager.Document_CheckOut
            Return My.Application.GartaNiaExplorer.Document_CheckOut(OUItem, tree, explorer, False)
        End Function

        ''' <summary>
        ''' All three arguments pass unchanged, and the window's DialogResult is returned. The
        ''' window must exist.
        ''' </summary>
        Public Function Document_ShowSpecVersion(ByVal OUItem As Client.UserInterface.OU.OUItem, ByVal showDocumentTypeVersion As Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion, ByVal explorer As Client.UserInterface.BaseClasses.ExplorerBase) As System.Windows.Forms.DialogResult Implements IExplorerManager.Document_ShowSpecVersion
            Return My.Application.GartaNiaExplorer.Document_ShowSpecVersion(OUItem, showDocumentTypeVersion, explorer)
        End Function

        ''' <summary>
        ''' Only the item is passed, and the window chooses the active version. The window must
        ''' exist.
        ''' </summary>
        Public Function Document_ShowActiveVersion(ByVal OUItem As Client.UserInterface.OU.OUItem) As System.Windows.Forms.DialogResult Implements ClientInterfaces.IExplorerManager.Document_ShowActiveVersion
            Return My.Application.GartaNiaExplorer.Document_ShowActiveVersion(OUItem)
        End Function

        Public Function OpenPropertiesAllowed() As Boolean Implements IExplorerManager.OpenPropertiesAllowed
            ' AndAlso keeps the window from being called when it is Nothing, and the answer is
            ' then False. DeleteAllowed below follows the same rule.
            Return My.Application.GartaNiaExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer.OpenPropertiesAllowed()
        End Function

        ''' <summary>
        ''' permission defaults to Nothing and is passed through as given. The answer comes from the
        ''' window, or is False when there is no window.
        ''' </summary>
        Public Function CanEditPropertiesOfItem(ByVal ouItem As Client.UserInterface.OU.OUItem, Optional permission As Client.ClientObjects.Permission = Nothing) As Boolean Implements IExplorerManager.CanEditPropertiesOfItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.CanEditPropertiesOfItem(ouItem, permission)
                End If
            End If
            ' Reached only when the window is missing.
            Return False
        End Function

        Public Function DeleteAllowed() As Boolean Implements IExplorerManager.DeleteAllowed
            Return My.Application.GartaNiaExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer.DeleteAllowed()
        End Function

        ''' <summary>
        ''' Hands the criteria object to the window for editing. The window must exist.
        ''' </summary>
        Public Sub EditSearchCriteria(criteria As Gartania.Fundamentals.Model.SearchCriteria) Implements IExplorerManager.EditSearchCriteria
            My.Application.GartaNiaExplorer.EditSearchCriteria(criteria)
        End Sub

        ''' <summary>
        ''' Runs a search from a SearchCriteria object. The overload below takes the criteria id
        ''' instead, and both pass loadFiltersFromLastPreference on unchanged.
        ''' </summary>
        Public Sub ExecuteSearchBySearchCriteria(ByVal criteria As Fundamentals.Model.SearchCriteria, ByVal loadFiltersFromLastPreference As Boolean) Implements IExplorerManager.ExecuteSearchBySearchCriteria
            My.Application.GartaNiaExplorer.ExecuteSearchBySearchCriteria(criteria, loadFiltersFromLastPreference)
        End Sub

        ''' <summary>
        ''' Id-based overload. Resolving the id to criteria is left to the window.
        ''' </summary>
        Public Sub ExecuteSearchBySearchCriteria(ByVal searchCriteriaId As Integer, ByVal loadFiltersFromLastPreference As Boolean) Implements IExplorerManager.ExecuteSearchBySearchCriteria
            My.Application.GartaNiaExplorer.ExecuteSearchBySearchCriteria(searchCriteriaId, loadFiltersFromLastPreference)
        End Sub

        Public Function ExistsOpenModalForm() As Boolean Implements IExplorerManager.ExistsOpenModalForm
            ' Shared application-level check, independent of the explorer window.
            Return My.MyApplication.ExistsOpenModalForm()
        End Function

        ''' <summary>
        ''' Checked get and set. A set without a window is ignored.
        ''' </summary>
        Public Property FavouriteTabsHolder() As Client.UserInterface.Favourite.FavouriteTabsHolder Implements IExplorerManager.FavouriteTabsHolder
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    If Not My.Application.GartaNiaExplorer Is Nothing Then
                        Return My.Application.GartaNiaExplorer.FavouriteTabsHolder
                    End If
                End If
                ' Reached only when the window is missing.
                Return Nothing
            End Get
            Set(ByVal value As Client.UserInterface.Favourite.FavouriteTabsHolder)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.FavouriteTabsHolder = value
                End If
            End Set
        End Property

        Public Sub FavouriteTabsHolder_TaskList_GridSelectionChanged() Implements IExplorerManager.FavouriteTabsHolder_TaskList_GridSelectionChanged
            ' Turns off all ten task action buttons at once, and none of them is re-enabled here.
            ' Requires the window.
            My.Application.GartaNiaExplorer.TaskEditButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskDeleteButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskSendToButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskSendEmailButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskMoveButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskLocateDocumentButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskLocateFileButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskShowRelatedDocumentButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskShowRelatedDocumentPropertiesButtonItem.Enabled = False
            My.Application.GartaNiaExplorer.TaskShowRelatedFilePropertiesButtonItem.Enabled = False
        End Sub

        ''' <summary>
        ''' The window searches by controlName. The caller gets Nothing when there is no window, or
        ''' when the window itself returns Nothing.
        ''' </summary>
        Public Function FindDocumentAdministration(ByVal controlName As String) As Control Implements IExplorerManager.FindDocumentAdministration
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.FindDocumentAdministration(controlName)
            End If
        End Function

        ''' <summary>
        ''' IsOfExpectedType is a type nested in IExplorerManager. Its value and name both go to the
        ''' window, which performs the search.
        ''' </summary>
        Public Function FindOnDocumentArea(ByVal IsOfExpectedType As ClientInterfaces.IExplorerManager.IsOfExpectedType, ByVal name As String) As Control Implements IExplorerManager.FindOnDocumentArea
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.FindOnDocumentArea(IsOfExpectedType, name)
            End If
        End Function

        ''' <summary>
        ''' The Get...ButtonItem, tab and page-control getters from here on share one shape. Each
        ''' hands out a control owned by the window, or Nothing without one, so callers test the
        ''' result before touching it.
        ''' </summary>
        Public Function GetABDeleteButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetABDeleteButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.ABDeleteButtonItem
            End If
        End Function

        ''' <summary>
        ''' General delete button, as opposed to GetABDeleteButtonItem above.
        ''' </summary>
        Public Function GetDeleteButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetDeleteButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.DeleteButtonItem
            End If
        End Function

        ''' <summary>
        ''' Gives the window's DocumentAreaTableLayoutPanel. AddExplorerToDocumentArea and
        ''' HideExplorerInDocumentArea work on the same document area through the window.
        ''' </summary>
        Public Function GetDocumentAreaTableLayoutPanel() As TableLayoutPanel Implements IExplorerManager.GetDocumentAreaTableLayoutPanel
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.DocumentAreaTableLayoutPanel
            End If
        End Function

        Public Function GetDocumentMailListSearchFilter() As UserInterface.MailList.DocumentMailListSearchFilter Implements ClientInterfaces.IExplorerManager.GetDocumentMailListSearchFilter
            ' Returns the window's DocumentMailListSearchFilter1 field, or Nothing without a
            ' window.
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1
            End If
        End Function

        Public Function GetGartaniaExplorerForm() As Form Implements IExplorerManager.GetGartaniaExplorerForm
            ' Returns the window itself, so the result is Nothing when it does not exist.
            Return My.Application.GartaNiaExplorer
        End Function

        ''' <summary>
        ''' The window's main RibbonControl, or Nothing.
        ''' </summary>
        Public Function GetGartaniaMainRibbon() As DevComponents.DotNetBar.RibbonControl Implements IExplorerManager.GetGartaniaMainRibbon
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.MainRibbon
            End If
        End Function

        ''' <summary>
        ''' First, previous, next and last page buttons each have a getter, and GetPageComboBox
        ''' returns the combo that Search_LoadComboBoxes fills with page labels.
        ''' </summary>
        Public Function GetFirstPageButton() As GartaNiaRibbonButton Implements ClientInterfaces.IExplorerManager.GetFirstPageButton
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.FirstPageButton
            End If
        End Function

        Public Function GetForm(name As String) As Form Implements IExplorerManager.GetForm
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' GetForm is shared on the GartaNiaExplorer type, so the window check only gates
                ' the call.
                Return Client.UserInterface.Forms.GartaNiaExplorer.GetForm(name)
            End If
        End Function

        ''' <summary>
        ''' The four journal button getters and GetJournalRibbonTabItem expose separate window
        ''' members. Each one gives Nothing without a window.
        ''' </summary>
        Public Function GetJournalCreateButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetJournalCreateButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.JournalCreateButtonItem
            End If
        End Function

        Public Function GetJournalDeleteButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetJournalDeleteButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.JournalDeleteButtonItem
            End If
        End Function

        Public Function GetJournalEditButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetJournalEditButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.JournalEditButtonItem
            End If
        End Function

        Public Function GetJournalMoveButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetJournalMoveButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.JournalMoveButtonItem
            End If
        End Function

        Public Function GetJournalRibbonTabItem() As DevComponents.DotNetBar.RibbonTabItem Implements IExplorerManager.GetJournalRibbonTabItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.JournalRibbonTabItem
            End If
        End Function

        Public Function GetLastPageButton() As GartaNiaRibbonButton Implements ClientInterfaces.IExplorerManager.GetLastPageButton
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.LastPageButton
            End If
        End Function

        Public Function GetNextPageButton() As GartaNiaRibbonButton Implements ClientInterfaces.IExplorerManager.GetNextPageButton
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.NextPageButton
            End If
        End Function

        ''' <summary>
        ''' Gives the window's OrganisationTab, spelled with an s, while the button getter below
        ''' uses OrganizationButtonItem.
        ''' </summary>
        Public Function GetOrganisationTab() As DevComponents.DotNetBar.RibbonTabItem Implements IExplorerManager.GetOrganisationTab
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.OrganisationTab
            End If
        End Function

        Public Function GetOrganizationButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetOrganizationButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.OrganizationButtonItem
            End If
        End Function

        ''' <summary>
        ''' Same combo that Search_LoadComboBoxes clears and refills, so a reference kept by a
        ''' caller sees the new items.
        ''' </summary>
        Public Function GetPageComboBox() As DevComponents.DotNetBar.ComboBoxItem Implements ClientInterfaces.IExplorerManager.GetPageComboBox
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.PageComboBox
            End If
        End Function

        Public Function GetPreviousPageButton() As GartaNiaRibbonButton Implements ClientInterfaces.IExplorerManager.GetPreviousPageButton
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.PreviousPageButton
            End If
        End Function

        ''' <summary>
        ''' The properties button itself. PropertiesButtonPerformAction below triggers its action
        ''' directly.
        ''' </summary>
        Public Function GetPropertiesButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetPropertiesButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.PropertiesButtonItem
            End If
        End Function

        Public Sub PropertiesButtonPerformAction() Implements ClientInterfaces.IExplorerManager.PropertiesButtonPerformAction
            ' False is always passed. EditSelectedInExplorerItems makes the same call but checks
            ' for the window first.
            My.Application.GartaNiaExplorer.PropertiesButtonPerformAction(False)
        End Sub

        Public Function IsTaxonomyExplorerSelected() As Boolean Implements ClientInterfaces.IExplorerManager.IsTaxonomyExplorerSelected
            ' These four Is...Selected queries call the window without a check and require it.
            Return My.Application.GartaNiaExplorer.IsTaxonomyExplorerSelected()
        End Function

        Public Function IsTaskExplorerSelected() As Boolean Implements ClientInterfaces.IExplorerManager.IsTaskExplorerSelected
            Return My.Application.GartaNiaExplorer.IsTaskExplorerSelected()
        End Function

        Public Function IsSearchPanelSelected() As Boolean Implements ClientInterfaces.IExplorerManager.IsSearchPanelSelected
            Return My.Application.GartaNiaExplorer.IsSearchPanelSelected()
        End Function

        Public Function IsAddressBookPanelSelected() As Boolean Implements IExplorerManager.IsAddressBookPanelSelected
            Return My.Application.GartaNiaExplorer.IsAddressBookPanelSelected()
        End Function

        ''' <summary>
        ''' Search button of the window, or Nothing.
        ''' </summary>
        Public Function GetSearchButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetSearchButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.SearchButtonItem
            End If
        End Function

        ''' <summary>
        ''' onlyUniqueItems is passed through, so any filtering happens in the window. Without a
        ''' window the caller gets Nothing.
        ''' </summary>
        Public Function GetSelectedContacts(onlyUniqueItems As Boolean) As Client.UserInterface.Contact.ContactItemList Implements IExplorerManager.GetSelectedContacts
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.GetSelectedContacts(onlyUniqueItems)
            End If
        End Function

        Public Function GetSelectedItem(ByVal explorer As Client.UserInterface.BaseClasses.ExplorerBase) As Object Implements IExplorerManager.GetSelectedItem
            ' An explorer passed in is asked first, but only when it is one of these three types.
            ' For any other type, the fallback chain below decides.
            If explorer IsNot Nothing Then
                If TypeOf explorer Is Client.UserInterface.OU.OUTreeExplorer Then
                    ' This explorer's SelectedItem is returned even when it is Nothing, and the
                    ' fallback chain below is then not tried.
                    Return CType(explorer, Client.UserInterface.OU.OUTreeExplorer).SelectedItem
                ElseIf TypeOf explorer Is Client.UserInterface.OU.DailyMailExplorer Then
                    ' Same rule for a DailyMailExplorer passed in: its SelectedItem, even Nothing,
                    ' ends the method.
                    Return CType(explorer, Client.UserInterface.OU.DailyMailExplorer).SelectedItem
                ElseIf TypeOf explorer Is Client.UserInterface.HierarchyItemExplorer Then
                    ' HierarchyItemExplorer is asked by row, so the selected row index is turned
                    ' into an OUItem.
                    Dim index As Integer = CType(explorer, Client.UserInterface.HierarchyItemExplorer).GetSelectedRowIndex()
                    ' No range check is made on the row index. The answer for an index with no row
                    ' is whatever GetOuItemByRowIndex gives.
                    Return CType(explorer, Client.UserInterface.HierarchyItemExplorer).GetOuItemByRowIndex(index)
                End If
            End If

            ' In the fallback chain each branch tests one view and the first match returns. Moving
            ' a branch changes which selection wins when several views have one.
            If Not CurrentOUTreeExplorer Is Nothing AndAlso Not CurrentOUTreeExplorer.SelectedItem Is Nothing Then
                ' The current OU tree explorer wins only when it has a selected item. Its focus is
                ' not tested, so it takes precedence over every later view.
                Return CurrentOUTreeExplorer.SelectedItem
            ElseIf Not DailyMailExplorer Is Nothing AndAlso DailyMailExplorer.MainGrid.Focused Then
                ' The daily mail explorer wins on grid focus alone, and its SelectedItem is
                ' returned even when that is Nothing.
                Return DailyMailExplorer.SelectedItem
            ElseIf (My.Application.GartaNiaExplorer.IsHierarchyItemExplorerSelected AndAlso Not OUItem Is Nothing) Then
                Return OUItem
            ElseIf ((ListSearchResults IsNot Nothing AndAlso ListSearchResults.GridIsFocused) And Not Me.OUItem Is Nothing) Then
                Return Me.OUItem
            ElseIf (OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing) Then
                ' Returns the tree node's model, not an OUItem.
                Return CType(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            ElseIf AgendaTree IsNot Nothing AndAlso AgendaTree.Focused AndAlso AgendaTree.SelectedNode IsNot Nothing AndAlso
                AgendaTree.SelectedNode.Tag IsNot Nothing AndAlso TypeOf AgendaTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
                Return TryCast(AgendaTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                ' This code (the previous IF) is related to TT#1423 and TT#1645 in GartaNia.Version1.9i
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                ' While the MRU document list is active it ends the chain. With no selected rows
                ' the answer is Nothing, even if a later view has a selection.
                If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    Return Me.OUItem
                Else
                    Return Nothing
                End If
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
                ' Same rule for the MRU file list.
                If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                    Return Me.OUItem
                Else
                    Return Nothing
                End If
            ElseIf CurrentTaskList IsNot Nothing AndAlso CurrentTaskList.Visible AndAlso CurrentTaskList.TaskDataGridView.Focused Then
                Return CurrentTaskList.TaskItem
            ElseIf CurrentNotificationFolderExplorer IsNot Nothing AndAlso CurrentNotificationFolderExplorer.Visible Then
                ' The notification folder explorer only needs to be visible; no focus test
                ' applies.
                Return CurrentNotificationFolderExplorer.TaskItem
            ElseIf CurrentContactGroupExplorer IsNot Nothing AndAlso CurrentContactGroupExplorer.Visible Then
                ' Once the current contact group explorer is visible the chain stops here. If
                ' ContactGroupExplorer's grid lacks focus the answer is Nothing, and later views
                ' are not tried.
                If Not ContactGroupExplorer.ItemsGridView.Focused Then
                    Return Nothing
                End If
                ' The selected contact comes from CurrentContactGroupExplorer, while focus was
                ' tested on ContactGroupExplorer.
                Return CurrentContactGroupExplorer.GetSelectedContact
            ElseIf Not AllSearches Is Nothing AndAlso AllSearches.Visible Then
                ' Returns the SearchCriteria selected in the list of all searches.
                Return AllSearches.SelectedSearchCriteria
            ElseIf My.Application.GartaNiaExplorer.IsMediaExplorerSelected Then
                Return MediaExplorer.SelectedControl.OUItem
            ElseIf AgendaExplorer IsNot Nothing AndAlso AgendaExplorer.Visible Then
                Return AgendaExplorer.SelectedObject
            End If
            ' Nothing when no view matched.
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike GetSelectedItem, the window decides here which view's nodes count. Without a
        ''' window the caller gets Nothing.
        ''' </summary>
        Public Function GetSelectedNodes(ByVal explorer As Client.UserInterface.BaseClasses.ExplorerBase) As List(Of Fundamentals.Model.Nodes.NodeBase) Implements IExplorerManager.GetSelectedNodes
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.GetSelectedNodes(explorer)
            End If
        End Function

        ''' <summary>
        ''' The window's list of selected OUItems, or Nothing without a window. It is not an empty
        ''' list.
        ''' </summary>
        Public Function GetSelectedOUItems() As List(Of Client.UserInterface.OU.OUItem) Implements IExplorerManager.GetSelectedOUItems
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.GetSelectedOUItems()
            End If
        End Function

        ''' <summary>
        ''' Task button and task tab getters follow the same Nothing-without-window rule.
        ''' </summary>
        Public Function GetTaskButtonItem() As GartaNiaRibbonButton Implements IExplorerManager.GetTaskButtonItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.TaskButtonItem
            End If
        End Function

        Public Function GetTaskTabItem() As DevComponents.DotNetBar.RibbonTabItem Implements IExplorerManager.GetTaskTabItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.TaskTabItem
            End If
        End Function

        ''' <summary>
        ''' The getter tests the window but the setter does not. Compare
        ''' LetterMailingListDependenceList, whose setter tests too.
        ''' </summary>
        Public Property GroupDependenceList() As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus) Implements ClientInterfaces.IExplorerManager.GroupDependenceList
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.GroupDependenceList
                End If
            End Get
            Set(ByVal Value As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus))
                My.Application.GartaNiaExplorer.GroupDependenceList = Value
            End Set
        End Property

        ''' <summary>
        ''' Without a window the function gives False, so a missing window reads as no permission
        ''' for any Function value.
        ''' </summary>
        Public Function HasABPermission(ByVal generalFunction As Fundamentals.Enums.Function) As Boolean Implements IExplorerManager.HasABPermission
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.HasABPermission(generalFunction)
            End If
        End Function

        ''' <summary>
        ''' The control is passed to the window unchanged. The window must exist.
        ''' </summary>
        Public Sub HideExplorerInDocumentArea(ByVal currentControl As Control) Implements IExplorerManager.HideExplorerInDocumentArea
            My.Application.GartaNiaExplorer.HideExplorerInDocumentArea(currentControl)
        End Sub

        ''' <summary>
        ''' Unchecked call. The window decides what hiding the search involves.
        ''' </summary>
        Public Sub HideSearch() Implements IExplorerManager.HideSearch
            My.Application.GartaNiaExplorer.HideSearch()
        End Sub

        ''' <summary>
        ''' Checked get and set. The getter gives False without a window.
        ''' </summary>
        Public Property IsBigFontUsed() As Boolean Implements IExplorerManager.IsBigFontUsed
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.IsBigFontUsed
                End If
            End Get
            Set(ByVal value As Boolean)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.IsBigFontUsed = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gives False without a window, unlike the four Is...Selected queries above that require
        ''' it.
        ''' </summary>
        Public Function IsOUExplorerSelected() As Boolean Implements ClientInterfaces.IExplorerManager.IsOUExplorerSelected
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.IsOUExplorerSelected()
            End If
        End Function

        ''' <summary>
        ''' False without a window, so the selected contacts read as not deletable. The list is
        ''' passed on unchanged.
        ''' </summary>
        Public Function IsUserAllowedDeleteSelectedContacts(selectedContactItemList As Client.UserInterface.Contact.ContactItemList) As Boolean Implements IExplorerManager.IsUserAllowedDeleteSelectedContacts
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.IsUserAllowedDeleteSelectedContacts(selectedContactItemList)
            End If
        End Function

        ''' <summary>
        ''' Forwards a click's sender and arguments as ABRefreshButtonItem_Click does. The window
        ''' must exist.
        ''' </summary>
        Public Sub JournalRefreshButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Implements ClientInterfaces.IExplorerManager.JournalRefreshButtonItem_Click
            My.Application.GartaNiaExplorer.JournalRefreshButtonItem_Click(sender, e)
        End Sub

        ''' <summary>
        ''' Checked get and set over the window's JournalTree. A set without a window is ignored.
        ''' </summary>
        Public Property JournalTree() As Client.UI.GartaniaTreeView.JournalTree Implements ClientInterfaces.IExplorerManager.JournalTree
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.JournalTree
                End If
            End Get
            Set(ByVal Value As Client.UI.GartaniaTreeView.JournalTree)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.JournalTree = Value
                End If
            End Set
        End Property


        ''' <summary>
        ''' The journal explorer is typed as HierarchyItemExplorer. Both accessors test the window.
        ''' </summary>
        Public Property JournalTreeExplorer() As UserInterface.HierarchyItemExplorer Implements ClientInterfaces.IExplorerManager.JournalTreeExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.JournalTreeExplorer
                End If
            End Get
            Set(ByVal Value As UserInterface.HierarchyItemExplorer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.JournalTreeExplorer = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Forwards to OpenSettingExplorerForm, a differently named member, with the setting to
        ''' locate. Nothing happens without a window.
        ''' </summary>
        Public Sub OpenSettingExplorer(needLocateSettingId As Fundamentals.Model.Setting.SettingEnum) Implements IExplorerManager.OpenSettingExplorer
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.OpenSettingExplorerForm(needLocateSettingId)
            End If
        End Sub

        ''' <summary>
        ''' Checked in both directions, unlike GroupDependenceList above, whose setter requires the
        ''' window.
        ''' </summary>
        Public Property LetterMailingListDependenceList() As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus) Implements IExplorerManager.LetterMailingListDependenceList
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.LetterMailingListDependenceList
                End If
            End Get
            Set(ByVal Value As Generic.Dictionary(Of Fundamentals.Structures.DependenceEntry, Fundamentals.Enums.UseStatus))
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.LetterMailingListDependenceList = Value
                End If
            End Set
        End Property

        Public ReadOnly Property License() As Fundamentals.Model.License.License Implements IExplorerManager.License
            Get
                ' Read from the application, so no window is needed.
                Return My.Application.License
            End Get
        End Property


        ''' <summary>
        ''' Reads the window's _ListSearchResults member. GetSelectedItem uses it for its grid-focus
        ''' test, and the setter keeps nothing.
        ''' </summary>
        Public Property ListSearchResults() As Client.UserInterface.OU.OUTreeExplorer Implements IExplorerManager.ListSearchResults
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer._ListSearchResults
                End If
            End Get
            Set(ByVal value As Client.UserInterface.OU.OUTreeExplorer)
            End Set
        End Property

        ''' <summary>
        ''' Not part of IExplorerManager. idList is a string passed through unchanged; requires the
        ''' window.
        ''' </summary>
        Public Sub UpdateItemList(ByVal explorer As Client.UserInterface.OU.OUTreeExplorer, ByVal idList As String, ByVal type As Fundamentals.Enums.NodeType)
            ' Passes explorer, the id string and the node type on unchanged.
            My.Application.GartaNiaExplorer.UpdateItemList(explorer, idList, type)
        End Sub

        Public Function IsSelectionHomogeneous(SelectedOUItems As List(Of Client.UserInterface.OU.OUItem), Optional isShortCutTheSame As Boolean = False) As Boolean Implements IExplorerManager.IsSelectionHomogeneous
            ' Unchecked: requires the window. isShortCutTheSame is passed through.
            Return My.Application.GartaNiaExplorer.IsSelectionHomogeneous(SelectedOUItems, isShortCutTheSame)
        End Function

        Public Sub ListSearchResults_UpdateItem(explorer As Client.UserInterface.OU.OUTreeExplorer) Implements IExplorerManager.ListSearchResults_UpdateItem
            ' Due to the fix for TT#1700
            My.Application.GartaNiaExplorer.ListSearchResults_UpdateItem(explorer)
        End Sub

        Public Sub LocateFileSearchResultItem(fileId As Integer) Implements IExplorerManager.LocateFileSearchResultItem
            ' Nothing is passed as the second argument.
            My.Application.GartaNiaExplorer.LocateOrShowPropertyFileSearchResultItem(fileId, Nothing)
        End Sub

        ''' <summary>
        ''' This overload takes a list of NodeBase and tests the window. It returns the window's
        ''' Boolean, or False without one. needSetFirstDisplayedScrollingRowIndex defaults to -1 and
        ''' preserveExistingSelection to False.
        ''' </summary>
        Public Function LocateGridItem(id As Integer, type As Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase), Optional preserveExistingSelection As Boolean = False, Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1) As Boolean Implements IExplorerManager.LocateGridItem
            If Not (My.Application.GartaNiaExplorer) Is Nothing Then
                Return (My.Application.GartaNiaExplorer).LocateGridItem(id, type, nodeList, preserveExistingSelection, needSetFirstDisplayedScrollingRowIndex)
            End If
        End Function

        Public Sub LocateGridItem(id As Integer, type As Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement), Optional selectMultiple As Boolean = False) Implements IExplorerManager.LocateGridItem
            ' Nothing is passed as the explorer, so this matches LocateGridItemByExplorer called
            ' without one.
            My.Application.GartaNiaExplorer.LocateGridItem(id, type, nodeList, selectMultiple, Nothing)
        End Sub

        ''' <summary>
        ''' explorer defaults to Nothing. With an explorer given, the window locates within that
        ''' explorer, and the window must exist.
        ''' </summary>
        Public Sub LocateGridItemByExplorer(id As Integer, type As Fundamentals.Enums.NodeType, nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement), Optional selectMultiple As Boolean = False, Optional explorer As Client.UserInterface.OU.OUTreeExplorer = Nothing) Implements ClientInterfaces.IExplorerManager.LocateGridItemByExplorer
            My.Application.GartaNiaExplorer.LocateGridItem(id, type, nodeList, selectMultiple, explorer)
        End Sub

        Public Property LocateInOUInProgress() As Boolean Implements IExplorerManager.LocateInOUInProgress
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    ' False without a window; setting without one is ignored.
                    Return My.Application.GartaNiaExplorer.LocateInOUInProgress
                End If
            End Get
            Set(ByVal Value As Boolean)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.LocateInOUInProgress = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Locates an item of a given node type after checking that it exists and that the user may
        ''' view it. Each missing or refused case shows an information box owned by parentForm and
        ''' stops. Only a passing case reaches LocateItem, always with dependWithType True and no
        ''' scroll row. locatePrameters is used only in the document branch, for the permission
        ''' eviction and the grid refresh.
        ''' </summary>
        Public Sub LocateOUItem(itemId As Integer, itemType As Gartania.Fundamentals.Enums.NodeType, locateObjectnWirtualNodeIfPathNotExist As Boolean, parentForm As Form, Optional locatePrameters As Gartania.Client.ActionParameters.LocateParameters = Nothing) Implements IExplorerManager.LocateOUItem
            'TT#1700
            Select Case itemType
                ' Only the node types in these Case lines are handled, and any other type returns
                ' without a message. A DocumentShortcut id is loaded here as a document and later
                ' located as a Document.
                Case Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.NodeType.DocumentShortcut
                    ' Seven False flags are passed to LoadById. The loaded document supplies the
                    ' deleted state, the file id, the title, the deleter and the parent that later
                    ' steps read.
                    Dim doc As Gartania.Fundamentals.Model.Document = Gartania.Fundamentals.Model.Document.LoadById(GartaNia.Client.Common.MyApplication.Provider, itemId, False, False, False, False, False, False, False)
                    If Not doc Is Nothing Then
                        ' Only a deleted document with FileId below zero gets the deleted message
                        ' and stops here. A deleted document whose file id is zero or more goes on
                        ' to the permission checks.
                        If doc.Deleted AndAlso doc.FileId < 0 Then ' Document was deleted
                            ' If building or showing the message throws, the exception is dropped
                            ' and the method carries on with the permission checks instead of
                            ' exiting.
                            Try
                                Dim deletedByUserDisplayName As String = String.Empty
                                ' The deleter's name comes from the loaded DeletedBy object first.
                                ' It falls back to the user cache when only a positive DeletedById
                                ' is known, and otherwise stays empty.
                                If Not doc.DeletedBy Is Nothing Then
                                    deletedByUserDisplayName = doc.DeletedBy.DisplayName
                                ElseIf doc.DeletedById > 0 Then
                                    ' A cache lookup by the positive id. When it gives Nothing the
                                    ' name stays empty, and the message shows an empty name.
                                    Dim deletedByUser As Fundamentals.Model.Users.UserInformation = Gartania.CacheHelperFunctions.UserCache.UserInformationCache_LoadById(Client.Common.MyApplication.Provider, doc.DeletedById)
                                    If Not deletedByUser Is Nothing Then
                                        deletedByUserDisplayName = deletedByUser.DisplayName
                                    End If
                                End If

                                ' Long date in the current culture, followed by a 24-hour time: a
                                ' deletion at 2:07 PM ends in "14:07".
                                Dim deletedDateDateAndTimeString As String = String.Concat(doc.DeletedDate_LocalTime.ToLongDateString, " ", doc.DeletedDate_LocalTime.ToString("HH:mm"))
                                ' ToLower with no argument uses the current culture, so the
                                ' label's lowercase form follows the user's culture settings.
                                Dim tmpFor_label As String = Client.Label.GetLabel("@General_Document").ToLower
                                ' Positions 0 to 3 fill the placeholders of
                                ' @General_DocumentDeteletedByUser in this order: lowercased
                                ' label, title, deleter name, date and time. Reordering them
                                ' changes the message.
                                Dim messageConstructor(3) As String
                                messageConstructor(0) = tmpFor_label
                                messageConstructor(1) = doc.Title
                                messageConstructor(2) = deletedByUserDisplayName
                                messageConstructor(3) = deletedDateDateAndTimeString
                                Dim Message As String = Client.Label.GetLabel("@General_DocumentDeteletedByUser", messageConstructor)
                                ' The title is the deleted-document label, and the box is owned by
                                ' parentForm. After it, Exit Sub ends the locate, so a deleted
                                ' document is never located.
                                Client.Common.MyApplication.MsgBox(Message, MsgBoxStyle.Information, Client.Label.GetLabel("@DocumentAction_DocumentWasDeleted"), parentForm, "")
                                Exit Sub
                            Catch ex As Exception

                            End Try
                        End If

                        ' The containing file is checked before the document itself. A user who
                        ' cannot view the file's properties is stopped even if the document alone
                        ' would be visible.
                        If Not Client.CommonFunctions.FilePermission(doc.FileId).HasPermission(Fundamentals.Enums.Function.File_ViewProperties) Then
                            ' The test uses doc.FileId from the loaded document, not itemId. A
                            ' shortcut loaded as a document is thus checked against its document's
                            ' file.
                            GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@GartaNiaExplorer_NoPermissionViewFileOrDepartment"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                            Exit Sub
                        End If

                        ' Runs before the document permission check, so an evicted cache entry is
                        ' not the one that check reads.
                        LocateOUItem_ReloadDocumentPermissions(doc, locatePrameters)

                        If Not Client.CommonFunctions.DocumentPermission(doc.Id).HasPermission(Fundamentals.Enums.Function.Document_ViewProperties) Then
                            Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@Document_NoPermissionForViewDocument"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                            Exit Sub
                        End If

                        ' Runs only after both permission checks pass, and before the locate.
                        LocateOUItem_RefreshGridBeforeLocate(doc, locatePrameters)

                        ' Cleared on every document locate; requires the OU tree to exist.
                        Client.Common.MyApplication.ExplorerManager.OUTree.NodeIsSearchResult = False
                        ' A DocumentShortcut is located as the Document with the same id.
                        GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.Document, itemId, True, -1, locateObjectnWirtualNodeIfPathNotExist)
                    Else
                        ' A missing document gets the not-found message, and nothing is located.
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@general_documentnotfound"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                    End If

                Case Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.FileShortcut
                    ' Files are checked by permission only, with no load. The same id is used for
                    ' both the check and the locate.
                    If Not Client.CommonFunctions.FilePermission(itemId).HasPermission(Fundamentals.Enums.Function.File_ViewProperties) Then
                        ' This refusal uses @General_NoPermissionsViewFile. The document branch
                        ' uses @GartaNiaExplorer_NoPermissionViewFileOrDepartment for its file
                        ' refusal.
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_NoPermissionsViewFile"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                    Else
                        ' A FileShortcut is located as File with the same id, the same rule as
                        ' DocumentShortcut located as Document.
                        GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.File, itemId, True, -1, locateObjectnWirtualNodeIfPathNotExist)
                    End If

                Case Fundamentals.Enums.NodeType.FileFolder
                    ' The folder is loaded first, so a missing folder and a refused one get
                    ' different messages.
                    Dim fileFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(GartaNia.Client.Common.MyApplication.Provider, itemId, False)
                    If fileFolder Is Nothing Then
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_FileFolderNotFound"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                    Else
                        ' Permission is read by the loaded folder's Id with the
                        ' File_ViewFolderProperties function.
                        If Not Client.CommonFunctions.FileFolderPermission(fileFolder.Id).HasPermission(Fundamentals.Enums.Function.File_ViewFolderProperties) Then
                            GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_NoPermissionsToViewFileFolder"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                        Else
                            ' The locate uses itemId, and NodeType.FileFolder is passed whatever
                            ' the caller's type was.
                            GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.FileFolder, itemId, True, -1, locateObjectnWirtualNodeIfPathNotExist)
                        End If
                    End If

                Case Fundamentals.Enums.NodeType.OU
                    ' OU items need ReadOU. Unlike the folder types, there is no existence check.
                    If Not Client.CommonFunctions.OuPermission(itemId).HasPermission(Fundamentals.Enums.Function.ReadOU) Then
                        ' The message speaks of a department, and no item is located.
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_NoPermissionsToViewDepartment"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                    Else
                        GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.OU, itemId, True, -1, locateObjectnWirtualNodeIfPathNotExist)
                    End If
                ' OUFolder loads first and checks second, like FileFolder, but each failure leaves
                ' through an explicit Exit Sub.
                Case Fundamentals.Enums.NodeType.OUFolder
                    Dim oufolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.LoadById(GartaNia.Client.Common.MyApplication.Provider, itemId, False)
                    If oufolder Is Nothing Then
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_ArchiveCabinetWasNotFound"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                        Exit Sub
                    End If

                    ' Permission is read through the loaded folder's OUFolderId, not through
                    ' itemId.
                    If Not Client.CommonFunctions.OuFolderPermission(oufolder.OUFolderId).HasPermission(Fundamentals.Enums.Function.ArchiveCabinetViewProperty) Then
                        GartaNia.Client.Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_NoPermissionsToViewOUFolder"), MsgBoxStyle.Information, Client.Label.GetLabel("@General_GartaNia"), parentForm, "")
                        Exit Sub
                    Else
                        ' The locate passes itemId, while the permission test above used the
                        ' loaded folder's OUFolderId.
                        GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Fundamentals.Enums.NodeType.OUFolder, itemId, True, -1, locateObjectnWirtualNodeIfPathNotExist)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Evicts the document's cached permission only when the locate came from a search result
        ''' explorer whose non-empty identifier differs from the main OU tree explorer's non-empty
        ''' identifier. In every other case the cache is left alone. Failures are logged and not
        ''' raised, so the locate goes on.
        ''' </summary>
        Private Sub LocateOUItem_ReloadDocumentPermissions(locatedDocument As Fundamentals.Model.Document, locatePrameters As Gartania.Client.ActionParameters.LocateParameters)
            Try
                ' Each AndAlso step guards the next. A missing parameters object, document, window
                ' or OU tree explorer, or an empty identifier, makes the whole condition False
                ' without touching the missing object.
                If locatePrameters IsNot Nothing AndAlso locatePrameters.SourceExplorerExplorerType = Client.UserInterface.BaseClasses.ExplorerBase.ExplorerTypeEnum.SearchResultExplorer AndAlso
                    locatedDocument IsNot Nothing AndAlso My.Application.GartaNiaExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer.OUTreeExplorer IsNot Nothing AndAlso
                    Not String.IsNullOrEmpty(My.Application.GartaNiaExplorer.OUTreeExplorer.Identifier) AndAlso
                    Not String.IsNullOrEmpty(locatePrameters.SourceExplorerIdentifier) AndAlso My.Application.GartaNiaExplorer.OUTreeExplorer.Identifier <> locatePrameters.SourceExplorerIdentifier Then
                    ' Removes only this document's entry from the Document table of the permission
                    ' cache, so the next DocumentPermission read has no cached entry for this id.
                    Common.PermissionCashe.RemovePermissionFromHashTable(locatedDocument.Id, Fundamentals.Enums.TableId.Document)
                End If
            Catch ex As Exception
                ' The fixed code and the full exception text are joined with a line break.
                ' LocateOUItem_RefreshGridBeforeLocate logs under the same code, so the entry
                ' alone does not show which helper failed.
                Fundamentals.Model.Log.LogException.LogFromClient(My.MyApplication.Provider, "124278" & vbCrLf & ex.ToString, True)
            End Try
        End Sub

        ''' <summary>
        ''' Uses the same source conditions as LocateOUItem_ReloadDocumentPermissions. In addition,
        ''' the node selected in the OU tree must be the document's parent, matched on both id and
        ''' node type. The grid is then reloaded from the server without cloning the provider.
        ''' Failures are logged under the same code and not raised.
        ''' </summary>
        Private Sub LocateOUItem_RefreshGridBeforeLocate(locatedDocument As Fundamentals.Model.Document, locatePrameters As Gartania.Client.ActionParameters.LocateParameters)
            Try
                ' The first four lines repeat the source test of
                ' LocateOUItem_ReloadDocumentPermissions. The last two need a selected OU tree
                ' node whose Tag is a NodeBase.
                If locatePrameters IsNot Nothing AndAlso locatePrameters.SourceExplorerExplorerType = Client.UserInterface.BaseClasses.ExplorerBase.ExplorerTypeEnum.SearchResultExplorer AndAlso
                    locatedDocument IsNot Nothing AndAlso My.Application.GartaNiaExplorer IsNot Nothing AndAlso My.Application.GartaNiaExplorer.OUTreeExplorer IsNot Nothing AndAlso
                    Not String.IsNullOrEmpty(My.Application.GartaNiaExplorer.OUTreeExplorer.Identifier) AndAlso
                    Not String.IsNullOrEmpty(locatePrameters.SourceExplorerIdentifier) AndAlso My.Application.GartaNiaExplorer.OUTreeExplorer.Identifier <> locatePrameters.SourceExplorerIdentifier AndAlso
                    OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing AndAlso
                    TypeOf OUTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
                    Dim nodeBase As Fundamentals.Model.Nodes.NodeBase = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                    If Not nodeBase Is Nothing AndAlso nodeBase.Id = locatedDocument.ParentId AndAlso nodeBase.NodeType = locatedDocument.ParentType Then
                        ' Goes through the application's ExplorerManager with cloneProvider False
                        ' and forceReloadFromServer True. The grid of the selected parent node is
                        ' the one reloaded before the locate moves to the document.
                        Client.Common.MyApplication.ExplorerManager.RefreshOUGrid(OUTree.SelectedNode, False, True)
                    End If
                End If
            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromClient(My.MyApplication.Provider, "124278" & vbCrLf & ex.ToString, True)
            End Try
        End Sub

        Public Function LocateItem(nodeType As Gartania.Fundamentals.Enums.NodeType, id As Integer, Optional dependWithType As Boolean = True, Optional ByVal needSetFirstDisplayedScrollingRowIndex As Integer = -1, Optional locateObjectnWirtualNodeIfPathNotExist As Boolean = False) As Boolean Implements IExplorerManager.LocateItem
            ' 0 and Nothing fill the shortcut parent arguments that LocateFileShortcut supplies.
            ' Requires the window.
            Return My.Application.GartaNiaExplorer.LocateItem(nodeType, id, dependWithType, needSetFirstDisplayedScrollingRowIndex, locateObjectnWirtualNodeIfPathNotExist, 0, Nothing)
        End Function

        Public Function LocateFileShortcut(nodeType As Gartania.Fundamentals.Enums.NodeType, id As Integer, fileShortcutParentId As Integer, fielShortcutParentType As Gartania.Fundamentals.Enums.NodeType) As Boolean Implements IExplorerManager.LocateFileShortcut
            ' Fixed options: dependWithType True, no scroll row (-1), no virtual node.
            Return My.Application.GartaNiaExplorer.LocateItem(nodeType, id, True, -1, False, fileShortcutParentId, fielShortcutParentType)
        End Function

        ''' <summary>
        ''' IDs is an untyped ArrayList and is passed on as is. The window reads the ids from it,
        ''' and the window must exist.
        ''' </summary>
        Public Sub LocateMultipleItems(ByVal nodeType As Fundamentals.Enums.NodeType, ByVal IDs As System.Collections.ArrayList) Implements IExplorerManager.LocateMultipleItems
            My.Application.GartaNiaExplorer.LocateMultipleItems(nodeType, IDs)
        End Sub

        ''' <summary>
        ''' selectMultiple defaults to False and passes through with the id and type.
        ''' </summary>
        Public Sub LocateMediaItem(id As Integer, type As Fundamentals.Enums.NodeType, Optional selectMultiple As Boolean = False) Implements ClientInterfaces.IExplorerManager.LocateMediaItem
            My.Application.GartaNiaExplorer.LocateMediaItem(id, type, selectMultiple)
        End Sub

        ''' <summary>
        ''' Takes a notification id and hands it to the window's LocateTaskItem. The window must
        ''' exist.
        ''' </summary>
        Public Sub LocateTaskItem(notificationId As Integer) Implements IExplorerManager.LocateTaskItem
            My.Application.GartaNiaExplorer.LocateTaskItem(notificationId)
        End Sub

        ''' <summary>
        ''' Only sets the flag in the window. RefreshMailList further down forces the refresh
        ''' itself.
        ''' </summary>
        Public Sub MailList_SetNeedForceRefreshGrid(needForceRefreshGrid As Boolean) Implements IExplorerManager.MailList_SetNeedForceRefreshGrid
            My.Application.GartaNiaExplorer.MailList_SetNeedForceRefreshGrid(needForceRefreshGrid)
        End Sub

        Public Sub MailListType_ResetSelectionInComboBox() Implements IExplorerManager.MailListType_ResetSelectionInComboBox
            If Not (My.Application.GartaNiaExplorer) Is Nothing Then
                ' Acts only once the mail list filter has been loaded; before that the call does
                ' nothing.
                If Not (My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1) Is Nothing AndAlso My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.WasLoaded Then
                    ' Reads the mail list type cache's shared instance. The filter does not supply
                    ' this id.
                    Dim mailListTypeId As Integer = GartaNia.Functions.MailListTypeCashe.Instance.GetMailListTypeIdIfItSingular()
                    ' The value from GetMailListTypeIdIfItSingular is applied unchecked.
                    My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.SetMailListTypeToComboBox(mailListTypeId)
                End If
            End If
        End Sub

        Public Function MailListType_GetSelectedMailListTypeId(ByRef mailListTypeName As String) As Integer Implements IExplorerManager.MailListType_GetSelectedMailListTypeId
            ' -1 is returned when the filter is missing or not loaded. The ByRef name is then left
            ' as the caller passed it.
            Dim mailListTypeId As Integer = -1
            ' Each step guards the next, so GetSelectedMailListTypeId runs only after the filter
            ' exists and has loaded.
            If Not (My.Application.GartaNiaExplorer) Is Nothing AndAlso Not (My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1) Is Nothing AndAlso My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.WasLoaded Then
                mailListTypeId = My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.GetSelectedMailListTypeId(mailListTypeName)
            End If
            Return mailListTypeId
        End Function

        Public Sub MailListType_SetMailListTypeId(mailListTypeId As Integer) Implements IExplorerManager.MailListType_SetMailListTypeId
            ' Unlike the reset above, this does not check the window or the filter for Nothing.
            If My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.WasLoaded Then
                My.Application.GartaNiaExplorer.DocumentMailListSearchFilter1.SetMailListTypeToComboBox(mailListTypeId)
            End If
        End Sub


        Public Sub MetaFormsExplorer_CheckRibbonForSelectedFieldNode() Implements IExplorerManager.MetaFormsExplorer_CheckRibbonForSelectedFieldNode
            ' The MetaFormsExplorer members require that form to exist, and nothing here checks
            ' it.
            My.Application.MetaFormsExplorer.CheckRibbonForSelectedFieldNode()
        End Sub

        ''' <summary>
        ''' Gives the NewUserDesignButtonItem of the meta forms explorer. The explorer must be open.
        ''' </summary>
        Public Function MetaFormsExplorer_GetNewUserDesignButtonItem() As DevComponents.DotNetBar.ButtonItem Implements IExplorerManager.MetaFormsExplorer_GetNewUserDesignButtonItem
            Return My.Application.MetaFormsExplorer.NewUserDesignButtonItem
        End Function

        ''' <summary>
        ''' Selects by ItemId in the meta forms explorer's grid.
        ''' </summary>
        Public Sub MetaFormsExplorer_SelectGridItem(ItemId As Integer) Implements IExplorerManager.MetaFormsExplorer_SelectGridItem
            My.Application.MetaFormsExplorer.SelectGridItem(ItemId)
        End Sub

        ''' <summary>
        ''' The tree type and node go to the meta forms explorer's ShowList unchanged.
        ''' </summary>
        Public Sub MetaFormsExplorer_ShowList(ByVal treeType As Fundamentals.Enums.TreeType, ByVal oNode As DevComponents.AdvTree.Node) Implements IExplorerManager.MetaFormsExplorer_ShowList
            My.Application.MetaFormsExplorer.ShowList(treeType, oNode)
        End Sub

        Public ReadOnly Property NumberOfMRU() As Integer Implements IExplorerManager.NumberOfMRU
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    ' Shared value on the GartaNiaExplorer type; 0 without a window.
                    Return Client.UserInterface.Forms.GartaNiaExplorer.NumberOfMRU
                End If
            End Get
        End Property

        ''' <summary>
        ''' Read from My.Application, so no window is needed. The setter body is empty, and the
        ''' value changes only on My.Application.
        ''' </summary>
        Public Property OfficeDocumentSleep() As Integer Implements ClientInterfaces.IExplorerManager.OfficeDocumentSleep
            Get
                Return My.Application.OfficeDocumentSleep
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' controlName and controlLabel are ByRef in this signature, and form defaults to Nothing.
        ''' Without a window the result is DialogResult's zero value, None.
        ''' </summary>
        Public Function OpenDocument(ByRef controlName As String, ByVal innerControl As GartaNia.Client.UserInterface.BaseClasses.DocumentBase, ByRef controlLabel As String, Optional form As Form = Nothing) As System.Windows.Forms.DialogResult Implements IExplorerManager.OpenDocument
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.OpenDocument(controlName, innerControl, controlLabel, form)
            End If
        End Function

        ''' <summary>
        ''' Same ByRef pair as OpenDocument, but a Sub with no window test, so it requires the
        ''' window.
        ''' </summary>
        Public Sub OpenDocumentAdministration(ByRef controlName As String, ByVal innerControl As System.Windows.Forms.Control, ByRef controlLabel As String) Implements IExplorerManager.OpenDocumentAdministration
            My.Application.GartaNiaExplorer.OpenDocumentAdministration(controlName, innerControl, controlLabel)
        End Sub

        ''' <summary>
        ''' Same shape as OpenDocument, for a GartaNiaObjectDocumentBase control. Without a window
        ''' it returns DialogResult.None.
        ''' </summary>
        Public Function OpenGartaniaObjectDocument(ByRef controlName As String, ByVal innerControl As Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase, ByRef controlLabel As String, Optional form As Form = Nothing) As System.Windows.Forms.DialogResult Implements IExplorerManager.OpenGartaniaObjectDocument
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.OpenGartaniaObjectDocument(controlName, innerControl, controlLabel, form)
            End If
        End Function

        Public Property OpenForms() As System.Windows.Forms.FormCollection Implements IExplorerManager.OpenForms
            Get
                ' The application's form collection, available without the window.
                Return My.Application.OpenForms
            End Get
            Set(ByVal Value As System.Windows.Forms.FormCollection)

            End Set
        End Property


        ''' <summary>
        ''' The window's current OUItem. GetSelectedItem returns it in several branches, and it
        ''' reads Nothing without a window.
        ''' </summary>
        Public Property OUItem() As Client.UserInterface.OU.OUItem Implements IExplorerManager.OUItem
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.OUItem
                End If
            End Get
            Set(ByVal Value As Client.UserInterface.OU.OUItem)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.OUItem = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The caller's double-click action setting goes to the window with the item and its
        ''' explorer. The window must exist.
        ''' </summary>
        Public Sub OUItem_Document_DoubleClick(document As Client.UserInterface.OU.OUItem, documentDoubleClickAction As Gartania.Fundamentals.Model.Setting.SettingDropDownItemNew, explorer As Client.UserInterface.BaseClasses.ExplorerBase) Implements IExplorerManager.OUItem_Document_DoubleClick
            My.Application.GartaNiaExplorer.OUItem_Document_DoubleClick(document, documentDoubleClickAction, explorer)
        End Sub


        ''' <summary>
        ''' Read by GetSelectedItem and by the grid refresh helper, and written by LocateOUItem
        ''' through the application's ExplorerManager. Without a window it reads Nothing.
        ''' </summary>
        Public Property OUTree() As Client.UI.GartaniaTreeView.OU Implements IExplorerManager.OUTree
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.OUTree
                End If
            End Get
            Set(ByVal Value As Client.UI.GartaniaTreeView.OU)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.OUTree = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Checked get and set. MediaExplorerIsActive below and the media branch of GetSelectedItem
        ''' read through it.
        ''' </summary>
        Public Property MediaExplorer() As Client.UserInterface.MediaExplorer Implements IExplorerManager.MediaExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.MediaExplorer
                End If
            End Get
            Set(value As Client.UserInterface.MediaExplorer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.MediaExplorer = value
                End If
            End Set
        End Property

        Public ReadOnly Property MediaExplorerIsActive As Boolean Implements ClientInterfaces.IExplorerManager.MediaExplorerIsActive
            Get
                ' Active means present, visible and with a selected item; any one missing gives
                ' False.
                Return MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible AndAlso MediaExplorer.SelectedItem IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Asks the window to place its path selector and view bar. The window must exist.
        ''' </summary>
        Public Sub PlacePathSelectorAndViewBar() Implements IExplorerManager.PlacePathSelectorAndViewBar
            My.Application.GartaNiaExplorer.PlacePathSelectorAndViewBar()
        End Sub

        ''' <summary>
        ''' fixButtonSize defaults to True, and all five arguments reach the window unchanged.
        ''' </summary>
        Public Sub RecalcRibbonPanel(ByVal ribbonPanel As DevComponents.DotNetBar.RibbonPanel, ByVal ribbonBarToCollapce As DevComponents.DotNetBar.RibbonBar, ByVal setMinimumSize As Boolean, ByVal expandRibbonAnyway As Boolean, Optional ByVal fixButtonSize As Boolean = True) Implements IExplorerManager.RecalcRibbonPanel
            My.Application.GartaNiaExplorer.RecalcRibbonPanel(ribbonPanel, ribbonBarToCollapce, setMinimumSize, expandRibbonAnyway, fixButtonSize)
        End Sub

        ''' <summary>
        ''' respondToSelect defaults to True and is passed along with the current type node.
        ''' </summary>
        Public Sub RefreshABTree(ByVal currentTypeNode As Client.UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode, Optional respondToSelect As Boolean = True) Implements IExplorerManager.RefreshABTree
            My.Application.GartaNiaExplorer.RefreshABTree(currentTypeNode, respondToSelect)
        End Sub

        ''' <summary>
        ''' needSetCurrentChar is a string, passed unchanged with the node and the reload flag.
        ''' </summary>
        Public Sub RefreshContactExplorer(ByVal oNode As DevComponents.AdvTree.Node, ByVal needReloadLetters As Boolean, ByVal needSetCurrentChar As String) Implements IExplorerManager.RefreshContactExplorer
            My.Application.GartaNiaExplorer.RefreshContactExplorer(oNode, needReloadLetters, needSetCurrentChar)
        End Sub

        Public Sub RefreshContactExplorerChildren() Implements IExplorerManager.RefreshContactExplorerChildren
            ' Forwards to RefreshChildrenContacts, a different name from this member, and requires
            ' the window.
            My.Application.GartaNiaExplorer.RefreshChildrenContacts()
        End Sub

        Public Sub RefreshGartaniaExplorerForm() Implements IExplorerManager.RefreshGartaniaExplorerForm
            ' Calls Refresh on the window form itself, not on its grid.
            ' RefreshGartaniaExplorerGrid below is the checked grid call.
            My.Application.GartaNiaExplorer.Refresh()
        End Sub

        Public Sub RefreshGartaniaExplorerGrid() Implements IExplorerManager.RefreshGartaniaExplorerGrid
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.RefreshGartaniaExplorerGrid()
            End If
        End Sub

        Public Sub RefreshJournalTreeGrid(ByVal oNode As DevComponents.AdvTree.Node) Implements IExplorerManager.RefreshJournalTreeGrid
            My.Application.GartaNiaExplorer.RefreshJournalTreeGrid(oNode)
        End Sub

        Public Sub RefreshOUGrid(ByVal oNode As DevComponents.AdvTree.Node, ByVal cloneProvider As Boolean, Optional forceReloadFromServer As Boolean = True) Implements IExplorerManager.RefreshOUGrid
            ' The favourites filter is always All from this entry point.
            My.Application.GartaNiaExplorer.RefreshOUGrid(oNode, cloneProvider, forceReloadFromServer, Fundamentals.Enums.FavouritesListFilter.All)
        End Sub

        Public Sub RefreshTemplateGrid(ByVal oNode As DevComponents.AdvTree.Node) Implements IExplorerManager.RefreshTemplateGrid
            ' Does nothing when the template explorer is not open.
            If Not My.Application.TemplateExplorer Is Nothing Then
                My.Application.TemplateExplorer.RefreshTemplateGrid(oNode)
            End If
        End Sub

        ''' <summary>
        ''' Unchecked. The window decides which views it refreshes.
        ''' </summary>
        Public Sub RefreshViews() Implements IExplorerManager.RefreshViews
            My.Application.GartaNiaExplorer.RefreshViews()
        End Sub

        ''' <summary>
        ''' The criteria object is handed to the window for removal. The window must exist.
        ''' </summary>
        Public Sub RemoveSearchCriteria(criteria As Fundamentals.Model.SearchCriteria) Implements IExplorerManager.RemoveSearchCriteria
            My.Application.GartaNiaExplorer.RemoveSearchCriteria(criteria)
        End Sub

        Public Sub Search_LoadComboBoxes(searchPreferences As Fundamentals.Model.Preferences.SearchUserPreferences, search As Fundamentals.Model.Search) Implements IExplorerManager.Search_LoadComboBoxes
            ' Turns off the window's event handling while the combos are refilled and set. It is
            ' turned back on only at the end of this method, so an early exit would leave it off.
            My.Application.GartaNiaExplorer.AreEventsAllowed = False
            ' All three combos are enabled here, whatever their earlier state.
            My.Application.GartaNiaExplorer.ItemsComboBox.Enabled = True
            My.Application.GartaNiaExplorer.PageComboBox.Enabled = True
            My.Application.GartaNiaExplorer.SortComboBox.Enabled = True
            ' Adds one item per SearchItemsPerPage value, shown as its integer: a member with
            ' value 50 appears as "50".
            My.Application.GartaNiaExplorer.ItemsComboBox.Items.Clear()
            For Each itemsPerPage As Fundamentals.Enums.SearchItemsPerPage In [Enum].GetValues(GetType(Fundamentals.Enums.SearchItemsPerPage))
                My.Application.GartaNiaExplorer.ItemsComboBox.Items.Add(CInt(itemsPerPage).ToString)
            Next
            ' The preference is matched by parsing each item back to an integer. When none
            ' matches, no item is selected, since the list was just cleared.
            For Each item As Object In My.Application.GartaNiaExplorer.ItemsComboBox.Items
                ' Every item was added above from an integer, so each one parses back. For
                ' example, a preference of 50 selects the item "50".
                If CInt(item.ToString) = searchPreferences.ItemsPerPage Then
                    My.Application.GartaNiaExplorer.ItemsComboBox.SelectedItem = item
                    Exit For
                End If
            Next

            ' The index order must match the order of the sort combo's items. A sorting not listed
            ' here leaves the current selection.
            Select Case searchPreferences.Sorting
                Case Fundamentals.Enums.SearchSorting.Relevance_Descending
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 0
                Case Fundamentals.Enums.SearchSorting.Text_Ascending
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 1
                Case Fundamentals.Enums.SearchSorting.Text_Descending
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 2
                Case Fundamentals.Enums.SearchSorting.LastEditedBy_Asc
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 3
                Case Fundamentals.Enums.SearchSorting.LastEditedBy_Desc
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 4
                Case Fundamentals.Enums.SearchSorting.ModificationDate_Ascending
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 5
                Case Fundamentals.Enums.SearchSorting.ModificationDate_Descending
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 6
                Case Fundamentals.Enums.SearchSorting.Size_Asc
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 7
                Case Fundamentals.Enums.SearchSorting.Size_Desc
                    My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 8
                Case Fundamentals.Enums.SearchSorting.Custom
                    ' Custom maps to index 9 only while ComboItem6 is in the list; otherwise the
                    ' selection is left as it was.
                    If My.Application.GartaNiaExplorer.SortComboBox.Items.Contains(My.Application.GartaNiaExplorer.ComboItem6) Then
                        My.Application.GartaNiaExplorer.SortComboBox.SelectedIndex = 9
                    End If
            End Select

            ' The page combo is rebuilt from nothing, so any earlier page selection is lost until
            ' the index below is set.
            My.Application.GartaNiaExplorer.PageComboBox.Items.Clear()
            ' Adds one "@Search_PageXOfY" label per page, built from i and PageCount: page 2 of 5
            ' gets the arguments "2" and "5". A PageCount of zero leaves the combo empty.
            For i As Integer = 1 To search.PageCount
                Dim pageLabel As String = Client.Label.GetLabel("@Search_PageXOfY", New String() {i.ToString, search.PageCount.ToString})
                My.Application.GartaNiaExplorer.PageComboBox.Items.Add(pageLabel)
            Next
            ' CurrentPage is 1-based and SelectedIndex is 0-based, so CurrentPage 3 selects index
            ' 2. With no pages or a CurrentPage of zero, nothing is selected.
            If (My.Application.GartaNiaExplorer.PageComboBox.Items.Count > 0 AndAlso search.CurrentPage > 0) And My.Application.GartaNiaExplorer.PageComboBox.Items.Count >= search.CurrentPage Then
                My.Application.GartaNiaExplorer.PageComboBox.SelectedIndex = search.CurrentPage - 1
            End If
            My.Application.GartaNiaExplorer.AreEventsAllowed = True
        End Sub

        ''' <summary>
        ''' Maps to the window's SearchFilterFlowControl, a differently named member. Both accessors
        ''' test the window.
        ''' </summary>
        Public Property SearchFilterControl() As Client.UserInterface.Search.SearchFilterFlowControl Implements IExplorerManager.SearchFilterControl
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.SearchFilterFlowControl
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Search.SearchFilterFlowControl)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.SearchFilterFlowControl = value
                End If
            End Set
        End Property

        Public Property SearchResultViewId() As Integer Implements IExplorerManager.SearchResultViewId
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    ' 0 without a window; setting without one is ignored.
                    Return My.Application.GartaNiaExplorer.SearchResultViewId
                End If
            End Get
            Set(ByVal value As Integer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.SearchResultViewId = value
                End If
            End Set
        End Property

        Public Property SelectedControl() As GartaNiaRibbonButton Implements IExplorerManager.SelectedControl
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    ' SelectedControl is shared on the GartaNiaExplorer type, so the window check
                    ' only gates access.
                    Return Client.UserInterface.Forms.GartaNiaExplorer.SelectedControl
                End If
            End Get
            Set(ByVal value As GartaNiaRibbonButton)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Client.UserInterface.Forms.GartaNiaExplorer.SelectedControl = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unchecked call to the window's grid selection. SelectOUGridItemInExplorer below targets
        ''' a specific explorer by identifier instead.
        ''' </summary>
        Public Sub SelectOUGridItem(ItemId As Integer, needScroll As Boolean) Implements IExplorerManager.SelectOUGridItem
            My.Application.GartaNiaExplorer.SelectOUGridItem(ItemId, needScroll)
        End Sub

        Public Function SelectOUGridItemInExplorer(itemId As Integer, itemNodeType As Fundamentals.Enums.NodeType, needScroll As Boolean, identifier As String) As Boolean Implements IExplorerManager.SelectOUGridItemInExplorer
            Try
                ' Rejects a non-positive id, a node type equal to the enum's zero value and an
                ' empty identifier before any search.
                If itemId <= 0 OrElse itemNodeType = Nothing OrElse String.IsNullOrEmpty(identifier) Then
                    Return False
                End If

                ' Every explorer in every open form is scanned. The first one with a matching
                ' identifier answers, and its result is returned as is. No match, or any
                ' exception, gives False.
                Dim allExplorers As List(Of Client.UserInterface.BaseClasses.ExplorerBase) = GetAllExplorers()
                If allExplorers IsNot Nothing AndAlso allExplorers.Count > 0 Then
                    For Each explorer As Client.UserInterface.BaseClasses.ExplorerBase In allExplorers
                        ' Only explorers that implement IExplorerWithIdentifier can match.
                        If explorer IsNot Nothing AndAlso TypeOf explorer Is Client.UserInterface.BaseClasses.IExplorerWithIdentifier Then
                            ' This CType succeeds because of the TypeOf test just above.
                            Dim explorerWithIdentifier As Client.UserInterface.BaseClasses.IExplorerWithIdentifier = CType(explorer, Client.UserInterface.BaseClasses.IExplorerWithIdentifier)
                            If explorerWithIdentifier.Identifier = identifier Then
                                Return explorerWithIdentifier.SelectOUGridItemInExplorer(itemId, itemNodeType, needScroll, identifier)
                            End If
                            explorerWithIdentifier = Nothing
                        End If
                    Next
                End If
            Catch ex As Exception
                Return False
            End Try
            ' Reached when the list is empty or no identifier matched.
            Return False
        End Function

        ''' <summary>
        ''' scrollToSelectedObject defaults to False. Without a window the selection is not applied
        ''' anywhere.
        ''' </summary>
        Public Sub SelectOUItems(ByVal items As List(Of Client.UserInterface.OU.OUItem), Optional scrollToSelectedObject As Boolean = False) Implements IExplorerManager.SelectOUItems
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.SelectOUItems(items, scrollToSelectedObject)
            End If
        End Sub

        ''' <summary>
        ''' Asks the window for the SearchSorting at a combo index, while Search_LoadComboBoxes sets
        ''' indexes from a SearchSorting. Without a window the result is the enum's zero value.
        ''' </summary>
        Public Function SelectSortingBySelectedIndex(index As Integer) As Fundamentals.Enums.SearchSorting Implements IExplorerManager.SelectSortingBySelectedIndex
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.SelectSortingBySelectedIndex(index)
            End If
        End Function

        ''' <summary>
        ''' The contact type node passes to the window, which sets the icons. The window must exist.
        ''' </summary>
        Public Sub SetABRibbonIcons(ByVal contactType As Fundamentals.Model.Nodes.ContactTypeItemNode) Implements IExplorerManager.SetABRibbonIcons
            My.Application.GartaNiaExplorer.SetABRibbonIcons(contactType)
        End Sub

        ''' <summary>
        ''' The two SetContactTypeNode... members pass either an id or search arguments to the
        ''' window, without a test.
        ''' </summary>
        Public Sub SetContactTypeNodeByContactTypeId(contactTypeId As Integer) Implements IExplorerManager.SetContactTypeNodeByContactTypeId
            My.Application.GartaNiaExplorer.SetContactTypeNodeByContactTypeId(contactTypeId)
        End Sub

        Public Sub SetContactTypeNodeBySearchArguments(ByVal serchArguments As Client.UserInterface.Contact.SearchArguments) Implements IExplorerManager.SetContactTypeNodeBySearchArguments
            My.Application.GartaNiaExplorer.SetContactTypeNodeBySearchArguments(serchArguments)
        End Sub

        ''' <summary>
        ''' Hands the file to the window as its current file. The window must exist.
        ''' </summary>
        Public Sub SetCurrentFile(ByVal file As Fundamentals.Model.File) Implements IExplorerManager.SetCurrentFile
            My.Application.GartaNiaExplorer.SetCurrentFile(file)
        End Sub

        Public Sub SetCurrentPermission(ByVal node As Fundamentals.Model.Nodes.NodeBase, ByVal permission As Fundamentals.Model.Permission.PermissionHashTable) Implements IExplorerManager.SetCurrentPermission
            Try
                ' Any exception from the window call, including one from a missing window, is
                ' discarded.
                My.Application.GartaNiaExplorer.SetCurrentPermission(node, permission)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Each of the five Set...NodeById members from here passes an id to the window member of
        ''' the same name, without a test.
        ''' </summary>
        Public Sub SetLetterMailingListNodeById(ByVal id As Integer) Implements IExplorerManager.SetLetterMailingListNodeById
            My.Application.GartaNiaExplorer.SetLetterMailingListNodeById(id)
        End Sub

        Public Sub SetUserGroupNodeById(ByVal id As Integer) Implements IExplorerManager.SetUserGroupNodeById
            My.Application.GartaNiaExplorer.SetUserGroupNodeById(id)
        End Sub

        Public Sub SetLocalGroupNodeById(ByVal id As Integer) Implements IExplorerManager.SetLocalGroupNodeById
            My.Application.GartaNiaExplorer.SetLocalGroupNodeById(id)
        End Sub

        Public Sub SetADGroupNodeById(ByVal id As Integer) Implements IExplorerManager.SetADGroupNodeById
            My.Application.GartaNiaExplorer.SetADGroupNodeById(id)
        End Sub

        Public Sub SetEntraIdGroupNodeById(ByVal id As Integer) Implements IExplorerManager.SetEntraIdGroupNodeById
            My.Application.GartaNiaExplorer.SetEntraIdGroupNodeById(id)
        End Sub

        ''' <summary>
        ''' The document goes to the window's check-in dialog. The window must exist.
        ''' </summary>
        Public Sub ShowCheckInDialog(document As Fundamentals.Model.Document) Implements IExplorerManager.ShowCheckInDialog
            My.Application.GartaNiaExplorer.ShowCheckInDialog(document)
        End Sub

        Public Sub ShowSigningFormDialog(document As Fundamentals.Model.Document) Implements IExplorerManager.ShowSigningFormDialog
            My.Application.GartaNiaExplorer.ShowCheckInDialog(document)
        End Sub

        Public Sub ShowHelp() Implements IExplorerManager.ShowHelp
            ' Without an alias, help goes through the GartaNiaExplorer type; with one, through
            ' CommonFunctions. Neither needs the window.
            Client.UserInterface.Forms.GartaNiaExplorer.ShowHelp()
        End Sub

        Public Sub ShowHelp(ByVal [alias] As String) Implements IExplorerManager.ShowHelp
            Client.CommonFunctions.ShowHelp([alias])
        End Sub

        ''' <summary>
        ''' sourceOfCallTheMethod is passed with the sender, so the window can tell callers apart.
        ''' </summary>
        Public Sub ShowParentFileControl(ByVal sender As Object, sourceOfCallTheMethod As Fundamentals.Enums.SourceOfCallTheMethod) Implements IExplorerManager.ShowParentFileControl
            My.Application.GartaNiaExplorer.ShowParentFileControl(sender, sourceOfCallTheMethod)
        End Sub

        ''' <summary>
        ''' GetSelectedItem reads this property for the most-recently-used document and file lists.
        ''' A set without a window is ignored.
        ''' </summary>
        Public Property StartUpPage() As Client.UserInterface.StartUp.StartUpPage Implements IExplorerManager.StartUpPage
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    If Not My.Application.GartaNiaExplorer Is Nothing Then
                        Return My.Application.GartaNiaExplorer.StartUpPage
                    End If
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Client.UserInterface.StartUp.StartUpPage)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.StartUpPage = value
                End If
            End Set
        End Property

        Public ReadOnly Property SupportCache() As Boolean Implements IExplorerManager.SupportCache
            Get
                ' Always False.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' A settable member of the window, separate from CurrentTaskList, which GetSelectedItem
        ''' reads.
        ''' </summary>
        Public Property TaskList() As Client.UserInterface.Task.TaskExplorer Implements IExplorerManager.TaskList
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.TaskList
                End If
            End Get
            Set(ByVal value As Client.UserInterface.Task.TaskExplorer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.TaskList = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Checked get and set over the window's TaskListTree.
        ''' </summary>
        Public Property TaskListTree() As Client.UI.GartaniaTreeView.TaskListTree Implements IExplorerManager.TaskListTree
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.TaskListTree
                End If
            End Get
            Set(ByVal value As Client.UI.GartaniaTreeView.TaskListTree)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.TaskListTree = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Checked get and set. Task preferences assigned without a window are lost.
        ''' </summary>
        Public Property TaskPreferences() As Fundamentals.Model.Preferences.TaskUserPreferences Implements IExplorerManager.TaskPreferences
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.TaskPreferences
                End If
            End Get
            Set(ByVal value As Fundamentals.Model.Preferences.TaskUserPreferences)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.TaskPreferences = value
                End If
            End Set
        End Property

        Public Property TemplateExplorer() As Client.UserInterface.Forms.TemplateExplorerForm Implements IExplorerManager.TemplateExplorer
            Get
                ' Stored on the application, not on the explorer window.
                Return My.Application.TemplateExplorer
            End Get
            Set(ByVal value As Client.UserInterface.Forms.TemplateExplorerForm)
                My.Application.TemplateExplorer = value
            End Set
        End Property

        Public ReadOnly Property TemplateTree() As Client.UI.GartaniaTreeView.Template Implements IExplorerManager.TemplateTree
            Get
                ' Nothing when the template explorer is not open.
                If Not My.Application.TemplateExplorer Is Nothing Then
                    Return My.Application.TemplateExplorer.TemplateTree
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Read from My.Application and typed only as Form. The MetaFormsExplorer_... members above
        ''' use My.Application.MetaFormsExplorer directly.
        ''' </summary>
        Public ReadOnly Property MetaFormsExplorer() As Form Implements IExplorerManager.MetaFormsExplorer
            Get
                Return My.Application.MetaFormsExplorer
            End Get
        End Property

        ''' <summary>
        ''' RecordId passes to the window unchanged, and the window must exist.
        ''' </summary>
        Public Sub UpdateABPermission(ByVal RecordId As Integer) Implements IExplorerManager.UpdateABPermission
            My.Application.GartaNiaExplorer.UpdateABPermission(RecordId)
        End Sub

        ''' <summary>
        ''' The node passes to the window for its OU tree. UpdateTemplateTreeNode below does the
        ''' same for the template tree.
        ''' </summary>
        Public Sub UpdateOuTreeNode(ByVal nodeBase As Fundamentals.Model.Nodes.NodeBase) Implements IExplorerManager.UpdateOuTreeNode
            My.Application.GartaNiaExplorer.UpdateOuTreeNode(nodeBase)
        End Sub

        ''' <summary>
        ''' Nothing means the setting has not been read yet. SetUseExplorerListViewValue and
        ''' ForceReloadExplorerListViewValue write this cache directly.
        ''' </summary>
        Private _UseExplorerListView As Boolean? = Nothing

        Public ReadOnly Property UseExplorerListView(customExplorerViewSupported As Boolean) As Boolean Implements IExplorerManager.UseExplorerListView
            Get
                If Not _UseExplorerListView.HasValue Then
                    ' Reads the client-level value of GeneralExplorerGridGridOrCustom. Only
                    ' CustomViewMetroUi counts as list view; every other value gives False.
                    Dim newValue As Fundamentals.Model.Setting.SettingDropDownItemNew = DirectCast(Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.GeneralExplorerGridGridOrCustom).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.Client)
                    ' CInt turns the dropdown value into its integer so it can be compared with
                    ' the enum member CustomViewMetroUi.
                    If CInt(newValue) = Fundamentals.Model.Setting.SettingDropDownItemNew.General_ExplorerGridContextMenu_TypeOfControl_CustomViewMetroUi Then
                        _UseExplorerListView = True
                    Else
                        _UseExplorerListView = False
                    End If
                End If

                ' The cache is filled even when this check makes the answer False.
                If customExplorerViewSupported Then
                    Return False
                Else
                    Return _UseExplorerListView.Value
                End If

            End Get
        End Property


        Public Sub SetUseExplorerListViewValue(newValue As Boolean) Implements IExplorerManager.SetUseExplorerListViewValue
            ' Changes memory only; nothing is saved.
            _UseExplorerListView = newValue
        End Sub

        Public Sub ForceReloadExplorerListViewValue() Implements IExplorerManager.ForceReloadExplorerListViewValue
            ' The next UseExplorerListView read goes back to AllSettings.
            _UseExplorerListView = Nothing
        End Sub

        Public Sub SaveExplorerView(newValue As Fundamentals.Model.Setting.SettingDropDownItemNew) Implements IExplorerManager.SaveExplorerView
            ' Without application user preferences, nothing is saved, cached or refreshed.
            If Not GartaNia.Client.Common.MyApplication.ApplicationUserPreferences Is Nothing Then
                ' The same setting UseExplorerListView reads, so the cache set below agrees with
                ' what a reload from AllSettings would give.
                Const setting As Fundamentals.Model.Setting.SettingEnum = Fundamentals.Model.Setting.SettingEnum.GeneralExplorerGridGridOrCustom
                SaveUserPreference(setting, newValue)

                ' Only the two custom view values touch the cache. Any other value leaves it
                ' unchanged, but explorers are still refreshed.
                Select Case newValue
                    Case Fundamentals.Model.Setting.SettingDropDownItemNew.General_ExplorerGridContextMenu_TypeOfControl_CustomViewMetro
                        ' CustomViewMetro stores False and CustomViewMetroUi stores True, the same
                        ' mapping UseExplorerListView applies when it reads the setting.
                        GartaNia.Client.Common.MyApplication.ExplorerManager.SetUseExplorerListViewValue(False)
                    Case Fundamentals.Model.Setting.SettingDropDownItemNew.General_ExplorerGridContextMenu_TypeOfControl_CustomViewMetroUi
                        GartaNia.Client.Common.MyApplication.ExplorerManager.SetUseExplorerListViewValue(True)
                End Select

                ' Runs after the save and the cache update, so both are in place when explorers
                ' refresh.
                UpdateExplorersView()
            End If
        End Sub

        ''' <summary>
        ''' Writes into the in-memory ApplicationUserPreferences first, then saves when the work
        ''' type allows, then updates a visible preferences form. Without ApplicationUserPreferences
        ''' the call does nothing.
        ''' </summary>
        Public Sub SaveUserPreference(setting As Fundamentals.Model.Setting.SettingEnum, newValue As Fundamentals.Model.Setting.SettingDropDownItemNew) Implements IExplorerManager.SaveUserPreference
            If Not GartaNia.Client.Common.MyApplication.ApplicationUserPreferences Is Nothing Then
                ' The settings dictionary is created on first use.
                If GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.UserSettings Is Nothing Then
                    GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.UserSettings = New Fundamentals.Model.GartaNiaDictionary(Of Fundamentals.Model.Setting.SettingEnum, Fundamentals.Model.Setting.Value)
                End If

                ' An existing entry has only its client value replaced, using the integer text of
                ' newValue. A new entry gets that same text for both value arguments.
                If GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.UserSettings.ContainsKey(setting) Then
                    ' SetValueString is an indexed property set for the Client type. A newValue
                    ' whose integer is 3 is stored as the text "3".
                    GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.UserSettings(setting).SetValueString(Fundamentals.Model.Setting.TypeSetting.Client) = CInt(newValue).ToString
                Else
                    GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.UserSettings.Add(setting, Fundamentals.Model.Setting.Value.CreateValueNew(My.MyApplication.Provider, setting, CInt(newValue).ToString, CInt(newValue).ToString))
                End If

                ' Only the GartaniaClient work type persists the change. Other work types keep it
                ' only in ApplicationUserPreferences.
                If GartaNia.Client.Common.MyApplication.ApplicationTypeWork = Fundamentals.Enums.ApplicationTypeWork.GartaniaClient Then
                    GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.Save()
                End If

                ' A visible preferences form reloads this one setting so it does not keep showing
                ' the old value.
                If Not My.Application.GartaNiaExplorer Is Nothing AndAlso Not My.Application.GartaNiaExplorer.UserPreferencesForm Is Nothing AndAlso My.Application.GartaNiaExplorer.UserPreferencesForm.Visible Then
                    My.Application.GartaNiaExplorer.UserPreferencesForm.ReloadSetting(setting)
                End If
            End If
        End Sub

        Public Sub UpdateExplorersView() Implements IExplorerManager.UpdateExplorersView
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' The window's own view controls are set up first, then every explorer in every
                ' open form. The window is optional here.
                My.Application.GartaNiaExplorer.SetupExplorerViewControls()
            End If

            Dim allExplorers As List(Of Client.UserInterface.BaseClasses.ExplorerBase) = GetAllExplorers()
            If Not allExplorers Is Nothing AndAlso allExplorers.Count > 0 Then
                ' Every explorer found in every open form gets UpdateExplorerView, including
                ' explorers outside the main window.
                For Each explorer In allExplorers
                    explorer.UpdateExplorerView()
                Next
            End If
        End Sub

        Public Sub UpdateListOfDocumentFormats() Implements IExplorerManager.UpdateListOfDocumentFormats
            Try
                ' The scan covers all open forms, but only explorers whose ParentForm is a
                ' GartaNiaExplorer window take part.
                Dim allExplorers As List(Of Client.UserInterface.BaseClasses.ExplorerBase) = GetAllExplorers()
                ' Holds identifiers of explorer windows already handled, so each window refreshes
                ' its format lists once even when it holds several explorers.
                Dim alreadyUpdatedGartaNiaExplorerForms As New List(Of String)
                If Not allExplorers Is Nothing AndAlso allExplorers.Count > 0 Then
                    For Each explorer In allExplorers
                        ' this if is to avoid updating the list of formats of separate explorers in the same GartaNia explorer window
                        ' for example, in the OU explorer and in the AB explorer
                        If ((Not explorer Is Nothing) AndAlso
                                Not explorer.ParentForm Is Nothing AndAlso
                                TypeOf explorer.ParentForm Is Client.UserInterface.Forms.GartaNiaExplorer) Then
                            Dim gartaNiaExplorer As GartaNia.Client.UserInterface.Forms.GartaNiaExplorer = TryCast(explorer.ParentForm, GartaNia.Client.UserInterface.Forms.GartaNiaExplorer)
                            ' A window with an empty identifier is skipped entirely.
                            If Not gartaNiaExplorer Is Nothing AndAlso
                                Not String.IsNullOrEmpty(gartaNiaExplorer.Identifier) AndAlso
                                Not alreadyUpdatedGartaNiaExplorerForms.Contains(gartaNiaExplorer.Identifier) Then
                                ' The identifier is recorded before the refills run, so a window
                                ' is never refilled twice in one pass, even when a later explorer
                                ' belongs to it.
                                alreadyUpdatedGartaNiaExplorerForms.Add(gartaNiaExplorer.Identifier)
                                ' if gartaNiaExplorer.StartUpPage is not null then this explorer window is active
                                If Not gartaNiaExplorer.StartUpPage Is Nothing Then
                                    gartaNiaExplorer.StartUpPage.ReFillDocumentFormat()
                                End If
                                ' if gartaNiaExplorer.parentFileControl is not null then this explorer window is active
                                If Not gartaNiaExplorer.ParentFileControl Is Nothing Then
                                    gartaNiaExplorer.ParentFileControl.ReFillDocumentFormatSearchTemplates()
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Errors are logged under this code and not raised. A failure ends the refresh of
                ' the remaining windows but does not reach the caller.
                Dim errorCode As String = "13584001"
                Fundamentals.Model.Log.LogException.MultipleLog(Client.Common.MyApplication.Provider, errorCode, ex.ToString(),
                                                                Fundamentals.Model.Log.ExceptionType.core, True,
                                                                3)
            End Try
        End Sub

        ''' <summary>
        ''' Walks every open form depth-first. The result follows control order and may be empty.
        ''' </summary>
        Public Function GetAllExplorers() As List(Of Client.UserInterface.BaseClasses.ExplorerBase)
            Dim ret As New List(Of Client.UserInterface.BaseClasses.ExplorerBase)()
            ' Walks GartaNiaOpenForms, a different collection from the OpenForms property above,
            ' which returns My.Application.OpenForms.
            For Each form In GartaNia.Client.Common.MyApplication.GartaNiaOpenForms
                ret.AddRange(GetAllExplorers(form))
            Next
            Return ret
        End Function
        Private Function GetAllExplorers(form As System.Windows.Forms.Form) As List(Of Client.UserInterface.BaseClasses.ExplorerBase)
            Dim ret As New List(Of Client.UserInterface.BaseClasses.ExplorerBase)()
            ' Example: a form holds panel P, P holds explorer E1, and E1 holds explorer E2. The
            ' form overload reaches P, and the control overload adds E1 then E2. Had E1 sat
            ' directly on the form, only E1 would be added.
            For Each ctrl As Control In form.Controls
                ' An explorer placed directly on a form is added without looking inside it; any
                ' other control is searched by the overload below.
                If TypeOf (ctrl) Is Client.UserInterface.BaseClasses.ExplorerBase Then
                    ret.Add(TryCast(ctrl, Client.UserInterface.BaseClasses.ExplorerBase))
                Else
                    ret.AddRange(GetAllExplorers(ctrl))
                End If
            Next
            Return ret
        End Function

        Private Function GetAllExplorers(control As System.Windows.Forms.Control) As List(Of Client.UserInterface.BaseClasses.ExplorerBase)
            Dim ret As New List(Of Client.UserInterface.BaseClasses.ExplorerBase)()
            For Each ctrl As Control In control.Controls
                ' Here children are searched even under an explorer, so explorers nested deeper in
                ' a form are all collected.
                If TypeOf (ctrl) Is Client.UserInterface.BaseClasses.ExplorerBase Then
                    ret.Add(TryCast(ctrl, Client.UserInterface.BaseClasses.ExplorerBase))
                End If
                ret.AddRange(GetAllExplorers(ctrl))
            Next
            Return ret
        End Function

        Public Function GetPermissionsForm() As Client.Forms.Permission.PermissionList Implements IExplorerManager.GetPermissionsForm
            ' Returns the first open PermissionList form in GartaNiaOpenForms order, or Nothing.
            ' The two agenda lookups below follow the same rule.
            For Each form In GartaNia.Client.Common.MyApplication.GartaNiaOpenForms
                If TypeOf form Is Client.Forms.Permission.PermissionList Then
                    Return TryCast(form, Client.Forms.Permission.PermissionList)
                End If
            Next
            Return Nothing
        End Function

        Public Function GetAgendaMeetingModeForm() As Client.UserInterface.Agenda.AgendaMeetingModeForm Implements IExplorerManager.GetAgendaMeetingModeForm
            ' Same first-match scan as GetPermissionsForm, for the agenda meeting mode form.
            For Each form In GartaNia.Client.Common.MyApplication.GartaNiaOpenForms
                If TypeOf form Is Client.UserInterface.Agenda.AgendaMeetingModeForm Then
                    Return TryCast(form, Client.UserInterface.Agenda.AgendaMeetingModeForm)
                End If
            Next
            Return Nothing
        End Function

        Public Function GetAgendaReadAllDecisionsForm() As Client.UserInterface.Agenda.AgendaReadAllDecisionsForm Implements IExplorerManager.GetAgendaReadAllDecisionsForm
            For Each form In GartaNia.Client.Common.MyApplication.GartaNiaOpenForms
                If TypeOf form Is Client.UserInterface.Agenda.AgendaReadAllDecisionsForm Then
                    Return TryCast(form, Client.UserInterface.Agenda.AgendaReadAllDecisionsForm)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' openerType defaults to unknown and is passed through.
        ''' </summary>
        Public Sub CreateNewOrganizationItem(parentNode As Fundamentals.Model.Nodes.NodeBase, job As Fundamentals.Enums.Job, explorer As Client.UserInterface.BaseClasses.ExplorerBase, Optional openerType As Client.ActionModel.Action.OpenerType = Client.ActionModel.Action.OpenerType.unknown) Implements ClientInterfaces.IExplorerManager.CreateNewOrganizationItem
            ' TT#2169
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' 0 is always passed as the fourth argument. Without a window, nothing is created.
                My.Application.GartaNiaExplorer.CreateNewOrganizationItem(parentNode, job, explorer, 0, openerType)
            End If
        End Sub


        Public Sub EditSelectedInExplorerItems() Implements IExplorerManager.EditSelectedInExplorerItems
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.PropertiesButtonPerformAction(False)
            End If
        End Sub

        ''' <summary>
        ''' Checked call to the window's delete action. DeleteAllowed above only reports whether
        ''' deletion is allowed.
        ''' </summary>
        Public Sub DeleteSelectedInExplorerItems() Implements IExplorerManager.DeleteSelectedInExplorerItems
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.DeleteButtonPerformAction()
            End If
        End Sub

        ''' <summary>
        ''' The entry goes to the window for editing, and nothing happens without a window.
        ''' </summary>
        Public Sub EditLetterMailingListEntry(entry As Client.UserInterface.Contact.LetterMailinigListEntryItem) Implements ClientInterfaces.IExplorerManager.EditLetterMailingListEntry
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.EditLetterMailingListEntry(entry)
            End If
        End Sub

        Public Sub LockABexplorer() Implements ClientInterfaces.IExplorerManager.LockABexplorer
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' The lock flags are set on the window only. Without a window, lock and unlock do
                ' nothing.
                My.Application.GartaNiaExplorer.AB_IsLocked = True
            End If
        End Sub

        Public Sub UnlockABexplorer() Implements ClientInterfaces.IExplorerManager.UnlockABexplorer
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.AB_IsLocked = False
            End If
        End Sub

        Public Sub LockTaskListExplorer() Implements ClientInterfaces.IExplorerManager.LockTaskListExplorer
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.TaskList_IsLocked = True
            End If
        End Sub

        Public Sub UnlockTaskListExplorer() Implements ClientInterfaces.IExplorerManager.UnlockTaskListExplorer
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.TaskList_IsLocked = False
            End If
        End Sub

        ''' <summary>
        ''' False without a window, so a missing window reads as unlocked. AB_IsLocked has no getter
        ''' in this class.
        ''' </summary>
        Public Function IsTaskListExplorerLocked() As Boolean Implements ClientInterfaces.IExplorerManager.IsTaskListExplorerLocked
            If Not My.Application.GartaNiaExplorer Is Nothing AndAlso
                Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.TaskList_IsLocked
            End If
            Return False
        End Function

        Public Property RespondToSelect() As Boolean Implements ClientInterfaces.IExplorerManager.RespondToSelect
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing AndAlso
                    Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.RespondToSelect
                End If
                ' Return Nothing in a Boolean property gives False.
                Return Nothing
            End Get
            Set(value As Boolean)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.RespondToSelect = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Goes to the template explorer, and only while that explorer is open.
        ''' </summary>
        Public Sub UpdateTemplateTreeNode(ByVal nodeBase As Fundamentals.Model.Nodes.NodeBase) Implements ClientInterfaces.IExplorerManager.UpdateTemplateTreeNode
            If Not My.Application.TemplateExplorer Is Nothing Then
                My.Application.TemplateExplorer.UpdateTemplateTreeNode(nodeBase)
            End If
        End Sub

        Public Property AreEventsAllowedInSearch() As Boolean Implements ClientInterfaces.IExplorerManager.AreEventsAllowedInSearch
            Get
                ' Reads False without a window. Search_LoadComboBoxes switches this same flag off
                ' and on.
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.AreEventsAllowed
                End If
            End Get
            Set(value As Boolean)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.AreEventsAllowed = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The destination node goes to the window after a move. Nothing happens without a window.
        ''' </summary>
        Public Sub UpdateDestinationNodeAfterDocumentMove(ByVal destinationNode As Fundamentals.Model.Nodes.NodeBase) Implements ClientInterfaces.IExplorerManager.UpdateDestinationNodeAfterDocumentMove
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.UpdateDestinationNodeAfterDocumentMove(destinationNode)
            End If
        End Sub

        ''' <summary>
        ''' An integer held by the window. It reads 0 without one, and a set without one is ignored.
        ''' </summary>
        Public Property PreviousState() As Integer Implements ClientInterfaces.IExplorerManager.PreviousState
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.PreviousState
                End If
            End Get
            Set(ByVal Value As Integer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.PreviousState = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Without a window the function ends without Return and gives the default value of
        ''' VisibleButtons.
        ''' </summary>
        Public Function MainNavigationPaneGetVisibleButtons() As CommonFunctions.VisibleButtons Implements IExplorerManager.MainNavigationPaneGetVisibleButtons
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                Return My.Application.GartaNiaExplorer.MainNavigationPaneGetVisibleButtons()
            End If
        End Function

        ''' <summary>
        ''' The window's main OU tree explorer, whose Identifier the locate helpers compare. It can
        ''' differ from the explorer CurrentOUTreeExplorer returns.
        ''' </summary>
        Public ReadOnly Property OUTreeExplorer() As Client.UserInterface.OU.OUTreeExplorer Implements IExplorerManager.OUTreeExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.OUTreeExplorer
                End If
            End Get
        End Property

        ''' <summary>
        ''' Read-only, checked read of the window's SearchResults.
        ''' </summary>
        Public ReadOnly Property SearchResults() As Client.UserInterface.Search.SearchResults Implements IExplorerManager.SearchResults
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.SearchResults
                End If
            End Get
        End Property

        ''' <summary>
        ''' GetSelectedItem reads this property and uses its MainGrid focus as the test.
        ''' </summary>
        Public ReadOnly Property DailyMailExplorer() As Client.UserInterface.OU.DailyMailExplorer Implements IExplorerManager.DailyMailExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.DailyMailExplorer
                End If
            End Get
        End Property

        ''' <summary>
        ''' Both branches return explicitly, so the answer is Nothing without a window.
        ''' </summary>
        Public ReadOnly Property AgendaTree() As Client.UI.GartaniaTreeView.AgendaTree Implements ClientInterfaces.IExplorerManager.AgendaTree
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.AgendaTree
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' The agenda explorer of the window. GetSelectedItem's last branch returns its
        ''' SelectedObject while it is visible.
        ''' </summary>
        Public Property AgendaExplorer() As Client.UserInterface.AgendaExplorer Implements IExplorerManager.AgendaExplorer
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.AgendaExplorer
                End If
            End Get
            Set(value As Client.UserInterface.AgendaExplorer)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.AgendaExplorer = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' False without a window. With a window, the answer is the window's own
        ''' IsAgendaExplorerActive.
        ''' </summary>
        Public ReadOnly Property IsAgendaExplorerActive() As Boolean Implements IExplorerManager.IsAgendaExplorerActive
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.IsAgendaExplorerActive
                End If
                Return False
            End Get
        End Property

        Public ReadOnly Property QuickSearchTextBoxIsFocused() As Boolean Implements ClientInterfaces.IExplorerManager.QuickSearchTextBoxIsFocused
            Get
                ' Unchecked: requires the window.
                Return My.Application.GartaNiaExplorer.QuickSearchTextBoxIsFocused
            End Get
        End Property

        ''' <summary>
        ''' Both accessors test the window, and the getter returns Nothing explicitly in its Else
        ''' branch.
        ''' </summary>
        Public Property LastSearch() As Fundamentals.Model.Search Implements ClientInterfaces.IExplorerManager.LastSearch
            Get
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    Return My.Application.GartaNiaExplorer.LastSearch
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Fundamentals.Model.Search)
                If Not My.Application.GartaNiaExplorer Is Nothing Then
                    My.Application.GartaNiaExplorer.LastSearch = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This member and the two below pass a single id or no argument to the window without a
        ''' test.
        ''' </summary>
        Public Sub AB_LocateContactTypeNode(ContactTypeId As Integer) Implements IExplorerManager.AB_LocateContactTypeNode
            My.Application.GartaNiaExplorer.AB_LocateContactTypeNode(ContactTypeId)
        End Sub

        Public Sub AB_ShowAll() Implements IExplorerManager.AB_ShowAll
            My.Application.GartaNiaExplorer.AB_ShowAll()
        End Sub

        Public Sub AB_LocateShortcut(contactId As Integer) Implements IExplorerManager.AB_LocateShortcut
            My.Application.GartaNiaExplorer.AB_LocateShortcut(contactId)
        End Sub

        ''' <summary>
        ''' The filter control, the event arguments and saveSearchUserPreferences all reach the
        ''' window unchanged.
        ''' </summary>
        Public Sub ExecuteABSearch(searchFilterControl As UserInterface.Search.SearchFilterFlowControlBase, e As UserInterface.Search.SearchEventArgs, saveSearchUserPreferences As Boolean) Implements ClientInterfaces.IExplorerManager.ExecuteABSearch
            My.Application.GartaNiaExplorer.ExecuteABSearch(searchFilterControl, e, saveSearchUserPreferences)
        End Sub

        ''' <summary>
        ''' Runs a saved search by its id. The window must exist.
        ''' </summary>
        Public Sub ExecuteABSearchBySearchCriteria(searchCriteriaId As Integer) Implements ClientInterfaces.IExplorerManager.ExecuteABSearchBySearchCriteria
            My.Application.GartaNiaExplorer.ExecuteABSearchBySearchCriteria(searchCriteriaId)
        End Sub

        ''' <summary>
        ''' All six arguments, including the progress object and parentForm, reach the window
        ''' unchanged. The window must exist.
        ''' </summary>
        Public Sub LocateTemplate(document As Fundamentals.Model.Document, calledFromLoggingForm As Boolean, doNotCreateNewTemplateExploreForm As Boolean, progress As App.RunningProcess, showEmptyFolderIfNotPermissionsToViewTemplates As Boolean, parentForm As Form) Implements IExplorerManager.LocateTemplate
            My.Application.GartaNiaExplorer.LocateTemplate(document, calledFromLoggingForm, doNotCreateNewTemplateExploreForm, progress, showEmptyFolderIfNotPermissionsToViewTemplates, parentForm)
        End Sub

        Public Sub ClearGlobalMenuCache() Implements IExplorerManager.ClearGlobalMenuCache
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' Setting GlobalMenu to Nothing drops the window's cached menu.
                My.Application.GartaNiaExplorer.GlobalMenu = Nothing
            End If
        End Sub

        Public Sub UserDefinedOrgButtonItemClearTag() Implements IExplorerManager.UserDefinedOrgButtonItemClearTag
            If Not My.Application.GartaNiaExplorer Is Nothing AndAlso Not My.Application.GartaNiaExplorer.UserDefinedOrgButtonItem Is Nothing Then
                ' Clearing the tag means setting it to -1, not Nothing.
                My.Application.GartaNiaExplorer.UserDefinedOrgButtonItem.Tag = (-1)
            End If
        End Sub

        Public ReadOnly Property FormDesignerTree() As Client.UI.GartaniaTreeView.Forms Implements IExplorerManager.FormDesignerTree
            Get
                If Not My.Application.MetaFormsExplorer Is Nothing Then
                    ' Nothing when MetaFormsExplorer is not open.
                    Return My.Application.MetaFormsExplorer.FormDesignerTree
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' explorerViewId goes to the window, and nothing happens without a window.
        ''' </summary>
        Public Sub SelectSearchResultViewItem(ByVal explorerViewId As Integer) Implements IExplorerManager.SelectSearchResultViewItem
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.SelectSearchResultViewItem(explorerViewId)
            End If
        End Sub

        ''' <summary>
        ''' Stores the flag on the window's SupressSearchOnSearchCriteriaTypeChange. Without a
        ''' window the value is lost.
        ''' </summary>
        Public Sub SupressSearchOnSearchCriteriaTypeChange(ByVal value As Boolean) Implements IExplorerManager.SupressSearchOnSearchCriteriaTypeChange
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.SupressSearchOnSearchCriteriaTypeChange = value
            End If
        End Sub

        ''' <summary>
        ''' -1 marks the indent as not loaded yet.
        ''' </summary>
        Private _TreeViewIndent As Integer = -1

        Public Property TreeViewIndent() As Integer Implements ClientInterfaces.IExplorerManager.TreeViewIndent
            Get
                ' Any stored value below 7, including the initial -1, is replaced by the settings
                ' value on read. A value under 7 set through the setter therefore lasts only until
                ' the next read.
                If _TreeViewIndent < 7 Then
                    ' Example: after a set to 5, the next read finds 5 below 7 and reloads from
                    ' settings, for example 16, and returns 16. No change event fires, because the
                    ' getter writes the field directly.
                    _TreeViewIndent = Fundamentals.Model.Setting.Values.TreeViewIndentGetValue()
                End If
                Return _TreeViewIndent
            End Get
            Set(value As Integer)
                ' Compared with the stored field before it is overwritten. Before the first read
                ' that field is -1, so the first set of any real value raises the event.
                Dim changed As Boolean = _TreeViewIndent <> value
                _TreeViewIndent = value
                If changed Then
                    ' The event carries the new value. RaiseEvent calls handlers synchronously, so
                    ' they run before the setter returns.
                    RaiseEvent NotifyTreeViewIndentChanged(Me, New UI.GartaniaTreeView.TreeViewIndentChangesArguments(value))
                End If
            End Set
        End Property

        Public Sub TreeViewIndentSynchronizeWithSettings() Implements IExplorerManager.TreeViewIndentSynchronizeWithSettings
            Dim currentValue As Integer = Fundamentals.Model.Setting.Values.TreeViewIndentGetValue()
            ' Goes through the setter only on a difference, so the event fires once per real
            ' change. A field never read, still -1, always differs.
            If _TreeViewIndent <> currentValue Then TreeViewIndent = currentValue
        End Sub

        ''' <summary>
        ''' Raised only from the TreeViewIndent setter, so reloads done by the getter never notify
        ''' listeners.
        ''' </summary>
        Public Event NotifyTreeViewIndentChanged As IExplorerManager.NotifyTreeViewIndentChangedEventHandler Implements IExplorerManager.NotifyTreeViewIndentChanged

        Public Sub QuickSearchShowMsgDocumentDeleted(ByVal document As Fundamentals.Model.Document, ByVal progress As App.RunningProcess) Implements IExplorerManager.QuickSearchShowMsgDocumentDeleted
            ' The document and the progress object go to the window. The window must exist.
            My.Application.GartaNiaExplorer.QuickSearchShowMsgDocumentDeleted(document, progress)
        End Sub

        ''' <summary>
        ''' The delete shortcut is removed and restored through a checked pair of calls. The quick
        ''' search shortcut below follows the same pattern.
        ''' </summary>
        Public Sub RemoveDelShortcutFromRibbon() Implements IExplorerManager.RemoveDelShortcutFromRibbon
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.RemoveDelShortcutFromRibbon()
            End If
        End Sub

        Public Sub RestoreDelShortcutToRibbon() Implements IExplorerManager.RestoreDelShortcutToRibbon
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.RestoreDelShortcutToRibbon()
            End If
        End Sub

        ''' <summary>
        ''' Checked, like the delete shortcut pair above.
        ''' </summary>
        Public Sub RemoveQSearchShortcutFromRibbon() Implements IExplorerManager.RemoveQSearchShortcutFromRibbon
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.RemoveQSearchShortcutFromRibbon()
            End If
        End Sub

        Public Sub RestoreQSearchShortcutToRibbon() Implements IExplorerManager.RestoreQSearchShortcutToRibbon
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.RestoreQSearchShortcutToRibbon()
            End If
        End Sub

        Public Sub DisableViewButtons() Implements IExplorerManager.DisableViewButtons
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                ' The ViewBar is refreshed after both buttons change so it shows their new
                ' visibility.
                My.Application.GartaNiaExplorer.FileViewButtonItem.Visible = False
                My.Application.GartaNiaExplorer.DocumentViewButtonItem.Visible = False
                My.Application.GartaNiaExplorer.ViewBar.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Mirror of DisableViewButtons. Both buttons are shown before the ViewBar is refreshed.
        ''' </summary>
        Public Sub EnableViewButtons() Implements IExplorerManager.EnableViewButtons
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.FileViewButtonItem.Visible = True
                My.Application.GartaNiaExplorer.DocumentViewButtonItem.Visible = True
                My.Application.GartaNiaExplorer.ViewBar.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Nothing is reloaded when there is no window.
        ''' </summary>
        Public Sub ReloadAndUpdateAlertsInfo() Implements IExplorerManager.ReloadAndUpdateAlertsInfo
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.ReloadAndUpdateAlertsInfo()
            End If
        End Sub

        ''' <summary>
        ''' The alert goes to the window to be followed, and nothing happens without a window.
        ''' </summary>
        Public Sub FollowAlert(alert As Fundamentals.Model.Alert.Alert) Implements IExplorerManager.FollowAlert
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.FollowAlert(alert)
            End If
        End Sub

        Public Sub UpdateImageSortingButtons(sortProperty As String, sortDirection As ComponentModel.ListSortDirection) Implements IExplorerManager.UpdateImageSortingButtons
            With My.Application.GartaNiaExplorer
            End With
        End Sub

        ''' <summary>
        ''' sortProperty and sortDirection pass through to the window only when it exists.
        ''' </summary>
        Public Sub UpdateMediaSortingButtons(sortProperty As String, sortDirection As ComponentModel.ListSortDirection) Implements IExplorerManager.UpdateMediaSortingButtons
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.UpdateMediaSortingButtons(sortProperty, sortDirection)
            End If
        End Sub

        ''' <summary>
        ''' Forwards to CheckOrganizationTabItem, a differently named member. The media and digital
        ''' post tab calls below follow the same pattern.
        ''' </summary>
        Public Sub ActivateOrganizationTab() Implements IExplorerManager.ActivateOrganizationTab
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.CheckOrganizationTabItem()
            End If
        End Sub

        Public Sub ActivateMediaTab() Implements IExplorerManager.ActivateMediaTab
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.CheckMediaTabItem()
            End If
        End Sub

        ''' <summary>
        ''' Forwards to MailList_ForceRefreshGrid. MailList_SetNeedForceRefreshGrid above only sets
        ''' the flag.
        ''' </summary>
        Public Sub RefreshMailList() Implements IExplorerManager.RefreshMailList
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.MailList_ForceRefreshGrid()
            End If
        End Sub

        Public Sub ActivateDigitalPostTab() Implements IExplorerManager.ActivateDigitalPostTab
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.CheckDigitalPostTabItem()
            End If
        End Sub

        ''' <summary>
        ''' The shipment id goes to the window only when it exists.
        ''' </summary>
        Public Sub SelectShipment(id As Integer) Implements IExplorerManager.SelectShipment
            If Not My.Application.GartaNiaExplorer Is Nothing Then
                My.Application.GartaNiaExplorer.SelectShipment(id)
            End If
        End Sub

        Public Async Function SendToOneDriveButtonItem_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.SendToOneDriveButtonItem_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentOpenLinkInOneDriveButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentOpenLinkInOneDriveButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentCopyLinkToClipboardButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentCopyLinkToClipboardButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentSendLinkByEmailButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentSendLinkByEmailButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentUpdateOneDriveButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentUpdateOneDriveButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentUpdateGartaNiaButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentUpdateGartaNiaButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentDeleteFromOneDriveButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentDeleteFromOneDriveButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocumentUnpublishButton_Click(sender As Object, e As EventArgs) As Task Implements IExplorerManager.OneDriveDocumentUnpublishButton_Click
            With My.Application.GartaNiaExplorer
            End With
        End Function

        Public Async Function OneDriveDocument_LocateInOneDrive() As Task Implements IExplorerManager.OneDriveDocument_LocateInOneDrive
            With My.Application.GartaNiaExplorer
            End With
        End Function
    End Class
End Namespace
