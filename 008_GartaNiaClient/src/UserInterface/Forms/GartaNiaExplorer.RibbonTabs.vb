' Drives the explorer form's main ribbon. When a ribbon tab's checked state changes,
' CanProcessCheckedTab enables the panel of the tab being checked, or disables and resets the one
' being unchecked, and then decides whether to go on. ProcessCheckedTab then runs the per-tab
' work, mostly by raising the matching navigation button's click. The navigation bar's saved XML
' layout is read into a VisibleButtons flag set, and paired methods remove and restore the Del and
' quick-search shortcuts. The address book part caches a Permission per record, builds the contact
' tree and ContactGroupExplorer on first use, and applies and stores personal column views chosen
' from buttons created at that time.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.General
Imports DevComponents.AdvTree
Imports GartaNia.Client.UserInterface.CustomControls



Namespace UserInterface.Forms
	Partial Public Class GartaNiaExplorer
		Inherits BaseClasses.FormBase


#Region "Methods"

#Region "GartaNiaExplorerRibbonMethods"

        ''' <summary>
        ''' Decides whether a tab's checked-state change goes on to ProcessCheckedTab, and toggles
        ''' the Enabled state of that tab's panel along the way. While the main ribbon has no
        ''' selected tab, nothing happens and False is returned. A sender that is not a
        ''' RibbonTabItem reaches the Throw below.
        ''' </summary>
        Private Function CanProcessCheckedTab(ByVal sender As Object) As Boolean
            If (Not Me.MainRibbon.SelectedRibbonTabItem Is Nothing) Then
                Me.GetRibbonTabEnumItemByMainRibbonSelectedTab()
                Dim selectedTab As DevComponents.DotNetBar.RibbonTabItem = TryCast(sender, DevComponents.DotNetBar.RibbonTabItem)
                ' A tab being unchecked has its panel disabled. The address, task and signing
                ' panels also get their own reset or button-disable call; other panels are only
                ' disabled.
                If Not selectedTab Is Nothing AndAlso Not selectedTab.Checked Then
                    ' selectedTab contains already ribbonTab.ribbonPanel
                Dim ribbonTabPanel As DevComponents.DotNetBar.RibbonPanel = Me.GetRibbonPanelByRibbonTabEnumItem(selectedTab)
                    If Not ribbonTabPanel Is Nothing Then
                        ribbonTabPanel.Enabled = False
                        If ribbonTabPanel Is Me.AddressRibbonPanel Then
                            Me.ResetAddressBookRibbon()
                        ElseIf ribbonTabPanel Is Me.TaskRibbonPanel Then
                            Me.GartaNiaExplorerTask_DisableRibbonButtons()
                        ElseIf ribbonTabPanel Is Me.SigningRibbonPanel Then
                            Me.SigningDisableRibbonButtons()
                        End If
                    End If
                ElseIf Not selectedTab Is Nothing AndAlso selectedTab.Checked Then
                    Dim commonRibbonPanel As DevComponents.DotNetBar.RibbonPanel = Me.GetRibbonPanelByRibbonTabEnumItem(selectedTab)
                    If Not commonRibbonPanel Is Nothing Then
                        commonRibbonPanel.Enabled = True
                    End If
                Else
                    Throw New Exception("Error in AllTab_CheckedChanged (unknown ribbon tab")
                End If

                ' AndAlso binds tighter than OrElse, so this reads as: (journal panel not active
                ' and (no OU locate running or sender is the organisation tab)) or (sender is the
                ' search tab while the organisation tab is checked). Example: journal panel
                ' active, sender SearchTabItem, OrganisationTab checked gives True through the
                ' second part. Journal inactive, locate running, sender the address book tab gives
                ' False, though the panel toggling above has already happened.
                If Not Me.IsJournalPanelActive AndAlso _
                    (Not Me.LocateInOUInProgress OrElse sender Is Me.OrganisationTab) OrElse _
                   (sender Is Me.SearchTabItem AndAlso Me.OrganisationTab.Checked) Then
                    Return True
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Runs the work for the tab that raised the change. Each call first resets the parent file
        ''' control fields and stops media playback and the slide show, whatever the sender. Returns
        ''' False only when no branch matched, for instance when any tab other than the signing tab
        ''' is being unchecked.
        ''' </summary>
        Private Function ProcessCheckedTab(ByVal sender As Object) As Boolean
            Dim processed As Boolean = True
            Me.InitParentFileControlFields()
            If Not Me.MediaExplorer Is Nothing Then
                Me.MediaExplorer.CleanMediaPlayer()
            End If
            Me.StopMediaSlideShow()

            'RibbonTabs
            If sender Is Me.OrganisationTab AndAlso Me.OrganisationTab.Checked Then
                Me.OrganizationButtonItem.RaiseClick()
                Me.PlacePathSelectorAndViewBar()
                ' With a loaded OU tree, focus moves to the tree when the media tab is hidden.
                ' When the media tab is visible, the tree only refreshes its crumb bar and focus
                ' stays where it is.
                If Not Me.OUTree Is Nothing AndAlso Me.OUTree.Nodes.Count > 0 AndAlso Not Me.MediaTabItem Is Nothing AndAlso Not Me.MediaTabItem.Visible Then
                    Me.OUTree.Focus()
                ElseIf Not Me.OUTree Is Nothing AndAlso Me.OUTree.Nodes.Count > 0 AndAlso Not Me.MediaTabItem Is Nothing AndAlso Me.MediaTabItem.Visible Then
                    Me.OUTree.RefreshCrumbBar()
                End If

            ElseIf sender Is Me.AddressBookRibbonTabItem AndAlso Me.AddressBookRibbonTabItem.Checked Then
                Me.PlacePathSelectorAndViewBar()
                If Not Me.AddressBookButtonItem.Visible Then
                    Me.AddressBookButtonItem.Visible = True
                End If
                ' Refresh is blocked while the button click runs. The Finally sets it back, so an
                ' exception in the click cannot leave it False.
                Me.AB_RefreshAllowed = False
                Try
                    Me.AddressBookButtonItem.RaiseClick()
                Finally
                    Me.AB_RefreshAllowed = True
                End Try
                ' The ExecutingManager wraps CheckABRibbonButtons and is passed to
                ' SetCheckABRibbonButtonsManager inside a Using block, so it is disposed as soon
                ' as that call returns.
                Dim setAbToolbarButtonStateManager As New ExecutingManager(AddressOf CheckABRibbonButtons, "GartaNiaExplorerRibbonMethods.AllTab_CheckedChanged")
                Using setAbToolbarButtonStateManager
                    SetCheckABRibbonButtonsManager(setAbToolbarButtonStateManager)
                End Using

                Me.HideMediaTabItemAndRecycleBinRibbon()
                If Not Me.ContactTree Is Nothing AndAlso Me.ContactTree.Nodes.Count > 0 AndAlso Not Me.ContactTree.Focused Then
                    Me.ContactTree.Focus()
                End If

            ElseIf sender Is Me.JournalRibbonTabItem AndAlso Me.JournalRibbonTabItem.Checked Then
                Me.PlacePathSelectorAndViewBar()
                If Not Me.JournalButtonItem.Visible Then
                    Me.JournalButtonItem.Visible = True
                End If
                Me.JournalButtonItem.RaiseClick()

                Me.HideMediaTabItemAndRecycleBinRibbon()
                ' Defaults to True when no journal tree explorer exists yet, so button state and
                ' focus are still updated in that case.
                Dim CanReselectItem As Boolean = True
                If Not Me.JournalTreeExplorer Is Nothing Then
                    CanReselectItem = Me.JournalTreeExplorer.CanReselectItem
                End If
                If CanReselectItem Then
                    Me.CheckJournalRibbonButtons(Nothing, Me.JournalTree.SelectedNode)
                    If Not Me.JournalTree Is Nothing AndAlso Me.JournalTree.Nodes.Count > 0 Then
                        Me.JournalTree.Focus()
                    End If
                End If

            ElseIf sender Is Me.TaskTabItem AndAlso Me.TaskTabItem.Checked Then
                If Not Me.TaskButtonItem.Visible Then
                    Me.TaskButtonItem.Visible = True
                End If
                Me.TaskButtonItem.RaiseClick()
                Me.HideMediaTabItemAndRecycleBinRibbon()

            ElseIf sender Is Me.SearchTabItem AndAlso Me.SearchTabItem.Checked Then
                Me.SearchTabItem_CheckedChanged()

            ElseIf sender Is Me.MailListRibbonTabItem AndAlso Me.MailListRibbonTabItem.Checked Then
                If Not Me.MailListButtonItem.Visible Then
                    Me.MailListButtonItem.Visible = True
                End If
                ' The mail list explorer is created on the first visit, before the button click
                ' that shows it.
                If Me.MailListDocumentExplorer Is Nothing Then
                    Me.MailList_CreateMailListDocumentExplorer(True, False)
                End If
                Me.MailListButtonItem.RaiseClick()
                Me.HideMediaTabItemAndRecycleBinRibbon()

            ElseIf sender Is Me.EPRibbonTabItem AndAlso Me.EPRibbonTabItem.Checked Then
                Me.PlacePathSelectorAndViewBar()
                If Not Me.EPButtonItem.Visible Then
                    Me.EPButtonItem.Visible = True
                End If
                Me.EPButtonItem.RaiseClick()
                Me.HideMediaTabItemAndRecycleBinRibbon()

            ElseIf sender Is Me.AgendaRibbonTabItem AndAlso Me.AgendaRibbonTabItem.Checked Then
                Me.AgendaButtonItem.RaiseClick()

            ElseIf sender Is Me.SigningRibbonTabItem Then
                If Me.SigningRibbonTabItem.Checked Then
                    Me.SigningTabItem_CheckedChanged()
                Else
                    Common.MyApplication.CloseFeatureAd()
                End If

            ElseIf sender Is Me.OneDriveRibbonTabItem AndAlso Me.OneDriveRibbonTabItem.Checked Then
                Me.OneDriveButtonItem.RaiseClick()
            ElseIf sender Is Me.DigitalPostRibbonTabItem AndAlso Me.DigitalPostRibbonTabItem.Checked Then
                Me.DigitalPostButtonItem.RaiseClick()
            Else
                processed = False
            End If

            Return processed
        End Function


        ''' <summary>
        ''' Called from the address book, journal, task, mail list and EP branches of
        ''' ProcessCheckedTab. Visible is written only when the tab is currently shown.
        ''' </summary>
        Private Sub HideMediaTabItemAndRecycleBinRibbon()

            If Not Me.MediaTabItem Is Nothing AndAlso Me.MediaTabItem.Visible Then
                Me.MediaTabItem.Visible = False
            End If
            If Me.RecycleBinRibbonTabItem.Visible Then
                Me.RecycleBinRibbonTabItem.Visible = False
            End If

        End Sub

        ''' <summary>
        ''' Clicking the organisation tab itself raises the organisation navigation button's click,
        ''' the same call ProcessCheckedTab makes when that tab becomes checked.
        ''' </summary>
        Private Sub OrganisationTab_Click(sender As Object, e As EventArgs) Handles OrganisationTab.Click
            Me.OrganizationButtonItem.RaiseClick()
        End Sub

