' Saves, checks out and attaches documents from the Office host the add-in runs in: it re-saves
' the active host document to a recomputed check-out path, deletes leftover files with retries and
' logging, records most-recently-used entries, and handles the save-and-send and attach ribbon
' buttons. The button handlers first test the server with CheckServerState. When no connection
' exists, they start STA threads that poll ConnectionEstablished and then attach or re-run the
' handler. The import wizard can run on its own STA thread, which the caller joins, so the caller
' waits either way. Excel work switches the thread's CurrentCulture to Excel's UI language and
' restores it afterwards.
Imports System.Threading
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.Windows.Forms
Imports GartaNia.Client.Common
Imports CMdlLib = GartaNia.Client.Common
Imports Microsoft.Office.Interop.Outlook
Imports GartaNia.Functions
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Enums.LogConst
Imports GartaNia.WebService
Imports AddinExpress.MSO
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Client.Common.Forms
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.UsageLists
Imports Excel.Constants
Imports GartaNia.Client.UserInterface.OneDrive
Imports GartaNia.Client.UserInterface
Imports WizardPages = GartaNia.Client.Common.WizardConst.ImportEMailWizardPages
Imports GartaNia.Client.Pdf

Partial Public Class Engine

#Region "Declorations"

    ''' <summary>
    ''' Outlook Items collections declared WithEvents, so handlers in this partial class can bind to
    ''' events of the saved-items and deleted-items folders.
    ''' </summary>
    Private WithEvents _SaveFolderItems As Items
    Private WithEvents _SaveFolderItemsCollection As IList(Of Items)
    Private WithEvents _DeletedFolderItems As Items
    Private WithEvents _DeletedFolderItemsCollection As IList(Of Items)

#End Region

