' Validates and manages the attachment rows of the e-mail import form. CheckAttachments walks the
' e-mails in DocList and builds an attachment list for each one. For the current e-mail that list
' is the bound grid list; for the others it is generated from the e-mail's own or the shared
' attachments. It runs CheckAttachment on every entry and writes the returned per-column messages
' into the grid's cell ErrorText. CheckAttachment combines the smaller checks (action chosen,
' mandatory fields, clashing new-version targets, parent location, name clash, folder type) and
' raises the shared IsEmptyMandatoryFields_Attachments flag, which CheckAttachments resets first
' and folds into IsEmptyMandatoryFields. The remaining members bind the list to the grid, set
' document or action types in bulk, and open an attachment from a temporary copy.
Imports System.ComponentModel
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.FileFolder

Partial Public Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Refresh Attachments"

    ''' <summary>
    ''' Does nothing until a current e-mail with its Email set exists; then it passes the currently
    ''' bound attachment list to ProcessAttachments along with setNeedImportTrue.
    ''' </summary>
    Private Sub RefreshAttachments(Optional ByVal setNeedImportTrue As Boolean = False)
        If Not CurrentEmail Is Nothing AndAlso Not CurrentEmail.Email Is Nothing Then
            Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject) = CurrentAttachmentDataSourceList
            ProcessAttachments(attachmentList, setNeedImportTrue)
        End If
    End Sub

#End Region