#Region "MainNavigationPane"

        ''' <summary>
        ''' Builds a VisibleButtons flag set from the navigation bar's LayoutDefinition XML. Any
        ''' failure to read or parse it gives None. The expected shape is
        ''' /navbarlayout/navigationbar, with one child per button carrying name and visible
        ''' attributes.
        ''' </summary>
        Public Function MainNavigationPaneGetVisibleButtons() As CommonFunctions.VisibleButtons
            Dim navbarlayout As String = String.Empty
            Try
                ' If the container is not a NavigationBar, or is Nothing, the exception is
                ' swallowed and the empty string is kept, so the method returns None.
                navbarlayout = DirectCast(Me.OrganizationButtonItem.ContainerControl, DevComponents.DotNetBar.NavigationBar).LayoutDefinition
            Catch ex As Exception
            End Try

            If String.IsNullOrEmpty(navbarlayout.Trim) Then
                Return CommonFunctions.VisibleButtons.None
            End If

            Dim layoutXml As New Xml.XmlDocument
            Try
                layoutXml.LoadXml(navbarlayout)
            Catch ex As Exception
                Return CommonFunctions.VisibleButtons.None
            End Try
            If (layoutXml Is Nothing OrElse Not layoutXml.HasChildNodes) Then
                Return CommonFunctions.VisibleButtons.None
            End If
            Dim xmlNavigationBarElement As Xml.XmlElement = TryCast(layoutXml.SelectSingleNode("/navbarlayout/navigationbar"), Xml.XmlElement)
            If (xmlNavigationBarElement Is Nothing OrElse Not xmlNavigationBarElement.HasChildNodes) Then
                Return CommonFunctions.VisibleButtons.None
            End If

            'Find visibleButtons
            Dim visibleButtons As CommonFunctions.VisibleButtons = CommonFunctions.VisibleButtons.None
            ' Children lacking either attribute are skipped. The visible value must equal "true"
            ' as written. Names are matched against the navigation buttons' Name properties, and
            ' unknown names add nothing. Example: organisation and journal buttons visible and the
            ' address book button visible="false" gives OU Or Dossiers.
            For Each xmlElement As Xml.XmlNode In xmlNavigationBarElement.ChildNodes
                If xmlElement.Attributes("name") Is Nothing OrElse xmlElement.Attributes("visible") Is Nothing Then Continue For
                If xmlElement.Attributes("visible").Value = "true" Then
                    Dim elementName As String = xmlElement.Attributes("name").Value
                    If elementName = Me.OrganizationButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.OU
                    ElseIf elementName = Me.AddressBookButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.AB
                    ElseIf elementName = Me.JournalButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.Dossiers
                    ElseIf elementName = Me.SearchButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.Search
                    ElseIf elementName = Me.TaskButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.Task
                    ElseIf elementName = Me.MailListButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.MailList
                    ElseIf elementName = Me.EPButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.EP
                    ElseIf elementName = Me.AgendaButtonItem.Name Then
                        visibleButtons = visibleButtons Or CommonFunctions.VisibleButtons.Agenda
                    End If
                End If
            Next

            Return visibleButtons
        End Function

