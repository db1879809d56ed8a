' Archives either a single document file or a set of Outlook e-mails and composed PDF outputs into
' a target node, and reports progress and results in the user interface. A lone e-mail, when not
' in multi-archive mode, is handled with a progress window and, if problems occur, a warnings
' form. Otherwise the filtered e-mails and then the composed PDF items are processed one by one
' through a shared running dialog held in RunningDlg, each row marked in progress and then
' archived, warned or failed. Shared counters, reset by PrepareArchive and summed across batches,
' feed the summary text built by GetFinalArchivingMessage. Track writes diagnostic lines to a text
' file beside the assembly, but only when that file already exists.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports GartaNia.Client.Common.ComposePdf
Imports GartaNia.Client.Property
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Setting

Namespace Archiving
Public Class ArchivingAction
    ''' <summary>
    ''' Recomputed on every Track call, so the value only reflects the last computed path.
    ''' </summary>
    Private Shared TrackPath As String = ""
    Public Shared Sub Track(ByVal message As String)
        Try
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "addin_track.txt")
            ' Logging is opt-in: lines are appended only when the file already exists, and nothing
            ' here creates it. Any exception, including a malformed CodeBase path, is swallowed so
            ' tracing can never break archiving.
            If Functions.File.FileExists(TrackPath) Then
                System.IO.File.AppendAllText(TrackPath, Date.Now.ToShortDateString & " " & Date.Now.ToLongTimeString & " : " & message & vbNewLine)
            End If
        Catch e As Exception

        End Try
    End Sub

    '==================================================================================================================
    '   quantities for statistic, not depending on number of emails in dialog, 
    '   so every time when new emails are added to dialog these quantities are aggregated:
    '==================================================================================================================
    Public Shared Property TotalArchivedCount As Integer
    ''' <summary>
    ''' TotalArchivedCount grows only in ArchiveDocumentEmails, by the number of filtered e-mails
    ''' plus composed PDF items. SuccessfullyArchivedCount grows only when an item in the batch path
    ''' ends with Success. The single-e-mail path changes neither.
    ''' </summary>
    Public Shared Property SuccessfullyArchivedCount As Integer
    ''' <summary>
    ''' Incremented once per batch item whose result is Warning. Such items are not counted as
    ''' successful, so GetFinalArchivingMessage treats them as errors.
    ''' </summary>
    Private Shared Property ArchivedWithWarningsCount As Integer

    ''' <summary>
    ''' The one running dialog shared by all batch calls. It is created lazily by
    ''' AddListToArchivingDialog and set back to Nothing by HideArchivingDialog; every Update method
    ''' is a no-op while it is Nothing.
    ''' </summary>
    Private Shared RunningDlg As RunningArchivingDlg

#Region "ArchiveDocument"
    '==================================================================================================================
    '   ARCHIVE Document file to location as a new document
    '==================================================================================================================
    Public Shared Function Archive(ByVal document As Fundamentals.Model.Document, ByVal documentFileLocation As String, ByVal location As NodeBase, ByVal form As Form, ByVal deleteIfSucceed As Boolean, ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, ByVal description As String, ByVal progress As App.RunningProcess, Optional ByVal formDisabling As Boolean = True) As String
        If document Is Nothing Then Return ""

        ' The form is disabled during the import only when formDisabling is True, and it is
        ' re-enabled afterwards in either case.
        form.Enabled = Not formDisabling
        Dim errorString As String = ArchivingAction.ArchiveDocument(document, documentFileLocation, location, document.DocumentTypeId, deleteIfSucceed, keepCheckedOut, createDocumentType, description)
        form.Enabled = True

        ' DialogResult is assigned after Close, and DoEvents then lets pending window messages run
        ' before control returns to the caller.
        form.Close()
        form.DialogResult = DialogResult.OK
        Application.DoEvents()
        Return errorString
    End Function
    ''' <summary>
    ''' Turns any exception from the inner import into its ToString text, so callers always receive
    ''' a string rather than an exception.
    ''' </summary>
    Private Shared Function ArchiveDocument(ByVal document As Fundamentals.Model.Document, ByVal documentFileLocation As String, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, ByVal description As String) As String
        If document Is Nothing Then Return ""

        Dim errorString As String
        Try
            ' updateDialogForm is passed as False because the document path does not report to the
            ' running dialog.
            errorString = ArchivingAction.ArchiveDocumentIntern(document, documentFileLocation, location, documentTypeId, deleteIfSucceed, False, keepCheckedOut, createDocumentType, description)
            Return errorString
        Catch ex As Exception
            Return ex.ToString
        End Try

    End Function

    '=========================================================================================================================
    '	documentTypeId = document type for new document
    '=========================================================================================================================
    Private Shared Function ArchiveDocumentIntern(ByVal document As Fundamentals.Model.Document, ByVal documentFileLocation As String, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal updateDialogForm As Boolean, ByVal keepCheckedOut As Boolean, ByVal createDocumentType As CreateDocumentType, ByVal description As String) As String
        If document Is Nothing Then Return Label.GetLabel("@Outlook_NothingToImport")

        Dim errorString As String = String.Empty
        Dim documentId As Integer
        Try
            If location IsNot Nothing Then
                If Not location.IsDailyMailNode Then
                End If
            End If

            '---------------------------------------------------------------------------------
            '   ImportDocument() must create new empty document with property window look 
            '   and then copy everything from property window to newly created document
            '---------------------------------------------------------------------------------
            Dim res As Boolean = Archiving.ArchiveDocument.ImportDocument(document, documentFileLocation, documentId, errorString, keepCheckedOut, createDocumentType, description)
            ' Only after a successful import is the new id copied back onto the caller's document
            ' and the source file removed. A failed import leaves the file on disk.
            If res Then
                document.Id = documentId
                If deleteIfSucceed Then
                    System.IO.File.Delete(documentFileLocation)
                End If
            End If

        Catch e As Exception
            errorString = e.ToString
        End Try
        Return errorString
    End Function
#End Region


    ''' <summary>
    ''' Call before a sequence of Archive calls so that the final summary reflects only that
    ''' sequence; the counters are otherwise summed across every batch.
    ''' </summary>
    Public Shared Sub PrepareArchive()
        TotalArchivedCount = 0
        SuccessfullyArchivedCount = 0
        ArchivedWithWarningsCount = 0
    End Sub

    ''' <summary>
    ''' Dispatches either to the single-e-mail path (exactly one child and not multi-archive) or to
    ''' the batch path. Both paths end by re-enabling, closing and OK-ing the form.
    ''' </summary>
    Public Shared Sub Archive(ByVal mailList As OutlookLocation, ByVal form As Form, ByVal deleteIfSucceed As Boolean, ByVal resizeImage As Boolean,
        ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile, location As NodeBase, isMultiArchive As Boolean,
        ByVal globalComposePdfObject As ComposePdfOutlookObject)

        Track("Archive - START")

        ' Returns before the form is disabled, so a Nothing list leaves the form untouched and
        ' open.
        If mailList Is Nothing Then Return

        form.Enabled = False

        mailList(Nothing, SettingEnum.None) = Date.Now

        ' With one child but isMultiArchive True, the batch path is still used, so the running
        ' dialog and the counters are involved.
        If mailList.ChildItems.Count = 1 AndAlso Not isMultiArchive Then
            Track("Archive - ArchiveDocumentEmail BeforeStart")
            Dim item As OutlookDocumentEmail = TryCast(mailList.ChildItems(0), OutlookDocumentEmail)
            If item IsNot Nothing Then
                ' The global composed-PDF object is attached only when the item's location is not
                ' a save-message location.
                If item.Location IsNot Nothing AndAlso Not item.Location.IsSaveMessage Then
                    item.ComposePdfObject = globalComposePdfObject
                End If
            End If
            ' item is Nothing when the single child is not an OutlookDocumentEmail, and
            ' ArchiveDocumentEmail then returns without doing anything.
            ArchivingAction.ArchiveDocumentEmail(item, location, mailList.DocumentTypeId, deleteIfSucceed, resizeImage, resultAskAboutCopyParts)
        Else
            ' The batch path receives the unfiltered child list and the global composed-PDF
            ' object; it does its own filtering.
            ArchivingAction.ArchiveDocumentEmails(mailList.ChildItems, location, mailList.DocumentTypeId, deleteIfSucceed, resizeImage, resultAskAboutCopyParts, globalComposePdfObject)
        End If

        form.Enabled = True

        Track("Archive - END")
        form.Close()
        form.DialogResult = DialogResult.OK
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Used only for the single-e-mail case. It shows feedback through the progress window, message
    ''' boxes and a warnings form, not through RunningDlg, and it leaves the shared counters
    ''' unchanged.
    ''' </summary>
    Private Shared Sub ArchiveDocumentEmail(ByVal documentEmail As OutlookDocumentEmail, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile)
        If documentEmail Is Nothing Then Return

        ArchivingAction.ShowProgress(Label.GetLabel("@Document_CreatingDocument"))
        Try
            Track("ArchiveDocumentEmail - START")

            Dim result As OutlookDocument.ImportResult = OutlookDocument.ImportResult.Success
            Dim errorString As String = String.Empty
            Dim errorStringArchive As String = String.Empty
            Dim importEmailResult As New List(Of ImportResultItem)

            Track("ArchiveEmail - START")
            ' updateDialogForm False: no ImportStateChanged handler is attached, because no
            ' running dialog row exists for this e-mail.
            result = ArchivingAction.ArchiveEmail(documentEmail, location, documentTypeId, deleteIfSucceed, False, resizeImage, resultAskAboutCopyParts, errorStringArchive, importEmailResult)
            ' An error text set by ArchiveEmail wins. Otherwise a message is taken only when the
            ' result list holds exactly one e-mail entry; see GetArchiveResultMessage.
            If Not String.IsNullOrEmpty(errorStringArchive) Then
                errorString = errorStringArchive
            Else
                errorString = ArchivingAction.GetArchiveResultMessage(importEmailResult)
            End If

            ' A failure that has text is reported in a message box. ShowErrorMessage hides the
            ' progress window before showing it.
            If result = OutlookDocument.ImportResult.Failure AndAlso Not String.IsNullOrEmpty(errorString) Then
                ArchivingAction.ShowErrorMessage(Label.GetLabel("@Outlook_FailedArchiveEmail") & errorString, Label.GetLabel("@general_gartania"))
            ElseIf result = OutlookDocument.ImportResult.Failure OrElse result = OutlookDocument.ImportResult.Warning Then
                Dim hasErrors As Boolean = False

                If Not importEmailResult Is Nothing AndAlso importEmailResult.Count > 0 Then
                    For Each importResultItem As ImportResultItem In importEmailResult
                        Select Case importResultItem.ImportResult
                            Case OutlookDocument.ImportResult.Success
                            Case OutlookDocument.ImportResult.Warning, OutlookDocument.ImportResult.Failure
                                hasErrors = True
                        End Select
                    Next
                End If

                If hasErrors Then
                    ArchivingAction.HideProgress()

                    ' A fresh ArchivingItem wraps the e-mail so the warnings form can list its
                    ' per-item results.
                    Dim archivingItem As New ArchivingItem(documentEmail)
                    archivingItem.State = ArchivingDlg.DocumentEmailState.FinishedWithWarnings
                    archivingItem.ImportEmailResult = importEmailResult
                    Using warningForm As New Archiving.WarningsForm(archivingItem)
                        warningForm.ShowDialog()
                    End Using
                End If
            End If
        Catch ex As Exception
            ' Exceptions are only traced; the user sees no message for them in this path.
            Track("ArchiveDocumentEmail. Error: " & ex.ToString)
        Finally
            ' HideProgress may run twice: once before the warnings form and again here.
            ArchivingAction.HideProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Runs two phases that share the running dialog, first the filtered e-mails and then the
    ''' composed PDF items. Each phase catches its own unexpected exception, so a failure in the
    ''' first phase still lets the second phase run.
    ''' </summary>
    Private Shared Sub ArchiveDocumentEmails(ByVal emails As GartaNiaObjectList(Of OutlookItem), ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile, ByVal globalComposePdfObject As ComposePdfOutlookObject)
        ' Nothing and empty lists return before any dialog is created or any count changes.
        If emails Is Nothing OrElse emails.Count = 0 Then Return

        Dim documentEmails As GartaNiaObjectList(Of OutlookItem) = ArchivingAction.GetDocumentEmailsForArchiving(emails)
        Dim composePdfObjects As GartaNiaObjectList(Of ComposePdfOutputItem) = ArchivingAction.GetComposePdfObjectsForArchiving(globalComposePdfObject)

        ' This early return comes before the Try, so the Finished progress state is not sent when
        ' there is nothing to archive.
        If documentEmails.Count = 0 AndAlso composePdfObjects.Count = 0 Then Return

        Try
            ' The total is added before any item runs. Items that later throw still count toward
            ' the total but toward neither success nor warning, so they appear as errors in the
            ' final message.
            TotalArchivedCount = TotalArchivedCount + documentEmails.Count + composePdfObjects.Count
            '------------------------------------------------------------------------
            '   Create running archiving dialog specific for archiving emails
            '------------------------------------------------------------------------

            If documentEmails.Count > 0 Then

                ' Creates the running dialog if none exists. The flag tells the dialog whether the
                ' target is a shortcut list node. location must not be Nothing here.
                ArchivingAction.AddListToArchivingDialog(documentEmails, location.NodeKind = NodeKind.Shortcutlist)

                ArchivingAction.UpdateArchivingDialogProgress(Label.GetLabel("@SKI_ArchivingEmailsStarted", {documentEmails.Count.ToString, location.Name}), ArchivingDlg.ProgressState.NotStarted)

                Try
                    ' Resets the PDF password choices before the loop, so a password remembered
                    ' for an earlier batch is not reused in this one.
                    OutlookDocumentEmail.ImportAllPDFAsPwdProtected = False
                    DecryptDocumentForm.SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(Nothing, "")

                    ' Each item catches its own exceptions inside ArchiveDocumentEmailByIndex, so
                    ' one bad e-mail does not stop the loop.
                    For index As Integer = 0 To documentEmails.Count - 1
                        ArchivingAction.ArchiveDocumentEmailByIndex(documentEmails, index, location, documentTypeId, deleteIfSucceed, resizeImage, resultAskAboutCopyParts)
                    Next
                Catch ex As Exception
                    ' Reached only for exceptions outside the per-item Try. The dialog is closed
                    ' and released, so the composed PDF phase below creates a new one through
                    ' AddListToArchivingDialog.
                    ArchivingAction.HideArchivingDialog()

                    Dim exceptionError As New Client.Forms.ExceptionMessage(ex)
                    exceptionError.ShowDialog()
                End Try
            End If

            If composePdfObjects.Count > 0 Then

                ArchivingAction.AddListToArchivingDialog(composePdfObjects, location.NodeKind = NodeKind.Shortcutlist)

                ArchivingAction.UpdateArchivingDialogProgress(Label.GetLabel("@Outlook_ArchivingXItemsStarted", {composePdfObjects.Count.ToString, location.Name}), ArchivingDlg.ProgressState.NotStarted)

                Try

                    ' The first e-mail of the unfiltered list carries the import of every composed
                    ' PDF.
                    Dim item As OutlookDocumentEmail = Nothing
                    ' Searches the unfiltered list in its original order, so the chosen e-mail may
                    ' be one that was filtered out of the first phase.
                    For Each outlookItem As OutlookItem In emails
                        item = TryCast(outlookItem, OutlookDocumentEmail)
                        If item IsNot Nothing Then Exit For
                    Next
                    ' Items are processed in the order of GetComposePdfObjectsForArchiving, each
                    ' with its own Try inside the called method.
                    For i As Integer = 0 To composePdfObjects.Count - 1
                        ArchivingAction.ArchiveComposePdfObjectByIndex(item, composePdfObjects, i, location, documentTypeId, deleteIfSucceed, resizeImage, resultAskAboutCopyParts)
                    Next
                Catch ex As Exception
                    ArchivingAction.HideArchivingDialog()

                    Dim exceptionError As New Client.Forms.ExceptionMessage(ex)
                    exceptionError.ShowDialog()
                End Try
            End If
        Finally
            ' Always sent when at least one list was non-empty, even after an exception in either
            ' phase. It has no effect if the dialog was closed.
            ArchivingAction.UpdateArchivingDialogProgress(Nothing, ArchivingDlg.ProgressState.Finished)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the list from last to first, so the returned order is reversed: qualifying items [A,
    ''' B, C] come back as [C, B, A]. Entries that are not OutlookDocumentEmail, or whose Email is
    ''' Nothing, are dropped.
    ''' </summary>
    Private Shared Function GetDocumentEmailsForArchiving(ByVal emails As GartaNiaObjectList(Of OutlookItem)) As GartaNiaObjectList(Of OutlookItem)
        Dim mailList As New GartaNiaObjectList(Of OutlookItem)

        For i As Integer = emails.Count - 1 To 0 Step -1
            Dim item As OutlookDocumentEmail = TryCast(emails(i), OutlookDocumentEmail)
            If item IsNot Nothing AndAlso item.Email IsNot Nothing Then
                ' Items bound for a save-message location are always kept, even when they have
                ' nothing marked for import.
                If item.Location IsNot Nothing AndAlso item.Location.IsSaveMessage Then
                    mailList.Add(item)
                ElseIf item.Email.CountNeedImport > 0 OrElse item.NeedImportComposedPdf Then
                    mailList.Add(item)
                End If
            End If
        Next
        Return mailList
    End Function

    ''' <summary>
    ''' Archives one e-mail of the batch, updates its dialog row, and bumps the success or warning
    ''' counter according to the result.
    ''' </summary>
    Private Shared Sub ArchiveDocumentEmailByIndex(ByVal documentEmails As GartaNiaObjectList(Of OutlookItem), ByVal index As Integer, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile)
        Dim errorString As String = String.Empty
        Dim errorStringArchive As String = String.Empty
        Dim importEmailResult As New List(Of ImportResultItem)
        Dim result As OutlookDocument.ImportResult = OutlookDocument.ImportResult.Success

        ' Shows a 1-based position: index 0 in a list of 3 is shown as item 1 of 3.
        ArchivingAction.UpdateArchivingDialogProgress(Label.GetLabel("@SKI_ArchivingEmailX", {(index + 1).ToString, documentEmails.Count.ToString, location.Name}), ArchivingDlg.ProgressState.InProgress)

        Dim documentEmail As OutlookDocumentEmail = TryCast(documentEmails(index), OutlookDocumentEmail)

        ' documentEmail can be Nothing here. The dialog still receives the update and handles it
        ' itself.
        ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.InProgress)

        ' Lets the dialog repaint the in-progress row before the import blocks the thread.
        Application.DoEvents()
        Try
            '**************************************************************************************************************************************************
            '   DOCT-3492
            '   Its need Try/Catch for each document and hide progress bar after each ArchiveDocumentEmail, 
            '   because otherwise outlook folder regions are become invisible
            '**************************************************************************************************************************************************

            If documentEmail IsNot Nothing Then
                ' updateDialogForm True attaches the state-change handler, so import steps appear
                ' as actions on this row.
                result = ArchivingAction.ArchiveEmail(documentEmail, location, documentTypeId, deleteIfSucceed, True, resizeImage, resultAskAboutCopyParts, errorStringArchive, importEmailResult)
                If Not String.IsNullOrEmpty(errorStringArchive) Then
                    errorString = errorStringArchive
                Else
                    errorString = ArchivingAction.GetArchiveResultMessage(importEmailResult)
                End If
            Else
                errorString = Label.GetLabel("@Outlook_ItemTypeNotSupported")
                result = OutlookDocument.ImportResult.Failure
            End If

            ' The mapping to dialog states is: Failure with text shows the text, Failure without
            ' text shows the result list, Warning shows the list and adds a warning, and Success
            ' adds a success.
            If result = OutlookDocument.ImportResult.Failure AndAlso Not String.IsNullOrEmpty(errorString) Then
                ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.Failed, errorString)
            ElseIf result = OutlookDocument.ImportResult.Failure Then
                ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.Failed, importEmailResult)
            ElseIf result = OutlookDocument.ImportResult.Warning Then
                ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.FinishedWithWarnings, importEmailResult)
                ArchivedWithWarningsCount = ArchivedWithWarningsCount + 1
            Else
                ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.Archived)
                SuccessfullyArchivedCount = SuccessfullyArchivedCount + 1
            End If
        Catch ex As Exception
            ' Exception text goes to the row. Neither counter changes, so this item is counted as
            ' an error in the final message.
            ArchivingAction.UpdateArchivingDialogItem(documentEmail, ArchivingDlg.DocumentEmailState.Failed, ex.ToString)
        Finally
            ArchivingAction.HideProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Archives one composed PDF item through dummyEmail, which must be non-null for the import
    ''' call. Results and counters follow the same scheme as ArchiveDocumentEmailByIndex.
    ''' </summary>
    Private Shared Sub ArchiveComposePdfObjectByIndex(ByVal dummyEmail As OutlookDocumentEmail, ByVal composePdfObjects As GartaNiaObjectList(Of ComposePdfOutputItem), ByVal index As Integer, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal deleteIfSucceed As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile)

        Dim errorString As String = String.Empty
        Dim errorStringArchive As String = String.Empty
        Dim importEmailResult As New List(Of ImportResultItem)
        Dim result As OutlookDocument.ImportResult = OutlookDocument.ImportResult.Success

        ArchivingAction.UpdateArchivingDialogProgress(Label.GetLabel("@Outlook_ArchivingPDFProgress", {(index + 1).ToString, composePdfObjects.Count.ToString, location.Name}), ArchivingDlg.ProgressState.InProgress)

        Dim composePdfObject As ComposePdfOutputItem = composePdfObjects(index)

        ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.InProgress)

        Application.DoEvents()
        Try
            ' A missing or empty object marks the item Failed here. Otherwise result follows the
            ' worst per-item result recorded in importEmailResult.
            If composePdfObject IsNot Nothing AndAlso Not composePdfObject.IsEmpty Then
                ' The import appends its per-part results to importEmailResult, which starts empty
                ' for each item.
                dummyEmail.ImportComposedPdfItem(Nothing, Nothing, composePdfObject, location, resultAskAboutCopyParts, importEmailResult)
                If importEmailResult IsNot Nothing Then
                    ' Failure outranks Warning, and Warning outranks Success: results [Success,
                    ' Warning] give Warning, and [Warning, Failure, Success] give Failure.
                    For Each resultItem As ImportResultItem In importEmailResult
                        If resultItem.ImportResult = OutlookDocument.ImportResult.Failure Then
                            result = OutlookDocument.ImportResult.Failure
                        ElseIf resultItem.ImportResult = OutlookDocument.ImportResult.Warning AndAlso result <> OutlookDocument.ImportResult.Failure Then
                            result = OutlookDocument.ImportResult.Warning
                        End If
                    Next
                End If
                ' errorStringArchive is still empty at this point, so the text always comes from
                ' GetArchiveResultMessage.
                If Not String.IsNullOrEmpty(errorStringArchive) Then
                    errorString = errorStringArchive
                Else
                    errorString = ArchivingAction.GetArchiveResultMessage(importEmailResult)
                End If
            Else
                ' Covers both a Nothing entry and an empty output item.
                errorString = Label.GetLabel("@Outlook_UnabledArchiveComposedPDF")
                result = OutlookDocument.ImportResult.Failure
            End If

            If result = OutlookDocument.ImportResult.Failure AndAlso Not String.IsNullOrEmpty(errorString) Then
                ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.Failed, errorString)
            ElseIf result = OutlookDocument.ImportResult.Failure Then
                ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.Failed, importEmailResult)
            ElseIf result = OutlookDocument.ImportResult.Warning Then
                ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.FinishedWithWarnings, importEmailResult)
                ArchivedWithWarningsCount = ArchivedWithWarningsCount + 1
            Else
                ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.Archived)
                SuccessfullyArchivedCount = SuccessfullyArchivedCount + 1
            End If
        Catch ex As Exception
            ArchivingAction.UpdateArchivingDialogItem(composePdfObject, ArchivingDlg.DocumentEmailState.Failed, ex.ToString)
        Finally
            ArchivingAction.HideProgress()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty list for Nothing. Otherwise it keeps, in their original order, the output
    ''' items that need import, are global and are not empty.
    ''' </summary>
    Private Shared Function GetComposePdfObjectsForArchiving(ByVal globalComposePdfObject As ComposePdfOutlookObject) As GartaNiaObjectList(Of ComposePdfOutputItem)
        Dim composedPdfList As New GartaNiaObjectList(Of ComposePdfOutputItem)

        If globalComposePdfObject IsNot Nothing Then
            For Each outputItem As ComposePdfOutputItem In globalComposePdfObject.OutputItems
                If outputItem.IsNeedImport AndAlso outputItem.IsGlobalObject AndAlso Not outputItem.IsEmpty Then
                    composedPdfList.Add(outputItem)
                End If
            Next
        End If

        Return composedPdfList
    End Function
    ''' <summary>
    ''' Combines the shared counters with the counts the caller supplies. The summary is shown only
    ''' if the running dialog still exists.
    ''' </summary>
    Public Shared Sub ShowFinalMessageInArchiveDialog(ByVal emailsCount As Integer, ByVal locationsCount As Integer, ByVal composedPdfItemsCount As Integer)
        UpdateArchivingDialogProgress(ArchivingAction.GetFinalArchivingMessage(TotalArchivedCount, SuccessfullyArchivedCount, ArchivedWithWarningsCount, emailsCount, locationsCount, composedPdfItemsCount), ArchivingDlg.ProgressState.Finished)
    End Sub
    ''' <summary>
    ''' Builds an unsaved destination log that records where the e-mail was archived. It returns
    ''' Nothing when the e-mail or location is Nothing, or when the location is neither a file, a
    ''' file folder nor a daily mail node.
    ''' </summary>
    Private Shared Function GetEmailDestinationLog(ByVal documentEmail As OutlookDocumentEmail, ByVal location As NodeBase, ByVal documentTypeId As Integer, ByVal documentId As Integer) As DestinationLog
        If documentEmail Is Nothing Then Return Nothing

        Dim targetLog As DestinationLog = Nothing

        If location IsNot Nothing Then

            ' documentEmail.Email is dereferenced here, so a non-null location requires a non-null
            ' Email.
            Dim emailAddress As String = documentEmail.Email.EmailAddress

            ' A file target needs both the NodeType check and the runtime type check, unlike the
            ' file folder branch below, where either one is enough.
            If (location.NodeType = NodeType.File OrElse location.NodeType = NodeType.FileShortcut) AndAlso TypeOf location Is Fundamentals.Model.Nodes.File Then
                Dim targetFile As Fundamentals.Model.File = ImportWizardCache.GetTargetFileById(location.Id)
                If targetFile IsNot Nothing Then
                    targetLog = DestinationLogFile.Create(MyApplication.Provider, targetFile, emailAddress)
                    targetLog.Path = Functions.GetPathCache.GetPathToNode(MyApplication.Provider, location.Id, NodeType.File)
                Else
                    ' On a cache miss the log is created from the id alone, with an empty path
                    ' instead of a resolved one.
                    targetLog = DestinationLogFile.Create(MyApplication.Provider, location.Id, emailAddress)
                    targetLog.Path = New GartaNiaObjectList(Of PathElement)
                End If
            ElseIf location.NodeType = NodeType.FileFolder OrElse TypeOf location Is Fundamentals.Model.Nodes.FileFolder Then
                Dim targetFileFolder As Fundamentals.Model.FileFolder = ImportWizardCache.GetTargetFileFolderById(location.Id)
                If targetFileFolder IsNot Nothing Then
                    targetLog = DestinationLogFileFolder.Create(MyApplication.Provider, targetFileFolder, emailAddress)
                    targetLog.Path = Functions.GetPathCache.GetPathToNode(MyApplication.Provider, location.Id, NodeType.FileFolder)
                Else
                    targetLog = DestinationLogFileFolder.Create(MyApplication.Provider, location.Id, emailAddress)
                    targetLog.Path = New GartaNiaObjectList(Of PathElement)
                End If
            ElseIf location.IsDailyMailNode Then
                targetLog = DestinationLogDailyMail.Create(MyApplication.Provider, emailAddress)
            End If
        End If

        ' Fields shared by all three kinds. LastUsed is stored in UTC, and the import type is
        ' always PDF document.
        If targetLog IsNot Nothing Then
            targetLog.DisplayName = location.Name
            targetLog.LastUsed = Date.UtcNow
            targetLog.DocumentTypeId = documentTypeId
            targetLog.IsImportAttachment = documentEmail.IsNeedImportAttachments
            targetLog.EmailImportType = DestinationLog.ImportType.ImportPdfDocument
            targetLog.DocumentId = documentId

            ' Only the first e-mail key is stored. With no keys, EmailKey keeps whatever value
            ' Create gave it.
            If documentEmail.Email.EmailKey.Count > 0 Then
                targetLog.EmailKey = documentEmail.Email.EmailKey(0)
            End If
            Track("EmailDestinationLog.EmailKey = " & targetLog.EmailKey & ",  EmailAddress = " & targetLog.EmailAddress)
        End If

        Return targetLog
    End Function

    '==================================================================================================================
    '   ARCHIVE message to location as a new document
    '==================================================================================================================
    Private Shared Function ArchiveEmail(ByVal documentEmail As OutlookDocumentEmail, ByVal location As NodeBase, ByVal documentTypeId As Integer,
        ByVal deleteIfSucceed As Boolean, ByVal updateDialogForm As Boolean, ByVal resizeImage As Boolean, ByVal resultAskAboutCopyParts As Part.Part.CopyPartsFromDocumentToParentFile,
        ByRef errorString As String, ByRef importEmailResult As List(Of ImportResultItem)) As OutlookDocument.ImportResult

        ' Imports one e-mail and reports Success, Warning or Failure. errorString is always reset
        ' or set, and any exception becomes Failure with the exception text. Only a plain Success
        ' may move the mail to the deleted folder.
        Track("ArchiveEmail - START")

        ' importEmailResult is left untouched in this case.
        If documentEmail Is Nothing Then
            errorString = Label.GetLabel("@Outlook_NothingToImport")
            Return OutlookDocument.ImportResult.Failure
        End If

        errorString = String.Empty

        Dim result As OutlookDocument.ImportResult = OutlookDocument.ImportResult.Success

        Try
            Dim mail As ImportOutlookMessages.Mail = documentEmail.Email

            Track("ArchiveEmail. FillEmailProperties")
            ' When the object is flagged as modified, this refresh and UpdateDocumentData below
            ' are both skipped, so the import uses the data already on the object.
            If Not documentEmail.ObjectIsModified Then
                mail.FillEmailProperties(String.Empty)
            End If

            If location IsNot Nothing AndAlso Not location.IsDailyMailNode Then
                '----------------------------------------------------------------------------------
                '   is used in mail.ImportEmail()
                '----------------------------------------------------------------------------------
            End If


            ' Forwards import state changes to this e-mail's row in the running dialog. Only batch
            ' callers pass True.
            If updateDialogForm Then
                AddHandler documentEmail.ImportStateChanged, AddressOf OutlookDocumentEmail_ImportStateChanged
            End If

            Track("ArchiveEmail. documentEmail.UpdateDocumentData() - BEFORE")
            If Not documentEmail.ObjectIsModified Then
                documentEmail.UpdateDocumentData()
            End If

            Dim id As Integer
            Track("ArchiveEmail. documentEmail.ImportEmail - START")
            ' id, as it stands after ImportEmail, is used as the new document id for the
            ' destination log and the saved marker.
            result = documentEmail.ImportEmail(resizeImage, id, resultAskAboutCopyParts, location, importEmailResult)
            Track("ArchiveEmail. documentEmail.ImportEmail - END")

            ' After a Failure, no destination log is written and the mail is neither marked as
            ' saved nor moved.
            If result <> OutlookDocument.ImportResult.Failure Then
                Dim targetLog As DestinationLog = GetEmailDestinationLog(documentEmail, location, documentTypeId, id)
                ' A log without an e-mail address is not saved. The Success is downgraded to
                ' Warning, which also prevents the deletion below.
                If targetLog IsNot Nothing AndAlso Not String.IsNullOrEmpty(targetLog.EmailAddress) Then
                    targetLog.Save()
                Else
                    Track(Label.GetLabel("@Outlook_FailedCreateEmailDestination"))
                    errorString = Label.GetLabel("@Outlook_FailedCreateEmailDestination")
                    result = OutlookDocument.ImportResult.Warning
                End If

                ' The mail is not marked as saved for shortcut list targets. location is
                ' dereferenced without a check, so Nothing throws and turns the result into
                ' Failure.
                If Not location.NodeKind = NodeKind.Shortcutlist Then
                    mail.MarkAsSavedInGartaNia(id)
                End If

                Select Case result
                    Case OutlookDocument.ImportResult.Success
                        ' Deletion happens only for a Success that survived the destination log
                        ' step. The dialog action text is shown first, but only when a dialog row
                        ' exists.
                        If deleteIfSucceed Then
                            If updateDialogForm Then
                                ArchivingAction.UpdateArchivingDialogAction(documentEmail, Label.GetLabel("@General_DeletingEmail"))
                            End If
                            mail.MoveToDeletedFolder()
                        End If
                    Case OutlookDocument.ImportResult.Warning

                End Select
            End If
        Catch ex As Exception
            Track("ArchiveEmail. Error: " & ex.ToString)
            errorString = ex.ToString
            result = OutlookDocument.ImportResult.Failure
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns a message only when the list holds exactly one entry of e-mail type. Two entries,
    ''' such as an e-mail and an attachment, give "", so callers fall back to showing the whole
    ''' result list.
    ''' </summary>
    Private Shared Function GetArchiveResultMessage(ByVal importEmailResult As List(Of ImportResultItem)) As String
        Dim result As String = String.Empty

        If importEmailResult IsNot Nothing AndAlso
                importEmailResult.Count = 1 AndAlso
                importEmailResult(0).ObjectType = ImportResultItem.OutlookObjectType.Email Then

            result = importEmailResult(0).ImportResultMessage
        End If

        Return result
    End Function


    ''' <summary>
    ''' Handler for ImportStateChanged. It passes the new state text to the sender's dialog row.
    ''' </summary>
    Private Shared Sub OutlookDocumentEmail_ImportStateChanged(ByVal sender As OutlookDocumentEmail, ByVal newState As String)
        If sender IsNot Nothing Then
            ArchivingAction.UpdateArchivingDialogAction(sender, newState)
        End If
    End Sub

    ''' <summary>
    ''' Shows a message in the shared progress window. The two extra arguments are fixed at False
    ''' and Nothing.
    ''' </summary>
    Private Shared Sub ShowProgress(ByVal message As String)
        App.RunningProcess.ShowProgress(message, False, Nothing)
    End Sub

    Private Shared Sub HideProgress()
        App.RunningProcess.HideProgress()
    End Sub

    ''' <summary>
    ''' Hides the progress window first, then shows a modal exclamation box.
    ''' </summary>
    Private Shared Sub ShowErrorMessage(ByVal prompt As String, ByVal title As String)
        HideProgress()
        MyApplication.MsgBox(prompt, MsgBoxStyle.Exclamation, title, Nothing, "")
    End Sub
    ''' <summary>
    ''' Same order as ShowErrorMessage, with an information icon.
    ''' </summary>
    Private Shared Sub ShowInfoMessage(ByVal prompt As String, ByVal title As String)
        HideProgress()
        MyApplication.MsgBox(prompt, MsgBoxStyle.Information, title, Nothing, "")
    End Sub


    ''' <summary>
    ''' Any existing dialog is closed first, so only one is ever held in RunningDlg. The calling
    ''' thread then sleeps for 100 ms after the dialog is started.
    ''' </summary>
    Public Shared Sub ShowArchivingDialog(Optional ByVal list As GartaNiaObjectList(Of OutlookItem) = Nothing)
        ArchivingAction.HideArchivingDialog()
        RunningDlg = New RunningArchivingDlg(list)
        RunningDlg.StartRunningArchivingDlg()
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Creates the dialog with an empty list on first use, then adds the e-mail items to it.
    ''' </summary>
    Public Shared Sub AddListToArchivingDialog(ByVal list As GartaNiaObjectList(Of OutlookItem), ByVal isShortcut As Boolean)
        If RunningDlg Is Nothing Then ArchivingAction.ShowArchivingDialog(Nothing)
        RunningDlg.AddListToArchivingDialog(list, isShortcut)
    End Sub

    ''' <summary>
    ''' Overload for composed PDF items with the same lazy creation.
    ''' </summary>
    Public Shared Sub AddListToArchivingDialog(ByVal list As GartaNiaObjectList(Of ComposePdfOutputItem), ByVal isShortcut As Boolean)
        If RunningDlg Is Nothing Then ArchivingAction.ShowArchivingDialog(Nothing)
        RunningDlg.AddListToArchivingDialog(list, isShortcut)
    End Sub

    ''' <summary>
    ''' Like the other Update methods, this silently does nothing once the dialog has been hidden,
    ''' so archiving continues without feedback.
    ''' </summary>
    Public Shared Sub UpdateArchivingDialogProgress(ByVal progressText As String, ByVal progressState As ArchivingDlg.ProgressState)
        If RunningDlg IsNot Nothing Then RunningDlg.UpdateProgress(progressText, progressState)
    End Sub

    ''' <summary>
    ''' item may be an e-mail, a composed PDF item or Nothing; it is passed on unchanged.
    ''' </summary>
    Public Shared Sub UpdateArchivingDialogItem(ByVal item As Object, ByVal documentEmailState As ArchivingDlg.DocumentEmailState, Optional ByVal errorText As String = "")
        If RunningDlg IsNot Nothing Then RunningDlg.UpdateItem(item, documentEmailState, errorText)
    End Sub
    Public Shared Sub UpdateArchivingDialogItem(ByVal item As Object, ByVal documentEmailState As ArchivingDlg.DocumentEmailState, ByVal importEmailResult As List(Of ImportResultItem))
        If RunningDlg IsNot Nothing Then RunningDlg.UpdateItem(item, documentEmailState, importEmailResult)
    End Sub

    Public Shared Sub UpdateArchivingDialogAction(ByVal item As Object, ByVal archivingAction As String)
        If RunningDlg IsNot Nothing Then RunningDlg.UpdateArchivingAction(item, archivingAction)
    End Sub

    Public Shared Sub UpdateArchivingTitle(ByVal newTitle As String)
        If RunningDlg IsNot Nothing Then RunningDlg.UpdateTitle(newTitle)
    End Sub

    ''' <summary>
    ''' Setting the field to Nothing lets the next AddListToArchivingDialog call start a fresh
    ''' dialog.
    ''' </summary>
    Public Shared Sub HideArchivingDialog()
        If RunningDlg IsNot Nothing Then
            RunningDlg.CloseRunningArchivingDlg()
            RunningDlg = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Brings the running dialog to the front if one exists.
    ''' </summary>
    Public Shared Sub ArchivingDialog_EnsureVisible()
        If RunningDlg IsNot Nothing Then
            RunningDlg.ActivateForm()
        End If
    End Sub

    ''' <summary>
    ''' Picks a summary label in three cases: all counted items succeeded, nothing succeeded and
    ''' nothing warned, or a mix. For example, totalCount 5 with succeededCount 3, one warning and
    ''' one failure gives errorCount 2 and the plural error label.
    ''' </summary>
    Public Shared Function GetFinalArchivingMessage(ByVal totalCount As Integer, ByVal succeededCount As Integer, ByVal archivedWithWarningsCount As Integer, ByVal emailsCount As Integer, ByVal locationsCount As Integer, ByVal composedPdfItemsCount As Integer) As String
        ' Also true when both counts are 0, such as after a single-e-mail run. With emailsCount 0
        ' and composedPdfItemsCount 0, that gives the no-e-mails label.
        If totalCount = succeededCount Then
            If emailsCount = 0 AndAlso composedPdfItemsCount = 0 Then
                Return Label.GetLabel("@Outlook_NoEmailsArchived")
            ElseIf emailsCount = 1 AndAlso composedPdfItemsCount = 0 Then
                Return Label.GetLabel("@SKI_EmailSuccessfullyArchivedToXLocations", {emailsCount.ToString, locationsCount.ToString})
            ElseIf emailsCount > 0 AndAlso composedPdfItemsCount = 0 Then
                Return Label.GetLabel("@SKI_EmailsSuccessfullyArchived", {emailsCount.ToString, locationsCount.ToString})
            ElseIf emailsCount = 0 AndAlso composedPdfItemsCount = 1 Then
                Return Label.GetLabel("@Outlook_XObjectsArchivedToXLocations", {composedPdfItemsCount.ToString, locationsCount.ToString})
            ElseIf emailsCount = 0 AndAlso composedPdfItemsCount > 0 Then
                Return Label.GetLabel("@Outlook_XObjectArchivedToXLocations", {composedPdfItemsCount.ToString, locationsCount.ToString})
            Else
                Return Label.GetLabel("@Outlook_XObjectsArchivedToYLocations", {emailsCount.ToString, locationsCount.ToString})
            End If

        ElseIf succeededCount = 0 AndAlso archivedWithWarningsCount = 0 Then
            ' Each no-success label ends with a new line.
            If composedPdfItemsCount = 0 AndAlso emailsCount <> 0 Then
                Return Label.GetLabel("@Outlook_NoEmailsArchived") & vbNewLine
            ElseIf emailsCount = 0 AndAlso composedPdfItemsCount <> 0 Then
                Return Label.GetLabel("@Outlook_NoComposedPDFArchived") & vbNewLine
            Else
                Return Label.GetLabel("@Outlook_NoObjectsArchived") & vbNewLine
            End If

        Else
            ' Warnings count as errors here, because they are never added to succeededCount.
            Dim errorCount As Integer = totalCount - succeededCount

            If errorCount = 1 Then
                Return Label.GetLabel("@SKI_ErrorOccuredWhileArchiving", {locationsCount.ToString})
            Else
                Return Label.GetLabel("@SKI_ErrorsOccuredWhileArchiving", {errorCount.ToString, locationsCount.ToString})
            End If
        End If
    End Function
End Class
End Namespace