#Region "Methods"
    ''' <summary>
    ''' Create path for document
    ''' </summary>
    Private Sub ContinueDocumentEditingWithCorrectPath(ByVal documentId As Integer, ByVal previousVersionCheckedOutPath As String, checkOutPathConvResult As CheckOutPathConverter.CheckOutPathConversionResult)
        ' Reloads the document record from the provider by id, passing False for every optional
        ' flag, so the path is built from the stored data rather than the open window.
        Dim currentDoc As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(Provider(), documentId, False, False, False, False, False, False, False)
        Dim currentDocumentDirectoryPath As String = currentDoc.HomeDirectoryPath(GartaNia.Fundamentals.Model.Document.PathType.CheckOut)
        ' The check-out file name is built for the latest stored version, so the new file name
        ' follows that version number.
        Dim fileName As String = currentDoc.FileName(GartaNia.Fundamentals.Model.Document.PathType.CheckOut, currentDoc.LatestVersion.Version, License, , , False, False)
        Dim newTempFullFileName As String = System.IO.Path.Combine(currentDocumentDirectoryPath, fileName)
        ' When the OneDrive conversion points at an existing file, only the directory moves to
        ' that file's folder and the file name stays the computed one. For example, OneDrivePath
        ' "C:\OD\Docs\a.docx" with fileName "b.docx" gives "C:\OD\Docs\b.docx".
        If Not String.IsNullOrWhiteSpace(checkOutPathConvResult.OneDrivePath) AndAlso IO.File.Exists(checkOutPathConvResult.OneDrivePath) Then
            currentDocumentDirectoryPath = System.IO.Path.GetDirectoryName(checkOutPathConvResult.OneDrivePath)
            newTempFullFileName = System.IO.Path.Combine(currentDocumentDirectoryPath, fileName)
        End If
        ' The new path and owner are saved before the host document is written, so the stored
        ' check-out info points at the new path even if SaveAs fails below.
        currentDoc.CheckOutPath() = newTempFullFileName
        currentDoc.CheckOutToId() = Provider.UserId
        currentDoc.SaveCheckOutInfo()

        ' The target folder must exist before SaveAs, or the host's save into a missing directory
        ' would fail.
        GartaNia.Functions.File.CheckExistsOrCreateFolder(currentDocumentDirectoryPath)

        Dim hostApplication As ADXOfficeHostApp = _AddinModule.HostApplicationType
        Select Case hostApplication
            Case ADXOfficeHostApp.ohaExcel
                Dim excelApp As Excel._Application = _AddinModule.ExcelApp()
                ' Excel's SaveAs runs under a culture matching Excel's UI language. The Finally
                ' block restores the thread culture and DisplayAlerts even if the save throws.
                Dim currentUiCulture As System.Globalization.CultureInfo =
                        System.Threading.Thread.CurrentThread.CurrentCulture
                Dim uiCulture As New System.Globalization.CultureInfo(
                                excelApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                System.Threading.Thread.CurrentThread.CurrentCulture = uiCulture
                Try
                    Excel_ExitEditMode(excelApp)

                    ' With DisplayAlerts off, Excel takes default answers instead of prompting,
                    ' for example to overwrite an existing file at the path.
                    excelApp.DisplayAlerts = False
                    excelApp.ActiveWorkbook.SaveAs(currentDoc.CheckOutPath, excelApp.ActiveWorkbook.FileFormat, , , False, , Excel.XlSaveAsAccessMode.xlNoChange)
                Finally
                    excelApp.DisplayAlerts = True
                    System.Threading.Thread.CurrentThread.CurrentCulture = currentUiCulture
                End Try
            Case ADXOfficeHostApp.ohaWord
                Dim wordApplication As Word.Application = _AddinModule.WordApp()
                Dim ActiveDoc As Word.Document
                ActiveDoc = wordApplication.ActiveDocument()
                ' Word keeps the document's current SaveFormat, so only the location changes.
                ActiveDoc.SaveAs(currentDoc.CheckOutPath, wordApplication.ActiveDocument.SaveFormat)
            Case ADXOfficeHostApp.ohaPowerPoint
                Dim powerPointApplication As PowerPoint.Application = _AddinModule.PowerPointApp()
                ' PowerPoint needs an explicit save type, derived here from the stored document
                ' extension.
                powerPointApplication.ActivePresentation.SaveAs(currentDoc.CheckOutPath, GetPowerPointSaveTypeByExtension(currentDoc.Extension))
            Case ADXOfficeHostApp.ohaVisio
                Dim visioApplication As Visio.Application = _AddinModule.VisioApp()
                visioApplication.ActiveDocument.SaveAs(currentDoc.CheckOutPath)
            Case ADXOfficeHostApp.ohaMSProject
                Dim msProjectApplication As MSProject.Application = _AddinModule.MSProjectApp
                ' Alerts are suppressed for the duration of the Project SaveAs so that it runs
                ' without prompts.
                msProjectApplication.DisplayAlerts = False
                msProjectApplication.ActiveProject.SaveAs(currentDoc.CheckOutPath)
                msProjectApplication.DisplayAlerts = True
        End Select
        ' Cleanup after the new copy is saved: the previous version's checked-out file and the
        ' OneDrive source file are removed. Failures are logged and traced but not rethrown, so
        ' the check-out stays completed.
        Try
            Dim msg As String = String.Empty
            ' DeleteDocument reports problems through msg rather than by throwing, which is why
            ' msg is checked afterwards.
            If Not String.IsNullOrWhiteSpace(previousVersionCheckedOutPath) AndAlso IO.File.Exists(previousVersionCheckedOutPath) Then GartaNia.Functions.File.DeleteDocument(previousVersionCheckedOutPath, msg)
            TryDeleteFile(checkOutPathConvResult.OneDrivePath)
            If Not String.IsNullOrEmpty(msg) Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, msg)
                Track("Removing previous version on check in and continue: " & msg)
            End If

        Catch ex As Exception
            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString)
            Track("Removing previous version on check in and continue: " & ex.ToString)
        End Try
        ' Flags the MRU cache as stale and asks the ribbon to refresh, so the menus show the new
        ' check-out.
        _AddinModule.NeedRefreshMruCashe = True
        _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)
    End Sub

    ''' <summary>
    ''' Does nothing for a blank or missing path. Otherwise it calls TryDeleteWithRetry with 5 and
    ''' 300, then waits 300 ms and checks the file is really gone before counting the delete as
    ''' done. A trace is written on failure, when the call took over 1000 ms, or when the debug
    ''' doc-number check matches. Only failures and debug matches go to MultipleLog. For example, a
    ''' successful delete taking 1200 ms is traced but not sent to MultipleLog.
    ''' </summary>
    Public Sub TryDeleteFile(path As String)
        If String.IsNullOrWhiteSpace(path) Then Return
        Try
            If Not System.IO.File.Exists(path) Then Return
            Dim resultOfDeleting As Boolean = False
            Dim latestError As String = String.Empty
            Dim countOfAttempts As Integer = 0
            Dim showTrace As Boolean = False
            ' showTrace forces full tracing for paths matched by the debug doc-number check, even
            ' when deletion succeeds quickly.
            If Debug_IsPathOrNameContainsDocNumber(path, False) Then showTrace = True
            Dim sw As Stopwatch = Stopwatch.StartNew()
            resultOfDeleting = GartaNia.Functions.File.TryDeleteWithRetry(path, 5, 300, latestError, countOfAttempts)
            sw.Stop()
            If resultOfDeleting Then
                Thread.Sleep(300)
                ' A reported success is overridden if the file still exists 300 ms later.
                resultOfDeleting = Not System.IO.File.Exists(path)
            End If
            If Not resultOfDeleting OrElse sw.Elapsed.TotalMilliseconds > 1000 OrElse showTrace Then
                Dim track1 As String = String.Format("TryDeleteWithRetry took {0} ms with ResultOfDeleting {1} with countOfAttempts {2} for file: {3}",
                       CInt(sw.Elapsed.TotalMilliseconds).ToString, resultOfDeleting.ToString, countOfAttempts.ToString, path)
                If Not String.IsNullOrWhiteSpace(latestError) Then
                    track1 = track1 & vbNewLine & "The latest error: " & latestError
                End If
                Track(track1)
                Try
                    If showTrace OrElse Not resultOfDeleting Then
                        ' A fixed correlation ID is passed so that all these delete entries are
                        ' grouped under one ID.
                        Dim correlationID As String = "13815401"
                        GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(
                                MyApplication.Provider, correlationID, track1, GartaNia.Fundamentals.Model.Log.ExceptionType.OtherHandledException, True, 3)
                    End If
                Catch ex As Exception
                    'nothing to do in the catch block.
                End Try
            End If
        Catch ex As Exception
            ' Unexpected errors, including from the existence check, are logged and traced but
            ' never leave this method.
            GartaNia.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, ex.ToString, True)
            Track("TryDeleteFile: " & vbNewLine & path & vbNewLine & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Writes two MRU usage entries. The document entry carries the finish mode's integer and the
    ''' prefix joined by a pipe; a mode with value 2 gives "2|SilentCheckin". The file entry carries
    ''' no value.
    ''' </summary>
    Private Sub UpdateDocumentCheckinModePrefix(ByVal documentId As Integer, fileId As Integer, ByVal finishEditingMode As DocumentFinishEditingMode)
        Dim mostRecentlyUsedItemPrefix As String = "SilentCheckin"
        Dim mruCacheValue As String = CInt(finishEditingMode).ToString() & "|" & mostRecentlyUsedItemPrefix
        MostRecentlyUsedBaseItem.LogUsage(
            MyApplication.Provider(), MostRecentlyUsedId.Document, documentId, mruCacheValue)
        MostRecentlyUsedBaseItem.LogUsage(
            MyApplication.Provider(), MostRecentlyUsedId.File, fileId)
    End Sub

    Public Sub SaveAndSendAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean)
        Dim hostApplication As ADXOfficeHostApp = _AddinModule.HostApplicationType
        ' Defaults to a normal window for hosts other than Outlook.
        Dim explorerWindowState As OlWindowState = OlWindowState.olNormalWindow
        If hostApplication = ADXOfficeHostApp.ohaOutlook Then
            _IsWindowStateChangePossible = True
            Try
                ' The cast fails when the active Outlook window is not an Explorer, for example an
                ' open mail window; that case marks window state changes as not possible.
                explorerWindowState = CType(OutlookApp.ActiveWindow(), Explorer).WindowState
            Catch ex As Exception
                _IsWindowStateChangePossible = False
            End Try
        End If
        ' AndAlso binds tighter than OrElse, so this reads (server OK AndAlso user present) OrElse
        ' already connected. CheckServerState may show a message box before ConnectionEstablished
        ' is tested.
        If CheckServerState(ConnectionCheckMode.Async) AndAlso CheckUserPresentInGartaNia() OrElse
                                      ConnectionEstablished Then

            ' The window state is read again after the connection checks, because they can run
            ' dialogs and change the active window.
            If hostApplication = ADXOfficeHostApp.ohaOutlook Then
                _IsWindowStateChangePossible = True
                Try
                    explorerWindowState = CType(OutlookApp.ActiveWindow(), Explorer).WindowState
                Catch ex As Exception
                    _IsWindowStateChangePossible = False
                End Try
                ' Outlook saves through SaveFromOutlook and returns here; other hosts go to
                ' SaveFromOfficeApplication.
                SaveFromOutlook(explorerWindowState, True, True, True, False)
                Return
            End If
            SaveFromOfficeApplication(hostApplication)
        Else
            ' If there is no connection yet, one STA thread waits for it and attaches the item
            ' version. A second STA thread waits for the first and, once connected, runs this
            ' handler again from the start.
            If Not ConnectionEstablished Then
                ' ForceConnection makes AttachGartaNiaItemAsync show progress while it waits.
                ForceConnection = True
                Dim expandAsyncThread As New Thread(Sub() AttachGartaNiaItemAsync(hostApplication, AttachmentType.ItemVersion))
                expandAsyncThread.SetApartmentState(ApartmentState.STA)
                expandAsyncThread.Start()
                Dim attachItemThread As New Thread(Sub()
                                                       expandAsyncThread.Join()
                                                       ' If the wait ended without a connection, for
                                                       ' example because the user cancelled authentication,
                                                       ' the handler is not re-run.
                                                       If ConnectionEstablished Then SaveAndSendAdxRibbonButton_OnClick(sender, control, pressed)
                                                   End Sub)
                attachItemThread.SetApartmentState(ApartmentState.STA)
                attachItemThread.Start()
            End If
           
        End If

    End Sub

    ''' <summary>
    ''' Polls ConnectionEstablished every 200 ms. It stops early, ending the progress display, only
    ''' when the user cancels authentication; otherwise it keeps waiting. Once connected it attaches
    ''' only for the Outlook host and leaves other hosts to the caller's follow-up thread.
    ''' </summary>
    Private Sub AttachGartaNiaItemAsync(ByVal hostType As ADXOfficeHostApp, attachmentType As AttachmentType)
        If ForceConnection Then RunningProcess.StartProgress()
        While Not ConnectionEstablished
            If AuthenticationCanceledByUser Then
                RunningProcess.EndIfProgressRunning()
                Return
            End If
            Thread.Sleep(200)

        End While
        RunningProcess.EndIfProgressRunning()
        If hostType = ADXOfficeHostApp.ohaOutlook Then
            AttachDocument(attachmentType)
        End If

    End Sub

    ''' <summary>
    ''' Attaches directly when connected. Otherwise it uses the same two-thread wait as the save
    ''' handler, with the requested attachment type passed through.
    ''' </summary>
    Public Sub AttachGartaNiaItem_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean, Optional attachmentType As AttachmentType = AttachmentType.ItemVersion)

        Dim hostApplicationType As ADXOfficeHostApp = _AddinModule.HostApplicationType

        If CheckServerState(ConnectionCheckMode.Async) AndAlso CheckUserPresentInGartaNia() OrElse
                                      ConnectionEstablished Then


            AttachDocument(attachmentType)
        Else
            If Not ConnectionEstablished Then
                ForceConnection = True
                Dim expandAsyncThread As New Thread(Sub() AttachGartaNiaItemAsync(hostApplicationType, attachmentType))
                expandAsyncThread.SetApartmentState(ApartmentState.STA)
                expandAsyncThread.Start()
                Dim attachItemThread As New Thread(Sub()
                                                       expandAsyncThread.Join()
                                                       ' Outlook is excluded here because the first thread
                                                       ' already attached the item for Outlook; re-running
                                                       ' the handler would attach it twice.
                                                       If ConnectionEstablished AndAlso hostApplicationType <> ADXOfficeHostApp.ohaOutlook Then AttachGartaNiaItem_OnClick(sender, control, pressed, attachmentType)
                                                   End Sub)
                attachItemThread.SetApartmentState(ApartmentState.STA)
                attachItemThread.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when CheckResult is 0. With no provider and a configured login mode, it
    ''' starts the check process and suppresses the error box. Otherwise a non-zero result shows the
    ''' matching message, for example the database text for DatabaseNotAccessible.
    ''' </summary>
    Private Function CheckServerState(connectionCheckMode As ConnectionCheckMode) As Boolean
        Dim showError As Boolean = True
        If _Provider Is Nothing AndAlso IsLoginModeConfigured Then
            showError = False
            Track("StartCheckProcess called: CheckServerState")
            StartCheckProcess(connectionCheckMode)
        End If
        Select Case CheckResult
            Case 0
                Return True
            Case Else
                If showError Then MyApplication.MsgBox_OldStyle(GetMessageByCheckResult(CheckResult), vbExclamation, "GartaNia")
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Maps a check result to a user message; Available gives an empty string, and unlisted values
    ''' fall back to the generic not-available text.
    ''' </summary>
    Private Function GetMessageByCheckResult(ByVal checkResult As GartaNia.Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult) As String
        Select Case checkResult
            Case Provider.CheckWebServerResult.Available
                Return ""
            Case Provider.CheckWebServerResult.DatabaseNotAccessible
                Return "Database is not accessible. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailable
                Return "Server is not available. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailableForADUser
                Return "Server is not available for current AD user. Contact administrator for details."
            Case Provider.CheckWebServerResult.NotAvailableForCurrentUser
                Return "Server is not available for current user. Contact administrator for details."
            Case Else
                Return "Server is not available. Contact administrator for details."
        End Select
    End Function

#Region "IGartaNiaAddIn Members"

    ''' <summary>
    ''' Quitting Outlook logs the user out.
    ''' </summary>
    Public Sub adxOutlookEvents_Quit(sender As Object, e As EventArgs)
        Logout()
    End Sub

    Public Sub ItemSend(e As AddinExpress.MSO.ADXOlItemSendEventArgs)
    End Sub

    Public Sub AddinModule_AddinInitialize()
        Track("Engine - AddinModule_AddinInitialize")
        ' Delegates to the overload, passing False.
        AddinModule_AddinInitialize(False)
    End Sub

    ''' <summary>
    ''' Every add-in error is written to the event log. An inner exception whose text names both the
    ''' authentication call and UserNotFoundException restarts a synchronous connection check
    ''' instead of showing a dialog. All other errors show a modal exception form. The event is
    ''' marked handled in both branches.
    ''' </summary>
    Public Sub AddinModule_OnError(e As AddinExpress.MSO.ADXErrorEventArgs)
        WriteToLog(e.ADXError.ToString, EventLogEntryType.Error, 0, 0)
        If e.ADXError.InnerException IsNot Nothing AndAlso _
             e.ADXError.InnerException.ToString.Contains("WebService.PerformAuthentication") AndAlso
             e.ADXError.InnerException.ToString.Contains("UserNotFoundException") Then
            Track("StartCheckProcess called: AddinModule_OnError")
            StartCheckProcess(ConnectionCheckMode.Sync)
        Else
            Dim msg As New Forms.ExceptionMessage(e.ADXError)
            msg.ShowDialog()
            msg.Dispose()
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' With separateThread set, clears _Wizard and runs the wizard on a new STA thread, as Windows
    ''' Forms dialogs require, then blocks on Join and returns that run's result. Otherwise it runs
    ''' the wizard on the caller's thread.
    ''' </summary>
    Public Function StartWizardSeparateThread(ByVal emailMessage As GartaNiaObjectList(Of OutlookMail),
                                              ByVal windowState As OlWindowState,
                                              isCancelEmptyAddress As Boolean,
                                              separateThread As Boolean, isSend As Boolean,
                                              ByVal isOpenedEmail As Boolean) As Boolean
        If separateThread Then
            Track("StartWizardSeparateThread. Separate thread")
            _Wizard = Nothing
            Dim startWizardInstance As New StartWizard(emailMessage, windowState, isCancelEmptyAddress, isSend, isOpenedEmail)
            AddHandler startWizardInstance.OnStartWizard, AddressOf StartWizardEv
            Dim startWizardThread As New Thread(AddressOf startWizardInstance.StartThread)
            startWizardThread.SetApartmentState(ApartmentState.STA)
            startWizardThread.Start()
            startWizardThread.Join()
            Return startWizardInstance.GetResult()
        Else
            Track("StartWizardSeparateThread. Same thread.")
            Return StartWizard(emailMessage, windowState, isCancelEmptyAddress, isSend, isOpenedEmail)
        End If
    End Function

#End Region

    ''' <summary>
    ''' Wraps one mail in a one-element array so single and multiple mails share one path.
    ''' </summary>
    Private Sub StartSingleEmail(ByVal item As OutlookMail, ByVal isOpenedEmail As Boolean)
        StartMultipleEmails(New OutlookMail() {item}, isOpenedEmail)
    End Sub

    ''' <summary>
    ''' The wizard options come from instance fields, so those fields must be set before this is
    ''' called.
    ''' </summary>
    Private Sub StartMultipleEmails(ByVal item As IEnumerable(Of OutlookMail),
                                    ByVal isOpenedEmail As Boolean)
        Dim mailItems As New GartaNiaObjectList(Of OutlookMail)
        mailItems.AddRange(item)
        StartWizardSeparateThread(mailItems, _WindowState, _IsCancelEmptyAddress, _SeparateThread, _IsSend, isOpenedEmail)
    End Sub

    ''' <summary>
    ''' Splits at the last dot. A dot at index 0, as in ".hidden", counts as no extension. For
    ''' example, "Report.v2.docx" returns "Report.v2" and sets extension to ".docx". Without a dot,
    ''' extension keeps its incoming value; null or empty titles give "".
    ''' </summary>
    Private Function RemoveExtensionFromTitle(ByVal title As String, ByRef extension As String) As String
        If Not String.IsNullOrEmpty(title) Then
            Dim dotPosition As Integer = title.LastIndexOf("."c)
            If dotPosition > 0 Then
                extension = title.Substring(dotPosition)
                Return title.Substring(0, dotPosition)
            Else
                Return title
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Returns the active workbook's real file path for PDF conversion, or "" with a message when
    ''' no workbook is open. The culture switch matches the Excel save logic above, and each return
    ''' path restores the previous culture.
    ''' </summary>
    Public Function GetExcelDocumentPathToSaveAsPDF(ByVal documentId As Integer) As String
        Track("Entered SaveExcelDocumentAsPDF")
        Dim excelApp As Excel._Application = _AddinModule.ExcelApp()

        Track("SaveExcelDocumentAsPDF. Before culture change")
        Dim currenttUiCulture As System.Globalization.CultureInfo =
                        System.Threading.Thread.CurrentThread.CurrentCulture
        Dim uiCulture As New System.Globalization.CultureInfo(
                        excelApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
        System.Threading.Thread.CurrentThread.CurrentCulture = uiCulture
        Track("SaveExcelDocumentAsPDF. After culture change")

        If excelApp.ActiveWorkbook Is Nothing Then
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenWorkbookBeforeSave"))
            System.Threading.Thread.CurrentThread.CurrentCulture = currenttUiCulture
            Return ""
        Else

            ' Read-only workbooks are not saved. Save errors are only logged, so a path is still
            ' returned even if the latest edits were not saved.
            If Not excelApp.ActiveWorkbook.ReadOnly() Then
                Try
                    excelApp.ActiveWorkbook().Save()
                Catch ex As Exception
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString)
                End Try
            End If
            'must return real path in order to check whether we can converted to pdf as this should be real file.
            Dim newTempFullFileName As String = GetPathForDocument(excelApp.ActiveWorkbook.Path,
                                                                   excelApp.ActiveWorkbook.Name,
                                                                   excelApp.ActiveWorkbook,
                                                                   Nothing, Nothing, documentId)

            System.Threading.Thread.CurrentThread.CurrentCulture = currenttUiCulture
            Track("Result path: " & newTempFullFileName)
            Return newTempFullFileName
        End If
    End Function

#End Region

End Class