#End Region

#Region "QuickSearch"

        ''' <summary>
        ''' Takes Del off the general and agenda delete buttons, and RestoreDelShortcutToRibbon puts
        ''' it back. The Contains checks mean that calling either method twice has the same effect
        ''' as calling it once, with no duplicate shortcut added.
        ''' </summary>
        Public Sub RemoveDelShortcutFromRibbon()
            If Me.DeleteButtonItem.Shortcuts.Contains(DevComponents.DotNetBar.eShortcut.Del) Then
                Me.DeleteButtonItem.Shortcuts.Remove(DevComponents.DotNetBar.eShortcut.Del)
            End If
            If Me.AgendaFunctionsDeleteButtonItem.Shortcuts.Contains(DevComponents.DotNetBar.eShortcut.Del) Then
                Me.AgendaFunctionsDeleteButtonItem.Shortcuts.Remove(DevComponents.DotNetBar.eShortcut.Del)
            End If
        End Sub

        Public Sub RestoreDelShortcutToRibbon()
            If Not Me.DeleteButtonItem.Shortcuts.Contains(DevComponents.DotNetBar.eShortcut.Del) Then
                Me.DeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
            End If
            If Not Me.AgendaFunctionsDeleteButtonItem.Shortcuts.Contains(DevComponents.DotNetBar.eShortcut.Del) Then
                Me.AgendaFunctionsDeleteButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
            End If
        End Sub

        ''' <summary>
        ''' Clears every shortcut of the quick search button, not only one key. The restore method
        ''' reassigns the shortcut through HotKeysManager for the QuickSearch action, so what comes
        ''' back follows the hot key settings at restore time.
        ''' </summary>
        Public Sub RemoveQSearchShortcutFromRibbon()
            Me.QuickSearchButtonItem.Shortcuts.Clear()
        End Sub

        Public Sub RestoreQSearchShortcutToRibbon()
            HotKeysManager.SetShortCut(Me.QuickSearchButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.QuickSearch)
        End Sub

