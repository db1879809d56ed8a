' Runs the explorer's ribbon commands for check-in, check-out, undo check-out, version history,
' uploading a new version and publishing or converting to draft, and shows the check-in and
' signing dialogs. Each click handler tests the possible views in a fixed order (OU tree, daily
' mail, media, hierarchy item, focused search grid, start-page most-recently-used list) and acts
' only for the first match. It then either hands a Job to Menu.ContextMenu.Runtime or fills an
' ActionBase and runs it through ActionModel.Action. Most branches read the shared OUItem
' selection and OUTree. After a check-in dialog closes with OK, the dialog methods call
' UpdateAfterCheckIn and refresh any visible multiple-document host.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.Forms.GartaNiaExplorerHelpers
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.ActionModel

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable


#Region "Member Declarations"
#End Region

#Region "Event Handlers"
  Private Sub CheckInButtonItem_Click(sender As Object, e As EventArgs) Handles CheckInButtonItem.Click, Media_CheckInButton.Click

        ' Store validation is tried only when the directory is not yet marked validated, and the
        ' handler stops if that validation returns False. No explorer branch runs in that case.
        If Not My.Application.IsDirectoryValidated AndAlso Not My.Application.ValidateDocumentStore Then Exit Sub

        ' =================================================================
        ' Different document/mediaimage explorers get different handling
        ' =================================================================

        Dim actionHolder As ActionBase
        ' Branch order decides which view handles the click: the first view that matches wins.
        ' Reordering these tests would send the check-in to a different explorer when several are
        ' visible.
        If IsOUExplorerSelected Then

            Dim jobValue As Job = Job.DocumentCheckIn
            Dim Id As Integer = OUItem.Id
            Dim TypeNode As NodeType = OUItem.Type
            Dim ParentId As Integer = OUItem.ParentId

            ' The Runtime menu receives the id, type, parent and name of the selection, together
            ' with the tree, its selected node and the explorer to refresh. Runtime then carries
            ' out the DocumentCheckIn job itself.
            Dim cm As New Menu.ContextMenu.Runtime(jobValue, Id, TypeNode, ParentId, OUTree, CurrentOUTreeExplorer, ActionModel.Action.OpenerType.FromTree, OUTree.SelectedNode, OUItem.ParentType, OUItem.ItemName)

            cm.Execute()

        ElseIf Me.IsDailyMailExplorerSelected() Then

            Dim jobValue As Job = Job.DocumentCheckIn
            Dim Id As Integer = OUItem.Id
            Dim TypeNode As NodeType = OUItem.Type
            Dim ParentId As Integer = OUItem.ParentId

            ' Built the same way as the OU branch, with the same OUTree and OUItem. Only the
            ' explorer differs, so DailyMailExplorer is the one acted on.
            Dim cm As New Menu.ContextMenu.Runtime(jobValue, Id, TypeNode, ParentId, OUTree, DailyMailExplorer, ActionModel.Action.OpenerType.FromTree, OUTree.SelectedNode, OUItem.ParentType, OUItem.ItemName)

            cm.Execute()
        ElseIf IsMediaExplorerSelected() Then
            ' The media view skips the context menu. It fills a DocumentAction from the selected
            ' media item through GetActionBaseFromMediaItem and executes it directly.
            actionHolder = New ActionModel.DocumentAction(Nothing)
            actionHolder.Job = Job.DocumentCheckIn
            actionHolder = GetActionBaseFromMediaItem(actionHolder)
            Dim action As ActionModel.Action = New ActionModel.Action(actionHolder)
            action.Execute()

            ' The ribbon buttons are re-evaluated for the media selection because its check-in
            ' state has just changed.
            CheckRibbonButtons(MediaExplorer, MediaExplorer.SelectedItem)


        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            ' VisibleTree can be Nothing. In that case no node is passed and the Runtime menu
            ' receives a Nothing tree.
            Dim selectedNode As DevComponents.AdvTree.Node = Nothing
            Dim selectedTree As UI.GartaniaTreeView.GartaniaTreeView = Me.VisibleTree
            If selectedTree IsNot Nothing Then
                selectedNode = selectedTree.SelectedNode
            End If
            Dim cm As New Menu.ContextMenu.Runtime(Job.DocumentCheckIn, OUItem.Id, OUItem.Type, OUItem.ParentId, selectedTree, CurrentHierarchyItemExplorer, ActionModel.Action.OpenerType.FromTree, selectedNode, OUItem.ParentType, OUItem.ItemName)

            cm.Execute()
        ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And OUItem IsNot Nothing Then
            ' Search results have no tree, so both the tree and the selected node are passed as
            ' Nothing, and the grid acts as the explorer.
            Dim cm As New Menu.ContextMenu.Runtime(Job.DocumentCheckIn, OUItem.Id, OUItem.Type, OUItem.ParentId, Nothing, _ListSearchResults, ActionModel.Action.OpenerType.FromTree, Nothing, OUItem.ParentType, OUItem.ItemName)

            cm.Execute()

        'required to handle checkin info from MRUDocuments Tree
        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
            ' A selection in the most-recently-used list is checked in as NodeType.Agenda, using
            ' its RecordId and parent data. The click is ignored when no row is selected.
            Dim selectedDocument As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = StartUpPage.MostRecentlyUsedDocument.SelectedDocument
            If selectedDocument Is Nothing Then Exit Sub
            Dim cm As New Menu.ContextMenu.Runtime(Job.DocumentCheckIn, selectedDocument.RecordId, NodeType.Agenda, selectedDocument.ParentId, OUTree, StartUpPage.MostRecentlyUsedDocument, ActionModel.Action.OpenerType.FromTree, OUTree.SelectedNode, selectedDocument.ParentType, selectedDocument.DisplayName)

            cm.Execute()

        End If

    End Sub

    ''' <summary>
    ''' The dispatch is the same as for check-in, but every branch ends in Document_CheckOut with
    ''' False as the last argument.
    ''' </summary>
    Private Sub CheckOutButtonItem_Click(sender As Object, e As EventArgs) Handles CheckOutButtonItem.Click, Media_CheckOutButton.Click

        ' =================================================================
        ' Different document/mediaimage explorers get different handling
        ' =================================================================
        If ((CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible) Or (StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive)) AndAlso OUItem IsNot Nothing Then
            ' Reached when the OU tree explorer is visible or the most-recently-used list is
            ' active and an OUItem exists. The store validation here is short-circuited in the
            ' same way as in check-in.
            If My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore Then
                'Document_CheckOut takes OpenerExplorer as ExplorerBase since it can come from MRU too
                Dim OpenerExplorer As ExplorerBase = Nothing
                ' The OU explorer wins over the most-recently-used list when both qualify. That
                ' list is passed as the opener only when the OU explorer is hidden.
                If (CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer.Visible) Then
                    OpenerExplorer = CurrentOUTreeExplorer
                ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                    OpenerExplorer = StartUpPage.MostRecentlyUsedDocument
                End If
                Document_CheckOut(OUItem, OUTree, OpenerExplorer, False)
            End If
        ElseIf DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible Then
            If My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore Then
                Document_CheckOut(OUItem, OUTree, DailyMailExplorer, False)
            End If
        ElseIf IsMediaExplorerSelected() Then
            ' This branch and the ones below it call Document_CheckOut without the store
            ' validation that the first two branches perform.
            Document_CheckOut(MediaExplorer.SelectedItem, OUTree, MediaExplorer, False)
        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            Document_CheckOut(OUItem, VisibleTree, CurrentHierarchyItemExplorer, False)
        ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And OUItem IsNot Nothing Then
            Document_CheckOut(OUItem, Nothing, _ListSearchResults, False)
        End If

    End Sub

    ''' <summary>
    ''' Builds a cancel-check-out action for the given item, tree and explorer and executes it at
    ''' once.
    ''' </summary>
    Private Function Document_UndoCheckOut(OUItem As OUItem, tree As UI.GartaniaTreeView.GartaniaTreeView, explorer As ExplorerBase) As DialogResult

        Dim actionHolder As ActionBase = New ActionModel.DocumentAction(Nothing)

        ' A check-out held by the current user is cancelled normally. A check-out held by any
        ' other user, for example id 7 when the provider's UserId is 3, uses the forceful cancel
        ' job.
        If OUItem.CheckedOutToUserId = My.MyApplication.Provider.UserId Then
            actionHolder.Job = Job.DocumentCancelCheckOut
        Else
            actionHolder.Job = Job.DocumentCancelCheckOutForceful
        End If
        actionHolder.Tree = tree
        actionHolder.Explorer = explorer
        actionHolder.OpenerType = ActionModel.Action.OpenerType.FromTree
        actionHolder.Id = OUItem.Id
        actionHolder.Type = OUItem.Type
        actionHolder.Name = OUItem.ItemName
        actionHolder.ParentId = OUItem.ParentId
        actionHolder.ParentType = OUItem.ParentType

        Dim action As ActionModel.Action = New ActionModel.Action(actionHolder)
        action.Execute()
    End Function

    ''' <summary>
    ''' Opens version history for the current selection. Every branch creates a DocumentVersion, and
    ''' a source-specific helper fills in the item's identity.
    ''' </summary>
    Private Sub VersionsFormButtonItem_Click(sender As Object, e As EventArgs) Handles VersionsFormButtonItem.Click, Media_VersionsFormButton.Click

        Dim actionHolder As ActionBase = Nothing
        If IsOUExplorerSelected() OrElse IsDailyMailExplorerSelected() Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromOUItem(actionHolder)
        ElseIf IsMediaExplorerSelected() Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromMediaItem(actionHolder)
        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromJournalItem(actionHolder)
        ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And OUItem IsNot Nothing Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromListSearchResults(actionHolder)
        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromMruDocument(actionHolder)
        End If

        ' actionHolder stays Nothing when no view matched, so the click does nothing.
        If actionHolder IsNot Nothing Then
            actionHolder.Job = Job.DocumentVersions
            ' The lock flags come from OUItem, the shared selection, whichever source filled the
            ' action.
            CType(actionHolder, ActionModel.DocumentVersion).DocumentIsLocked = OUItem.Locked
            CType(actionHolder, ActionModel.DocumentVersion).ParentFileIsLocked = OUItem.ParentFileIsLocked
            Dim action As ActionModel.Action = New ActionModel.Action(actionHolder)
            action.Execute()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same source selection as VersionsFormButtonItem_Click and differs only in the
    ''' DocumentUploadNewVersion job.
    ''' </summary>
    Private Sub UploadNewVersionButtonItem_Click(sender As Object, e As EventArgs) Handles UploadNewVersionButtonItem.Click, Media_UploadNewVersionButton.Click

        Dim actionHolder As ActionBase = Nothing
        If IsOUExplorerSelected() OrElse IsDailyMailExplorerSelected() Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromOUItem(actionHolder)
        ElseIf IsMediaExplorerSelected() Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromMediaItem(actionHolder)
        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromJournalItem(actionHolder)
        ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And OUItem IsNot Nothing Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromListSearchResults(actionHolder)
        ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
            actionHolder = New ActionModel.DocumentVersion()
            actionHolder = GetActionBaseFromMruDocument(actionHolder)
        End If

        If actionHolder IsNot Nothing Then
            actionHolder.Job = Job.DocumentUploadNewVersion
            CType(actionHolder, ActionModel.DocumentVersion).DocumentIsLocked = OUItem.Locked
            CType(actionHolder, ActionModel.DocumentVersion).ParentFileIsLocked = OUItem.ParentFileIsLocked
            Dim action As ActionModel.Action = New ActionModel.Action(actionHolder)
            action.Execute()
        End If

    End Sub

    ''' <summary>
    ''' One handler serves three buttons. For each selected item it builds a DocumentVersion and
    ''' sets either the publish job or the convert-to-draft job.
    ''' </summary>
    Private Sub ConvertToPublishDraftRibbonButton_Click(sender As Object, e As EventArgs) Handles ChangeToPublishDraftRibbonButton.Click, PublishVersionRibbonButton.Click, Media_ChangeToPublishDraftButton.Click

        Dim actionHolder As ActionBase = Nothing
        ' GetSelectedOUItems returning Nothing skips the whole handler, including the wait cursor.
        Dim selectedItems As List(Of OUItem) = GetSelectedOUItems()

        If selectedItems IsNot Nothing Then
            Try
                ' The wait cursor is reset in Finally, so the cursor recovers even if one item's
                ' action throws partway through the list.
                Me.Cursor = Cursors.WaitCursor
                For Each item As OUItem In selectedItems
                    ' The active view is tested again for every item. Each item goes to the
                    ' overload of the helper that takes that item, so every selected document gets
                    ' its own action.
                    If IsOUExplorerSelected() OrElse IsDailyMailExplorerSelected() Then
                        actionHolder = New ActionModel.DocumentVersion()
                        actionHolder = GetActionBaseFromOUItem(actionHolder, item)
                    ElseIf IsMediaExplorerSelected() Then
                        actionHolder = New ActionModel.DocumentVersion()
                        actionHolder = GetActionBaseFromMediaItem(actionHolder, item)
                    ElseIf IsHierarchyItemExplorerSelected AndAlso selectedItems IsNot Nothing Then
                        actionHolder = New ActionModel.DocumentVersion()
                        actionHolder = GetActionBaseFromJournalItem(actionHolder, item)
                    ElseIf (_ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused) And item IsNot Nothing Then
                        actionHolder = New ActionModel.DocumentVersion()
                        actionHolder = GetActionBaseFromListSearchResults(actionHolder, item)
                    ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive AndAlso StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                        actionHolder = New ActionModel.DocumentVersion()
                        actionHolder = GetActionBaseFromMruDocument(actionHolder)
                    End If

                    If actionHolder IsNot Nothing Then
                        ' PublishVersionRibbonButton always publishes. For the other two buttons
                        ' the displayed text decides: a text equal to the
                        ' "@Document_ConvertToDraft" label gives convert-to-draft, and any other
                        ' text publishes.
                        If sender Is PublishVersionRibbonButton Then
                            actionHolder.Job = Job.DocumentPublishVersion
                        ElseIf CType(sender, GartaNiaRibbonButton).Text = Label.GetLabel("@Document_ConvertToDraft") Then
                            actionHolder.Job = Job.DocumentConvertToDraft
                        Else
                            actionHolder.Job = Job.DocumentPublishVersion
                        End If
                        ' The lock flags come from the current loop item, unlike the version and
                        ' upload handlers, which read OUItem.
                        CType(actionHolder, ActionModel.DocumentVersion).DocumentIsLocked = item.Locked
                        CType(actionHolder, ActionModel.DocumentVersion).ParentFileIsLocked = item.ParentFileIsLocked
                        Dim action As ActionModel.Action = New ActionModel.Action(actionHolder)
                        action.Execute()
                    End If
                Next
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

