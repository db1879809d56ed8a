' Drives the add-in's ribbon for each Office host: it opens the phrase library and distribution
' merge panes on click, rewrites the ribbon XML before load, clears the permission cache on a
' background timer, and dispatches messages sent to the add-in module. On a refresh message it
' reads the host's active document and normalizes its path. It records the path in
' SwitchToEditModeButtonStates, calls DefineRibbonButtons, then compares the path with checked-out
' recently used documents to switch buttons into check-in or template-edit mode. Several other
' messages carry a 32-bit value in unmanaged memory from Engine, which the handler reads and then
' frees. SwitchToEditModeButtonStates is emptied by INIT_MESSAGE, so each session starts with no
' recorded paths.
Option Explicit On
Imports Common =GartaNia.Client.Common
Imports Microsoft.Office.Interop.Outlook
Imports AddinExpress.MSO
Imports System.ComponentModel
Imports System.Threading
Imports GartaNia.Client.Classes.DocumentExtensions
Imports System.IO
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Visio = Microsoft.Office.Interop.Visio
Imports MSProject = Microsoft.Office.Interop.MSProject
Imports Microsoft.Office.Core
Imports AlriRexEngine
Imports GartaNia.Client.UserInterface.OneDrive
Imports AddinExpress.XL

Partial Public Class AddinModule
    Inherits ADXAddinModule


    ''' <summary>
    ''' Opens the phrase library pane only when the server version check passes. It shows the pane
    ''' before hiding the button and showing the Word task pane. A failure is sorted into one of
    ''' three outcomes: a missing user starts a synchronous connection check, a communication
    ''' failure gives an informational "server unresponsive" box, and anything else shows the raw
    ''' message as a critical box.
    ''' </summary>
    Private Sub PhraseLibraryAdxRibbonButton_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles PhraseLibraryAdxRibbonButton.OnClick


        If InteropInstance.CheckServerVersion Then
            Dim loginModeConfigured = InteropInstance.IsLoginModeConfigured
            ' Flags the recently used cache for refresh, so opening the pane also causes the
            ' document list to be reloaded.
            NeedRefreshMruCashe = True
            Try
                '------------------------------------------------------------------
                '<<< 10211
                ' Show pane explicitly to avoid ADX label overwrite error
                ShowPane(Me.PhraseLibraryAdxRibbonButton)
                '------------------------------------------------------------------
                Me.PhraseLibraryAdxRibbonButton.Visible = False
                ' Marks the phrase library as enabled before the task pane is shown, so code that
                ' reacts to the pane opening already sees the flag set.
                Me.IsPhraseLibraryEnabled = True

                Me.PhraseLibraryAdxWordTaskPanesCollectionItem.ShowTaskPane()
            Catch ex As Exception
                ' Both strings must appear in the inner exception text: an authentication call
                ' that failed because the user was not found. This case re-runs the connection
                ' check instead of showing a message.
                If ex.InnerException IsNot Nothing AndAlso ex.InnerException.ToString.Contains("WebService.PerformAuthentication") _
                        AndAlso ex.InnerException.ToString.Contains("UserNotFoundException") Then
                    Track("StartCheckProcess called: PhraseLibraryAdxRibbonButton_OnClick")
                    ' Runs synchronously, so the click handler waits for the check to finish.
                    InteropInstance.StartCheckProcess(Engine.ConnectionCheckMode.Sync)

                ElseIf ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is System.ServiceModel.EndpointNotFoundException OrElse
                    ex.ToString.Contains("The web service call encountered a Communication exception") OrElse ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then

                    Track("PhraseLibraryAdxRibbonButton_OnClick: " & ex.ToString)
                    Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                Else
                    ' Fallback for every other error, which shows the exception message with a
                    ' critical icon and no title.
                    Common.MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
                End If
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Same pattern as the phrase library click, for the distribution merge pane. It has no
    ''' user-not-found branch, so such an error falls through to the critical message box.
    ''' </summary>
    Private Sub DistributionMergeAdxRibbonButton_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles DistributionMergeAdxRibbonButton.OnClick

        If InteropInstance.CheckServerVersion Then
            ' Requests a refresh of the recently used cache, as the phrase library click also
            ' does.
            NeedRefreshMruCashe = True

            Try
                ' Shows the pane before hiding the button and showing the task pane, in the same
                ' order as the phrase library click.
                ShowPane(Me.DistributionMergeAdxRibbonButton)
                Me.DistributionMergeAdxRibbonButton.Visible = False
                Me.DistributionMergeAdxWordTaskPanesCollectionItem.ShowTaskPane()
            Catch ex As Exception
                ' Same precedence as the phrase library handler: the endpoint-not-found check
                ' needs a non-null inner exception, while the two text matches apply to the whole
                ' exception.
                If ex.InnerException IsNot Nothing AndAlso TypeOf (ex.InnerException) Is System.ServiceModel.EndpointNotFoundException OrElse
                       ex.ToString.Contains("The web service call encountered a Communication exception") OrElse ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then

                    Track("DistributionMergeAdxRibbonButton_OnClick: " & ex.ToString)
                    Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                Else
                    Common.MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
                End If
            End Try
        End If

    End Sub

    '<<< 7155
    Private Sub AddinModule_OnRibbonBeforeLoad(ByVal sender As Object, ByVal e As ADXRibbonBeforeLoadEventArgs) Handles Me.OnRibbonBeforeLoad
        ' Runs before Add-in Express loads the ribbon XML. Any exception is only tracked, so the
        ' ribbon still loads, possibly with unchanged XML.
        Try
            Track("AddinModule_OnRibbonBeforeLoad")

            'quick hack to support show/hide
            If Not String.IsNullOrEmpty(e.Xml) Then
                ' Replaces every tab's getVisible callback with a static visible="true". Tabs
                ' using that callback therefore always start visible. Later visibility changes go
                ' through the Visible properties set in the message handler.
                e.Xml = e.Xml.Replace("tab getVisible=""getVisible_Callback""", "tab visible=""true""")
            End If

        Catch ex As Exception
            Track("AddinModule_OnRibbonBeforeLoad - Exception: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loops forever and never returns: every 10 minutes (10 × 60000 ms) it empties the permission
    ''' cache. Because the worker stays busy, the IsBusy check in the message handler starts it only
    ''' once.
    ''' </summary>
    Public Sub CleanCacheBackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        ' Timeout is in minutes and is converted to milliseconds by the multiplication below.
        Dim PermissionClearTimeout As Integer = 10

        While True
            Thread.Sleep(PermissionClearTimeout * 60000)
            Common.PermissionCashe.ClearCashe()
        End While

    End Sub

    ''' <summary>
    ''' Registered as the worker's progress handler, but it has no body, and DoWork never reports
    ''' progress.
    ''' </summary>
    Public Sub CleanCacheBackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

    End Sub

    ''' <summary>
    ''' Records each document path once per session. The first time a non-blank path is seen, it
    ''' sets the recently used refresh state to True. A repeated path, or a null or whitespace path,
    ''' changes nothing. INIT_MESSAGE clears the list, so every path counts as new again after it.
    ''' </summary>
    Public Sub CheckSwitchToEditModeState(sourcePath As String)

        ' Uses an exact, case-sensitive string comparison, so two spellings of the same path are
        ' both counted as new.
        If Not String.IsNullOrWhiteSpace(sourcePath) AndAlso SwitchToEditModeButtonStates.
            Where(Function(item) item = sourcePath).Count() = 0 Then

            InteropInstance.SetMRURefreshState(True)
            SwitchToEditModeButtonStates.Add(sourcePath)
        End If

    End Sub

    ''' <summary>
    ''' Central dispatcher for messages sent to the add-in module. The branch is chosen by
    ''' e.Message. At the end it logs the document path, full name, read-only flag and message id,
    ''' except for SHOW_CONNECTING_MESSAGE, which returns early and skips that log.
    ''' </summary>
    Private Sub AddinModule_OnSendMessage(sender As Object, e As ADXSendMessageEventArgs) Handles Me.OnSendMessage

        Track($"AddinModule_OnSendMessage. BEGIN e.Message = {e.Message.ToString()}")

        ' Starts the cache-clearing worker on the first message only. After that, the endless loop
        ' keeps IsBusy true.
        If Not CleanCacheBackgroundWorker.IsBusy Then
            AddHandler CleanCacheBackgroundWorker.DoWork, AddressOf CleanCacheBackgroundWorker_DoWork
            AddHandler CleanCacheBackgroundWorker.ProgressChanged, AddressOf CleanCacheBackgroundWorker_ProgressChanged

            CleanCacheBackgroundWorker.WorkerReportsProgress = True
            CleanCacheBackgroundWorker.RunWorkerAsync()
        End If

        ' Despite its name, this becomes True when the active document has an empty Path, which is
        ' what an unsaved document has. A True value skips the checked-out comparison further
        ' down.
        Dim documentIsReadOnly As Boolean = False
        Dim debugFullName As String = String.Empty
        ' Stays empty when no document is open. The final debug log then receives an empty path.
        Dim currentDocumentPath As String = ""
        Try
            Select Case e.Message
                Case INIT_MESSAGE
                    ' Resets the set of seen paths, so CheckSwitchToEditModeState treats every
                    ' document as new again.
                    SwitchToEditModeButtonStates.Clear()
                ' These messages need no action here, but they still reach the final debug log.
                Case RUN_MESSAGE, SHOW_MESSAGE, HIDE_MESSAGE

                Case REFRESH_RIBBON_MESSAGE
                    Track("AddinModule_OnSendMessage. REFRESH_RIBBON_MESSAGE")
                    ' Clears the refresh state first. CheckSwitchToEditModeState can then set it
                    ' back to True if the active document's path has not been seen before.
                    InteropInstance.SetMRURefreshState(False)

                    Select Case MyBase.HostType
                        Case ADXOfficeHostApp.ohaExcel
                            ' 8003 sometimes the ExcelApp.ActiveWorkBook is still nothing ,
                            ' though the book was already opened .
                            ' This could depend from other exeption which had occurred just before open the book, so the Excel application is under proces.
                            ' Changing the culture info to excel .
                            Dim langSettings As LanguageSettings = Nothing
                            ' Excel COM objects are held in locals so the Finally block can
                            ' release each one. The release happens even when a property read
                            ' throws.
                            Dim workbooks As Excel.Workbooks = Nothing
                            Dim ActWorkbook As Excel.Workbook = Nothing
                            Try
                                langSettings = ExcelApp.LanguageSettings
                                Dim backCult As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                                ' Builds a culture from Excel's UI language ID and uses it while
                                ' workbook properties are read. The previous culture is restored
                                ' after the workbook block.
                                Dim newCult As New Globalization.CultureInfo(ExcelApp.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI))
                                Track("System.Threading.Thread.CurrentThread.CurrentCulture = NewCulture")
                                System.Threading.Thread.CurrentThread.CurrentCulture = newCult
                                workbooks = ExcelApp.Workbooks
                                ActWorkbook = ExcelApp.ActiveWorkbook

                                If workbooks.Count > 0 Then
                                    If ActWorkbook IsNot Nothing Then

                                        ' An unsaved workbook has an empty Path, which makes the
                                        ' flag True and skips the checked-out comparison below.
                                        documentIsReadOnly = String.IsNullOrEmpty(ActWorkbook.Path)
                                        debugFullName = ActWorkbook.FullName '1 +++ ADDED TO DEBUG TAB 26049 DEBUG 1 +++

                                        ' Path and name are combined into one normalized path.
                                        ' Every later comparison uses this path.
                                        currentDocumentPath = CheckOutPathConverter.NormalizeOfficeDocumentPath(ActWorkbook.Path, ActWorkbook.Name)

                                        Dim isReadOnly As Boolean = ActWorkbook.ReadOnly

                                        ' Only tracks which save caption applies. The caption
                                        ' itself is set by DefineRibbonButtons from the read-only
                                        ' flag.
                                        If isReadOnly Then
                                            Track("SaveToDNButton.Caption = Label.GetLabel(""@General_SaveCopyinGartaNia"")")
                                        Else
                                            Track("SaveToDNButton.Caption = Label.GetLabel(""@outlookwizard_saveingartania"")")
                                        End If
                                        CheckSwitchToEditModeState(currentDocumentPath)
                                        ' Receives the workbook's real read-only state. This
                                        ' differs from documentIsReadOnly, which only reflects
                                        ' whether the workbook has a path.
                                        Me.DefineRibbonButtons(isReadOnly, currentDocumentPath)
                                    End If
                                End If
                                Track("System.Threading.Thread.CurrentThread.CurrentCulture = OldCulture")
                                System.Threading.Thread.CurrentThread.CurrentCulture = backCult
                                ' Runs whenever this Excel block completes, even if no workbook is
                                ' open.
                                SigningAdxRibbonButton.Caption = Label.GetLabel("@Sign_Signing")
                                Track("SigningAdxRibbonButton.Caption SET ")
                            Finally
                                If workbooks IsNot Nothing Then
                                    Marshal.ReleaseComObject(workbooks)
                                End If
                                If ActWorkbook IsNot Nothing Then
                                    Marshal.ReleaseComObject(ActWorkbook)
                                End If
                                If langSettings IsNot Nothing Then
                                    Marshal.ReleaseComObject(langSettings)
                                End If
                            End Try
                        Case ADXOfficeHostApp.ohaWord
                            ' Requires at least one open document and a non-null active document.
                            ' Otherwise nothing is updated for Word.
                            If WordApp.Documents.Count > 0 Then
                                If WordApp.ActiveDocument IsNot Nothing Then
                                    documentIsReadOnly = String.IsNullOrEmpty(WordApp.ActiveDocument.Path)
                                    debugFullName = WordApp.ActiveDocument.FullName 'ADDED TO DEBUG 26049

                                    currentDocumentPath = CheckOutPathConverter.NormalizeOfficeDocumentPath(WordApp.ActiveDocument.Path, WordApp.ActiveDocument.Name)

                                    CheckSwitchToEditModeState(currentDocumentPath)

                                    ' Passes Word's own ReadOnly Boolean directly. The hosts that
                                    ' use MsoTriState or integer flags compare against zero
                                    ' instead.
                                    Me.DefineRibbonButtons(WordApp.ActiveDocument.ReadOnly, currentDocumentPath)
                                    ' Only the Word branch sets the phrase library and
                                    ' distribution merge captions, the buttons whose click
                                    ' handlers open Word task panes.
                                    PhraseLibraryAdxRibbonButton.Caption = Label.GetLabel("@PL_OpenPhraseLibrary")
                                    SigningAdxRibbonButton.Caption = Label.GetLabel("@Sign_Signing")
                                    DistributionMergeAdxRibbonButton.Caption = Label.GetLabel("@General_ABMergeFields")
                                End If
                            End If
                        Case ADXOfficeHostApp.ohaPowerPoint
                            Track("Enter powerpoint section")

                            ' Retries when PowerPoint rejects the COM call while busy. The loop
                            ' makes up to six attempts (retryCount 0 to 5), sleeping 500, 1000,
                            ' 1500, 2000 and 2500 ms between them, 7.5 s in total. If the sixth
                            ' attempt is rejected, retryCount reaches 6, the limit is logged and
                            ' the loop ends.
                            Dim retryCount As Integer = 0
                            Dim maxRetries As Integer = 5
                            Dim succeeded As Boolean = False

                            While Not succeeded AndAlso retryCount <= maxRetries
                                Try
                                    If PowerPointApp.Presentations.Count > 0 Then
                                        If PowerPointApp.ActivePresentation IsNot Nothing Then
                                            Track("If PowerPointApp.ActivePresentation IsNot Nothing Then")

                                            documentIsReadOnly = String.IsNullOrEmpty(PowerPointApp.ActivePresentation.Path)
                                            debugFullName = PowerPointApp.ActivePresentation.FullName

                                            currentDocumentPath = CheckOutPathConverter.NormalizeOfficeDocumentPath(PowerPointApp.ActivePresentation.Path, PowerPointApp.ActivePresentation.Name)

                                            ' ReadOnly is an MsoTriState, so any nonzero value,
                                            ' including msoTrue (-1), counts as read-only.
                                            Dim isReadOnly As MsoTriState = PowerPointApp.ActivePresentation.ReadOnly
                                            If isReadOnly <> 0 Then
                                                Track("PP. SaveToDNButton.Caption = General_SaveCopyinGartaNia")
                                            Else
                                                Track("PP. SaveToDNButton.Caption = outlookwizard_saveingartania")
                                            End If
                                            CheckSwitchToEditModeState(currentDocumentPath)
                                            Me.DefineRibbonButtons(isReadOnly <> 0, currentDocumentPath)
                                        End If
                                    End If
                                    ' Reached also when no presentation is open, so an empty
                                    ' PowerPoint counts as success and is not retried.
                                    succeeded = True
                                Catch ex As System.Runtime.InteropServices.COMException When ex.HResult = &H80010001
                                    retryCount += 1
                                    If retryCount <= maxRetries Then
                                        Track($"PowerPoint RPC_E_CALL_REJECTED, retry {retryCount.ToString()}")
                                        Thread.Sleep(500 * retryCount)
                                    Else
                                        Track("PowerPoint RPC_E_CALL_REJECTED, max retries exceeded")
                                    End If
                                End Try
                            End While
                        Case ADXOfficeHostApp.ohaVisio
                            If VisioApp.Documents.Count > 0 Then
                                If VisioApp.ActiveDocument IsNot Nothing Then

                                    documentIsReadOnly = String.IsNullOrEmpty(VisioApp.ActiveDocument.Path)
                                    debugFullName = VisioApp.ActiveDocument.FullName 'ADDED TO DEBUG 26049

                                    currentDocumentPath = CheckOutPathConverter.NormalizeOfficeDocumentPath(VisioApp.ActiveDocument.Path, VisioApp.ActiveDocument.Name)

                                    CheckSwitchToEditModeState(currentDocumentPath)
                                    ' Visio reports ReadOnly as a number, so any nonzero value is
                                    ' converted to True.
                                    Me.DefineRibbonButtons(VisioApp.ActiveDocument.ReadOnly <> 0, currentDocumentPath)
                                End If
                            End If
                        Case ADXOfficeHostApp.ohaProject
                            If MSProjectApp.Projects.Count > 0 Then
                                If MSProjectApp.ActiveProject IsNot Nothing Then

                                    documentIsReadOnly = String.IsNullOrEmpty(MSProjectApp.ActiveProject.Path)
                                    debugFullName = MSProjectApp.ActiveProject.FullName '1 +++ ADDED TO DEBUG 26049 DEBUG 1 +++

                                    currentDocumentPath = CheckOutPathConverter.NormalizeOfficeDocumentPath(MSProjectApp.ActiveProject.Path, MSProjectApp.ActiveProject.Name)

                                    ' Adds the Project extension when the normalized path lacks
                                    ' it. For example, "C:\Plans\Budget" becomes
                                    ' "C:\Plans\Budget.mpp". Paths already ending in ".MPP" in any
                                    ' case, and empty paths, are left alone.
                                    If Not String.IsNullOrEmpty(currentDocumentPath) AndAlso Not currentDocumentPath.EndsWith(".mpp", StringComparison.OrdinalIgnoreCase) Then
                                        currentDocumentPath &= ".mpp"
                                    End If

                                    CheckSwitchToEditModeState(currentDocumentPath)
                                    Me.DefineRibbonButtons(MSProjectApp.ActiveProject.ReadOnly, currentDocumentPath)
                                End If
                            End If

                        Case Else
                            'Do nothing
                    End Select 'MyBase.HostType

                    ' Outlook has no document here, and an unsaved document has no path. Both skip
                    ' the comparison with checked-out documents.
                    If MyBase.HostType <> ADXOfficeHostApp.ohaOutlook AndAlso Not documentIsReadOnly Then

                        Try
                            ' Without a provider there is no server connection, so button states
                            ' are left as DefineRibbonButtons set them.
                            If Engine.Provider IsNot Nothing Then

                                Track("Dim DocList As Model.GartaNiaObjectList(Of Model.UsageLists.MostRecentlyUsedBaseItem)")
                                Dim DocList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem) = CheckedOutDocuments
                                If DocList IsNot Nothing Then
                                    ' Each entry is cast to MostRecentlyUsedDocument. The loop
                                    ' stops at the first entry that decides the ribbon state.
                                    For Each MRU As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In DocList
                                        ' Entries attached to an agenda item (id greater than 0)
                                        ' or added to an appointment get the check-in treatment,
                                        ' but only if their checkout path matches the current
                                        ' document.
                                        If MRU.AgendaItemId > 0 OrElse MRU.DocumentType = Fundamentals.Enums.DocumentType.AdditionalAppointmentDocument Then
                                            'document assigned to 'Komplett' agendaitem OR assigned to appointment as addition
                                            If CheckOutPathConverter.IsPathesToTheSameDocument(MRU.CheckOutPath, currentDocumentPath) Then
                                                'this is a checked out document assigned to 'Komplett' agendaitem
                                                SigningAdxRibbonButton.Visible = False
                                                ' The edit-mode switch stays visible only for agenda
                                                ' item documents, not for appointment additions.
                                                SwitchToEditModeAdxRibbonButton.Visible = Not (MRU.DocumentType = Fundamentals.Enums.DocumentType.AdditionalAppointmentDocument)
                                                HideSigningPane()
                                                SaveToDNButton.Caption = Label.GetLabel("@document_checkin")
                                                SaveToDNButton.Image = 10
                                                Exit For
                                            End If
                                        End If

                                        ' Reached for any entry whose first test did not end the
                                        ' loop. A matching path means the current document is a
                                        ' checked-out copy with edit permission.
                                        If CheckOutPathConverter.IsPathesToTheSameDocument(MRU.CheckOutPath, currentDocumentPath) Then
                                            ' Keeps the edit-mode button visible only when
                                            ' DefineRibbonButtons has already defined it for this
                                            ' document.
                                            If Not Me.IsSwitchToEditModeAdxRibbonButtonDefined Then
                                                SwitchToEditModeAdxRibbonButton.Visible = False
                                            End If
                                            'this is checked out document with edit permission
                                            If MRU.FileId = -1 AndAlso MRU.DocumentType = GartaNia.Fundamentals.Enums.DocumentType.Template Then
                                                ' A FileId of -1 combined with the Template type is
                                                ' the case handled as editing a template. Signing
                                                ' visibility then depends on IsSigningAllowed
                                                ' instead of being forced off.
                                                TemplateIsOnEdit = True
                                                SigningAdxRibbonButton.Visible = IsSigningAllowed(Nothing)


                                                ' Collapses the finish-editing sub-items before the
                                                ' check-in, PDF/UA and finish-editing entries are
                                                ' shown.
                                                ShowOrHideFinishEditingSubItems(False)

                                                CheckInAdxRibbonButton.Visible = True
                                                PdfUaAdxRibbonButton.Visible = True
                                                FinishEditingAdxRibbonMenu.Visible = True
                                                'Wizard needed for finishing Template
                                            Else
                                                'Document is not assigned to 'Komplett' agendaitem OR not assigned to appointment as addition
                                                SaveToDNButton.Visible = False
                                                ' Ordinary checked-out documents lose the save and
                                                ' signing buttons and get the finish-editing menu
                                                ' captioned as check-in.
                                                SigningAdxRibbonButton.Visible = False
                                                HideSigningPane()
                                                FinishEditingAdxRibbonMenu.Visible = True
                                                FinishEditingAdxRibbonMenu.Caption = Label.GetLabel("@document_checkin")
                                            End If
                                            Exit For
                                        ElseIf currentDocumentPath.ToLower().Contains("/editdocument/") Then
                                            ' Documents opened over http or https from an
                                            ' edit-document address hide the save button and the
                                            ' whole ribbon.
                                            If currentDocumentPath.ToLower().StartsWith("http://") OrElse currentDocumentPath.ToLower().StartsWith("https://") Then
                                                SaveToDNButton.Visible = False
                                                Me.GartaNiaRibbon.Visible = False
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Catch ex As Exception
                            ' Only a not-found user triggers a synchronous connection check here.
                            ' Other errors in this block are swallowed.
                            If ex.InnerException IsNot Nothing AndAlso ex.InnerException.ToString.Contains("WebService.PerformAuthentication") _
                                AndAlso ex.InnerException.ToString.Contains("UserNotFoundException") Then
                                Track("StartCheckProcess called: UserNotFoundException")
                                InteropInstance.StartCheckProcess(Engine.ConnectionCheckMode.Sync)
                            End If

                        Finally
                            ' Runs whether or not the comparison threw, so the running status is
                            ' always unregistered after a refresh.
                            Common.MyApplication.UnregisterRunningStatus(False)
                        End Try


                    End If

                ' Intentionally has no action, but the message still reaches the final debug log.
                Case HIDE_OUTLOOK_RIBBONS_MESSAGE
                Case SHOW_RIBBON_MESSAGE
                    ' The engine passes the flag through unmanaged memory. Any nonzero 32-bit
                    ' value means the ribbon should be shown, and the memory is freed once read.
                    Dim IntPtr As IntPtr = Engine.UsageIntPtr
                    Dim Usage As Boolean = Runtime.InteropServices.Marshal.ReadInt32(IntPtr) <> 0
                    Track("AddinModule_OnSendMessage. SHOW_RIBBON_MESSAGE, Usage = " & Usage.ToString())
                    If Me.GartaNiaRibbon IsNot Nothing Then
                        ' Each control is checked for Nothing first, because not every control
                        ' exists in every host.
                        Me.GartaNiaRibbon.Visible = Usage
                    End If
                    If Me.SaveToDNButton IsNot Nothing Then
                        Me.SaveToDNButton.Visible = Usage
                    End If
                    If Me.SaveToDNReadButton IsNot Nothing Then
                        Me.SaveToDNReadButton.Visible = Usage
                    End If
                    If Me.PhraseLibraryOutlookForm IsNot Nothing Then
                        ' The phrase library form is hidden whatever the flag is.
                        Me.PhraseLibraryOutlookForm.Hide()
                    End If
                    ' The handler frees the buffer after reading it, so each pointer can be
                    ' consumed only once.
                    Marshal.FreeHGlobal(IntPtr)
                Case ErrorLoadingDNButton_VISIBLE_MESSAGE
                    Dim IntPtr As IntPtr = Engine.ErrorButtonIntPtr
                    Dim ErrorButtonVisible As Boolean = Runtime.InteropServices.Marshal.ReadInt32(IntPtr) <> 0
                    ' Unlike the other flag messages, this one sets the button without checking it
                    ' for Nothing.
                    ErrorLoadingDNButton.Visible = ErrorButtonVisible
                    Marshal.FreeHGlobal(IntPtr)
                Case SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE
                    Dim IntPtr As IntPtr = Engine.ShowButtonsDependingOnSettingIntPtr
                    Dim ShowButtonsDependingOnSetting As Boolean = Runtime.InteropServices.Marshal.ReadInt32(IntPtr) <> 0
                    Track("AddinModule_OnSendMessage. SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, Usage = " & ShowButtonsDependingOnSetting.ToString())

                    If Me.SaveToDNButton IsNot Nothing Then
                        Me.SaveToDNButton.Visible = ShowButtonsDependingOnSetting
                    End If

                    If Me.GartaNiaRibbon IsNot Nothing Then
                        Me.GartaNiaRibbon.Visible = ShowButtonsDependingOnSetting
                    End If
                    ' When the setting is off, the email information buttons, groups, menu and all
                    ' three tabs are hidden too. Turning it back on restores only the save button
                    ' and the ribbon here.
                    If Not ShowButtonsDependingOnSetting Then
                        If Me.EmailInformationRibbonButton IsNot Nothing Then
                            Me.EmailInformationRibbonButton.Visible = False
                        End If
                        If Me.EmailInformationAdxRibbonButton IsNot Nothing Then
                            Me.EmailInformationAdxRibbonButton.Visible = False
                        End If
                        If Me.GartaNiaAdxRibbonGroup IsNot Nothing Then
                            Me.GartaNiaAdxRibbonGroup.Visible = False
                        End If
                        If Me.GartaNiaReadAdxRibbonGroup IsNot Nothing Then
                            Me.GartaNiaReadAdxRibbonGroup.Visible = False
                        End If
                        If Me.AdxRibbonMenu1 IsNot Nothing Then
                            Me.AdxRibbonMenu1.Visible = False
                        End If
                        If Me.AdxRibbonGroup1 IsNot Nothing Then
                            Me.AdxRibbonGroup1.Visible = False
                        End If

                        If Me.GartaNiaAdxRibbonTab IsNot Nothing Then
                            Me.GartaNiaAdxRibbonTab.Visible = False
                        End If

                        If Me.GartaNiaReadAdxRibbonTab IsNot Nothing Then
                            Me.GartaNiaReadAdxRibbonTab.Visible = False
                        End If

                        If Me.GartaNiaAppointmentAdxRibbonTab IsNot Nothing Then
                            Me.GartaNiaAppointmentAdxRibbonTab.Visible = False
                        End If
                    End If
                    If Me.SaveToDNButton IsNot Nothing Then
                        ' Sets the save button's image index after every such message, whatever
                        ' the setting.
                        Me.SaveToDNButton.Image = 1
                    End If
                    Marshal.FreeHGlobal(IntPtr)
                Case SHOW_EMAIL_INFORMATION_MESSAGE
                    Dim IntPtr As IntPtr = Engine.ShowEmailInformationButtonIntPrt
                    Dim ShowEmailInformation As Boolean = Runtime.InteropServices.Marshal.ReadInt32(IntPtr) <> 0
                    Me.EmailInformationRibbonButton.Visible = ShowEmailInformation
                    Me.EmailInformationAdxRibbonButton.Visible = ShowEmailInformation
                    Marshal.FreeHGlobal(IntPtr)
                Case SET_OFFICE2007_ICON_MESSAGE
                    Dim IntPtr As IntPtr = Engine.SetOffice2007IconIntPtr
                    ' The stored integer is cast directly to the ribbon control size enum.
                    Dim ControlSize As ADXRibbonXControlSize = CType(Runtime.InteropServices.Marshal.ReadInt32(IntPtr), ADXRibbonXControlSize)
                    Me.SaveToDNButton.Size = ControlSize
                    Marshal.FreeHGlobal(IntPtr)
                Case CHECK_IS_OFFICE2007_MESSAGE
                Case ENABLE_SAVETODNBUTTON_MESSAGE
                    ' Unlike the other flag messages, this one reads its pointer from the module
                    ' itself rather than from Engine.
                    Dim IntPtr As IntPtr = Me.EnableSaveToDNButtonIntPtr
                    Dim EnableSaveToDNButton As Boolean = Runtime.InteropServices.Marshal.ReadInt32(IntPtr) <> 0
                    Me.SaveToDNButton.Enabled = EnableSaveToDNButton
                    Marshal.FreeHGlobal(IntPtr)
                Case CONNECTION_CHECK_MESSAGE

                    Try
                        Track("AddinModule_OnSendMessage. e.Message = CONNECTION_CHECK_MESSAGE")
                        Dim IntPtr As IntPtr = Engine.ConnectionCheckAsyncIntPtr
                        ' The stored integer selects the connection check mode.
                        Dim ConnectionCheckAsync As Engine.ConnectionCheckMode = CType(Runtime.InteropServices.Marshal.ReadInt32(IntPtr), Engine.ConnectionCheckMode)
                        If ConnectionCheckAsync = Engine.ConnectionCheckMode.Async OrElse
                            ConnectionCheckAsync = Engine.ConnectionCheckMode.ManualAsync Then

                            Track("AddinModule_OnSendMessage. e.Message = CONNECTION_CHECK_MESSAGE, Async = TRUE")
                            ' The asynchronous modes run the check on a new STA thread, so this
                            ' handler returns without waiting. Other modes run it on the calling
                            ' thread.
                            Dim cctStarter = New Thread(
                                Sub()
                                    InteropInstance.ConnectionCheck_DoWork_Wrapper(ConnectionCheckAsync, Me.HostType)
                                End Sub)
                            cctStarter.SetApartmentState(ApartmentState.STA)
                            cctStarter.Start()
                        Else
                            Track("AddinModule_OnSendMessage. e.Message = CONNECTION_CHECK_MESSAGE, Async = FALSE")
                            InteropInstance.ConnectionCheck_DoWork_Wrapper(ConnectionCheckAsync, Me.HostType)
                        End If
                        ' Frees the buffer only if everything before it succeeded. An exception
                        ' jumps straight to the Catch block.
                        Marshal.FreeHGlobal(IntPtr)
                    Catch ex As Exception
                        Track("AddinModule_OnSendMessage. Error: " & ex.ToString())
                    End Try

                Case SHOW_CONNECTING_MESSAGE
                    ' Returns immediately and skips the final debug log.
                    Return

                Case SHOW_PHRASE_LIBRARY
                    If InteropInstance.CheckServerVersion Then
                        ' Reuses the same server check and ShowPane call as the click handler, but
                        ' does not set the refresh flag and does not show the task pane.
                        ShowPane(Me.PhraseLibraryAdxRibbonButton)

                    End If
                Case SHOW_SIGNING
                    If InteropInstance.CheckServerVersion Then
                        ShowPane(Me.SigningAdxRibbonButton)
                    End If

            End Select
        Catch ex As Exception
            Track("AddinModule_OnSendMessage. Error: " & ex.ToString())
            ' A not-found user restarts the connection check. Any other error is logged to the
            ' server through the provider when one exists.
            If ex.InnerException IsNot Nothing AndAlso ex.InnerException.ToString.Contains("WebService.PerformAuthentication") _
            AndAlso ex.InnerException.ToString.Contains("UserNotFoundException") Then
                Track("StartCheckProcess called: UserNotFoundException 2")
                InteropInstance.StartCheckProcess(Engine.ConnectionCheckMode.Sync)

            ElseIf Engine.Provider IsNot Nothing Then
                Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
            End If

            ' Runs after either branch above, so a communication failure is also reported as a
            ' lost connection.
            If Engine.ConnectionCheck.IsCommunicationException(ex) Then
                Engine.ConnectionCheck.ConnectionLost()
            End If
        End Try
        ' Logs the state gathered during this call. For messages that do not read a document, the
        ' values stay at their defaults: empty path, empty name and False.
        Debug_LogByDocumentNumber(currentDocumentPath, debugFullName, documentIsReadOnly, e.Message)
    End Sub 'AddinModule_OnSendMessage

End Class
