' Adds several explorer features to the main form: a favourites filter dropdown on the view bar,
' the enable rules for the versions popup, help buttons and an asynchronous drop handler.
' AddFavouritesViewMenuItems builds the dropdown once. CheckFavFiewFilterVisibility then shows it
' only for suitable tree selections. Every sub-item click goes through FilterByFavoritesView,
' which turns the clicked button's name into a FavouritesListFilter and reloads the OU grid for
' the selected tree node. The drop handler awaits HDROP parsing and imports any email it yields
' into the selected node.
Imports System.Drawing
Imports System.Windows.Forms
Imports GartaNia.Fundamentals
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports System.Collections.Generic
Imports Aspose.Email.Mime.Enum
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Feature
Imports GartaNia.Client.UserInterface.OU
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports System.Threading
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.DigitalPost
Imports GartaNia.Fundamentals.Model.Alert
Imports DevComponents.AdvTree
Imports GartaNia.Client.UserInterface.OU.Search
Imports GartaNia.Client.ClientInterfaces
Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region "Favourites View"

    ''' <summary>
    ''' Hides the dropdown first and re-shows it only on a match, so no selection or any other node
    ''' type leaves it hidden; before the dropdown exists, only the view bar is repainted.
    ''' </summary>
    Public Sub CheckFavFiewFilterVisibility()
        If FavViewMenuItem IsNot Nothing Then FavViewMenuItem.Visible = False

        Dim selectedNodeBase As NodeBase = GetSelectedNode()

        If FavViewMenuItem IsNot Nothing AndAlso selectedNodeBase IsNot Nothing Then

            ' The CType to VirtualNode runs only when NodeType is Virtual because AndAlso
            ' short-circuits; evaluating the cast for other node types would throw
            ' InvalidCastException.
            If selectedNodeBase.NodeType = NodeType.Alert OrElse (selectedNodeBase.NodeType = NodeType.Virtual AndAlso CType(selectedNodeBase, VirtualNode).VirtualNodeType = VirtualNodeType.FavoritesPersonal) Then
                FavViewMenuItem.Visible = True
            End If

        End If

        If FavViewMenuItem IsNot Nothing Then FavViewMenuItem.Refresh()
        ' Update followed by Refresh repaints the bar at once, so the visibility change shows
        ' without waiting for the next paint.
        ViewBar.Update()
        ViewBar.Refresh()
    End Sub
    Public Sub AddFavouritesViewMenuItems()
        ' The Nothing guard makes repeated calls harmless, so the view bar never gets a second
        ' dropdown. Because these fields carry Handles clauses they are WithEvents, so assigning
        ' them here attaches the Click handlers below.
        If FavViewMenuItem Is Nothing Then
            FavViewMenuItem = New DevComponents.DotNetBar.ButtonItem

            ' Starts hidden; CheckFavFiewFilterVisibility decides when to show it.
            FavViewMenuItem.Visible = False
            FavViewMenuItem.ButtonStyle = eButtonStyle.ImageAndText
            FavViewMenuItem.Image = My.Resources.Filter_Options_16x16

            FavViewMenuItem.Name = "FavViewMenuItem"
            FavViewMenuItem.AutoExpandOnClick = True
            FavViewMenuItem.Text = Label.GetLabel("@GartaNiaExplorer_View")

            ViewBar.Items.Add(FavViewMenuItem)

            FavViewAllButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewAllButtonItem.Name = "FavViewAllButtonItem"
            FavViewAllButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_All")

            FavViewBusButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewBusButtonItem.Name = "FavViewBusButtonItem"
            FavViewBusButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_BusinessUnits")

            FavViewArchButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewArchButtonItem.Name = "FavViewArchButtonItem"
            FavViewArchButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_ArchiveCabinets")

            FavViewCasesButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewCasesButtonItem.Name = "FavViewCasesButtonItem"
            FavViewCasesButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_Cases")

            FavViewFoldersButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewFoldersButtonItem.Name = "FavViewFoldersButtonItem"
            FavViewFoldersButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_Folders")

            FavViewDocsButtonItem = New DevComponents.DotNetBar.ButtonItem
            FavViewDocsButtonItem.Name = "FavViewDocsButtonItem"
            FavViewDocsButtonItem.Text = Label.GetLabel("@GartaNiaExplorer_Documents")

            ' Sub-items appear in this order. Every one is a ButtonItem, which
            ' FavButtonsUncheckAll relies on.
            FavViewMenuItem.SubItems.AddRange(New BaseItem() {FavViewAllButtonItem, FavViewBusButtonItem, FavViewArchButtonItem, FavViewCasesButtonItem, FavViewFoldersButtonItem, FavViewDocsButtonItem})
        End If
    End Sub
    Public Sub FavButtonsUncheckAll()
        If FavViewMenuItem IsNot Nothing Then
            ' The For Each casts each sub-item to ButtonItem, so adding any other BaseItem type to
            ' this menu would throw InvalidCastException here.
            For Each subItem As ButtonItem In FavViewMenuItem.SubItems
                subItem.Checked = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sender must be a ButtonItem or DirectCast throws. The filter is chosen by matching the
    ''' button's Name against the names set in AddFavouritesViewMenuItems. For example, clicking the
    ''' Cases button matches "FavViewCasesButtonItem" and calls RefreshOUGrid(node, False, True,
    ''' FavouritesListFilter.Cases).
    ''' </summary>
    Public Sub FilterByFavoritesView(ByVal sender As Object)
        ' Unchecks every sub-item before checking the clicked one, so the buttons behave like a
        ' radio group.
        FavButtonsUncheckAll()

        Dim buttonItem = DirectCast(sender, ButtonItem)
        buttonItem.Checked = True

        ' Used when no name matches, so an unknown sender shows every favourite.
        Dim favListFilter = FavouritesListFilter.All

        If buttonItem.Name = FavViewAllButtonItem.Name Then
            favListFilter = FavouritesListFilter.All
        End If
        If buttonItem.Name = FavViewBusButtonItem.Name Then
            favListFilter = FavouritesListFilter.BusinessUnits
        End If
        If buttonItem.Name = FavViewArchButtonItem.Name Then
            favListFilter = FavouritesListFilter.ArchiveCabinets
        End If
        If buttonItem.Name = FavViewCasesButtonItem.Name Then
            favListFilter = FavouritesListFilter.Cases
        End If
        If buttonItem.Name = FavViewFoldersButtonItem.Name Then
            favListFilter = FavouritesListFilter.Folders
        End If
        If buttonItem.Name = FavViewDocsButtonItem.Name Then
            favListFilter = FavouritesListFilter.Documents
        End If

        ' If no tree node is selected, the check marks still change but the grid is not reloaded.
        Dim favNode As Node = OUTree.SelectedNode

        If Not favNode Is Nothing Then
            RefreshOUGrid(favNode, False, True, favListFilter)
        End If
    End Sub

    ''' <summary>
    ''' All six click handlers only forward the sender, so the filter mapping lives in
    ''' FilterByFavoritesView alone.
    ''' </summary>
    Private Sub FavViewAllButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewAllButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub
    Private Sub FavViewBusButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewBusButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub
    Private Sub FavViewArchButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewArchButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub
    Private Sub FavViewCasesButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewCasesButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub
    Private Sub FavViewFoldersButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewFoldersButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub
    Private Sub FavViewDocsButtonItem_Click(sender As Object, e As EventArgs) Handles FavViewDocsButtonItem.Click
        FilterByFavoritesView(sender)
    End Sub

#End Region

#Region "Generic Events"

    ''' <summary>
    ''' Used to refresh OrganizationBarItemsSpacing, when the visibility of
    ''' this items change
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UserMenuOrgItemContainer_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserMenuOrgItemContainer.VisibleChanged
        OrganizationBarItemsSpacing()
    End Sub
#End Region


#Region "Drag and Drop from Mail in optimization"


#End Region

#Region "Version Specific"

    ''' <summary>
    ''' Set visibility rules
    ''' </summary>
    Private Sub VersionsButtonItem_PopupOpen(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.PopupOpenEventArgs) Handles VersionsButtonItem.PopupOpen
        ' Closes any open feature ad before the popup opens.
        CloseFeatureAd()

        Dim doc As Global.GartaNia.Fundamentals.Model.Document = OUItem.GetDocument

        ' Cancelling stops the versions popup from opening when the selected item has no document.
        If doc Is Nothing Then
            e.Cancel = True
            Return
        End If

        Dim checkPermission As New Fundamentals.Model.Document.CheckPermission(doc)

        ' Upload of a new version is allowed only when neither the item nor its parent file is
        ' locked and the item is not a native document. The user must also hold checkout
        ' permission, the document must not be checked out (CheckOutToId 0) and exactly one item
        ' must be selected.
        UploadNewVersionButtonItem.Enabled = (Not OUItem.Locked AndAlso Not OUItem.ParentFileIsLocked _
                            AndAlso Not OUItem.IsNativeDocument _
                            AndAlso checkPermission.HasPermission_Document_CheckOut _
                            AndAlso checkPermission.Document.CheckOutToId = 0) _
                            And GetSelectedOUItems.Count = 1

        ' Starts from whether the multi-selection holds only documents; the branches below can
        ' only narrow this further.
        ChangeToPublishDraftRibbonButton.Enabled = ExporerMultipleSelectionContainsOnlyDocuments
        Dim canEditProperties As Boolean = Not OUItem.GetDocument.Locked AndAlso Not OUItem.GetDocument.ParentFileIsLocked

        ' Minor version 0 marks a published version. A document at 1.00 gets the convert-to-draft
        ' action, while one at 1.02 gets the publish action.
        If OUItem.MinorVersion = 0 Then
            'document is mw1.00; convert it to draft

            ChangeToPublishDraftRibbonButton.Text = Label.GetLabel("@Document_ConvertToDraft")
            ChangeToPublishDraftRibbonButton.Image = My.Resources.ConvertToDraft_32x32

            ' The permission checks run only if the button is still enabled, so an
            ' already-disabled button stays disabled.
            If ChangeToPublishDraftRibbonButton.Enabled = True Then
                ' Converting to draft also requires that the document is not checked out and is
                ' not used as a source.
                ChangeToPublishDraftRibbonButton.Enabled = checkPermission.HasPermission_VersionUnpublish AndAlso checkPermission.HasPermission_VersionDraft _
                                                           AndAlso checkPermission.Document.CheckOutToId = 0 AndAlso Not checkPermission.Document.UseAsSource
            End If

            ' Any lock on the document or its parent file disables the action, whatever the
            ' permissions allow.
            ChangeToPublishDraftRibbonButton.Enabled = ChangeToPublishDraftRibbonButton.Enabled AndAlso canEditProperties

        Else
            'document is draft; convert it to mw1.00
            ChangeToPublishDraftRibbonButton.Text = Label.GetLabel("@General_Publish")
            ChangeToPublishDraftRibbonButton.Image = My.Resources.Publish_32x32

            If ChangeToPublishDraftRibbonButton.Enabled = True Then
                ' Publishing needs both publish and view-draft permissions and no checkout;
                ' UseAsSource is not consulted in this branch.
                ChangeToPublishDraftRibbonButton.Enabled = checkPermission.HasPermission_VersionPublish AndAlso checkPermission.HasPermission_ViewDraftDocument AndAlso checkPermission.Document.CheckOutToId = 0
            End If

            ChangeToPublishDraftRibbonButton.Enabled = ChangeToPublishDraftRibbonButton.Enabled AndAlso canEditProperties

        End If

    End Sub

#End Region


#Region "Feature Ad Specific"
    ''' <summary>
    ''' Runs on the tab's Click event and shows the document summary card feature ad anchored to
    ''' that tab.
    ''' </summary>
    Private Sub SuperTabItem4_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles SuperTabItem4.Click
        ShowFeatureAd(FeatureEnum.UserPreference_DocumentSummaryCard, SuperTabItem4, Me)
    End Sub
#End Region

#Region "Search Help"

#Region "Help Button"
    Private Sub DigitalPostHelpButtonItem_Click(sender As Object, e As EventArgs) Handles DigitalPostHelpButtonItem.Click
        DigitalPostHelpButtonItemShowHelp()
    End Sub
    Private Sub DigitalPostHelpButtonItemShowHelp()
        ' Uses a fixed help topic key for the digital post distribution help.
        ShowHelp("ngDPDistribution")
    End Sub

    Private Sub SearchHelpButtonItem_Click(sender As Object, e As EventArgs) Handles SearchHelpButtonItem.Click
        ' The help topic comes from the button's own HelpPath property.
        ShowHelp(SearchHelpButtonItem.HelpPath)
    End Sub

#End Region

#End Region


#Region "AsyncDragAndDropInterfaces.IDropTarget.OnDrop Implementation Bug119661"
    ''' <summary>
    ''' A plain holder that pairs an item's Id and NodeType with its Index.
    ''' </summary>
    Private Class SelectedRow
        Public Id As Integer

        Public Type As NodeType

        Public Index As Integer
    End Class

    ''' <summary>
    ''' By forcing an async operation here it will free UI thread and will allow the DragDrop mechanism to continue and free
    ''' resources held from the pasteboard
    ''' </summary>
    Private Async Sub AsyncDropTarget_OnDrop(sender As Object, e As AsyncDragEventArgs)
        AddDnDTempoLog("ASYNCH - AsyncDropTarget_OnDrop")
        Try
            ' Only when _isAsyncOperation is set does the handler await HDROP processing;
            ' otherwise it just logs.
            If _isAsyncOperation Then
                AddDnDTempoLog("ASYNCH - Processing drop asynchronously...Async operation in progress, please wait...")

                ' Awaiting frees the UI thread while the dropped data is parsed. A Nothing result
                ' means no email was found, so nothing is imported.
                Dim droppedEmail As EmailData = Await HDROPProcessor.TryProcessHDROPData(e.Data)

                If droppedEmail IsNot Nothing Then
                    AddDnDTempoLog("ASYNCH - Display email Data")
                    AddDnDTempoLog("ASYNCH - Eml file: " & droppedEmail.FilePath)

                    ' The target is read after the await, so it is whichever tree node is selected
                    ' when processing finishes.
                    Dim targetNode As NodeBase = OUTree.GetSelectedNodeBase()
                    ImportFileFromPathDnDStyle(droppedEmail.FilePath, targetNode, False, False)
                End If
            Else
                AddDnDTempoLog("ASYNCH - Processing drop...")
            End If
        Catch ex As Exception
            AddDnDTempoLog("ASYNCH - Error processing drop " & ex.Message)
        Finally
            ' Finally closes the drag-and-drop log on every path: success, error, or the non-async
            ' branch.
            DnDTempoLogEnd(Nothing, Nothing)
        End Try
    End Sub

#End Region


End Class

#Region "SearchByMultipleLevels"


#End Region


#Region "SendByEmail Helper"

#End Region

#Region "Add Feature Ad case"

#End Region
#Region "Text Search"

#End Region


#Region "ObjectHistory"

#End Region

#Region "International File Completion Task"

#End Region

#Region "Alert Desktop"

#End Region

#Region "Select alert desktop item"

#End Region

#Region "Refresh alert desktop after refresh ribbon"

#End Region

#Region "Unsubscribe from mailing list"

#End Region

#Region "Change Alert Node to allowed type - make favorites from Alert Desktop"

#End Region

#Region "Alert Desktop Item Menu Commands"

#End Region

#Region "ApplyEnabledPropertiesToEverySubMenuDockableContainerItem for ViewBar"

#End Region

#Region "Temporary code while Alert Desktop is not fully implemented for new API"

#End Region


#Region "Utilities"
#Region "OnCurrentNode50"

#End Region

#End Region

End Namespace