#End Region

#Region "Dialogs"
    ''' <summary>
    ''' Picks the check-in dialog from the CheckInDialogType setting's system value. A value of
    ''' 10017 uses the metaform designer; any other value uses the CheckInUndoCheckOut form.
    ''' </summary>
    Public Overrides Sub ShowCheckInDialog(document As Fundamentals.Model.Document)

        Dim result As DialogResult
        If CInt(CType(Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.CheckInDialogType).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.System)) = 10017 Then
            ' ShowMetaformCheckInDialog returns Cancel without opening anything when the same
            ' document is already open there.
            result = ShowMetaformCheckInDialog(document)
            If result = DialogResult.OK Then
                UpdateAfterCheckIn(document)
                ' After a successful check-in, a visible multiple-document host refreshes the
                ' explorer showing this document id, so that view reflects the new state.
                If Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing AndAlso Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible Then
                    Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindAndRefreshDocumentsExplorerByDocumentId(document.Id)
                End If
            End If
        ElseIf Not ActionModel.DocumentAction.ExistsDialogWithTheSameDocument(document.Id) Then
            ' The form gets a cloned provider. The clone is disposed as soon as the form is
            ' constructed, before the form is shown.
            Dim provider As Fundamentals.Model.Providers.WebService.Provider = Common.MyApplication.Provider.Clone()
            Dim checkInForm As New Client.Forms.CheckInUndoCheckOut(document, Job.DocumentCheckIn, provider, IsAgendaExplorerActive, False)
            If provider IsNot Nothing Then
                provider.Dispose()
            End If
            provider = Nothing
            checkInForm.TopMost = True

            Dim owner As Form
            ' Template documents are owned by the template explorer. If that explorer is Nothing,
            ' the modal dialog opens without an owner.
            If document.Type = DocumentType.Template Then
                owner = My.Application.TemplateExplorer
            Else
                owner = Me
            End If

            ' The preview form is hidden before the modal check-in form opens.
            CommonFunctions.HidePreviewForm()
            If owner IsNot Nothing Then
                result = checkInForm.ShowDialog(owner)
            Else
                result = checkInForm.ShowDialog()
            End If

            ' Any feedback message from the form is shown whatever the dialog result was.
            If Not String.IsNullOrEmpty(checkInForm.FeedBackMessage) Then
                MyBase.MsgBox(checkInForm.FeedBackMessage, MsgBoxStyle.OkOnly, Nothing, Nothing)
            End If

            ' The user chose to undo the edit instead (the dialog's undo check-out).
            If result = DialogResult.Abort AndAlso OUItem IsNot Nothing AndAlso OUItem.Id = document.Id Then Document_UndoCheckOut(OUItem, OUTree, CurrentOUTreeExplorer)

            If result = DialogResult.OK Then
                ' The parameter is replaced by the form's Document, so the update and the refresh
                ' below use the document as the form left it.
                document = checkInForm.Document
                UpdateAfterCheckIn(document)
                If Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing AndAlso Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible Then
                    Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindAndRefreshDocumentsExplorerByDocumentId(document.Id)
                End If
            End If
            ' The form is disposed only on this path. The metaform path disposes its designer in
            ' its own Finally block.
            checkInForm.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Reloads the document by id through a cloned provider, picks the signing job from
    ''' signingType, runs it, then calls UpdateAfterCheckIn.
    ''' </summary>
    Public Overrides Sub ShowSigningFormDialog(document As Fundamentals.Model.Document, apiMessage As String, signingType As SigningEnums.SigningType)

        CommonFunctions.HidePreviewForm()
        Dim documentAction As New ActionModel.DocumentAction(Nothing)
        Dim provider As Fundamentals.Model.Providers.WebService.Provider = Common.MyApplication.Provider.Clone()
        ' All seven load flags are False. The provider clone is disposed right after this load, so
        ' nothing after this line uses it.
        documentAction.Document = Fundamentals.Model.Document.LoadById(provider, document.Id, False, False, False, False, False, False, False)
        If provider IsNot Nothing Then
            provider.Dispose()
        End If
        provider = Nothing

        ' A signingType that matches none of the three cases leaves documentAction.Job at its
        ' default before Execute.
        Select Case signingType
            Case SigningEnums.SigningType.Qualified
                documentAction.Job = Job.DocumentSignQualified
            Case SigningEnums.SigningType.Advanced
                documentAction.Job = Job.DocumentSignAdvanced
            Case SigningEnums.SigningType.Simple
                documentAction.Job = Job.DocumentSignSimple
        End Select

        documentAction.Execute()
        ' UpdateAfterCheckIn receives the document passed in, not the freshly loaded copy held by
        ' documentAction.
        UpdateAfterCheckIn(document)

    End Sub

    Private Function ShowMetaformCheckInDialog(document As Fundamentals.Model.Document) As DialogResult

        Dim checkInFormDesign As DocumentCheckInFormDesign = Nothing
        ' The duplicate-open key joins id, number and title with no separator. For example, id 42,
        ' number "A-7" and title "Memo" give "42A-7Memo".
        Dim documentKey As String = document.Id.ToString() & document.Number & document.Title
        Dim metaForm As Fundamentals.Model.MetaForms.Form
        Dim result As DialogResult

        ' A key that is already registered means this document's check-in designer is already
        ' open, so Cancel is returned and no second one opens.
        If DocumentCheckInFormDesign.IsDocumentOpened(documentKey) Then
            Return DialogResult.Cancel
        End If

        ' The metaform to show comes from the document type's CheckInDesignId, read through
        ' DocumentType(True).
        metaForm = Fundamentals.Model.MetaForms.Form.LoadById(Common.MyApplication.Provider, document.DocumentType(True).CheckInDesignId)
        ' Cancel is the default, so it is the result whenever the designer does not return its own
        ' result.
        result = DialogResult.Cancel
        Try
            checkInFormDesign = New DocumentCheckInFormDesign(document, metaForm, NewModelFormDesignBase.OpenFormMode.Edit, False, False)
            checkInFormDesign.NeedSaveDocument = True
            checkInFormDesign.DiscardAnotherUserChanges = True
            checkInFormDesign.IsOpenedFromAgendaTab = False
            checkInFormDesign.IsAgendaExplorerActive = IsAgendaExplorerActive
            ' The key is registered just before opening, and Finally removes it. A failure while
            ' opening therefore still frees the document for a later attempt.
            DocumentCheckInFormDesign.AddDocument(documentKey)

            ' The designer is opened under the explorer's parent form when there is one, and
            ' without an owner otherwise.
            If Me.ParentForm IsNot Nothing Then
                result = CommonFunctions.OpenGartaniaObjectDocument("Document_" & document.Id.ToString(), checkInFormDesign, "", Me.ParentForm)
            Else
                result = CommonFunctions.OpenGartaniaObjectDocument("Document_" & document.Id.ToString(), checkInFormDesign, "", Nothing)
            End If
        Finally
            ' The key is removed and the designer disposed in every case. The return value is the
            ' only thing left of the dialog after this point.
            DocumentCheckInFormDesign.RemoveDocument(documentKey)
            If checkInFormDesign IsNot Nothing Then
                checkInFormDesign.Dispose()
                checkInFormDesign = Nothing
            End If
        End Try

        Return result

    End Function
#End Region

End Class
End Namespace
