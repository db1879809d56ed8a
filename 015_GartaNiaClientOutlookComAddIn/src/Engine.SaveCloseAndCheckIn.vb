' Saves, closes and checks in the document that is open in the Office host (Excel, Word,
' PowerPoint, Visio or Project), choosing the host branch from _AddinModule.HostApplicationType.
' Ribbon handlers and the silent check-in entry points set _AddinModule.FinishEditingMode and
' update the check-in mode prefix first, then save and close (or, when editing continues, only
' save) through SaveDocument, CloseDocument or SaveAndCloseDocument. After that they call the
' loaded document model's CheckIn or UndoCheckOut. DocumentSilentCheckIn also validates the
' document store first and can route the file through the OneDrive helpers before versioning. The
' touch helpers stamp a UTC timestamp into the document under the name GartaNiaSyncTouch.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO
Imports CommonClientControls
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.OneDrive
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports Excel = Microsoft.Office.Interop.Excel
Imports MSProject = Microsoft.Office.Interop.MSProject
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Visio = Microsoft.Office.Interop.Visio
Imports Word = Microsoft.Office.Interop.Word

Partial Public Class Engine

#Region "GartaNia Add-in"

#Region "variables"
#End Region

#Region "methods"

#Region "methods for addin engine"

    ''' <summary>
    ''' Stamps the current UTC time into the custom document property GartaNiaSyncTouch. It uses
    ''' late-bound reflection because CustomDocumentProperties is exposed as an untyped COM object.
    ''' Unlike the Word variant it does not save the presentation. Any failure is only tracked and
    ''' never rethrown.
    ''' </summary>
    Private Sub TouchPowerPointPresentation(presentation As PowerPoint.Presentation)
        Try
            ' Round-trip style text with milliseconds and a literal Z suffix, formatted from
            ' UtcNow so the stamp does not depend on the local time zone.
            Dim touchStr = System.DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
            Dim vars As Object = presentation.CustomDocumentProperties
            Dim varsType As System.Type = vars.GetType()
            Try
                ' Looking up a missing property name throws, and the inner Catch turns that case
                ' into creating the property.
                Dim expectedVar As Object = varsType.InvokeMember("Item", Reflection.BindingFlags.GetProperty, Nothing, vars, New Object() {"GartaNiaSyncTouch"})
                expectedVar.[GetType]().InvokeMember("Value", Reflection.BindingFlags.SetProperty, Nothing, expectedVar, New Object() {touchStr})
            Catch
                ' Arguments are the name, False for not linked to content, type code 4 as passed,
                ' and the timestamp value.
                varsType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, vars, New Object() {"GartaNiaSyncTouch", False, 4, touchStr})
            End Try
        Catch ex As Exception
            Track("TouchPowerPointPresentation failed. Exception: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Writes the same UTC stamp into the Word document variable GartaNiaSyncTouch, creating the
    ''' variable when the lookup throws, and then saves the document so the stamp persists.
    ''' </summary>
    Private Sub TouchWordDocument(wordDoc As Word.Document)
        Try
            Dim touchStr = System.DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
            Try
                wordDoc.Variables.Item("GartaNiaSyncTouch").Value = touchStr
            Catch
                wordDoc.Variables.Add("GartaNiaSyncTouch", touchStr)
            End Try

            ' Runs only after the variable is written, and a failure here falls into the outer
            ' handlers below.
            wordDoc.Save()
        Catch e As COMException
            ' The comparison is on exact message text, so this COMException is skipped silently
            ' only when Word reports it with this wording; every other COMException is tracked.
            If e.Message = "The Variable name already exists." Then

            Else
                Track("TouchWordDocument failed. COMException: " & e.ToString())
            End If
        Catch ex As Exception
            Track("TouchWordDocument failed. Exception: " & ex.ToString())
        End Try
    End Sub

#End Region

#Region "methods for ribbon"

    ''' <summary>
    ''' Saves and closes the active document in whatever host is running, with close alerts left on.
    ''' The saved path is discarded, and neither FinishEditingMode nor the check-in prefix is set
    ''' here.
    ''' </summary>
    Public Sub CheckInAdxRibbonButton_OnClick(documentId As Integer, sender As Object, control As IRibbonControl, pressed As Boolean)
        Dim pathToSavedDocument = String.Empty
        SaveAndCloseDocument(documentId, pathToSavedDocument)
    End Sub

    ''' <summary>
    ''' Runs only after the user confirms discarding changes, and returns early when the current
    ''' document id is 0. It marks the finish mode as UndoCheckOut, updates the prefix, closes the
    ''' document without alerts and undoes the check-out. The local working file is deleted unless
    ''' the document is used as source.
    ''' </summary>
    Public Sub UndoEditAdxRibbonButton_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean, Optional owner As IntPtr = Nothing)
        If IsConfirmationedDiscardingChanges() Then
            Dim documentId = CInt(_AddinModule.GetCurrentDocumentId())
            If documentId = 0 Then Return

            Dim pathToDocument As String = String.Empty
            _AddinModule.FinishEditingMode = DocumentFinishEditingMode.UndoCheckOut
            Dim loadedDocument = GartaNia.Fundamentals.Model.Document.LoadById(Provider, documentId, False, False, False, False, False, False, False)
            UpdateDocumentCheckinModePrefix(loadedDocument.Id, loadedDocument.FileId, DocumentFinishEditingMode.UndoCheckOut)

            Dim hostType = CType(_AddinModule.HostApplicationType, ADXOfficeHostApp)
            If hostType = ADXOfficeHostApp.ohaExcel Then
                ' Only Excel is saved before closing; the other hosts are closed without saving.
                SaveExcelDocument(documentId)
            End If
            ' False suppresses alerts only in the Excel and Word branches so no save prompt
            ' appears. The Project branch closes with pjDoNotSave, while PowerPoint and Visio
            ' ignore the flag.
            CloseDocument(False)
            ' Read before UndoCheckOut so the deletion below uses the path that was in effect
            ' while the document was checked out.
            Dim checkOutPath As String = loadedDocument.CheckOutPath
            loadedDocument.UndoCheckOut(True)
            If Not loadedDocument.UseAsSource Then
                TryDeleteFile(checkOutPath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared form style, then shows a localized Yes/No question and returns True only
    ''' for Yes.
    ''' </summary>
    Private Function IsConfirmationedDiscardingChanges() As Boolean
        _AddinModule.ApplyCommonStyleForForms()
        If MyApplication.MsgBox_OldStyle(Label.GetLabel("@undodocchanges"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Label.GetLabel("@General_Gartania")) = MsgBoxResult.Yes Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "is document openedm from GartaNia"

    ''' <summary>
    ''' Returns Nothing when the document was not opened from GartaNia or has no id.
    ''' </summary>
    Public Function GetDocumentOpenedFromGartania(hostType As ADXOfficeHostApp) As GartaNia.Fundamentals.Model.Document
        ' The isCheckedOut output is collected but not used; only a non-zero id leads to loading
        ' the document, and every other case falls through to Nothing.
        Dim documentId As Integer = 0
        Dim isCheckedOut As Boolean = False
        If IsDocumentOpenedFromGartania(hostType, documentId, isCheckedOut, True) Then
            If documentId <> 0 Then
                Return GartaNia.Fundamentals.Model.Document.LoadById(Provider, documentId, False, False, False, False, False, False, False)
            End If
        End If
        Return Nothing
    End Function

#End Region

#Region "save/close outlook document"

    ''' <summary>
    ''' Saves without closing through the host-specific saver and stores the returned path. For
    ''' Excel, Word, PowerPoint and Visio it returns True whatever path comes back, and unknown
    ''' hosts also return True. Project is saved with -1 instead of the id, and its result is
    ''' success only when the returned string is non-empty; the ByRef path is left unchanged in that
    ''' case.
    ''' </summary>
    Private Function SaveDocument(documentId As Integer, ByRef pathToSavedDocument As String) As Boolean
        Select Case CType(_AddinModule.HostApplicationType, ADXOfficeHostApp)
            Case ADXOfficeHostApp.ohaExcel
                pathToSavedDocument = SaveExcelDocument(documentId)
            Case ADXOfficeHostApp.ohaWord
                pathToSavedDocument = SaveWordDocument(documentId)
            Case ADXOfficeHostApp.ohaPowerPoint
                pathToSavedDocument = SavePowerPointDocument(documentId)
            Case ADXOfficeHostApp.ohaVisio
                pathToSavedDocument = SaveVisioDocument(documentId)
            Case ADXOfficeHostApp.ohaProject
                Dim resultString As String = SaveProjectDocument(-1)
                Return Not String.IsNullOrEmpty(resultString)
        End Select
        Return True
    End Function

    ''' <summary>
    ''' close opened outlook document
    ''' </summary>
    Private Sub CloseDocument(Optional ShowAlerts As Boolean = True)
        ' Closes the active document without saving it here. When the host has no documents left,
        ' Excel, Word and PowerPoint maximize the window and switch the ribbon to blank-window
        ' buttons, while Visio and Project quit the application.
        Select Case CType(_AddinModule.HostApplicationType, ADXOfficeHostApp)
            Case ADXOfficeHostApp.ohaExcel
                Dim app As Excel._Application = CType(_AddinModule.ExcelApp, Excel._Application)
                Dim savedCultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                ' The close runs with the thread culture set to Excel's UI language, and the
                ' original culture is restored at the end of the branch.
                Dim cultureInfo = New System.Globalization.CultureInfo(app.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo

                ' The previous DisplayAlerts value is put back only when it was changed, so with
                ' ShowAlerts True the setting is never touched.
                Dim d = app.DisplayAlerts
                If Not ShowAlerts Then
                    app.DisplayAlerts = False
                End If
                app.ActiveWorkbook.Close()
                If Not ShowAlerts Then
                    app.DisplayAlerts = d
                End If

                If app.Workbooks.Count = 0 Then
                    Try
                        ' Errors while maximizing are ignored so that the ribbon switch below
                        ' still happens.
                        app.WindowState = Excel.XlWindowState.xlMaximized
                    Catch ex As Exception

                    End Try
                    _AddinModule.SwitchToBlankWindowButtons()
                End If

                System.Threading.Thread.CurrentThread.CurrentCulture = savedCultureInfo
            Case ADXOfficeHostApp.ohaWord
                Dim app As Word.Application = CType(_AddinModule.WordApp, Word.Application)
                Dim d = app.DisplayAlerts
                If Not ShowAlerts Then
                    app.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
                End If
                app.ActiveDocument.Close()
                If Not ShowAlerts Then
                    app.DisplayAlerts = d
                End If
                If app.Documents.Count = 0 Then
                    app.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMaximize
                    _AddinModule.SwitchToBlankWindowButtons()
                End If
            Case ADXOfficeHostApp.ohaPowerPoint
                Dim app As PowerPoint._Application = CType(_AddinModule.PowerPointApp, PowerPoint._Application)
                app.ActivePresentation.Close()

                If app.Presentations.Count = 0 Then
                    app.WindowState = Microsoft.Office.Interop.PowerPoint.PpWindowState.ppWindowMaximized
                    _AddinModule.SwitchToBlankWindowButtons()
                End If
            Case ADXOfficeHostApp.ohaVisio
                Dim app As Visio.Application = CType(_AddinModule.VisioApp, Visio.Application)
                ' Closes only the active window; Visio quits when its document count reaches zero.
                app.ActiveWindow.Close()
                If app.Documents.Count = 0 Then
                    app.Quit()
                End If
            Case ADXOfficeHostApp.ohaProject
                Dim app As MSProject.Application = CType(_AddinModule.MSProjectApp, MSProject.Application)
                ' pjDoNotSave discards unsaved changes both for this file and when quitting.
                app.FileClose(MSProject.PjSaveType.pjDoNotSave)
                If app.Projects.Count = 0 Then
                    app.Quit(MSProject.PjSaveType.pjDoNotSave)
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Save-then-close counterpart of CloseDocument: each branch first calls the host-specific
    ''' saver and returns its path through pathToSavedDocument, then closes with alerts shown.
    ''' </summary>
    Private Sub SaveAndCloseDocument(documentId As Integer, ByRef pathToSavedDocument As String)
        Select Case CType(_AddinModule.HostApplicationType, ADXOfficeHostApp)
            Case ADXOfficeHostApp.ohaExcel
                pathToSavedDocument = SaveExcelDocument(documentId)

                Dim app As Excel._Application = CType(_AddinModule.ExcelApp, Excel._Application)
                Dim savedCultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                Dim cultureInfo = New System.Globalization.CultureInfo(app.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                System.Threading.Thread.CurrentThread.CurrentCulture = cultureInfo
                app.ActiveWorkbook.Close()

                If app.Workbooks.Count = 0 Then
                    Try
                        app.WindowState = Excel.XlWindowState.xlMaximized
                    Catch ex As Exception

                    End Try
                    _AddinModule.SwitchToBlankWindowButtons()
                End If

                System.Threading.Thread.CurrentThread.CurrentCulture = savedCultureInfo
            Case ADXOfficeHostApp.ohaWord
                pathToSavedDocument = SaveWordDocument(documentId)

                Dim app As Word.Application = CType(_AddinModule.WordApp, Word.Application)
                app.ActiveDocument.Close()
                If app.Documents.Count = 0 Then
                    app.WindowState = Microsoft.Office.Interop.Word.WdWindowState.wdWindowStateMaximize
                    _AddinModule.SwitchToBlankWindowButtons()
                End If
            Case ADXOfficeHostApp.ohaPowerPoint
                pathToSavedDocument = SavePowerPointDocument(documentId)

                Dim app As PowerPoint._Application = CType(_AddinModule.PowerPointApp, PowerPoint._Application)
                ' PowerPoint gets an extra Save on the active presentation after
                ' SavePowerPointDocument and before Close.
                app.ActivePresentation.Save()
                app.ActivePresentation.Close()

                If app.Presentations.Count = 0 Then
                    app.WindowState = Microsoft.Office.Interop.PowerPoint.PpWindowState.ppWindowMaximized
                    _AddinModule.SwitchToBlankWindowButtons()
                End If
            Case ADXOfficeHostApp.ohaVisio
                pathToSavedDocument = SaveVisioDocument(documentId)

                Dim app As Visio.Application = CType(_AddinModule.VisioApp, Visio.Application)
                app.ActiveWindow.Close()
                If app.Documents.Count = 0 Then
                    app.Quit()
                End If
            Case ADXOfficeHostApp.ohaProject
                ' Unlike SaveDocument, Project is saved with the real document id here, and it is
                ' closed and quit with pjSave.
                pathToSavedDocument = SaveProjectDocument(documentId)

                Dim app As MSProject.Application = CType(_AddinModule.MSProjectApp, MSProject.Application)
                app.FileClose(MSProject.PjSaveType.pjSave)
                If app.Projects.Count = 0 Then
                    app.Quit(MSProject.PjSaveType.pjSave)
                End If
            Case Else
        End Select
    End Sub
#End Region

#Region "DocumentSilentCheckIn"

    ''' <summary>
    ''' Runs only the store validation step of a silent check-in, passing True in the same
    ''' force-check position as DocumentSilentCheckIn. The network-drive diagnostic outputs are
    ''' discarded, and only the Boolean result is returned.
    ''' </summary>
    Public Function DocumentSilentCheckInForPdfValidateHD() As Boolean
        Dim isNetworkDriveAvailable = False
        Dim hasNetworkDrive = False
        Dim hasWrongMappedDriveRedirection As List(Of String) = Nothing
        Dim forceCheckOffLine = True
        Dim e As System.Exception = Nothing
        Return GartaNia.Client.Common.MyApplication.ValidateDocumentStore(isNetworkDriveAvailable, hasNetworkDrive, hasWrongMappedDriveRedirection, forceCheckOffLine, e)
    End Function

    ''' <summary>
    ''' Sets the finish mode and the check-in prefix, then saves and closes, without validating the
    ''' store or checking in. DocumentSilentCheckInForPdf performs the check-in as a separate call.
    ''' </summary>
    Public Sub DocumentSilentCheckInForPdfCloseDocument(document As GartaNia.Fundamentals.Model.Document, finishEditingMode As DocumentFinishEditingMode)
        _AddinModule.FinishEditingMode = finishEditingMode
        UpdateDocumentCheckinModePrefix(document.Id, document.FileId, finishEditingMode)
        Dim pathToSavedDocument = String.Empty
        SaveAndCloseDocument(document.Id, pathToSavedDocument)
    End Sub

    Public Sub DocumentSilentCheckInForPdf(document As GartaNia.Fundamentals.Model.Document, actionType As Enums.ActionType, finishEditingMode As DocumentFinishEditingMode)
        Dim feedBack As String
        ' Creates a version with an empty comment, the current culture name and the current user
        ' id. The returned entry id and the feedback text are ignored, and the finishEditingMode
        ' argument plays no part.
        document.CheckIn("", actionType, False,
                         DocumentVersionLogAction.CreateVersion,
                         Globalization.CultureInfo.CurrentCulture.Name,
                         MyApplication.Provider.UserId, 0, feedBack, True)
    End Sub

    ''' <summary>
    ''' this function is used to silent checkin document
    ''' </summary>
    ''' <param name="documentId">the internal ID of the document in the database</param>
    ''' <param name="actionType">the action persistent as already sent</param>
    ''' <param name="finishEditingMode">the mode of finish editing file</param>
    Public Sub DocumentSilentCheckIn(documentId As Integer, actionType As Enums.ActionType, finishEditingMode As DocumentFinishEditingMode)
        ' Full silent check-in: if the store validates, it sets the finish mode, loads the
        ' document, updates its prefix, and saves or saves-and-closes. It then optionally hands
        ' the file to the OneDrive helpers, creates a new version, and finally continues editing,
        ' deletes the working copy or logs the failure.
        Dim isNetworkDriveAvailable As Boolean = False
        Dim hasNetworkDrive As Boolean = False
        Dim hasWrongMappedDriveRedirection As List(Of String) = Nothing
        Dim forceCheckOnline As Boolean = True
        Dim e As System.Exception = Nothing
        ' When validation fails, nothing further happens and nothing is logged.
        If GartaNia.Client.Common.MyApplication.ValidateDocumentStore(isNetworkDriveAvailable, hasNetworkDrive, hasWrongMappedDriveRedirection, forceCheckOnline, e) Then
            _AddinModule.FinishEditingMode = finishEditingMode

            Dim loadedDocument = GartaNia.Fundamentals.Model.Document.LoadById(Provider, documentId, False, False, False, False, False, False, False)
            UpdateDocumentCheckinModePrefix(loadedDocument.Id, loadedDocument.FileId, finishEditingMode)

            ' Holds a Boolean as text: True becomes "True", and SaveDocument's result becomes
            ' "True" or "False". CBool below parses it back, and the save-and-close branch always
            ' leaves "True".
            Dim resultSave As String = True
            Dim pathToSavedDocument As String = String.Empty
            'For DocumentFinishEditingMode.ContinueCheckOut pathToDocument doesn't reload in next time when will be save document so correct it
            If finishEditingMode = DocumentFinishEditingMode.ContinueCheckOut Then
                ' For ContinueCheckOut the document stays open, so it is only saved and the
                ' version is made from the file on disk.
                resultSave = SaveDocument(loadedDocument.Id, pathToSavedDocument)
            Else
                SaveAndCloseDocument(loadedDocument.Id, pathToSavedDocument)
            End If

            If CBool(resultSave) Then
                ' Decides from the file extension whether the OneDrive route applies; when it does
                ' not, convResult keeps its default value.
                Dim forceUseOneDrive As Boolean = OneDriveHelper.CheckOutInOneDrive_NeedUseOneDrive(loadedDocument.Extension, Nothing)
                Dim convResult As CheckOutPathConverter.CheckOutPathConversionResult
                Dim resultCopy As CheckOutInOneDrive_ResultCopyOneDriveToHD
                If forceUseOneDrive Then
                    Dim doAction = False
                    resultCopy = OneDriveHelper.CheckOutInOneDrive_CopyFileFromOneDriveToHD(doAction, convResult, loadedDocument, Nothing)
                    ' When doAction is True and the copy result is anything but None, the file is
                    ' removed from disk and the method returns without creating a version.
                    If doAction AndAlso resultCopy <> CheckOutInOneDrive_ResultCopyOneDriveToHD.None Then
                        CheckOutPathConverter.CheckOutInOneDrive_RemoveFileFromHD(convResult)
                        Return
                    End If
                End If


                Dim feedBack As String
                Dim entryId As Integer = loadedDocument.CheckIn("", actionType, False,
                                                          DocumentVersionLogAction.CreateVersion,
                                                          Globalization.CultureInfo.CurrentCulture.Name,
                                                          MyApplication.Provider.UserId, 0, feedBack, True)
                ' A positive entry id is treated as a successfully created version.
                If entryId > 0 Then
                    If finishEditingMode = DocumentFinishEditingMode.ContinueCheckOut Then
                        ' Editing continues from the document's check-out path together with the
                        ' conversion result, and returns so nothing is deleted.
                        ContinueDocumentEditingWithCorrectPath(loadedDocument.Id, loadedDocument.CheckOutPath, convResult)
                        Return
                    Else
                        'Try delete file after silent checkin
                        TryDeleteFile(convResult.OneDrivePath)
                    End If
                Else
                    ' Example: documentId 42, actionType 3 and finishEditingMode 1 give
                    ' "documentId = 42; actionType = 3; finishEditingMode = 1". Enum values are
                    ' written as their integer codes.
                    Dim debug_info As String = String.Format("138012 Fails to create new version: documentId = {0}; actionType = {1}; finishEditingMode = {2}", documentId.ToString(), CInt(actionType).ToString(), CInt(finishEditingMode).ToString())
                    If forceUseOneDrive Then
                        ' The path conversion details are appended only when the OneDrive route
                        ' was used.
                        debug_info = debug_info & vbCrLf & "CheckOutPathConvResult:" & vbCrLf & CheckOutPathConverter.CheckOutPathConversionResult.Debug_Info(convResult)
                    End If
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, debug_info, False)
                End If
            End If
        End If
    End Sub

#End Region

#End Region

#End Region

End Class