#End Region

#End Region

#End Region

#Region "AddressBook"
        Public Property ABPermission() As ClientObjects.Permission
            Get
                Return _ABPermission
            End Get
            Set(ByVal value As ClientObjects.Permission)
                _ABPermission = value
            End Set
        End Property

        ''' <summary>
        ''' ProcessCheckedTab holds this False only for the duration of the address book button
        ''' click.
        ''' </summary>
        Public Property AB_RefreshAllowed() As Boolean
            Get
                Return _AB_RefreshAllowed
            End Get
            Set(ByVal value As Boolean)
                _AB_RefreshAllowed = value
            End Set
        End Property

        ''' <summary>
        ''' Determine, whether If CheckABRibbonButtons has to recalculate ribbon panel or not.
        ''' </summary>
        Private Property NeedRecalcRibbonPanel As Boolean

        Public Property AB_IsLocked() As Boolean
            Get
                Return _AB_IsLocked
            End Get
            Set(ByVal value As Boolean)
                _AB_IsLocked = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a new Permission for the AB_ContactType table and the current user only when none
        ''' is cached or the cached one belongs to another record. Example: calling with 42 and then
        ''' 42 again constructs it once and reuses it.
        ''' </summary>
        Friend Sub UpdateABPermission(ByVal RecordId As Integer)
            If Me.ABPermission Is Nothing OrElse Me.ABPermission.RecordId <> RecordId Then
                Me.ABPermission = New Client.ClientObjects.Permission(Fundamentals.Enums.TableId.AB_ContactType, RecordId, My.MyApplication.Provider.UserId, Nothing)
            End If
        End Sub

        Public Function HasABPermission(ByVal generalFunction As Fundamentals.Enums.[Function]) As Boolean
            Return Fundamentals.Model.AddressBook.Contact.HasABPermission(Me.ABPermission, CommonFunctions.GeneralPermission, generalFunction)
        End Function

        ''' <summary>
        ''' When per-record permissions are in force, the cached record permission must grant both
        ''' AB_Contact_Edit and AB_Contact_ChangeRD. Otherwise the general reference-data edit
        ''' permission alone decides. The first branch relies on ABPermission having been set by
        ''' UpdateABPermission.
        ''' </summary>
        Public Function HasABPermission_AddressBook_Edit() As Boolean
            If Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed Then
                Return (Me.ABPermission.HasPermission(Fundamentals.Enums.[Function].AB_Contact_Edit) AndAlso _
                        Me.ABPermission.HasPermission(Fundamentals.Enums.[Function].AB_Contact_ChangeRD))
            Else
                Return CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.[Function].AB_General_RefData_Edit)
            End If
        End Function

        ''' <summary>
        ''' Returns True whenever per-record permissions are in force, without looking at F. Only
        ''' otherwise is F checked against the general permission.
        ''' </summary>
        Public Function HasGeneralPermission(ByVal F As Fundamentals.Enums.[Function]) As Boolean
            Return (Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed() OrElse CommonFunctions.GeneralPermission.HasPermission(F))
        End Function

        'contacts button click - show addressbook
        Private Sub AddressBookButtonItem_Click(sender As Object, e As EventArgs) Handles AddressBookButtonItem.Click
            ' Creates the contact tree when the panel does not hold it yet, bound to the explorer
            ' path selector, and adds it to the panel.
            If Not Me.AddressBookPanel.Controls.Contains(Me.ContactTree) Then
                Me.ContactTree = New UI.GartaniaTreeView.ContactTypeTreeView(Me.ExplorerTreeViewPathSelector)
                Me.AddressBookPanel.Controls.Add(Me.ContactTree)
            End If
            ' When the click comes from the navigation pane, this also checks the address book tab
            ' so the ribbon follows.
            Me.AddressBookRibbonTabItem.Checked = True
            Me.MainRibbon.Refresh()
            ' First visit: builds the ContactGroupExplorer from saved address book preferences
            ' when there are any. Without preferences, defaultSearchArguments stays Nothing and
            ' the filter stays AllContacts.
            If Me.ContactGroupExplorer Is Nothing Then
                Dim filter As Fundamentals.Model.LetterMailing.LetterMailingList.FilterType
                filter = Fundamentals.Model.LetterMailing.LetterMailingList.FilterType.AllContacts
                Dim defaultSearchArguments As UserInterface.Contact.SearchArguments = Nothing
                If Not Me.AddressBookPreferences Is Nothing Then
                    Dim contactTypeId As Integer = -1
                    Dim filterTableId As TableId = Me.AddressBookPreferences.FilterOption
                    Dim searchFor As String = Me.AddressBookPreferences.SearchFor
                    ' Only AB_Contact and AB_Address are accepted as the saved filter table, and
                    ' any other value falls back to AB_Contact. contactTypeId stays -1 for both
                    ' the default arguments and the icon lookup.
                    If Not (filterTableId = TableId.AB_Contact OrElse filterTableId = TableId.AB_Address) Then
                        filterTableId = TableId.AB_Contact
                    End If
                    defaultSearchArguments = New UserInterface.Contact.SearchArguments(filterTableId, searchFor, contactTypeId, Label.GetLabel("@Addressbook_AllLists").ToLower, Nothing, Nothing, Nothing, Nothing, Nothing, Me.ABGetImageByContactTypeIdAndTableId(contactTypeId, filterTableId, Fundamentals.Enums.ImageResolution.Small))

                    filter = Me.AddressBookPreferences.LetterMailingFilter
                End If
                Me.ContactGroupExplorer = New UserInterface.Contact.ContactGroupExplorer(Me.ContactTree, defaultSearchArguments, filter)
                Me.SetRibbonButtonsByLetterMailingFilter(filter)

                'create custom view buttons for Addressbook
                If Me.GetABCustomExplorerViewButtonState() Then
                    Dim customViews As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Explorers.ExplorerView) = Functions.ExplorerView_LoadByTypeCache.Load(GartaNia.Client.Common.MyApplication.Provider, UserInterface.Contact.ContactGroupExplorer.ABExplorerView.ExplorerViewType, False)
                    If Not customViews Is Nothing Then
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Clear()
                        For Each abExplorerView In customViews
                            Dim buttonAdded As New DevComponents.DotNetBar.ButtonItem
                            buttonAdded.Tag = abExplorerView
                            buttonAdded.Text = abExplorerView.DisplayName
                            AddHandler buttonAdded.Click, AddressOf Me.ABExplorerViewItem_Click
                            Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems.Add(buttonAdded)
                        Next
                    End If
                End If
                ' Selects the first root node whenever the tree has any.
                If Not Me.ContactTree.Nodes Is Nothing AndAlso Me.ContactTree.Nodes.Count > 0 Then
                    Me.ContactTree.SelectedNode = Me.ContactTree.Nodes(0)
                End If
            Else
                ' Later visits reload the existing explorer, keeping the selected node and current
                ' letter. With no current letter, the literal "Show&First&Letter" is passed
                ' instead. Loaded related-item state is reset before the refresh, and the search
                ' box releases focus afterwards.
                Dim selectedNode As Node = Nothing
                If Not Me.ContactTree Is Nothing AndAlso Me.ContactTree.Nodes.Count > 0 Then selectedNode = Me.ContactTree.SelectedNode
                Dim currentChar As String = Me.ContactGroupExplorer.CurrentChar
                If String.IsNullOrEmpty(currentChar) Then
                    currentChar = "Show&First&Letter"
                End If
                Me.ContactGroupExplorer.ResetLoadedRelatedItemsForContactId()
                Me.RefreshContactExplorer(selectedNode, False, currentChar, False)
                Me.ContactGroupExplorer.SearchContactTextBoxItem.ReleaseFocus()
            End If
        End Sub

        ''' <summary>
        ''' Applies the column view from the clicked sub-button to the selected contact tree node.
        ''' The handling depends on the node's Tag: a related-contact-items virtual node, search
        ''' arguments, or any other node taken as NodeBase. The default sorting button is hidden in
        ''' every case.
        ''' </summary>
        Private Sub ABExplorerViewItem_Click(sender As Object, e As EventArgs)
            Me.DefaultSortingButton.Visible = False
            Dim selectedButton As DevComponents.DotNetBar.ButtonItem = DirectCast(sender, DevComponents.DotNetBar.ButtonItem)
            Dim selectedAbExplorerView As Fundamentals.Model.Explorers.ExplorerView = DirectCast(selectedButton.Tag, Fundamentals.Model.Explorers.ExplorerView)

            ' Virtual-node case: only this branch updates the sub-button check states and the
            ' caption, and it neither saves anything nor refreshes the explorer.
            If Not TryCast(Me.ContactTree.SelectedNode.Tag, Fundamentals.Model.Nodes.VirtualNode) Is Nothing AndAlso DirectCast(Me.ContactTree.SelectedNode.Tag, Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.AbRelatedContactItems Then
                Dim selectedVirtualNode As Fundamentals.Model.Nodes.VirtualNode = DirectCast(Me.ContactTree.SelectedNode.Tag, Fundamentals.Model.Nodes.VirtualNode)

                For Each subButton As DevComponents.DotNetBar.ButtonItem In Me.ContactGroupExplorer.ABColumnViewButtonItem.SubItems
                    subButton.Enabled = True
                    subButton.Checked = False
                Next
                selectedButton.Enabled = False
                selectedButton.Checked = True
                ' Example: clicking view id 7 reloads view 7. If it is found, the caption becomes
                ' the label plus "(name)" in red and the node's ColumnView becomes 7. If LoadById
                ' returns Nothing, the caption is reset and UpdateColumnView runs below, because
                ' selectedAbExplorerView is now Nothing. An id of 0 or less also resets the
                ' caption and calls UpdateColumnView.
                If selectedAbExplorerView.ExplorerViewId > 0 Then
                    selectedAbExplorerView = GartaNia.Fundamentals.Model.Explorers.ExplorerView.LoadById(GartaNia.Client.Common.MyApplication.Provider, selectedAbExplorerView.ExplorerViewId, True)
                    If Not selectedAbExplorerView Is Nothing Then
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = String.Format("{0} ({1})", Label.GetLabel("@General_PersonalColumnView"), selectedAbExplorerView.DisplayName)
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Color.Red
                    Else
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                        Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Nothing
                    End If
                Else
                    Me.ContactGroupExplorer.ABColumnViewButtonItem.Text = Label.GetLabel("@General_PersonalColumnView")
                    Me.ContactGroupExplorer.ABColumnViewButtonItem.ForeColor = Nothing
                End If
                If Not selectedAbExplorerView Is Nothing AndAlso selectedAbExplorerView.ExplorerViewId > 0 Then
                    selectedVirtualNode.ColumnView = selectedAbExplorerView.ExplorerViewId
                Else
                    selectedVirtualNode.UpdateColumnView()
                End If

            ElseIf TypeOf Me.ContactTree.SelectedNode.Tag Is UserInterface.Contact.SearchArguments Then
                Dim selectedSearchArguments As UserInterface.Contact.SearchArguments = DirectCast(Me.ContactTree.SelectedNode.Tag, UserInterface.Contact.SearchArguments)

                ' View ids of 0 or less are stored as 0.
                If selectedAbExplorerView.ExplorerViewId > 0 Then
                    selectedSearchArguments.ColumnView = selectedAbExplorerView.ExplorerViewId
                Else
                    selectedSearchArguments.ColumnView = 0
                End If

                ' Stored as the user's search preference: the first entry of the cached list is
                ' updated, or a new record is created for the current user when the list is empty
                ' or Nothing.
                Dim searchPreferences As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Preferences.AddressBookSearchUserPreferences) = Functions.PreferencesCache.GetAddressBookSearchPreferences
                If Not searchPreferences Is Nothing AndAlso searchPreferences.Count > 0 Then
                    searchPreferences(0).ColumnView = selectedSearchArguments.ColumnView
                    searchPreferences(0).Save()
                Else
                    Dim newAddressBookSeachUserRelation As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences
                    newAddressBookSeachUserRelation = GartaNia.Fundamentals.Model.Preferences.AddressBookSearchUserPreferences.Create(GartaNia.Client.Common.MyApplication.Provider)
                    newAddressBookSeachUserRelation.UserId = Client.Common.MyApplication.Provider.UserId
                    newAddressBookSeachUserRelation.ColumnView = selectedSearchArguments.ColumnView
                    newAddressBookSeachUserRelation.Save()
                End If

                Me.RefreshContactExplorer(Me.ContactTree.SelectedNode, False, Me.ContactGroupExplorer.CurrentChar)
            Else
                ' Any other Tag is cast to NodeBase. The user's relation for this node id and type
                ' is updated if it exists, or created otherwise, and then saved, even when the
                ' view id is 0 or less.
                Dim selectedNodeBase As Fundamentals.Model.Nodes.NodeBase = DirectCast(Me.ContactTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                Dim newAbExpViewUserRelation As Fundamentals.Model.Explorers.ExplorerViewUserRelation
                newAbExpViewUserRelation = GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation.GetRelationForUserAndNode(Client.Common.MyApplication.Provider, _
                                                                                                                                     Client.Common.MyApplication.Provider.CurrentUser.UserId, _
                                                                                                                                     selectedNodeBase.Id, _
                                                                                                                                     selectedNodeBase.NodeType)
                If Not selectedAbExplorerView Is Nothing Then
                    If Not newAbExpViewUserRelation Is Nothing Then
                        newAbExpViewUserRelation.ExplorerViewId = selectedAbExplorerView.ExplorerViewId
                    Else
                        newAbExpViewUserRelation = GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation.Create(GartaNia.Client.Common.MyApplication.Provider)
                        newAbExpViewUserRelation.UserId = Client.Common.MyApplication.Provider.CurrentUser.UserId
                        newAbExpViewUserRelation.ExplorerViewId = selectedAbExplorerView.ExplorerViewId
                        newAbExpViewUserRelation.RecordId = selectedNodeBase.Id
                        newAbExpViewUserRelation.NodeTypeId = selectedNodeBase.NodeType
                    End If
                    GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation.Save(GartaNia.Client.Common.MyApplication.Provider, newAbExpViewUserRelation)
                    ' Same rule as the virtual-node case: a positive id is assigned directly,
                    ' otherwise the node recomputes its column view before the explorer is
                    ' refreshed.
                    If selectedAbExplorerView.ExplorerViewId > 0 Then
                        selectedNodeBase.ColumnView = selectedAbExplorerView.ExplorerViewId
                    Else
                        selectedNodeBase.UpdateColumnView()
                    End If

                    Me.RefreshContactExplorer(Me.ContactTree.SelectedNode, False, Me.ContactGroupExplorer.CurrentChar)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
