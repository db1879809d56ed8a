' Runs contact searches for the explorer form and routes their results into ContactGroupExplorer
' and ContactTree. It also holds related ribbon handlers, permission dialogs, icon lookup and the
' setup of the drag-and-drop overlay. ExecuteABSearch is reached through the search form, which
' ExecuteABSearchBySearchCriteria or the advanced-search button opens; it and
' ExecuteABSearchCustom both build SearchArguments, run a search, store the list in
' ContactGroupExplorer.TempListOfContacts and select a result node made by ABGetSearchResultNode.
' Both keep ContactGroupExplorer.FlagGetContactsFromTempListOfContacts True only for the span of
' that work and clear it in a Finally block. AB_ExecuteQuickSearch instead hands off to
' ContactGroupExplorer.SearchContacts after forcing the address book tab and the explorer into
' view, while ABGetImageByContactTypeIdAndTableId supplies the result node image with
' ABGetDefaultImageByContactTypeIdAndTableId as its fallback.
#Region " Imports "
Imports System.Data.SqlClient
Imports GartaNia.Client.CommonClient.Enums
Imports GartaNia.Client.Tools
Imports GartaNia.Client.CommonClient.Classes
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Extension
Imports GartaNia.Client.UserInterface.RealTimeDataProcessing
Imports GartaNia.Client.CommandTools
Imports GartaNia.Fundamentals.Enums.Enum
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Workflow.Execution.Utilities

#End Region

Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Interfaces
Imports GartaNia.Fundamentals.Model.SearchFilter
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Variables - fields"

#End Region

