' Keeps the address-book ribbon of the explorer form in step with what is selected in the contact
' tree: a contact type, one contact, several contacts, search results, the group root or a group.
' Each Check routine sets the Enabled, Visible, Text and Image of the ribbon buttons from
' permissions, the license and properties of the selection. The contact routines call
' UpdateABPermission for a contact type before they read HasABPermission, so the permission state
' shared by those calls depends on that order. CheckContactRibbon ends by rebuilding the
' user-defined menu through SetupUserDefinedMenu, which filters menu entries by report permission
' and then fills or hides the user-defined ribbon bar. The group routines read GeneralPermission
' and the group's local and external flags instead of address-book permission.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports gartania.Win32
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Classification
Imports GartaNia.Fundamentals.Model.NodeLabel
Imports GartaNia.Fundamentals.Model.EmailTemp
Imports GartaNia.Fundamentals.Model.Document
Imports GartaNia.Fundamentals.Model.Reminder
Imports GartaNia.Fundamentals.Model.Search
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Sign
Imports GartaNia.Functions.CacheHelper
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Model.Reports
Imports GartaNia.Fundamentals.Model.Feature
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.GlobalFunctions
Imports GartaNia.Client.UserInterface.Document.DocumentItem
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Common
Imports GartaNia.Functions
Imports GartaNia.Fundamentals
Imports GartaNia.Client.UserInterface
Imports GartaNia.Functions.GartaNiaCommand
Imports GartaNia.Fundamentals.Model.Templates
Imports GartaNia.Functions.Integration
Imports GartaNia.Functions.Helper
Imports GartaNia.Functions.IPC
Imports GartaNia.Client.ClientHelper
Imports GartaNia.Functions.Permission
Imports GartaNia.Fundamentals.Model.Tasks
Imports GartaNia.Client.GlobalCacheFunctionsExplorer
Imports GartaNia.Client.Commands


Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    ''' <summary>
    ''' Builds the user-defined menu for the contact's type and shows it in the address-book ribbon
    ''' bar, or hides that bar when no entries remain after filtering.
    ''' </summary>
    Private Sub SetupUserDefinedMenu(ByVal selectedContactItem As ContactItem)
        Dim _menu As Fundamentals.Model.Menu.UserDefinedMenu = GetUserDefinedContextMenu(My.MyApplication.Provider, selectedContactItem.ContactTypeId, NodeType.ContactGroup, UserDefinedMenuStyle.ContextMenu, selectedContactItem.ContactTypeId)
        If Not _menu Is Nothing AndAlso _menu.ListItems.Count > 0 Then
            ' Walks backwards because RemoveAt shifts later items down. With entries 0, 1 and 2,
            ' removing entry 1 in a forward loop would move entry 2 into slot 1 and skip it.
            For i As Integer = _menu.ListItems.Count - 1 To 0 Step -1
                Dim _item As UserDefinedMenuItem = _menu.ListItems(i)
                ' Entries with a ReportId of zero or less are always kept. Only entries tied to a
                ' report are dropped when HasPermission fails for that report.
                If _item.ReportId > 0 AndAlso Not HasPermission(Common.MyApplication.Provider, _item.ReportId, 49000) Then
                    _menu.ListItems.RemoveAt(i)
                End If
            Next
        End If

        ' The bar is rebuilt or hidden below only when this check returns True. Otherwise the
        ' ribbon bar and its visibility are left untouched.
        Dim bHasOldUserMenuABButtonItem As Boolean = UserDefinedMenuButton_CheckNeedRefeelSubItemsByMenu(Me.UserMenuOrgItemContainer, _menu, "UserDefinedMenuABButtonItem")
        ' Records the visibility before any change so that the test at the end can tell whether
        ' this call switched the bar.
        Dim bVisible As Boolean = Me.UserDefinedMenuABRibbonBar.Visible
        Dim bDoNotSetupOldUserMenu As Boolean = False
        If bHasOldUserMenuABButtonItem Then
            If Not _menu Is Nothing AndAlso _menu.ListItems.Count > 0 Then
                Me.UserDefinedMenuABRibbonBar.Visible = True
                Me.UserDefinedMenuABRibbonBar.Enabled = True
                Me.UserDefinedMenuABButtonItem.Text = _menu.DisplayTitle
                Me.UserDefinedMenuABButtonItem.Image = Images.GetBitmap(Fundamentals.Enums.Images.Additional_icon1, ImageResolution.Size16X16)
                Me.UserDefinedOrgButtonItem.Tag = _menu.MenuId
                ' Marks that the sub-items and their shortcuts were built here, so the shortcut
                ' toggle at the end of the method is skipped.
                bDoNotSetupOldUserMenu = True
                ' Existing sub-items are cleared, with the shared click handler passed along,
                ' before new ones are added. This keeps repeated refreshes from stacking copies of
                ' every entry.
                GartaNiaRibbonButton_ClearSubItems(Me.UserDefinedMenuABButtonItem, AddressOf UserDefinedButtonItem_Click)
                For Each _item As UserDefinedMenuItem In _menu.ListItems
                    Dim newItem As New DevComponents.DotNetBar.ButtonItem
                    newItem.Text = _item.DisplayTitle
                    newItem.ButtonStyle = eButtonStyle.ImageAndText
                    ' Every entry uses the same click handler, so the UserDefinedMenuItem stored
                    ' in Tag is what distinguishes one entry from another.
                    newItem.Tag = _item
                    ' A KeyData of zero or less means the entry has no keyboard shortcut.
                    If _item.KeyData > 0 Then newItem.Shortcuts.Add(_item.KeyData)
                    AddHandler newItem.Click, AddressOf UserDefinedButtonItem_Click
                    Me.UserDefinedMenuABButtonItem.SubItems.Add(newItem)
                Next
                Me.UserDefinedMenuABButtonItem.Visible = True
                ' Layout is recalculated from the outside in (ribbon, then item container, then
                ' the bar) so that the new sub-items and title get sized.
                Me.MainRibbon.RecalcLayout()
                Me.MainRibbon.Refresh()
                Me.UserMenuABItemContainer.RecalcSize()
                Me.UserMenuABItemContainer.Refresh()
                Me.UserDefinedMenuABRibbonBar.AutoSyncSize()
                Me.UserDefinedMenuABRibbonBar.RecalcLayout()
                Me.UserDefinedMenuABRibbonBar.Refresh()
            Else ' Remove shortcuts...
                ' Shortcuts are cleared before the bar is hidden so the hidden entries no longer
                ' answer their keys.
                If Not Me.UserDefinedMenuABButtonItem.SubItems Is Nothing Then
                    For Each item As ButtonItem In Me.UserDefinedMenuABButtonItem.SubItems
                        item.Shortcuts.Clear()
                    Next
                End If
                Me.UserDefinedMenuABRibbonBar.Visible = False
                Me.UserDefinedMenuABRibbonBar.Enabled = False
                Me.MainRibbon.RecalcLayout()
                Me.MainRibbon.Refresh()
                Me.UserMenuABItemContainer.RecalcSize()
                Me.UserMenuABItemContainer.Refresh()
                Me.UserDefinedMenuABRibbonBar.AutoSyncSize()
                Me.UserDefinedMenuABRibbonBar.RecalcLayout()
                Me.UserDefinedMenuABRibbonBar.Refresh()
            End If
        End If

        ' Visibility can only change inside the block above, and a rebuild sets the flag. In
        ' practice this runs only when the else branch has just hidden a bar that was visible, and
        ' it passes Visible = False.
        If bVisible <> Me.UserDefinedMenuABRibbonBar.Visible And bDoNotSetupOldUserMenu = False Then
            UserDefinedOrgButtonItem_AddOrRemoveShortcutsToSubItems(_menu, Me.UserDefinedMenuABButtonItem, Me.UserDefinedMenuABRibbonBar.Visible)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the ribbon when a contact type node itself is selected rather than a contact.
    ''' </summary>
    Private Sub CheckContactTypeRibbon()
        Dim selectedContactTypeId As Integer = ContactTree.GetSelectedContactType.Id

        ' Must run before the HasABPermission calls below, which read the permission state loaded
        ' here for this contact type.
        UpdateABPermission(selectedContactTypeId)

        Dim bABAllowedToEdit As Boolean = HasABPermission(Fundamentals.Enums.Function.AB_Edit)
        Dim HasCvr As Boolean = common.MyApplication.License.HasModule(LicenseType.modCvr)

        ABCreateCompanyButtonItem.Enabled = bABAllowedToEdit
        ABCreatePersonButtonItem.Enabled = bABAllowedToEdit
        ' The CVR button needs both edit permission and the licensed module to be enabled, while
        ' its visibility depends on the license alone.
        ABCreateCompanyFromCVRButtonItem.Enabled = If(bABAllowedToEdit = False, False, HasCvr)
        ABCreateCompanyFromCVRButtonItem.Visible = HasCvr
        ABCreateAttachCompanyButtonItem.Enabled = True
        AttachPersonButtonItem.Enabled = True
        ABAddressBookPermissionsButtonItem.Enabled = True
        ' Runs last so the user-defined menu bar is hidden whenever the tree has focus on a type
        ' node.
        CheckContactTypeRibbon_UserDefinedMenuABButtonItem_DisableSubItems()
        ' The column-view button exists only when the group explorer has been created, so the
        ' explorer may be Nothing here.
        If Not ContactGroupExplorer Is Nothing Then
            ContactGroupExplorer.ABColumnViewButtonItem.Visible = ContactGroupExplorer.ABExplorerViewButtonAllowed
            Common.MyApplication.ShowFeatureAd(FeatureEnum.PeoplePermissions, ContactGroupExplorer.ABColumnViewButtonItem, Me)
        End If
    End Sub
    ''' <summary>
    ''' Hides the user-defined address-book bar and strips its shortcuts, but only while the contact
    ''' tree has focus. Any exception is logged so that the ribbon refresh carries on.
    ''' </summary>
    Private Sub CheckContactTypeRibbon_UserDefinedMenuABButtonItem_DisableSubItems()
        Try
            If Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
                If Not UserDefinedMenuABButtonItem Is Nothing Then
                    If Not Me.UserDefinedMenuABButtonItem.SubItems Is Nothing Then
                        For Each item As BaseItem In Me.UserDefinedMenuABButtonItem.SubItems
                            ' The loop uses BaseItem, so non-button sub-items are also stripped of
                            ' their shortcuts.
                            item.Shortcuts.Clear()
                        Next
                    End If
                    Me.UserDefinedMenuABRibbonBar.Visible = False
                    Me.UserDefinedMenuABRibbonBar.Enabled = False
                    Me.MainRibbon.RecalcLayout()
                    Me.MainRibbon.Refresh()
                    Me.UserMenuABItemContainer.RecalcSize()
                    Me.UserMenuABItemContainer.Refresh()
                    Me.UserDefinedMenuABRibbonBar.AutoSyncSize()
                    Me.UserDefinedMenuABRibbonBar.RecalcLayout()
                    Me.UserDefinedMenuABRibbonBar.Refresh()
                End If
            End If
        Catch ex As Exception
            MultipleLog(Common.MyApplication.Provider, "134911", ex.ToString, ExceptionType.Error, False, 3)
        End Try
    End Sub


    ''' <summary>
    ''' True only when the standard value of the ApplyDefaultSettings setting equals 10017 and the
    ''' user also holds SeePermissions.
    ''' </summary>
    Private Function GetABCustomExplorerViewButtonState() As Boolean
        Return CType(Fundamentals.Model.Settings.AllSettings(SettingEnum.ApplyDefaultSettings).Value, DropDownValueNew).Value(TypeSetting.Standard) = 10017 _
            AndAlso CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.SeePermissions)
    End Function

    ''' <summary>
    ''' Refreshes the ribbon for a selection inside a contact type or search result. The list must
    ''' hold at least one item, and its first item decides the permissions, the shortcut and sync
    ''' checks, and the user-defined menu.
    ''' </summary>
    Private Sub CheckContactRibbon(ByVal selectedContactItemList As ContactItemList, ByVal isCurrentTypeContactType As Boolean, ByVal isCurrentTypeSearchResult As Boolean)
        Dim selectedContactItem As ContactItem = selectedContactItemList(0)
        Dim selectedContactTypeId As Integer = selectedContactItem.ContactTypeId

        UpdateABPermission(selectedContactTypeId)

        Dim bABAllowedToEdit As Boolean = HasABPermission(Fundamentals.Enums.Function.AB_Edit)

        ' The create buttons are enabled only under a contact-type node. In a search result they
        ' stay disabled even when editing is allowed.
        ABCreateCompanyButtonItem.Enabled = If(isCurrentTypeContactType = False, False, bABAllowedToEdit)
        ABCreatePersonButtonItem.Enabled = If(isCurrentTypeContactType = False, False, bABAllowedToEdit)
        ABCreateCompanyFromCVRButtonItem.Enabled = If(isCurrentTypeContactType = False, False, bABAllowedToEdit)


        Dim bAllowEditSynchronized As Boolean = ContactAllowEditSynchronizedSetting()
        Dim bIsSynchronized As Boolean = Not String.IsNullOrEmpty(selectedContactItem.SynchronizeIdentifier)
        ' An unsynchronized contact (an empty or Nothing SynchronizeIdentifier) is always OK. A
        ' synchronized one is OK only when the allow-edit-synchronized setting is on.
        Dim bSynchronizeOK As Boolean = If(bIsSynchronized = False, True, bAllowEditSynchronized)

        Dim contactType = selectedContactItem.Type

        Dim hasEditPermission As Boolean = HasABPermission_AddressBook_Edit()
        SetPropertiesButtonEnabled(ABPropertiesButtonItem, hasEditPermission)
        ABMoveButtonItem.Enabled = selectedContactItemList.AllowMove
        ABDeleteButtonItem.Enabled = IsUserAllowedDeleteSelectedContacts(selectedContactItemList)
        ABCheckEnableDisableContactButtonItem(selectedContactItemList)
        ' All of these must hold: a type or search node, edit permission, the list allowing it,
        ' sync OK, and the first item not being a shortcut.
        ABCreatePersonToCompanyButtonItem.Enabled = (isCurrentTypeContactType Or isCurrentTypeSearchResult) _
            AndAlso HasABPermission(Fundamentals.Enums.Function.AB_Edit) _
            AndAlso selectedContactItemList.AllowCreatePersonToCompany AndAlso bSynchronizeOK <> False AndAlso selectedContactItem.IsShortcut = False
        OpenVCardButtonItem.Enabled = (isCurrentTypeContactType Or isCurrentTypeSearchResult)
        ' Merging follows the same sync rule as bSynchronizeOK, combined with the per-contact
        ' merge check.
        CompanyMergeButtonItem.Enabled = (bIsSynchronized = False OrElse bAllowEditSynchronized) AndAlso IsUserAllowedMergeSelectedContact(selectedContactItem)
        AttachPersonButtonItem.Enabled = contactType = NodeType.ContactGroup AndAlso bSynchronizeOK <> False AndAlso selectedContactItem.IsShortcut = False
        ' Making a primary person requires a real person (not a shortcut) that sits under a
        ' parent, meaning ParentId is greater than 0.
        ABPrimaryPersonButtonItem.Enabled = contactType = NodeType.Person _
            AndAlso selectedContactItem.ParentId > 0 _
            AndAlso selectedContactItem.IsShortcut = False

        ' When per-contact permissions are in force, the button is further narrowed to users
        ' holding AB_EditPermission.
        If ABPrimaryPersonButtonItem.Enabled AndAlso Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed Then
            ABPrimaryPersonButtonItem.Enabled = ABPermission.HasPermission(Fundamentals.Enums.Function.AB_EditPermission)
        End If

        ' The checked state shows IsPrimary only while the button is enabled, so a disabled button
        ' never appears checked.
        ABPrimaryPersonButtonItem.Checked = ABPrimaryPersonButtonItem.Enabled AndAlso selectedContactItem.IsPrimary

        ABSendButtonItem.Enabled = True
        ' This only enables the send-shortcut button. For a shortcut item its earlier state is
        ' left as it was.
        If selectedContactItem.IsShortcut = False Then SetEnabledControlsWithChildren(AB_SendShortcutButtonItem, True, False, True, True)
        ABCreateAttachCompanyButtonItem.Enabled = isCurrentTypeContactType

        ' The branches are tested in order: a shortcut wins over the TableId test, and only
        ' non-contact rows reach the parent check.
        If selectedContactItem.IsShortcut Then
            ABCreateDetachButtonItem.Enabled = True
            ABCreateAttachCompanyButtonItem.Enabled = False
            ABMoveButtonItem.Enabled = False
        ElseIf selectedContactItem.TableId = TableId.Contact Then
            ABCreateAttachCompanyButtonItem.Enabled = True
        Else
            If selectedContactItem.ParentId > 0 Then
                ABCreateDetachButtonItem.Enabled = True
            End If
            ABCreateAttachCompanyButtonItem.Enabled = False
        End If

        ' The user-defined menu is built for the first selected contact's type only.
        SetupUserDefinedMenu(selectedContactItemList(0))

        RecalcRibbonPanel(Me.AddressRibbonPanel, Nothing, True, False, True)
    End Sub

    ''' <summary>
    ''' Sets the enable/disable button from the kind of selection. Users-only and mixed selections
    ''' disable it, and any other SelectedContactsType value leaves the button untouched.
    ''' </summary>
    Private Sub ABCheckEnableDisableContactButtonItem(ByVal selectedContactItemList As ContactItemList)
        Dim CurrentType As SelectedContactsType = selectedContactItemList.SelectedContactsType
        Select Case CurrentType
            Case SelectedContactsType.OnlyUsers, SelectedContactsType.Mixed
                ABEnableDisableContactButtonItem.Enabled = False
                Return
            Case SelectedContactsType.OnlyContactsEnabled, SelectedContactsType.OnlyContactsDisabled
                Dim HasPermission As Boolean = True
                If CurrentType = SelectedContactsType.OnlyContactsEnabled Then
                    HasPermission = Me.HasABPermission(Fundamentals.Enums.Function.AB_DisableContacts)
                ElseIf CurrentType = SelectedContactsType.OnlyContactsDisabled Then
                    HasPermission = Me.HasABPermission(Fundamentals.Enums.Function.AB_EnableContacts)
                End If
                ABEnableDisableContactButtonItem.Enabled = HasPermission

                Dim Text As String
                Dim img As Fundamentals.Enums.Images
                ' Text, tooltip and image are replaced only when the current text differs from the
                ' target label, which avoids needless relayouts. A change sets the form-level
                ' NeedRecalcRibbonPanel flag.
                If CurrentType = SelectedContactsType.OnlyContactsEnabled AndAlso ABEnableDisableContactButtonItem.Text <> GetLabel("@general_enable") Then
                    Me.NeedRecalcRibbonPanel = True
                    img = Fundamentals.Enums.Images.enable
                    Text = GetLabel("@general_enable")
                ElseIf CurrentType = SelectedContactsType.OnlyContactsDisabled AndAlso ABEnableDisableContactButtonItem.Text <> GetLabel("@general_disable") Then
                    Me.NeedRecalcRibbonPanel = True
                    img = Fundamentals.Enums.Images.disable
                    Text = GetLabel("@general_disable")
                End If
                ' NeedRecalcRibbonPanel is a form field that this method sets but never resets, so
                ' it stays set for later code.
                If Me.NeedRecalcRibbonPanel Then
                    ABEnableDisableContactButtonItem.Text = Text
                    ABEnableDisableContactButtonItem.Tooltip = Text
                    ABEnableDisableContactButtonItem.Image = Images.GetBitmap(img, ImageResolution.Size16X16)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Refreshes the ribbon for several contacts under one type node. The first item's
    ''' ContactTypeId is used to load the address-book permissions for the whole selection.
    ''' </summary>
    Private Sub CheckMultiplyContactsRibbon(ByVal selectedContactItemList As ContactItemList)

        Dim selectedContactTypeId As Integer = selectedContactItemList(0).ContactTypeId

        UpdateABPermission(selectedContactTypeId)

        Dim bABAllowedToEdit As Boolean = HasABPermission(Fundamentals.Enums.Function.AB_Edit)
        Dim HasCvr As Boolean = common.MyApplication.License.HasModule(LicenseType.modCvr)

        ABCreateCompanyButtonItem.Enabled = bABAllowedToEdit
        ABCreatePersonButtonItem.Enabled = bABAllowedToEdit
        ABCreateCompanyFromCVRButtonItem.Enabled = If(bABAllowedToEdit = False, False, HasCvr)
        ABMoveButtonItem.Enabled = selectedContactItemList.AllowMove
        ABDeleteButtonItem.Enabled = IsUserAllowedDeleteSelectedContacts(selectedContactItemList)
        ABCheckEnableDisableContactButtonItem(selectedContactItemList)
        ABSendButtonItem.Enabled = True
        If selectedContactItemList.HasNoShortcuts Then SetEnabledControlsWithChildren(AB_SendShortcutButtonItem, True, False, True, True)
        If selectedContactItemList.AllowDetachContacts Then
            ABCreateDetachButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Search results can span several contact types, so delete permission is checked per item
    ''' rather than once.
    ''' </summary>
    Private Sub CheckMultiplySearchedContactsRibbon(ByVal selectedContactItemList As ContactItemList)
        ABMoveButtonItem.Enabled = selectedContactItemList.AllowMove
        Dim bAllowDelete As Boolean = selectedContactItemList.AllowDelete
        If bAllowDelete Then
            If Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed() Then
                ' When every selected contact was created by the current user, the per-type check
                ' is skipped and AllowDelete alone decides.
                If selectedContactItemList.AreAllCreatedByCurrentUser = False Then
                    For Each contactitem As ContactItem In selectedContactItemList
                        UpdateABPermission(contactitem.ContactTypeId)
                        ' Stops at the first type that lacks AB_RemoveContact. For three items
                        ' where the second fails, the result is False and the third is never
                        ' checked. The permission state is left loaded for the last type checked.
                        bAllowDelete = HasABPermission(Fundamentals.Enums.Function.AB_RemoveContact)
                        If bAllowDelete = False Then Exit For
                    Next
                End If
            Else
                ' Without per-contact permissions, the general AddressBook_RemoveContact right
                ' decides instead.
                bAllowDelete = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AddressBook_RemoveContact)
            End If
        End If
        ABDeleteButtonItem.Enabled = bAllowDelete
        ' The send-shortcut button is enabled only when no item is a shortcut, and it is never
        ' disabled here.
        If SelectedContactItemListHasShortCuts(selectedContactItemList) = False Then SetEnabledControlsWithChildren(AB_SendShortcutButtonItem, True, False, True, True)
        If selectedContactItemList.AllowDetachContacts Then
            ABCreateDetachButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True on the first shortcut found, and False for an empty list.
    ''' </summary>
    Private Function SelectedContactItemListHasShortCuts(ByVal list As ContactItemList) As Boolean
        For Each item As ContactItem In list
            If item.IsShortcut Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Refreshes the ribbon for the group root. A missing GeneralPermission leaves group creation
    ''' disabled.
    ''' </summary>
    Private Sub CheckGroupRootRibbon()
        Dim bAbGroupPermissionCreate As Boolean = False
        If Not CommonFunctions.GeneralPermission Is Nothing Then
            bAbGroupPermissionCreate = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AB_Group_Create)
        End If
        ABCreateGroupButtonItem.Enabled = bAbGroupPermissionCreate
        ' Group creation is always off under the TOTP accounts virtual node, whatever the
        ' permission. This code expects SelectedNode to be set.
        If TypeOf Me.ContactTree.SelectedNode.Tag Is VirtualNode Then
            If CType(Me.ContactTree.SelectedNode.Tag, VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.TotpAccounts Then
                ABCreateGroupButtonItem.Enabled = False
            End If
        End If

        If ABCreateGroupButtonItem.Enabled Then
            ABCreateGroupButtonItem.Text = GetLabel("@Generla_CreateLocalGroup")
            ABCreateGroupButtonItem.Tooltip = GetLabel("@Generla_CreateLocalGroup")

            ' The create button keeps the local-group label unless the node is the Entra ID
            ' virtual node.
            If TypeOf Me.ContactTree.SelectedNode.Tag Is VirtualNode Then
                If CType(Me.ContactTree.SelectedNode.Tag, VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.EntraID Then
                    ABCreateGroupButtonItem.Text = GetLabel("@EntraId_CreateGroup")
                    ABCreateGroupButtonItem.Tooltip = GetLabel("@EntraId_CreateGroup")
                End If
            End If
        End If

        ABUserOpenVCardButtonItem.Enabled = False
        ABEnableDisableContactButtonItem.Visible = False

        ABCreateWebUserButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Refreshes the ribbon for a selected group. The enable/disable button is hidden first, so it
    ''' stays hidden even when no group is found and the method exits early.
    ''' </summary>
    Private Sub CheckGroupRibbon()

        ABEnableDisableContactButtonItem.Visible = False

        Dim selectedGroup As GroupNode = GetSelectedGroup()
        If selectedGroup Is Nothing Then Exit Sub

        SetPropertiesButtonEnabled(ABPropertiesButtonItem, True)
        ABUserOpenVCardButtonItem.Enabled = False

        Dim bGroupPermissionCreate As Boolean = False
        Dim bGroupPermissionDelete As Boolean = False
        ' Editing an external group is allowed only for Entra ID groups whose Sid reads "local
        ' group", compared without regard to case.
        Dim bExternalGroupPermissionEdit As Boolean = selectedGroup.SynchronizeSource = Fundamentals.Enums.SynchronizeSource.EntraId AndAlso selectedGroup.Sid.ToLower = "local group"

        If Not CommonFunctions.GeneralPermission Is Nothing Then
            bGroupPermissionCreate = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AB_Group_Create)
            bGroupPermissionDelete = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AB_Group_Delete)
            ' Web users can be created only in local, non-external groups, and only when
            ' GeneralPermission exists.
            ABCreateWebUserButtonItem.Enabled = CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.Function.AB_User_Create) AndAlso selectedGroup.IsLocalGroup AndAlso Not selectedGroup.IsExternalGroup
        End If

        ' For external groups, create rights also require bExternalGroupPermissionEdit. Internal
        ' groups keep the plain permission.
        bGroupPermissionCreate = bGroupPermissionCreate AndAlso If(selectedGroup.IsExternalGroup = False, True, bExternalGroupPermissionEdit)

        ' Creating a child group is disallowed under the All group and under a GroupType of 0.
        ABCreateGroupButtonItem.Enabled = bGroupPermissionCreate And
            Not selectedGroup.GroupType = GroupNode.GroupTypes.All And
            selectedGroup.GroupType <> 0


        ABAddUserToGroupButtonItem.Enabled = bGroupPermissionCreate AndAlso selectedGroup.IsLocalGroup
        ' This first value is provisional. The block at 382 replaces it whenever create or delete
        ' rights exist.
        ABDeleteButtonItem.Enabled = bGroupPermissionDelete AndAlso If(selectedGroup.IsLocalGroup = True, True, bExternalGroupPermissionEdit)

        ABAttachGroupButtonItem.Enabled = bGroupPermissionCreate AndAlso selectedGroup.IsLocalGroup
        Dim selectedParentGroup As GroupNode = GetSelectedGroupParent()
        ' Detach is only ever enabled here, when the parent is local. Otherwise its earlier state
        ' is kept.
        If Not selectedParentGroup Is Nothing AndAlso selectedParentGroup.IsLocalGroup Then
            ABDetachGroupButtonItem.Enabled = bGroupPermissionCreate
        End If

        If (bGroupPermissionCreate Or bGroupPermissionDelete) Then
            ' Dependency status is looked up only when a create or delete right could make it
            ' matter.
            Dim InUse As UseStatus = DependencyCache.InUse(My.MyApplication.Provider, Me.GroupDependenceList, NodeType.AddressbookGroup, selectedGroup.Id)
            Select Case selectedGroup.GroupType
                Case GroupNode.GroupTypes.LocalGroup
                    ' A local group can be deleted only when it is fully NotInUse. A user group is
                    ' blocked only by InUse, so any other UseStatus still allows its deletion.
                    ABDeleteButtonItem.Enabled = bGroupPermissionDelete And InUse = UseStatus.NotInUse
                Case GroupNode.GroupTypes.UserGroup
                    ABDeleteButtonItem.Enabled = bGroupPermissionDelete And InUse <> UseStatus.InUse
                Case GroupNode.GroupTypes.All
                    ABDeleteButtonItem.Enabled = False
            End Select
            ' Whatever the group type, an external group also needs bExternalGroupPermissionEdit
            ' to stay deletable.
            ABDeleteButtonItem.Enabled = ABDeleteButtonItem.Enabled AndAlso If(selectedGroup.IsExternalGroup = True, bExternalGroupPermissionEdit, True)
        Else
            ABDeleteButtonItem.Enabled = False
        End If
    End Sub

End Class
End Namespace
