' Handles part of the e-mail import form: deciding whether parts found on imported documents
' should be copied to their parent file, keeping the checked tree nodes in sync, and managing
' compose-PDF objects. A compose-PDF object is either global, built from AllAttachmentList, or one
' per e-mail, built from that e-mail's attachments. CurrentComposePdfObject chooses between them
' from the save-message checkbox and the number of e-mails. After the compose dialog is edited,
' output items are copied across so the global and per-email objects match by Id. Action types are
' then adjusted for every object.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Gartania.AsposeFunctions
Imports GartaNia.Client.Common.ImportOutlookMessages
Imports GartaNia.Client.Report
Imports GartaNia.Client.UserInterface
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Functions

Partial Public Class ImportEMail
    Inherits GartaNia.Client.UserInterface.BaseClasses.SimpleFormBase

#Region "Fields & Properties"

#Region "Parts to Parent file"

    ''' <summary>
    ''' Walks the checked nodes, skipping daily-mail nodes and NoArchiveFolder nodes. For each
    ''' remaining node it first runs UpdateParentForAllDocuments, then scans every e-mail in
    ''' DocList. The first e-mail that needs asking shows a yes/no box: Yes returns CopyAll and No
    ''' returns NoCopy. The answer ends the whole loop. With no qualifying node, no e-mail needing a
    ''' question, or an error, the result is NoCopy.
    ''' </summary>
    Private Function GetTypeOfCopyPartsToParentFile() As Part.CopyPartsFromDocumentToParentFile
        Track("GetTypeOfCopyPartsToParentFile - ENTER")

        Try
            For Each n As NodeBase In CheckedNodes
                If Not n.IsDailyMailNode AndAlso n.NodeKind <> NodeKind.NoArchiveFolder Then
                    UpdateParentForAllDocuments(n, False)

                    Try
                        Dim needAsk As Boolean = False
                        If Not DocList Is Nothing AndAlso Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
                            For i As Integer = 0 To DocList.ChildItems.Count - 1
                                ' TryCast gives Nothing for items that are not
                                ' OutlookDocumentEmail, and GetNeedAskAboutCopyParts returns False
                                ' for Nothing, so such items are passed over.
                                Dim d As OutlookDocumentEmail = TryCast(DocList.ChildItems(i), OutlookDocumentEmail)
                                needAsk = GetNeedAskAboutCopyParts(d)
                                If needAsk Then Exit For
                            Next
                        End If

                        If needAsk Then
                            Dim msg As String = GetLabel("@SKI_NewPartiesDetected")
                            If MsgBox(msg, MsgBoxStyle.YesNo, GetLabel("@general_gartania")) = MsgBoxResult.Yes Then
                                Return Part.CopyPartsFromDocumentToParentFile.CopyAll
                            Else
                                Return Part.CopyPartsFromDocumentToParentFile.NoCopy
                            End If
                        End If
                    Catch ex As Exception
                        ' An error in one node's scan is logged, and the loop moves on to the next
                        ' node; the outer catch only writes a trace line.
                        ExceptionHandle(ex, True)
                    End Try
                End If
            Next
        Catch ex As Exception
            Track("GetTypeOfCopyPartsToParentFile.Error: " + ex.ToString)
        End Try

        Return Part.CopyPartsFromDocumentToParentFile.NoCopy
    End Function

    ''' <summary>
    ''' Returns True as soon as one document (the e-mail's own, or an attachment marked for import)
    ''' reports that the question about copying parts is needed. Each check works on a cloned
    ''' document after custom data and parts are created, and it needs a parent file resolved on the
    ''' clone.
    ''' </summary>
    Private Function GetNeedAskAboutCopyParts(documentEmail As OutlookDocumentEmail) As Boolean
        ' An e-mail with no document behind it never needs the question.
        If documentEmail Is Nothing OrElse documentEmail.Item(False) Is Nothing Then Return False

        ' The e-mail's own document is checked only when its location saves the message; otherwise
        ' only attachments count.
        If Not documentEmail.Location Is Nothing AndAlso documentEmail.Location.IsSaveMessage Then
            ' The clone is taken before CreateCustomDataAndParts runs on the e-mail's document
            ' itself, unlike the attachment branch, which builds them on the clone.
            Dim cloneDoc As Fundamentals.Model.Document = documentEmail.Item(False).CloneDocument()
            Dim form As MetaForms.Form = MetaFormCache.MetaForm(MyApplication.Provider, documentEmail.Item(False).DocumentType.DesignId)
            Fundamentals.Model.Document.CreateCustomDataAndParts(MyApplication.Provider, documentEmail.Item(False), documentEmail.Item(False).CustomData, form)

            ' A document can carry a FileId whose File object is not loaded. The file is then
            ' looked up in ImportWizardCache. A miss is logged without throwing, and the check
            ' below is skipped because File stays Nothing.
            If cloneDoc.FileId > 0 AndAlso cloneDoc.FileGetWithotLoad Is Nothing Then
                Dim pFile As Fundamentals.Model.File = ImportWizardCache.GetTargetFileById(cloneDoc.FileId)
                If pFile Is Nothing Then
                    ExceptionHandle(String.Format("Null reference for parent file with FileId {0}", cloneDoc.FileId), False)
                Else
                    cloneDoc.File = pFile
                End If
            End If
            If Not cloneDoc.File Is Nothing AndAlso MandatoryFieldsHelper.GetNecessityAskAboutCopyPartsToParentFile(cloneDoc, cloneDoc.Parts) Then
                Return True
            End If
        End If

        ' Only attachments flagged IsNeedImport are considered; an attachment with no document is
        ' skipped.
        For Each item As OutlookDocumentAttachmentClass In documentEmail.ChildItems
            If item.Attachment.IsNeedImport Then
                Dim a As Fundamentals.Model.Document = item.Item(True)
                If Not a Is Nothing Then
                    Dim cloneDoc As Fundamentals.Model.Document = a.CloneDocument()
                    Dim form As MetaForms.Form = MetaFormCache.MetaForm(MyApplication.Provider, cloneDoc.DocumentType.DesignId)
                    Fundamentals.Model.Document.CreateCustomDataAndParts(MyApplication.Provider, cloneDoc, cloneDoc.CustomData, form)
                    If cloneDoc.FileId > 0 AndAlso cloneDoc.FileGetWithotLoad Is Nothing Then
                        Dim pFile As Fundamentals.Model.File = ImportWizardCache.GetTargetFileById(cloneDoc.FileId)
                        If pFile Is Nothing Then
                            ExceptionHandle(String.Format("Null reference for parent file with FileId {0}", cloneDoc.FileId), False)
                        Else
                            cloneDoc.File = pFile
                        End If
                    End If
                    ' This branch tests FileGetWithotLoad rather than File for the resolved
                    ' parent.
                    If Not cloneDoc.FileGetWithotLoad Is Nothing AndAlso MandatoryFieldsHelper.GetNecessityAskAboutCopyPartsToParentFile(cloneDoc, cloneDoc.Parts) Then
                        Return True
                    End If
                End If
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Sends the exception to the Outlook log through the application provider, passing on whether
    ''' it was already caught.
    ''' </summary>
    Public Shared Sub ExceptionHandle(ex As Exception, isTryCatched As Boolean)
        Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex, isTryCatched)
    End Sub

    ''' <summary>
    ''' Wraps a text message in a new Exception for the same log; a null or empty message logs
    ''' nothing.
    ''' </summary>
    Public Shared Sub ExceptionHandle(exceptionMessage As String, isTryCatched As Boolean)
        If Not String.IsNullOrEmpty(exceptionMessage) Then
            Dim ex As New Exception(exceptionMessage)
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex, isTryCatched)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds CheckedNodes from the tree's checked nodes, comparing by reference so the same node
    ''' object is added once, then refreshes dependent state.
    ''' </summary>
    Private Sub TreeControl_SelectionChanged() Handles TreeControl.SelectionChanged
        CheckedNodes.Clear()
        For Each node As NodeBase In TreeControl.CheckedNodes
            If CheckedNodes.Where(Function(a) a Is node).Count = 0 Then CheckedNodes.Add(node)
        Next
        UpdateAfterTreeNodeSelectionChanged()
    End Sub

    Private Sub UpdateAfterTreeNodeSelectionChanged()
        ' Saving the message is turned off whenever a media folder is among the checked nodes.
        DocList.IsSaveMessage = Not IsMediaFolderAmongCheckedNodes()
        UpdateButtons()
    End Sub

    Public Sub ClearFileTreeViewSelection()
        TreeControl.ClearFileTreeViewSelection()
        UpdateButtons()
    End Sub

#Region "Compose PdfObjects"

    ''' <summary>
    ''' Set after the first compose-PDF use so the feature is tracked once per form instance.
    ''' </summary>
    Private Property ComposePdfFeatureTrackingIsAdded As Boolean

    ''' <summary>
    ''' The shared global object is used only when the save-message box is unchecked and DocList
    ''' holds more than one e-mail. For example, three e-mails with the box unchecked use the global
    ''' object; one e-mail, or any count with the box checked, uses the current e-mail's own object.
    ''' </summary>
    Private ReadOnly Property UseGlobalComposePdfObject As Boolean
        Get
            If SaveMessageCheckBox.Checked Then Return False
            Return DocList.ChildItems.Count > 1
        End Get
    End Property

    ''' <summary>
    ''' In per-email mode the object is created lazily from the current e-mail's attachments and
    ''' kept on that e-mail. With no current e-mail the getter ends without a Return and yields
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property CurrentComposePdfObject() As ComposePdf.ComposePdfOutlookObject
        Get
            If Not UseGlobalComposePdfObject Then
                'Use currentEmail specific object
                If Not CurrentEmail Is Nothing Then
                    If CurrentEmail.ComposePdfObject Is Nothing Then
                        CurrentEmail.ComposePdfObject = CreateComposePdfObject(CurrentEmail.GetTypedChildItems(Of OutlookDocumentAttachmentClass))
                    End If
                    Return CurrentEmail.ComposePdfObject
                End If
            Else
                Return GlobalComposePdfObject
            End If
        End Get
    End Property

    ''' <summary>
    ''' Created on first read from AllAttachmentList and marked IsGlobalObject, so the getter
    ''' returns an object unless the backing field is reset between reads.
    ''' </summary>
    Private Property GlobalComposePdfObject As ComposePdf.ComposePdfOutlookObject
        Get
            If _GlobalComposePdfObject Is Nothing Then
                _GlobalComposePdfObject = CreateComposePdfObject(AllAttachmentList)
                _GlobalComposePdfObject.IsGlobalObject = True
            End If
            Return _GlobalComposePdfObject
        End Get
        Set(value As ComposePdf.ComposePdfOutlookObject)
            _GlobalComposePdfObject = value
        End Set
    End Property

    ''' <summary>
    ''' True when any output item of the global object is flagged for import.
    ''' </summary>
    Private ReadOnly Property NeedImportComposePdfObjects() As Boolean
        Get
            If Not GlobalComposePdfObject Is Nothing Then
                For Each outputItem In GlobalComposePdfObject.OutputItems
                    If CType(outputItem, ComposePdf.ComposePdfOutputItem).IsNeedImport Then Return True
                Next
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The e-mail items from Email are added first, each converted to an attachment object,
    ''' followed by the given attachments. A null or empty list leaves only the e-mail items.
    ''' </summary>
    Private Function CreateComposePdfObject(attachmentsList As GartaNiaObjectList(Of OutlookDocumentAttachmentClass)) As ComposePdf.ComposePdfOutlookObject
        Dim pdfObject As New ComposePdf.ComposePdfOutlookObject
        For Each mailItem In Email
            pdfObject.AttachmentItems.Add(New ComposePdf.ComposePdfOutlookAttachmentItem(mailItem.ConvertToAttachmentObject))
        Next
        If Not attachmentsList Is Nothing AndAlso attachmentsList.Count > 0 Then
            For Each attach In attachmentsList
                pdfObject.AttachmentItems.Add(New ComposePdf.ComposePdfOutlookAttachmentItem(attach.Attachment))
            Next
        End If
        Return pdfObject
    End Function

    Private Function ShowComposePdfButton() As Boolean
        ' Visibility depends only on the ComposePDF licence.
        If Not Fundamentals.Model.Permission.[Function].HasLicense(LicenseType.ComposePDF) Then Return False
        Return True
    End Function

    Private Function CanComposePdf() As Boolean
        If Not ShowComposePdfButton() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Opens the compose dialog on the current object. On OK it stores the output items and syncs
    ''' global and per-email objects in the right direction. It clears import on the current
    ''' attachments if anything was produced, defaults action types when the message is not saved,
    ''' and refreshes the attachment area. Password and tracking steps run whatever the dialog
    ''' result.
    ''' </summary>
    Private Sub ComposePdfButton_Click(sender As Object, e As EventArgs) Handles ComposePdfButton.Click
        If Not CurrentComposePdfObject Is Nothing Then
            Dim emailAddress As String = CurrentEmail.Email.EmailAddress
            ' A blank sender address falls back to the current user's account, which keys the
            ' saved decryption password.
            If emailAddress.Trim = "" Then emailAddress = MyApplication.Provider.CurrentUser.Account

            Dim pdfDecryptPasswordKey As String = SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(emailAddress)
            Dim composePdfForm As New GartaNia.Client.ComposePdf.ComposePdfForm(CurrentComposePdfObject, pdfDecryptPasswordKey, emailAddress, Nothing, Nothing)
            composePdfForm.IsRunningFromOutlook = True

            Dim osd As DialogResult = composePdfForm.ShowDialog(Me)
            If osd = Windows.Forms.DialogResult.OK Then

                ' CurrentComposePdfObject is re-read on each access. It returns the same object
                ' here because the checkbox and e-mail count have not changed during the dialog.
                CurrentComposePdfObject.OutputItems = composePdfForm.GetOutputItems()

                ' An edited global object pushes its changes down to each e-mail's object; an
                ' edited per-email object is merged up into the global one.
                If CurrentComposePdfObject.IsGlobalObject Then
                    UpdateComposePdfObjects(CurrentComposePdfObject)
                Else
                    UpdateGlobalComposePdfObject(CurrentComposePdfObject)
                End If

                ' Only when at least one output item exists are the original attachments of the
                ' current list unmarked for import.
                If CurrentComposePdfObject.OutputItems.Count > 0 Then UpdateCurrentAttachmentsAfterPdfObjectComposing()
                If Not SaveMessageCheckBox.Checked Then CorrectActionTypeForAllComposePdfOutputItems()

                RefreshAttachments(False)
                EnableAttachmentsArea()
            End If

            If Not composePdfForm.ComposePdfObject Is Nothing AndAlso Not composePdfForm.ComposePdfObject.AttachmentItems Is Nothing AndAlso composePdfForm.ComposePdfObject.AttachmentItems.Count > 0 Then
                ' A password kept by the compose component for this address is copied into this
                ' form's store; an empty one leaves the store untouched.
                Dim savedPassword As String = GartaNia.Client.ComposePdf.ComposePdfAttachmentItem.SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(emailAddress)
                If savedPassword <> "" Then SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(emailAddress, savedPassword)
            End If

            If Not ComposePdfFeatureTrackingIsAdded Then
                FeatureTrack.FeatureTrack.Track(MyApplication.Provider, Feature.FeatureEnum.Outlook_ComposePdf)
                ComposePdfFeatureTrackingIsAdded = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes the global object, clears it, then disposes every OutlookDocumentEmail in DocList,
    ''' which also holds per-email objects.
    ''' </summary>
    Private Sub ReleaseComposePdfObject()
        If Not GlobalComposePdfObject Is Nothing Then
            GlobalComposePdfObject.Dispose()
            GlobalComposePdfObject = Nothing
        End If

        If DocList IsNot Nothing AndAlso DocList.ChildItems IsNot Nothing Then
            For Each documentEmail In DocList.ChildItems
                If documentEmail IsNot Nothing AndAlso TypeOf documentEmail Is OutlookDocumentEmail Then
                    DirectCast(documentEmail, OutlookDocumentEmail).Dispose()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Merges a per-email object into the global one in three passes. First, items not yet flagged
    ''' are cloned into the global list and flagged. Second, every flagged item replaces the global
    ''' item with the same Id by a fresh clone taken after the flag is set. Third, global items that
    ''' came from this object (same ComposePdfObjectId) but whose Id is no longer in it are removed.
    ''' </summary>
    Private Sub UpdateGlobalComposePdfObject(editedComposePdfObject As ComposePdf.ComposePdfOutlookObject)
        For Each item In editedComposePdfObject.OutputItems
            Dim currentItem As ComposePdf.ComposePdfOutputItem = CType(item, ComposePdf.ComposePdfOutputItem)
            If Not currentItem.IsAddedToGlobalPdfObject Then
                GlobalComposePdfObject.OutputItems.Add(currentItem.Clone)
                currentItem.IsAddedToGlobalPdfObject = True
            End If
        Next

        For Each item In editedComposePdfObject.OutputItems
            Dim currentItem As ComposePdf.ComposePdfOutputItem = CType(item, ComposePdf.ComposePdfOutputItem)
            If currentItem.IsAddedToGlobalPdfObject Then
                Dim globalPdfOutputItem As GartaNia.Client.ComposePdf.ComposePdfOutputItem = GlobalComposePdfObject.OutputItems.Where(Function(a) a.Id = currentItem.Id).FirstOrDefault
                If Not globalPdfOutputItem Is Nothing Then
                    Dim currentItemIndex As Integer = GlobalComposePdfObject.OutputItems.IndexOf(globalPdfOutputItem)
                    GlobalComposePdfObject.OutputItems(currentItemIndex) = currentItem.Clone
                End If
            End If
        Next

        ' The backward loop keeps RemoveAt from shifting unvisited items; with items at 0..4,
        ' removing index 3 leaves 0..2 unchanged for the next steps.
        For i As Integer = GlobalComposePdfObject.OutputItems.Count - 1 To 0 Step -1
            If GlobalComposePdfObject.OutputItems(i).ComposePdfObjectId = editedComposePdfObject.Id Then
                If editedComposePdfObject.OutputItems.Where(Function(a) a.Id = GlobalComposePdfObject.OutputItems(i).Id).Count = 0 Then
                    GlobalComposePdfObject.OutputItems.RemoveAt(i)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pushes global edits down into every e-mail's object. Flagged items are replaced by clones of
    ''' the global item with the same Id, and flagged items whose Id is gone from the global list
    ''' are removed. Items never added to the global object are left as they are.
    ''' </summary>
    Private Sub UpdateComposePdfObjects(editedGlobalComposePdfObject As ComposePdf.ComposePdfOutlookObject)
        If Not DocList.ChildItems Is Nothing AndAlso DocList.ChildItems.Count > 0 Then
            For i As Integer = 0 To DocList.ChildItems.Count - 1
                ' Assumes every child of DocList is an OutlookDocumentEmail; the assignment
                ' converts without a type check.
                Dim emailItem As OutlookDocumentEmail = DocList.ChildItems(i)

                If Not emailItem.ComposePdfObject Is Nothing Then
                    For k As Integer = 0 To emailItem.ComposePdfObject.OutputItems.Count - 1
                        Dim currentItem As GartaNia.Client.ComposePdf.ComposePdfOutputItem = emailItem.ComposePdfObject.OutputItems(k)
                        If currentItem.IsAddedToGlobalPdfObject Then
                            Dim globalPdfOutputItem As GartaNia.Client.ComposePdf.ComposePdfOutputItem = GlobalComposePdfObject.OutputItems.Where(Function(a) a.Id = currentItem.Id).FirstOrDefault
                            If Not globalPdfOutputItem Is Nothing Then emailItem.ComposePdfObject.OutputItems(k) = globalPdfOutputItem.Clone
                        End If
                    Next

                    ' Removal runs backwards so index j stays valid after each RemoveAt.
                    For j As Integer = emailItem.ComposePdfObject.OutputItems.Count - 1 To 0 Step -1
                        If emailItem.ComposePdfObject.OutputItems(j).IsAddedToGlobalPdfObject Then
                            Dim globalPdfOutputItem As GartaNia.Client.ComposePdf.ComposePdfOutputItem = GlobalComposePdfObject.OutputItems.Where(Function(a) a.Id = emailItem.ComposePdfObject.OutputItems(j).Id).FirstOrDefault
                            If globalPdfOutputItem Is Nothing Then
                                emailItem.ComposePdfObject.OutputItems.RemoveAt(j)
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears IsNeedImport on every attachment in the current list; an empty or missing list is
    ''' ignored.
    ''' </summary>
    Private Sub UpdateCurrentAttachmentsAfterPdfObjectComposing()
        If Not CurrentAttachmentsList Is Nothing AndAlso CurrentAttachmentsList.Count > 0 Then
            For Each t In CurrentAttachmentsList
                t.IsNeedImport = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule to the global object and to each e-mail's object. With the
    ''' save-message box unchecked, an unset action type becomes SameLocationAsEmail. With it
    ''' checked, SameLocationAsEmail becomes AttachToEmail and other values are kept.
    ''' </summary>
    Private Sub CorrectActionTypeForAllComposePdfOutputItems()
        For Each outputItem In GlobalComposePdfObject.OutputItems
            Dim pdfItem As ComposePdf.ComposePdfOutputItem = CType(outputItem, ComposePdf.ComposePdfOutputItem)
            If Not SaveMessageCheckBox.Checked Then
                ' Comparing an enum to Nothing tests for its zero value, so only items whose
                ' action type is still zero are changed.
                If pdfItem.ActionType = Nothing Then pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail
            Else
                If pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.AttachToEmail
            End If
        Next

        If DocList IsNot Nothing AndAlso DocList.ChildItems IsNot Nothing Then
            For Each documentEmail In DocList.ChildItems
                If documentEmail IsNot Nothing AndAlso TypeOf documentEmail Is OutlookDocumentEmail Then
                    If Not DirectCast(documentEmail, OutlookDocumentEmail).ComposePdfObject Is Nothing Then
                        For Each outputItem In DirectCast(documentEmail, OutlookDocumentEmail).ComposePdfObject.OutputItems
                            Dim pdfItem As ComposePdf.ComposePdfOutputItem = CType(outputItem, ComposePdf.ComposePdfOutputItem)
                            If Not SaveMessageCheckBox.Checked Then
                                If pdfItem.ActionType = Nothing Then pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail
                            Else
                                If pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.SameLocationAsEmail Then pdfItem.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.AttachToEmail
                            End If
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the action type of every output item in the global object and in each e-mail's
    ''' object with the one given value.
    ''' </summary>
    Private Sub ComposePdfOutputItems_SetActionType(actionType As OutlookDocumentAttachmentClass.AttachmentActionType)
        If Not GlobalComposePdfObject Is Nothing Then
            For Each outputItem In GlobalComposePdfObject.OutputItems
                CType(outputItem, ComposePdf.ComposePdfOutputItem).ActionType = actionType
            Next
        End If

        If DocList IsNot Nothing AndAlso DocList.ChildItems IsNot Nothing Then
            For Each documentEmail In DocList.ChildItems
                If documentEmail IsNot Nothing AndAlso TypeOf documentEmail Is OutlookDocumentEmail Then
                    If Not DirectCast(documentEmail, OutlookDocumentEmail).ComposePdfObject Is Nothing Then
                        For Each outputItem In DirectCast(documentEmail, OutlookDocumentEmail).ComposePdfObject.OutputItems
                            CType(outputItem, ComposePdf.ComposePdfOutputItem).ActionType = actionType
                        Next
                    End If
                End If
            Next
        End If
    End Sub

#End Region

#End Region

End Class