#Region " Execute AddressBookSearch "
    ''' <summary>
    ''' Opens the search form with ExecuteABSearch as the delegate that runs the search, passing the
    ''' given criteria id and no owner form; the advanced-search button makes the same call with id
    ''' 0 and this form as owner.
    ''' </summary>
    Public Sub ExecuteABSearchBySearchCriteria(ByVal searchCriteriaId As Integer)
        Search.AddressBookSearchForm.OpenSearchForm(AddressOf ExecuteABSearch, searchCriteriaId, False, False, "", Nothing)
    End Sub

    ''' <summary>
    ''' Searches all contact lists for a free text without showing the search form. The preferences
    ''' are built here rather than read from a filter control, the filter comes from
    ''' SearchFilterFlowControl, and nothing is saved afterwards. Unlike ExecuteABSearch there is no
    ''' Catch, so a failing search propagates to the caller once the Finally block has cleared the
    ''' temp-list flag.
    ''' </summary>
    Public Sub ExecuteABSearchCustom(ByVal searchFor As String)

        ' These four counts are passed to PerformSearchCustom; none of them is read after the call
        ' in this method.
        Dim historyRowCount As Integer
        Dim filteredRowCount As Integer
        Dim firstRowCount As Integer
        Dim totalRowCount As Integer
        Dim sfilter As Model.SearchFilter.SearchFilter = Model.SearchFilter.SearchFilter.Create(My.MyApplication.Provider, New Model.GartaNiaObjectList(Of Model.SearchFilter.SearchFilterItem))

        'setup search
        Dim lastSearch As Model.Preferences.AddressBookSearchUserPreferences = Model.Preferences.AddressBookSearchUserPreferences.Create(My.MyApplication.Provider)
        sfilter = SearchFilterFlowControl.GetSearchFilter(False)
        Dim uptTitle = Model.SearchFilter.SearchFilterTextTitle.Create(Client.Common.MyApplication.Provider)
        ' -1 is the all-lists scope, the same value ExecuteABSearch uses when ContactListId is
        ' negative, and both companies and persons are searched, so viewType below stays
        ' BothCompaniesAndPersons.
        lastSearch.ContactListId = -1
        lastSearch.Name = searchFor
        lastSearch.SearchCompanies = True
        lastSearch.SearchPersons = True

        Dim actNode As Node = ContactTree.SelectedNode
        Dim actNodeTypeId As Integer
        Dim actNodeText As String = String.Empty

        ' The scope is fixed to all lists: type id -1 and the localized all-lists label in lower
        ' case become the result node's id and text.
        actNodeTypeId = -1
        actNodeText = Client.Label.GetLabel("@Addressbook_AllLists").ToLower
        ' With id -1 the icon lookup skips the tree scan, which needs an id above 0, and returns
        ' the default bitmap for TableId.Contacts.
        Dim tmpImage = ABGetImageByContactTypeIdAndTableId(actNodeTypeId, Fundamentals.Enums.TableId.Contacts, Fundamentals.Enums.ImageResolution.Normal)

        Try
            Dim lookForEmails As New ArrayList
            Dim lookForPhones As New ArrayList
            ' Set first inside the Try so it is already True when TempListOfContacts is assigned
            ' and the result node is selected; the Finally block resets it even if the search
            ' throws.
            ContactGroupExplorer.FlagGetContactsFromTempListOfContacts = True
            Dim searchArgs As New Contact.SearchArguments(Fundamentals.Enums.TableId.Contacts, lastSearch.Name, actNodeTypeId,
                 actNodeText, Nothing, lastSearch, sfilter, lookForEmails, lookForPhones, tmpImage)
            searchArgs.ColumnView = Model.AddressBook.ColumnView.Largedetails
            ' When the custom view button state is on, the column layout held in the preferences
            ' is used; otherwise Largedetails.
            If GetABCustomExplorerViewButtonState() Then
                searchArgs.ColumnView = lastSearch.ColumnView
            Else
                searchArgs.ColumnView = Model.AddressBook.ColumnView.Largedetails
            End If

            ' The permission state is updated for the searched list id before the private-field
            ' permission is read, and the resulting flag is handed to the search.
            Client.Common.MyApplication.ExplorerManager.UpdateABPermission(actNodeTypeId)
            Dim hasPermissionToShowPrivateFields As Boolean = Client.Common.MyApplication.ExplorerManager.HasABPermission(Enums.[Function].ABvViewPrivateFields)
            Dim viewType As Fundamentals.Enums.AB_ExplorerViewType = Fundamentals.Enums.AB_ExplorerViewType.BothCompaniesAndPersons
            Dim contactList As Model.GartaNiaObjectList(Of Model.AddressBook.Contact) = Model.AddressBook.Contact.PerformSearchCustom(My.MyApplication.Provider, lastSearch, sfilter, historyRowCount, filteredRowCount, firstRowCount, totalRowCount, Model.AddressBook.Contact.SearchSource.Local_SQL, hasPermissionToShowPrivateFields, viewType,
                   False, searchArgs.ColumnView, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.ShortTimePattern, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, My.Application.Culture.Name)
            ' A result counts as found only if the list is non-empty and ExtractContacts also
            ' turns it into at least one ContactItem for the view type; e.g. a list of 3 contacts
            ' that yields an empty dictionary still shows the no-results message.
            Dim resultsFound As Boolean = (contactList IsNot Nothing AndAlso contactList.Count > 0)
            If resultsFound Then
                Dim contactItems As Dictionary(Of UserInterface.Contact.KeyRow, UserInterface.Contact.ContactItem) = ContactGroupExplorer.ExtractContacts(contactList, Nothing, viewType)
                If contactItems Is Nothing OrElse contactItems.Count = 0 Then
                    resultsFound = False
                End If
            End If
            ' The explorer is shown and given the list before the tree selection changes, so
            ' TempListOfContacts already holds this search's results, possibly Nothing or empty,
            ' when resultsNode becomes selected.
            ContactGroupExplorer.Show()
            ContactGroupExplorer.TempListOfContacts = contactList

            Dim resultsNode As Node = ABGetSearchResultNode(searchArgs)
            ' ExplorerSelectionInfo is cleared before the new node is selected, and the no-results
            ' message follows the selection, so the result node is already in place when the user
            ' sees the message.
            ContactGroupExplorer.ExplorerSelectionInfo = Nothing
            ContactTree.SelectedNode = resultsNode
            If Not resultsFound Then
                MsgBox(Client.Label.GetLabel("@Adressbook_SearchFoundNoMatchingresults"),
                           MsgBoxStyle.Information, Client.Label.GetLabel("@AddressBook_NoContactWasFound"), Form.ActiveForm)
            End If
        Finally
            ' Cleared on every exit path, including an exception from the search, so later
            ' selections in ContactTree happen with the flag False.
            ContactGroupExplorer.FlagGetContactsFromTempListOfContacts = False
        End Try

    End Sub


    ''' <summary>
    ''' Runs the search described by the search form's filter control: it reads preferences from
    ''' that control, derives the list scope and view type, searches, saves the preferences and
    ''' shows the results. Preferences are saved only after PerformSearch returns, so a failing
    ''' search leaves the saved preferences and the control's LastABSearchPreference unchanged.
    ''' </summary>
    Public Sub ExecuteABSearch(ByVal searchFilterControl As Search.SearchFilterFlowControlBase,
                               ByVal e As Search.SearchEventArgs, ByVal saveSearchUserPreferences As Boolean)
        Dim historyRowCount As Integer
        Dim filteredRowCount As Integer
        Dim firstRowCount As Integer
        Dim totalRowCount As Integer
        Dim sfilter As Model.SearchFilter.SearchFilter = Model.SearchFilter.SearchFilter.Create(My.MyApplication.Provider, New Model.GartaNiaObjectList(Of Model.SearchFilter.SearchFilterItem))
        ' The control must be an AddressBookSearchFilterFlowControl, else CType throws;
        ' FillABSearchPreferences receives sfilter and returns the preferences used as lastSearch.
        Dim lastSearch As Model.Preferences.AddressBookSearchUserPreferences = CType(searchFilterControl, Search.AddressBookSearchFilterFlowControl).FillABSearchPreferences(sfilter, True, False)
        ' A negative ContactListId means all lists. Example: ContactListId 5 with name "Clients"
        ' gives node id 5 and text "Clients"; ContactListId -1 gives id -1 and the lower-cased
        ' all-lists label.
        Dim searchOnAllLists As Boolean = (lastSearch.ContactListId < 0)

        Dim actNode As Node = ContactTree.SelectedNode
        Dim actNodeTypeId As Integer
        Dim actNodeText As String = String.Empty

        If Not searchOnAllLists Then
            actNodeTypeId = lastSearch.ContactListId
            actNodeText = lastSearch.ContactListName
        Else
            actNodeTypeId = -1
            actNodeText = Client.Label.GetLabel("@Addressbook_AllLists").ToLower
        End If
        ' Ids above 0 pick the icon configured on the matching list node in ContactTree; the
        ' all-lists id -1 always gets the default bitmap.
        Dim tmpImage = ABGetImageByContactTypeIdAndTableId(actNodeTypeId, Fundamentals.Enums.TableId.Contacts, Fundamentals.Enums.ImageResolution.Normal)

        Try
            Dim lookForEmails As New ArrayList
            Dim lookForPhones As New ArrayList
            ContactGroupExplorer.FlagGetContactsFromTempListOfContacts = True
            Dim searchArgs As New Contact.SearchArguments(Fundamentals.Enums.TableId.Contacts, lastSearch.Name, actNodeTypeId,
                 actNodeText, Nothing, lastSearch, sfilter, lookForEmails, lookForPhones, tmpImage)
            ' Same rule as the custom search: the saved ColumnView applies only while the custom
            ' view button state is on.
            If GetABCustomExplorerViewButtonState() Then
                searchArgs.ColumnView = lastSearch.ColumnView
            Else
                searchArgs.ColumnView = Model.AddressBook.ColumnView.Largedetails
            End If

            Client.Common.MyApplication.ExplorerManager.UpdateABPermission(actNodeTypeId)
            Dim hasPermissionToShowPrivateFields As Boolean = Client.Common.MyApplication.ExplorerManager.HasABPermission(Enums.[Function].ABvViewPrivateFields)
            Dim viewType As Fundamentals.Enums.AB_ExplorerViewType = Fundamentals.Enums.AB_ExplorerViewType.BothCompaniesAndPersons

            ' The persons-only view is chosen only when persons are searched and companies are
            ' not. Example: SearchPersons True and SearchCompanies False gives onlyAU_c_persons;
            ' both True, or companies only, keep BothCompaniesAndPersons.
            If lastSearch IsNot Nothing AndAlso lastSearch.SearchPersons AndAlso Not lastSearch.SearchCompanies Then
                viewType = Fundamentals.Enums.AB_ExplorerViewType.onlyAU_c_persons
            End If
            Dim contactList As Model.GartaNiaObjectList(Of Model.AddressBook.Contact) = Model.AddressBook.Contact.PerformSearch(My.MyApplication.Provider, lastSearch, sfilter, historyRowCount, filteredRowCount, firstRowCount, totalRowCount, Model.AddressBook.Contact.SearchSource.Local_SQL, hasPermissionToShowPrivateFields, viewType,
                    False, searchArgs.ColumnView, My.Application.Culture.DateTimeFormat.ShortDatePattern, My.Application.Culture.DateTimeFormat.ShortTimePattern, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, My.Application.Culture.Name)
            ' Reached only after PerformSearch returns; if it throws, control jumps to the Catch
            ' and neither the saved preferences nor LastABSearchPreference change.
            lastSearch.Save()
            searchFilterControl.LastABSearchPreference = lastSearch
            Dim resultsFound As Boolean = (contactList IsNot Nothing AndAlso contactList.Count > 0)
            If resultsFound Then
                Dim contactItems As Dictionary(Of UserInterface.Contact.KeyRow, UserInterface.Contact.ContactItem) = ContactGroupExplorer.ExtractContacts(contactList, Nothing, viewType)
                If contactItems Is Nothing OrElse contactItems.Count = 0 Then
                    resultsFound = False
                End If
            End If
            ContactGroupExplorer.Show()
            ContactGroupExplorer.TempListOfContacts = contactList

            Dim resultsNode As Node = ABGetSearchResultNode(searchArgs)
            ContactGroupExplorer.ExplorerSelectionInfo = Nothing
            ContactTree.SelectedNode = resultsNode
            If Not resultsFound Then
                MsgBox(Client.Label.GetLabel("@Adressbook_SearchFoundNoMatchingresults"),
                           MsgBoxStyle.Information, Client.Label.GetLabel("@AddressBook_NoContactWasFound"), Form.ActiveForm)
            End If
        Catch ex As Exception
            ' A server-side exception whose message contains "invalid search query" in any letter
            ' case is shown in a help-style message box with "advancedsearch" as the last
            ' argument; every other exception, including other server errors, opens the generic
            ' ExceptionMessage dialog.
            If TypeOf ex Is GartaNia.Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer AndAlso CType(ex, GartaNia.Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer).ServerException.Message.ToLower.Contains("invalid search query") Then
                Common.MyApplication.MsgBox(CType(ex, GartaNia.Fundamentals.Model.Providers.WebService.Provider.ExceptionOnServer).ServerException.Message, MsgBoxStyle.MsgBoxHelp, Nothing, Nothing, "advancedsearch")
            Else
                Dim ExceptionFm As New Client.Forms.ExceptionMessage(ex)
                ExceptionFm.ShowDialog()
            End If
        Finally
            ' Runs after the Catch as well, so the flag is cleared whether the search succeeded,
            ' reported an error or failed.
            ContactGroupExplorer.FlagGetContactsFromTempListOfContacts = False
        End Try

    End Sub

    ''' <summary>
    ''' Finds the image for a contact list type by scanning the direct children of ContactTree's
    ''' first root node for a ContactTypeItemNode tag with the given Id. tableId 7 takes PersonIcon,
    ''' 8 takes CompanyIcon and any other value takes ListIcon; resolution 0, 1 and 2 select the
    ''' 16x16, 24x24 and 32x32 images. Being Shared, it reads the tree through
    ''' My.Application.GartaNiaExplorer rather than through an instance, and every miss returns the
    ''' default bitmap for tableId.
    ''' </summary>
    Friend Shared Function ABGetImageByContactTypeIdAndTableId(ByVal contactTypeId As Integer, ByVal tableId As Fundamentals.Enums.TableId, ByVal resolution As Enums.ImageResolution) As Drawing.Image

        ' Ids of 0 or below, such as the all-lists -1, skip the scan entirely, as do a missing
        ' explorer, tree or child nodes.
        If contactTypeId > 0 AndAlso My.Application.GartaNiaExplorer IsNot Nothing AndAlso
            My.Application.GartaNiaExplorer.ContactTree IsNot Nothing AndAlso
            My.Application.GartaNiaExplorer.ContactTree.Nodes(0) IsNot Nothing AndAlso
            My.Application.GartaNiaExplorer.ContactTree.Nodes(0).Nodes IsNot Nothing AndAlso
            My.Application.GartaNiaExplorer.ContactTree.Nodes(0).Nodes.Count > 0 Then

            For Each treeNode As Node In My.Application.GartaNiaExplorer.ContactTree.Nodes(0).Nodes

                If treeNode.Tag IsNot Nothing AndAlso TypeOf treeNode.Tag Is Fundamentals.Model.Nodes.ContactTypeItemNode Then
                    Dim TypeNode = TryCast(treeNode.Tag, Fundamentals.Model.Nodes.ContactTypeItemNode)
                    If TypeNode IsNot Nothing Then
                        ' The first node whose Id matches always returns, either an icon or the
                        ' default, so a later node with the same Id is never consulted.
                        If TypeNode.Id = contactTypeId Then
                            Select Case tableId
                                Case 7

                                    If TypeNode.PersonIcon Is Nothing Then
                                        Return ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
                                    End If

                                    ' Example: resolution 1 with a PersonIcon whose Image24x24 is
                                    ' Nothing leaves this Select and reaches the default return
                                    ' below, not another size.
                                    Select Case resolution
                                        Case 0
                                            If TypeNode.PersonIcon.Image16x16 IsNot Nothing Then
                                                Return TypeNode.PersonIcon.Image16x16
                                            End If
                                        Case 1
                                            If TypeNode.PersonIcon.Image24x24 IsNot Nothing Then
                                                Return TypeNode.PersonIcon.Image24x24
                                            End If
                                        Case 2
                                            If TypeNode.PersonIcon.Image32x32 IsNot Nothing Then
                                                Return TypeNode.PersonIcon.Image32x32
                                            End If
                                    End Select
                                Case 8
                                    If TypeNode.CompanyIcon Is Nothing Then
                                        Return ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
                                    End If

                                    Select Case resolution
                                        Case 0
                                            If TypeNode.CompanyIcon.Image16x16 IsNot Nothing Then
                                                Return TypeNode.CompanyIcon.Image16x16
                                            End If
                                        Case 1
                                            If TypeNode.CompanyIcon.Image24x24 IsNot Nothing Then
                                                Return TypeNode.CompanyIcon.Image24x24
                                            End If
                                        Case 2
                                            If TypeNode.CompanyIcon.Image32x32 IsNot Nothing Then
                                                Return TypeNode.CompanyIcon.Image32x32
                                            End If
                                    End Select

                                Case Else
                                    If TypeNode.ListIcon Is Nothing Then
                                        Return ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
                                    End If
                                    Select Case resolution
                                        Case 0
                                            If TypeNode.ListIcon IsNot Nothing Then
                                                If TypeNode.ListIcon.Image16x16 IsNot Nothing Then
                                                    Return TypeNode.ListIcon.Image16x16
                                                End If
                                            End If

                                        Case 1
                                            If TypeNode.ListIcon IsNot Nothing Then
                                                If TypeNode.ListIcon.Image24x24 IsNot Nothing Then
                                                    Return TypeNode.ListIcon.Image24x24
                                                End If
                                            End If

                                        Case 2
                                            If TypeNode.ListIcon IsNot Nothing Then
                                                If TypeNode.ListIcon.Image32x32 IsNot Nothing Then
                                                    Return TypeNode.ListIcon.Image32x32
                                                End If
                                            End If
                                    End Select
                            End Select

                            ' Reached when the matching node had an icon object but not the
                            ' requested size, or when resolution was not 0, 1 or 2.
                            Return ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
                        End If
                    End If
                End If
            Next
        End If

        ' Reached when the guard fails or no child node carries a ContactTypeItemNode with a
        ' matching Id.
        Return ABGetDefaultImageByContactTypeIdAndTableId(tableId, resolution)
    End Function

    ''' <summary>
    ''' Maps tableId 7 to the ContactPerson bitmap, 8 to ContactCompany and every other value to
    ''' ContactList, at the requested resolution; it is the fallback for every miss in the lookup
    ''' above.
    ''' </summary>
    Friend Shared Function ABGetDefaultImageByContactTypeIdAndTableId(ByVal tableId As Fundamentals.Enums.TableId, ByVal resolution As Enums.ImageResolution) As Bitmap
        Select Case tableId
            Case 7
                Return Images.GetBitmap(Enums.Images.ContactPerson, resolution)
            Case 8
                Return Images.GetBitmap(Enums.Images.ContactCompany, resolution)
            Case Else

                Return Images.GetBitmap(Enums.Images.ContactList, resolution)
        End Select
    End Function

    ''' <summary>
    ''' Runs a free-text search over all lists through ContactGroupExplorer.SearchContacts and
    ''' returns its result. The explorer form is first made topmost and repainted, the address book
    ''' tab is checked and the contact explorer ensured; topmost then moves to progressForm, if
    ''' given, for the search, and the Finally block clears TopMost on both whatever happens.
    ''' </summary>
    Public Function AB_ExecuteQuickSearch(ByVal searchfor As String, Optional progressForm As Form = Nothing) As Boolean
        Try
            DirectCast(My.Application.GartaNiaExplorer, Form).TopMost = True
            DirectCast(My.Application.GartaNiaExplorer, Control).BringToFront()
            DirectCast(My.Application.GartaNiaExplorer, Control).Update()

            ' AB_IsLocked is True only while the tab's Checked property is set, and
            ' AB_RefreshAllowed is False only while EnsureContactExplorerIsAddedToTheForm runs;
            ' the inner Finally restores it even if that call throws.
            AB_IsLocked = True
            AddressBookRibbonTabItem.Checked = True
            AB_IsLocked = False
            AB_RefreshAllowed = False
            Try

                Me.EnsureContactExplorerIsAddedToTheForm()

            Finally

                AB_RefreshAllowed = True
            End Try
            Try
                ' Pumps pending window messages so the tab switch and explorer are painted before
                ' the search runs; any exception from it is ignored and the search still proceeds.
                System.Windows.Forms.Application.DoEvents()
            Catch

            End Try

            ' -1 with the lower-cased all-lists label matches the all-lists scope of the other
            ' search methods, and the search runs against TableId.Contacts.
            Dim contTypeId As Integer = -1
            Dim sContTypeText As String = Label.GetLabel("@Addressbook_AllLists").ToLower

            Dim AB_tableId As TableId = TableId.Contacts


            Dim res As Boolean
            ' The explorer gives up TopMost before the search so that progressForm, set topmost
            ' next, can stay above it while SearchContacts runs.
            DirectCast(My.Application.GartaNiaExplorer, Form).TopMost = False
            If progressForm IsNot Nothing Then
                progressForm.TopMost = True
            End If
            res = ContactGroupExplorer.SearchContacts(searchfor, contTypeId, sContTypeText, AB_tableId, False, False)
            ' Focus moves to the explorer control and then to its grid after the search, whatever
            ' res is.
            DirectCast(ContactGroupExplorer, Control).Focus()
            ContactGroupExplorer.FocusGrid()
            Return res
        Finally
            If progressForm IsNot Nothing Then
                progressForm.TopMost = False
            End If
            DirectCast(My.Application.GartaNiaExplorer, Form).TopMost = False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Opens the search form with criteria id 0 and this form as the owner argument; the search
    ''' itself then runs in ExecuteABSearch.
    ''' </summary>
    Private Sub ABAdvancedSearchButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABAdvancedSearchButtonItem.Click
        Search.AddressBookSearchForm.OpenSearchForm(AddressOf ExecuteABSearch, 0, False, False, "", Me)
    End Sub

    Private Sub ABModulePermissionButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABModulePermissionsButtonItem.Click
        ' Closes the feature ad before the modal dialog opens; the permission list is created with
        ' the fixed arguments 1, no node type and the general label.
        Common.MyApplication.CloseFeatureAd()
        Dim permissionDialog As Client.Forms.Permission.PermissionList = New Client.Forms.Permission.PermissionList(1, Nothing, Label.GetLabel("@General_General"), True, -1)
        permissionDialog.ShowDialog()

    End Sub

    ''' <summary>
    ''' Opens the permission dialog for a contact list. When ContactTree has focus, the list id
    ''' comes from the selected tree node; otherwise it comes from the first selected row of
    ''' ContactGroupExplorer's root grid, and with no selected row no dialog opens. In both cases
    ''' the title comes from the tree node's Name, or a "new contact list" label when that name is
    ''' empty.
    ''' </summary>
    Private Sub ABAddressBookPermissionButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABAddressBookPermissionsButtonItem.Click
        Common.MyApplication.CloseFeatureAd()
        ' ContactTree.SelectedNode must be set; a Nothing tag skips the whole handler.
        Dim ObjectNode As Model.Nodes.NodeBase = CType(ContactTree.SelectedNode.Tag, Model.Nodes.NodeBase)
        If ObjectNode IsNot Nothing Then
            Dim nodeText As String
            If Not String.IsNullOrEmpty(ObjectNode.Name) Then
                nodeText = ObjectNode.Name
            Else
                nodeText = Label.GetLabel("@General_New").ToLower & " " & Label.GetLabel("@AddressBook_ContactList")
            End If
            Dim permissionDialog As Client.Forms.Permission.PermissionList = Nothing
            If ContactTree.Focused Then
                permissionDialog = New Client.Forms.Permission.PermissionList(CType(ObjectNode, Model.Nodes.ContactTypeItemNode).Id, Fundamentals.Enums.NodeType.ContactType, Label.GetLabelIfIsLabel(nodeText), True, -1)
            Else
                If ContactGroupExplorer.RootItemsGridView.SelectedRows.Count > 0 Then
                    ' The index of the first selected grid row picks the RootItemInfo from
                    ' ContactTypeListBindingSource, so row order and binding-source order must
                    ' agree.
                    Dim typeId As Integer = CType(ContactGroupExplorer.ContactTypeListBindingSource(ContactGroupExplorer.RootItemsGridView.SelectedRows(0).Index), UserInterface.Contact.ContactGroupExplorer.RootItemInfo).ContactTypeId

                    ContactGroupExplorer.GetSelected(False)
                    permissionDialog = New Client.Forms.Permission.PermissionList(typeId, Fundamentals.Enums.NodeType.ContactType, Label.GetLabelIfIsLabel(nodeText), True, -1)
                End If
            End If

            If permissionDialog IsNot Nothing Then
                permissionDialog.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the new view setting to the main contact explorer and, when present, to the one
    ''' inside FavouriteTabsHolder; a Nothing explorer or holder is skipped.
    ''' </summary>
    Public Sub UpdateViewForAllAbExplorers(ByVal newValue As Fundamentals.Model.Setting.SettingDropDownItemNew, ByVal refreshGrid As Boolean)
        If Me.ContactGroupExplorer IsNot Nothing Then Me.ContactGroupExplorer.UpdateAbExplorerView(newValue, refreshGrid)
        If Me.FavouriteTabsHolder IsNot Nothing AndAlso Me.FavouriteTabsHolder.ContactGroupExplorer IsNot Nothing Then
            Me.FavouriteTabsHolder.ContactGroupExplorer.UpdateAbExplorerView(newValue, refreshGrid)
        End If
    End Sub

    Private Sub ABShowRelatedDocumentsButtonItem_VisibleChanged(sender As Object, e As EventArgs) Handles ABShowRelatedDocumentsButtonItem.VisibleChanged
        ' Hiding the related-documents button also closes the feature ad; showing it does nothing
        ' here.
        If Not ABShowRelatedDocumentsButtonItem.Visible Then Common.MyApplication.CloseFeatureAd()
    End Sub

    ''' <summary>
    ''' Shared by MediaExplorer and OUTreeExplorer: whichever raised the event,
    ''' OUTreeExplorer.DocumentDnDStarted is set True, MouseOutOfDNTimer is started if it exists and
    ''' the flying drag control is removed. Only a sender of type OU.OUTreeExplorer also gets its
    ''' highlight style removed.
    ''' </summary>
    Private Sub OUTreeExplorer_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediaExplorer.DragLeave, OUTreeExplorer.DragLeave
        OUTreeExplorer.DocumentDnDStarted = True
        If MouseOutOfDNTimer IsNot Nothing Then
            MouseOutOfDNTimer.Enabled = True
            MouseOutOfDNTimer.Start()
        End If
        RemoveFlyingControl()
        If sender IsNot Nothing Then
            If TypeOf sender Is OU.OUTreeExplorer Then
                Dim senderClient As OU.OUTreeExplorer = TryCast(sender, OU.OUTreeExplorer)
                If senderClient IsNot Nothing Then
                    senderClient.RemoveDnDHighlightStyle()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the two overlay pieces used during drag and drop: a 32x32 transparent panel holding a
    ''' PictureBox with no image yet, and a white auto-sizing panel holding a ReflectionLabel. Both
    ''' are added to this form's Controls and brought to front at the end, the label panel last so
    ''' it sits above the image panel where they overlap.
    ''' </summary>
    Private Sub InitializeDnDFlyingControls()
        Me.DnDImagePanel = New System.Windows.Forms.Panel()
        Me.DnDPictureBox = New System.Windows.Forms.PictureBox()
        Me.DnDInfoLabelPanel = New System.Windows.Forms.Panel()
        Me.DnDInfoLabel = New DevComponents.DotNetBar.Controls.ReflectionLabel()
        Me.Controls.Add(Me.DnDInfoLabelPanel)
        Me.Controls.Add(Me.DnDImagePanel)
        Me.DnDImagePanel.BackColor = System.Drawing.Color.Transparent
        Me.DnDImagePanel.Controls.Add(Me.DnDPictureBox)
        Me.DnDImagePanel.Location = New System.Drawing.Point(133, 125)
        Me.DnDImagePanel.Name = "DnDImagePanel"
        Me.DnDImagePanel.Size = New System.Drawing.Size(32, 32)
        Me.DnDImagePanel.TabStop = False

        Me.DnDPictureBox.Image = Nothing
        Me.DnDPictureBox.Dock = DockStyle.Fill
        Me.DnDPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.DnDPictureBox.Margin = New System.Windows.Forms.Padding(0)
        Me.DnDPictureBox.Name = "DnDPictureBox"
        Me.DnDPictureBox.Size = New System.Drawing.Size(32, 32)
        ' Zoom scales whatever image is later put in the box to fit 32x32 while keeping its aspect
        ' ratio.
        Me.DnDPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.DnDPictureBox.TabStop = False

        Me.DnDInfoLabelPanel.AutoScroll = True
        Me.DnDInfoLabelPanel.AutoSize = True
        ' With AutoSize on, GrowAndShrink lets the panel resize to fit the label, so the 153x56
        ' size set below is only a starting size.
        Me.DnDInfoLabelPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DnDInfoLabelPanel.BackColor = System.Drawing.Color.White
        Me.DnDInfoLabelPanel.Controls.Add(Me.DnDInfoLabel)
        Me.DnDInfoLabelPanel.Location = New System.Drawing.Point(106, 127)
        Me.DnDInfoLabelPanel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.DnDInfoLabelPanel.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.DnDInfoLabelPanel.Name = "DnDInfoLabelPanel"
        Me.DnDInfoLabelPanel.Size = New System.Drawing.Size(153, 56)
        Me.DnDInfoLabelPanel.TabIndex = 12

        Me.DnDInfoLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DnDInfoLabel.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DnDInfoLabel.Location = New System.Drawing.Point(0, 0)
        Me.DnDInfoLabel.Margin = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.DnDInfoLabel.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.DnDInfoLabel.Name = "DnDInfoLabel"
        Me.DnDInfoLabel.ReflectionEnabled = False
        Me.DnDInfoLabel.Size = New System.Drawing.Size(151, 54)
        Me.DnDInfoLabel.TabIndex = 0
        Me.DnDInfoLabel.BackColor = System.Drawing.Color.Transparent


        Me.DnDImagePanel.BringToFront()
        Me.DnDInfoLabelPanel.BringToFront()

    End Sub
End Class
End Namespace