#Region "Check values"

    ''' <summary>
    ''' Returns False if any checked attachment fails. Errors from both grids are cleared and the
    ''' attachment mandatory flag is reset first, because the loop below only sets ErrorText and the
    ''' flag and never clears them, so stale marks from an earlier pass would otherwise remain.
    ''' </summary>
    Private Function CheckAttachments() As Boolean
        Dim result As Boolean = True
        ClearEmailGridErrors()
        ClearAttachmentsGridErrors()
        IsEmptyMandatoryFields_Attachments = False
        If Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
            For i As Integer = 0 To DocList.ChildItems.Count - 1
                Dim item As OutlookDocumentEmail = DocList.ChildItems.Item(i)
                Dim documentMessage As Document = item.Document
                Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject)
                ' With SaveMessageCheckBox checked, each e-mail keeps its own attachments: the
                ' current e-mail uses the grid list, so the user's edits are checked, and the
                ' others are generated from their child attachment items and their own
                ' ComposePdfObject. Unchecked, the shared AllAttachmentList is used with either
                ' the global or the item's compose object.
                If SaveMessageCheckBox.Checked Then
                    If Not CurrentEmail Is Nothing AndAlso CurrentEmail Is item Then
                        attachmentList = GetAttachmentsListFromGrid()
                    Else
                        attachmentList = GenerateAttachmentDataSourceList(item.GetTypedChildItems(Of OutlookDocumentAttachmentClass)(), item.ComposePdfObject)
                    End If
                Else
                    If UseGlobalComposePdfObject Then
                        attachmentList = GenerateAttachmentDataSourceList(AllAttachmentList, GlobalComposePdfObject)
                    Else
                        attachmentList = GenerateAttachmentDataSourceList(AllAttachmentList, item.ComposePdfObject)
                    End If
                End If
                If Not attachmentList Is Nothing AndAlso attachmentList.Count > 0 Then
                    ' Grid row j is assumed to show attachmentList(j). If the counts differ, the
                    ' mapping is unreliable and no grid checks run; e-mails not shown in the grid
                    ' are still checked.
                    If attachmentList.Count = AttachmentsDataGrid.RowCount OrElse (SaveMessageCheckBox.Checked AndAlso Not (Not CurrentEmail Is Nothing AndAlso CurrentEmail Is item)) Then
                        ' The first branch covers the list the grid displays and marks individual
                        ' cells. The second branch covers the other e-mails when messages are
                        ' saved. Those can only be flagged in the e-mail grid, and only if the
                        ' item wants its attachments imported and its Email has at least one
                        ' attachment that needs import.
                        If Not SaveMessageCheckBox.Checked OrElse (Not CurrentEmail Is Nothing AndAlso CurrentEmail Is item) Then
                            For j As Integer = 0 To attachmentList.Count - 1

                                ' Row j matches attachmentList(j) here because this branch is
                                ' reached only when the list count equals the grid row count.
                                Dim row As DataGridViewRow = AttachmentsDataGrid.Rows(j)

                                ' With ImportAttachmentsCheckBox unchecked, the rows are still
                                ' walked, but nothing is validated and result stays True for them.
                                If ImportAttachmentsCheckBox.Checked Then

                                    Dim isOk As Boolean
                                    Dim errorList As Dictionary(Of Integer, String) = CheckAttachment(documentMessage, attachmentList, attachmentList(j), isOk)
                                    If Not isOk Then
                                        result = False
                                        ' Keys are grid column indexes chosen inside
                                        ' CheckAttachment, so each message appears on the column
                                        ' it concerns.
                                        For Each columnIndex As Integer In errorList.Keys
                                            row.Cells(columnIndex).ErrorText = errorList(columnIndex)
                                        Next
                                        ' The RowCount guard keeps index i in range when the
                                        ' e-mail grid has fewer rows than DocList has items.
                                        If SaveMessageCheckBox.Checked AndAlso EmailDataGrid.RowCount > i Then
                                            EmailDataGrid.Rows(i).Cells(DisplayNameColumn.Index).ErrorText = Client.Label.GetLabel("@Outlook_UnableImportAttachments")
                                        End If
                                    End If
                                End If
                            Next
                        Else
                            If item.IsNeedImportAttachments Then
                                If item.Email.CountNeedImport > 0 Then
                                    For j As Integer = 0 To attachmentList.Count - 1
                                        Dim isOk As Boolean
                                        Dim errorList As Dictionary(Of Integer, String) = CheckAttachment(documentMessage, attachmentList, attachmentList(j), isOk)
                                        If Not isOk Then
                                            If SaveMessageCheckBox.Checked AndAlso EmailDataGrid.RowCount > i Then
                                                EmailDataGrid.Rows(i).Cells(DisplayNameColumn.Index).ErrorText = Client.Label.GetLabel("@Outlook_UnableImportAttachments")
                                            End If
                                            result = False
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
                ' Without per-e-mail saving, every e-mail uses the same shared attachment list, so
                ' it is checked once for the first item and the loop stops after i = 0.
                If Not SaveMessageCheckBox.Checked Then
                    Exit For

                End If
            Next

        End If
        ' The overall mandatory flag is true if either the main document or any attachment left a
        ' mandatory field empty.
        IsEmptyMandatoryFields = IsEmptyMandatoryFields_MainDocument OrElse IsEmptyMandatoryFields_Attachments
        AttachmentsDataGrid.RefreshGrid()
        Return result
    End Function

    ''' <summary>
    ''' Clears the error text of the five columns CheckAttachment can mark; the other columns are
    ''' left untouched.
    ''' </summary>
    Private Sub ClearAttachmentsGridErrors()
        For i As Integer = 0 To AttachmentsDataGrid.Rows.Count - 1
            Dim row As DataGridViewRow = AttachmentsDataGrid.Rows(i)
            row.Cells(DocumentNameColumn.Index).ErrorText = String.Empty
            row.Cells(SaveAttachmentColumn.Index).ErrorText = String.Empty
            row.Cells(SaveAttachmentLocationColumn.Index).ErrorText = String.Empty
            row.Cells(SaveAttachmentActionColumn.Index).ErrorText = String.Empty
            row.Cells(AttachDocTypeIdColumn.Index).ErrorText = String.Empty
        Next
    End Sub

    ''' <summary>
    ''' Returns a map from grid column index to message and sets result through ByRef. An entry
    ''' whose IsNeedImport is False gets an empty map and True. Each column keeps the first message
    ''' added to it, since later additions are guarded by ContainsKey.
    ''' </summary>
    Private Function CheckAttachment(ByVal documentMessage As Document, ByVal attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject), ByVal outlookDocumentAttachment As AttachmentDataSourceObject, ByRef result As Boolean) As Dictionary(Of Integer, String)
        Dim collection As New Dictionary(Of Integer, String)
        result = True

        If outlookDocumentAttachment.IsNeedImport Then
            If Not CanImportAttachment(outlookDocumentAttachment) Then
                collection.Add(SaveAttachmentActionColumn.Index, GartaNia.Client.Label.GetLabel("@General_CannotImportEmail"))
                result = False
            End If

            ' This is the only place that raises IsEmptyMandatoryFields_Attachments;
            ' CheckAttachments resets it before each pass.
            If Not CheckManatoryFieldsForAttachment(outlookDocumentAttachment) Then
                If Not collection.ContainsKey(AttachDocTypeIdColumn.Index) Then
                    collection.Add(AttachDocTypeIdColumn.Index, GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                End If
                IsEmptyMandatoryFields_Attachments = True
                result = False
            End If

            If Not CheckConflictsInMultipleAttachments(attachmentList, outlookDocumentAttachment) Then
                If Not collection.ContainsKey(SaveAttachmentLocationColumn.Index) Then
                    collection.Add(SaveAttachmentLocationColumn.Index, GartaNia.Client.Label.GetLabel("@General_CannotImportAttachmentsToSameDocument"))
                End If
                result = False
            End If
            ' When no message document is given, the first e-mail's Document is used instead, so
            ' attachments stored beside the e-mail still get a parent to check against.
            If documentMessage Is Nothing AndAlso (Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0) Then
                documentMessage = DirectCast(DocList.ChildItems.Item(0), OutlookDocumentEmail).Document
            End If
            ' Location, name and folder-type checks run unless the daily mail node is selected
            ' with exactly one checked node. In that case only the extension check in the ElseIf
            ' below applies.
            If Not DailyMailNodeSelected OrElse Not CheckedNodes.Count = 1 Then

                ' parentId stays 0 when no valid parent is found, and that skips all the name and
                ' folder-type checks guarded at the end of this block.
                Dim parentId As Integer = 0
                Dim parentNodeType As NodeType = Nothing
                Dim parentFolderType As FolderTypes = Nothing

                ' NewVersionToDocument needs a Document node as parent. OtherLocation needs a File
                ' or FileFolder node that is not a general archive file. Any other action type
                ' takes the parent of the message document.
                If outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                    If outlookDocumentAttachment.ParentNode Is Nothing OrElse Not TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.Document Then

                        If Not collection.ContainsKey(SaveAttachmentLocationColumn.Index) Then
                            collection.Add(SaveAttachmentLocationColumn.Index, GartaNia.Client.Label.GetLabel("@General_ParentDocumentNotSet"))
                        End If
                        result = False
                    Else
                        parentId = outlookDocumentAttachment.ParentNode.Id
                        parentNodeType = outlookDocumentAttachment.ParentNode.NodeType
                    End If

                ElseIf outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
                    If outlookDocumentAttachment.ParentNode Is Nothing OrElse (Not TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.File AndAlso Not TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder) Then

                        If Not collection.ContainsKey(SaveAttachmentLocationColumn.Index) Then
                            collection.Add(SaveAttachmentLocationColumn.Index, GartaNia.Client.Label.GetLabel("@General_ParentLocationNotSet"))
                        End If
                        result = False
                    ElseIf TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.File AndAlso DirectCast(outlookDocumentAttachment.ParentNode, GartaNia.Fundamentals.Model.Nodes.File).IsGeneralArchive Then
                        If Not collection.ContainsKey(SaveAttachmentLocationColumn.Index) Then
                            collection.Add(SaveAttachmentLocationColumn.Index, Label.GetLabel("@SKI_CannotCreateUnderGA"))
                        End If
                        result = False
                    Else
                        parentId = outlookDocumentAttachment.ParentNode.Id
                        parentNodeType = outlookDocumentAttachment.ParentNode.NodeType
                        ' Only FileFolder parents supply a folder type. File parents leave
                        ' parentFolderType at its default, so the media and e-mail folder rules
                        ' below do not fire for them.
                        If TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                            parentFolderType = (DirectCast(outlookDocumentAttachment.ParentNode, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType)
                        End If
                    End If
                ElseIf Not documentMessage Is Nothing Then
                    parentId = documentMessage.ParentId
                    parentNodeType = documentMessage.ParentType
                    ' Media is set first and EMail second, so when both kinds of folder are among
                    ' the checked nodes, EMail wins.
                    If IsMediaFolderAmongCheckedNodes() Then
                        parentFolderType = FolderTypes.Media
                    End If
                    If IsEmailFolderAmongCheckedNodes() Then
                        parentFolderType = FolderTypes.EMail
                    End If
                End If
                If parentId > 0 Then
                    'Check conflict names
                    If Not outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
                        If Not CheckNameForAttachment(outlookDocumentAttachment, parentId, parentNodeType) Then
                            If Not collection.ContainsKey(DocumentNameColumn.Index) Then

                                collection.Add(DocumentNameColumn.Index, GartaNia.Client.Label.GetLabel("@General_AnItemWithThatNameAlreadyExist"))
                            End If
                            result = False
                        End If
                        ' For example, a non-media attachment aimed at a FileFolder whose
                        ' FolderType is Media gets an error on SaveAttachmentColumn and fails.
                        If Not outlookDocumentAttachment.IsDocumentMedia AndAlso parentFolderType = FolderTypes.Media Then
                            If Not collection.ContainsKey(SaveAttachmentColumn.Index) Then
                                collection.Add(SaveAttachmentColumn.Index, GartaNia.Client.Label.GetLabel("@Gnereal_MediaFolderContentWarning"))
                            End If
                            result = False
                        End If

                        ' When the message itself is not being saved, an attachment that is not
                        ' itself an e-mail may not be placed in an EMail folder.
                        If Not SaveMessageCheckBox.Checked AndAlso Not outlookDocumentAttachment.IsEmailAttachment Then
                            If parentFolderType = FolderTypes.EMail Then
                                If Not collection.ContainsKey(SaveAttachmentColumn.Index) Then
                                    collection.Add(SaveAttachmentColumn.Index, Label.GetLabel("@EMailNotAllowedImportedToFolder"))
                                End If
                                result = False
                            End If
                        End If

                        If Not SaveMessageCheckBox.Checked AndAlso Not outlookDocumentAttachment.IsEmailAttachment Then
                            If parentFolderType = FolderTypes.EMail AndAlso outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then
                                If Not collection.ContainsKey(SaveAttachmentColumn.Index) Then
                                    collection.Add(SaveAttachmentColumn.Index, Label.GetLabel("@EMailNotAllowedImportedToFolder"))
                                End If
                                result = False
                            End If
                        End If
                    End If
                End If
            ElseIf Not Document.IsExtensionSupportedForDailyMail(outlookDocumentAttachment.Extension) Then
                If Not collection.ContainsKey(SaveAttachmentColumn.Index) Then
                    collection.Add(SaveAttachmentColumn.Index, Label.GetLabel("@General_TypeNotSupportedForDailyMail"))
                End If
                result = False
            End If
        End If
        Return collection
    End Function

    ''' <summary>
    ''' Action None is accepted only while SaveMessageCheckBox is checked; otherwise the attachment
    ''' must have an action to be importable.
    ''' </summary>
    Private Function CanImportAttachment(ByVal outlookDocumentAttachment As AttachmentDataSourceObject) As Boolean
        If Not SaveMessageCheckBox.Checked AndAlso outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.None Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' New-version attachments skip this check. For the others, the distribute permission for the
    ''' document's mail list is passed to MandatoryFieldsHelper. CheckMandatoryFields runs only if
    ''' the helper reports mandatory fields for the document type; when there are none, the check
    ''' passes.
    ''' </summary>
    Private Function CheckManatoryFieldsForAttachment(ByVal outlookDocumentAttachment As AttachmentDataSourceObject) As Boolean
        If Not outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            Dim userHasPermission As Boolean = CommonFunctions.MailListDistributePermission(outlookDocumentAttachment.Document.MailListId)
            If MandatoryFieldsHelper.CheckIfThereAreMandatoryFieldsAndFillLists(outlookDocumentAttachment.Document.DocumentTypeId, False, False, userHasPermission) Then
                If Not CheckMandatoryFields(outlookDocumentAttachment.Document) Then
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fails when another attachment in the same list is also marked for import as a new version of
    ''' a Document node with the same Id. The Is comparison skips the attachment itself. Example: if
    ''' A and B both target document Id 42, each fails when checked, so both rows are marked.
    ''' </summary>
    Private Function CheckConflictsInMultipleAttachments(ByVal attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject), ByVal outlookDocumentAttachment As AttachmentDataSourceObject) As Boolean
        If outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument AndAlso Not outlookDocumentAttachment.ParentNode Is Nothing AndAlso TypeOf outlookDocumentAttachment.ParentNode Is GartaNia.Fundamentals.Model.Nodes.Document Then
            For i As Integer = 0 To attachmentList.Count - 1
                If attachmentList(i).IsNeedImport AndAlso Not attachmentList(i) Is outlookDocumentAttachment AndAlso attachmentList(i).ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument AndAlso Not attachmentList(i).ParentNode Is Nothing AndAlso TypeOf attachmentList(i).ParentNode Is GartaNia.Fundamentals.Model.Nodes.Document Then
                    If outlookDocumentAttachment.ParentNode.Id = attachmentList(i).ParentNode.Id Then
                        Return False
                    End If
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only OtherLocation attachments are name-checked here; every other action type passes. Title
    ''' and extension are trimmed before the call, and a True return from CheckName is treated as a
    ''' name clash.
    ''' </summary>
    Private Function CheckNameForAttachment(ByVal outlookDocumentAttachment As AttachmentDataSourceObject, ByVal parentId As Integer, ByVal parentType As NodeType) As Boolean
        Dim msg As String
        If outlookDocumentAttachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.OtherLocation Then
            Dim title As String = outlookDocumentAttachment.Title.Trim
            Dim extension As String = outlookDocumentAttachment.Extension.Trim
            If OrganizationalUnit.CheckName(MyApplication.Provider, 0, parentId, NodeType.Document, parentType, title, extension, Client.Label.GetLabel("@General_CopyParamOf"), msg, "") Then
                Return False
            End If

        End If
        Return True
    End Function

#End Region

#Region "AttachmentEditButton ..."

    ''' <summary>
    ''' Edits the row under the binding cursor. Only when Edit returns True are the list refreshed
    ''' and the wizard page controls re-evaluated.
    ''' </summary>
    Private Sub AttachmentEditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttachmentEditButton.Click
        Dim doc As AttachmentDataSourceObject = TryCast(AttachmentBindingSource.Current, AttachmentDataSourceObject)
        If Not doc Is Nothing Then
            If doc.Edit() Then
                RefreshAttachments(False)
                CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' EditAll is seeded with the first row's DocumentTypeId; an empty or unbound grid does
    ''' nothing.
    ''' </summary>
    Private Sub AttachmentEditAllButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttachmentEditAllButton.Click
        Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
        If Not attachmentList Is Nothing AndAlso attachmentList.Count > 0 Then
            DocList.EditAll(True, attachmentList.Item(0).DocumentTypeId, Me)
            RefreshAttachments(False)
            CheckControlsHowToCreateDocumentWizardPage(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies the grid's document type for row i into list item i, which relies on the list order
    ''' matching the row order.
    ''' </summary>
    Private Sub Attachments_UpdateDocumentTypes()
        Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
        If Not attachmentList Is Nothing AndAlso attachmentList.Count > 0 Then
            For i As Integer = 0 To attachmentList.Count - 1
                attachmentList.Item(i).DocumentTypeId = GetDocTypeIdFromGrid(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A missing or empty list counts as uniform. Otherwise every item is compared with the first
    ''' item's type, and the loop stops at the first mismatch.
    ''' </summary>
    Private Function CheckAllAttachmentsHaveSameDocumentType() As Boolean
        Dim result As Boolean = True
        Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject) = GetAttachmentsListFromGrid()
        If Not attachmentList Is Nothing AndAlso attachmentList.Count > 0 Then
            Dim firstDocTypeId As Integer = attachmentList.Item(0).DocumentTypeId
            For i As Integer = 0 To attachmentList.Count - 1
                If Not attachmentList.Item(i).DocumentTypeId = firstDocTypeId Then
                    result = False
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The compose output items get the type only when AllAttachmentList is non-empty, because
    ''' their loop sits inside the same guard.
    ''' </summary>
    Private Sub Attachments_SetDefaultDocumentType()
        Dim docTypeId As Integer = GetDefaultDocumentTypeIdForAttachment()
        If Not AllAttachmentList Is Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each attachment In AllAttachmentList
                attachment.DocumentTypeId = docTypeId
            Next
            If Not GlobalComposePdfObject Is Nothing Then
                For Each composeOutputItem As Client.Common.ComposePdf.ComposePdfOutputItem In GlobalComposePdfObject.OutputItems
                    composeOutputItem.DocumentTypeId = docTypeId
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The daily mail default is used when that node is selected, and the normal default otherwise.
    ''' A non-positive default falls back to the first entry of DocumentTypes. If that list is also
    ''' empty, the function ends without Return, so Visual Basic returns 0.
    ''' </summary>
    Private Function GetDefaultDocumentTypeIdForAttachment() As Integer
        Dim docTypeList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType) = DocumentTypes
        Dim defaultDocTypeId As Integer
        If DailyMailNodeSelected Then
            defaultDocTypeId = DefaultDailyMailAttachmentDocumentTypeId
        Else
            defaultDocTypeId = DefaultAttachmentDocumentTypeId
        End If
        If defaultDocTypeId > 0 Then
            Return defaultDocTypeId
        ElseIf Not docTypeList Is Nothing AndAlso docTypeList.Count > 0 Then
            Return docTypeList.Item(0).DocumentTypeId
        End If
    End Function

    ''' <summary>
    ''' Sets the same action type on every attachment and then on the compose output items; nothing
    ''' happens when AllAttachmentList is empty.
    ''' </summary>
    Private Sub Attachments_SetActionType(actionType As OutlookDocumentAttachmentClass.AttachmentActionType)
        If Not AllAttachmentList Is Nothing AndAlso AllAttachmentList.Count > 0 Then
            For Each attachment In AllAttachmentList
                attachment.ActionType = actionType
            Next
            ComposePdfOutputItems_SetActionType(actionType)
        End If
    End Sub

#End Region

#Region "Open attachments"

    ''' <summary>
    ''' A bound row wraps either an Outlook attachment or a compose output item; the Outlook
    ''' attachment is checked first.
    ''' </summary>
    Private Sub ShowDocumentBarButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShowDocumentBarButton.Click
        Dim dataSourceObject As AttachmentDataSourceObject = TryCast(AttachmentBindingSource.Current, AttachmentDataSourceObject)
        If Not dataSourceObject Is Nothing Then
            If Not dataSourceObject.OutlookDocumentAttachment Is Nothing Then
                ShowOutlookDocumentAttachment(dataSourceObject.OutlookDocumentAttachment)
            ElseIf Not dataSourceObject.ComposePdfOutputItem Is Nothing Then
                dataSourceObject.ComposePdfOutputItem.ShowGeneratedDocument()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the attachment into a new folder with a GUID name, so repeated opens of the same file
    ''' name do not collide, and then opens it with Process.Start. If saving fails, the user is
    ''' told, the error is logged and tempPath is cleared, so the open step is skipped.
    ''' </summary>
    Private Sub ShowOutlookDocumentAttachment(outlookDocumentAttachment As OutlookDocumentAttachmentClass)
        Dim tempPath As String
        If Not outlookDocumentAttachment Is Nothing Then
            Try
                Dim userHomeDir As String = MyApplication.CurrentUserHomeDirectory

                Dim guidText As String = System.Guid.NewGuid.ToString
                Dim tempDir As String = System.IO.Path.Combine(userHomeDir + "\GartaNia\Read Only", guidText)
                GartaNia.Functions.File.CheckExistsOrCreateFolder(tempDir)
                tempPath = System.IO.Path.Combine(tempDir, outlookDocumentAttachment.Attachment.OutlookAttachment.FileName)

                ' Any file already at the target path is deleted before SaveAsFile writes the
                ' attachment.
                GartaNia.Functions.File.DeleteFile(tempPath, "")

                outlookDocumentAttachment.Attachment.OutlookAttachment.SaveAsFile(tempPath)

                ' For an archive member, the file opened is the extracted one beside FileLocation,
                ' not the saved copy. The archive is unzipped only when that file does not exist
                ' yet.
                If outlookDocumentAttachment.Attachment.IsPartOfArchive Then
                    Dim archivedFilePath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(outlookDocumentAttachment.Attachment.FileLocation), outlookDocumentAttachment.Attachment.ArchiveFileLocation)
                    If Not GartaNia.Functions.File.FileExists(archivedFilePath) Then
                        GartaNia.Functions.ZipForge.UnzipData(outlookDocumentAttachment.Attachment.FileLocation, Nothing, "")
                    End If
                    tempPath = archivedFilePath
                End If
            Catch ex As Exception
                tempPath = String.Empty
                MsgBox(Label.GetLabel("@General_UnableSaveAttachmentToHD"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            End Try

            Try
                If Not String.IsNullOrEmpty(tempPath) Then
                    Process.Start(tempPath)
                End If
            Catch ex As Win32Exception
                ' Native error code 1155 gets a message naming the file extension and is not
                ' logged; other Win32 errors are logged with a general message.
                If ex.NativeErrorCode = 1155 Then
                    MsgBox(Label.GetLabel("@General_YouDoNotHaveTheRightSoftware", New String() {System.IO.Path.GetExtension(tempPath)}), MsgBoxStyle.Exclamation, Label.GetLabel("@general_gartania"))
                Else
                    MsgBox(Label.GetLabel("@General_UnableOpenAttachment"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
                End If
            Catch ex As Exception
                MsgBox(Label.GetLabel("@General_UnableOpenAttachment"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            End Try
        End If
    End Sub

#End Region

#Region "Others"

    ''' <summary>
    ''' Supplies a tooltip only for the location column; the other cells keep their default.
    ''' </summary>
    Private Sub AttachmentsDataGrid_CellToolTipTextNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles AttachmentsDataGrid.CellToolTipTextNeeded
        If e.ColumnIndex = SaveAttachmentLocationColumn.Index Then
            e.ToolTipText = Client.Label.GetLabel("@general_location")
        End If
    End Sub

    ''' <summary>
    ''' Widens every non-fill column that has header text to the measured width of that text, so
    ''' headers are not cut off. Columns that are already wide enough are never narrowed.
    ''' </summary>
    Private Sub SetMinSizeForAttachmentColumns()
        For Each col As System.Windows.Forms.DataGridViewColumn In AttachmentsDataGrid.Columns
            If Not col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill AndAlso Not String.IsNullOrEmpty(col.HeaderText) Then
                Dim minWidth As Drawing.Size
                Using g As Drawing.Graphics = AttachmentsDataGrid.CreateGraphics()
                    minWidth = TextRenderer.MeasureText(g, col.HeaderText, AttachmentsDataGrid.Font)
                End Using
                If col.Width < minWidth.Width Then
                    col.Width = minWidth.Width
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the list bound to AttachmentBindingSource, that is, the list the grid shows and
    ''' edits; DirectCast gives Nothing while nothing is bound.
    ''' </summary>
    Private Function GetAttachmentsListFromGrid() As GartaNiaObjectList(Of AttachmentDataSourceObject)
        Return DirectCast(AttachmentBindingSource.DataSource, GartaNiaObjectList(Of AttachmentDataSourceObject))
    End Function

    ''' <summary>
    ''' Builds the list from the shared AllAttachmentList and GlobalComposePdfObject, not from the
    ''' grid, and runs ProcessAttachments without forcing IsNeedImport to True.
    ''' </summary>
    Private Sub SetIsNeedImportForAllAttachments()
        Dim attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject) = GenerateAttachmentDataSourceList(AllAttachmentList, GlobalComposePdfObject)
        ProcessAttachments(attachmentList, False)
    End Sub

    Private Function HasArchiveItems(ByVal attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject)) As Boolean
        Dim hasArvhiveItems As Boolean = False
        If Not attachmentList Is Nothing Then
            For Each item As AttachmentDataSourceObject In attachmentList
                If item.IsPartOfArchive Then
                    hasArvhiveItems = True
                    Exit For
                End If
            Next
        End If
        Return hasArvhiveItems
    End Function

    ''' <summary>
    ''' AttachmentsTypeColumn is set to width 50 when any item belongs to an archive. The list is
    ''' then bound, and the action and document type sources are loaded before
    ''' Attachments_UpdateDocumentTypes copies each row's grid value back into the list. The
    ''' mandatory-field check and cell states follow.
    ''' </summary>
    Private Sub FillAttachmentsGrid(ByVal attachmentList As GartaNiaObjectList(Of AttachmentDataSourceObject))
        If HasArchiveItems(attachmentList) Then
            AttachmentsTypeColumn.Width = 50
        End If
        AttachmentsDataGrid.AutoGenerateColumns = False
        ' The grid is detached before the binding source receives the new list and then
        ' reattached, so it rebinds to the new rows.
        AttachmentsDataGrid.DataSource = Nothing
        AttachmentBindingSource.DataSource = attachmentList
        AttachmentsDataGrid.DataSource = AttachmentBindingSource

        AttachmentsDataGrid.CheckMarkAllCheckBox()
        LoadAttachmentActionTypes()
        LoadDocumentTypes()
        Attachments_UpdateDocumentTypes()
        AttachmentsDataGrid.RefreshGrid()
        CheckIfMandatoryFieldOk(True)
        SetAttachmentsGridCellsStates()
    End Sub


#End Region

End Class
