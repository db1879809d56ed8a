' Engine's part that ties Office documents to GartaNia records and saves an Excel sheet as a PDF
' through the import dialog. The host-type overload of IsDocumentOpenedFromGartania reads the
' active document's path from the host application. When its extension calls for OneDrive
' handling, it turns that path into a local path with GetPathForDocument. It then matches the path
' against the add-in module's most-recently-used list and, failing that, the checked-out list,
' handing back the record id and source flag through ByRef parameters. SaveAsPDF uses
' GetDocumentOpenedFromGartania to carry the record's title and parent over to the PDF dialog.
' Logout ends each dialog session.
Option Strict Off
Option Explicit On

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Linq
Imports System.Threading
Imports System.Globalization
Imports Gartania.FileHelperFunctions

Partial Public Class Engine

#Region "Consts"

#End Region
#Region "Helpers"
        
        ''' <summary>
        ''' Reports whether the active document of the given host was opened from GartaNia. On a
        ''' match it writes the record's id and UseAsSource flag into the ByRef parameters;
        ''' otherwise it leaves them untouched. For a host type outside the Select, path stays
        ''' empty, so no most-recently-used record can match.
        ''' </summary>
        Public Function IsDocumentOpenedFromGartania(ByVal hostType As AddinExpress.MSO.ADXOfficeHostApp, Optional ByRef documentId As Integer = 0,
                                                     Optional ByRef useAsSource As Boolean = False,
                                                     Optional includingAgendaItems As Boolean = False) As Boolean
            ' path is the key compared with the stored records; docDir and docName are kept apart
            ' because GetPathForDocument needs them separately.
            Dim path As String = ""
            Dim docDir As String = ""
            Dim docName As String = String.Empty
            Dim workBookObject As Object = Nothing

            ' instApp is filled only for Word and Visio, the two document types whose copy step in
            ' GetPathForDocument works through the application object rather than the document.
            Dim instApp As Object = Nothing
            Select Case hostType
                Case AddinExpress.MSO.ADXOfficeHostApp.ExcelApp
                    Dim _xlsApp As Excel._Application = _AddinModule.ExcelApp
                    Dim sourceCultureInfo As CultureInfo
                    Dim currentCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture
                    ' Calls into the workbook run under the culture of Excel's interface language.
                    ' The Finally puts the thread's previous culture back, also when the Return
                    ' just below leaves early.
                    sourceCultureInfo = New CultureInfo(_xlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                    Thread.CurrentThread.CurrentCulture = sourceCultureInfo
                    Try
                        If _xlsApp.ActiveWorkbook Is Nothing Then Return False
                        path = _xlsApp.ActiveWorkbook.FullName
                        docDir = _xlsApp.ActiveWorkbook.Path
                        docName = _xlsApp.ActiveWorkbook.Name
                        workBookObject = _xlsApp.ActiveWorkbook
                    Finally
                        Thread.CurrentThread.CurrentCulture = currentCultureInfo
                    End Try
                Case AddinExpress.MSO.ADXOfficeHostApp.WordApp
                    Dim _wordApp As Word.Application = _AddinModule.WordApp
                    Try
                        If _wordApp.ActiveDocument Is Nothing Then Return False
                    Catch ex As Exception
                        ' This COM error code comes back from ActiveDocument when Word has no
                        ' document open, and it is treated as "not opened from GartaNia".
                        If ex.ToString.Contains("0x800A1098") Then Return False
                    End Try
                    path = _wordApp.ActiveDocument.FullName
                    docDir = _wordApp.ActiveDocument.Path
                    docName = _wordApp.ActiveDocument.Name
                    workBookObject = _wordApp.ActiveDocument
                    instApp = _wordApp
                Case AddinExpress.MSO.ADXOfficeHostApp.PowerPointApp
                    Dim _pptApp As PowerPoint._Application = _AddinModule.PowerPointApp
                    Dim ActivePresentation As PowerPoint.Presentation
                    ' Reading ActivePresentation is wrapped as a whole, so any exception, not just
                    ' a missing presentation, counts as not opened from GartaNia.
                    Try
                        ActivePresentation = _pptApp.ActivePresentation
                        If ActivePresentation Is Nothing Then Return False
                    Catch ex As Exception
                        Return False
                    End Try
                    path = _pptApp.ActivePresentation.FullName
                    docDir = ActivePresentation.Path
                    docName = _pptApp.ActivePresentation.Name
                    workBookObject = _pptApp.ActivePresentation
                Case AddinExpress.MSO.ADXOfficeHostApp.VisioApp
                    Dim visioApplication As Visio.Application = _AddinModule.VisioApp
                    ' Unlike Word and PowerPoint, Visio and Project lookups have no Try here, so a
                    ' COM exception from them reaches the caller.
                    If visioApplication.ActiveDocument Is Nothing Then Return False
                    path = visioApplication.ActiveDocument.FullName
                    docDir = visioApplication.ActiveDocument.Path
                    docName = visioApplication.ActiveDocument.Name
                    workBookObject = visioApplication.ActiveDocument
                    instApp = visioApplication
                Case AddinExpress.MSO.ADXOfficeHostApp.MSProjectApp
                    ' MSProjectApp
                    Dim projectApplication As MSProject.Application = _AddinModule.MSProjectApp
                    If projectApplication.ActiveProject Is Nothing Then Return False
                    path = projectApplication.ActiveProject.FullName
                    ' A FullName without the extension gets ".mpp" appended, for example "Plan"
                    ' becomes "Plan.mpp". Comparisons and the extension check below then see a
                    ' project file name.
                    If path.EndsWith(".mpp", StringComparison.OrdinalIgnoreCase) = False Then
                        path = path & ".mpp"
                    End If
                    docDir = projectApplication.ActiveProject.Path
                    docName = projectApplication.ActiveProject.Name
                    workBookObject = projectApplication.ActiveProject
            End Select

            Dim useOneDriveFilePath = False
            ' The extension alone decides whether OneDrive handling applies; a path without one
            ' skips it.
            Dim ext As String = System.IO.Path.GetExtension(path)
            If Not String.IsNullOrWhiteSpace(ext) Then
                useOneDriveFilePath = GartaNia.Client.UserInterface.OneDrive.OneDriveHelper.CheckOutInOneDrive_NeedUseOneDrive(ext, Nothing)
            End If

            ' Passing SPECIAL_DOCUMENTID keeps GetPathForDocument from making a local copy of a
            ' web-hosted file, so only the resolved local path is taken over.
            If useOneDriveFilePath AndAlso Not String.IsNullOrWhiteSpace(docDir) AndAlso Not String.IsNullOrWhiteSpace(docName) Then
                Debug_IsPathOrNameContainsDocNumber(docDir, True)
                path = GetPathForDocument(docDir, docName, workBookObject, instApp, False, SPECIAL_DOCUMENTID)
            End If

            ' An empty or missing most-recently-used list returns False at once, without looking
            ' at the checked-out list.
            Dim mostRecentlyUsedDocuments = CType(_AddinModule.MostRecentlyUsedDocuments, GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem))
            If mostRecentlyUsedDocuments Is Nothing OrElse Not mostRecentlyUsedDocuments.Any Then
                Return False
            End If
                ' Stored RecordString values hold the path after the first "|". For example,
                ' "12|C:\Docs\Plan.xlsx" is reduced to "c:\docs\plan.xlsx" and compared in lower
                ' case. A string without "|" is compared whole.
                For Each item In mostRecentlyUsedDocuments
                    Dim mrud = CType(item, Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
                    If String.IsNullOrEmpty(mrud.RecordString) Then Continue For
                    Dim recordStringForCheck = mrud.RecordString.ToLower
                    Dim index As Integer = recordStringForCheck.IndexOf("|")
                    If index <> -1 Then
                        If recordStringForCheck.Length > index Then
                            recordStringForCheck = recordStringForCheck.Substring(index + 1)
                        End If
                    End If
                    ' A RecordString ending in "|" leaves an empty remainder, which is skipped
                    ' rather than matched.
                    If String.IsNullOrEmpty(recordStringForCheck) Then Continue For
                    If recordStringForCheck.Equals(path.ToLower) Then
                        ' A path match on an agenda item ends the search with False when agenda
                        ' items are excluded, so the checked-out list is not consulted either.
                        If Not includingAgendaItems AndAlso (mrud.AgendaItemId > 0 OrElse mrud.DocumentType = GartaNia.Fundamentals.Enums.DocumentType.AgendaItem) Then Return False
                        documentId = mrud.RecordId
                        useAsSource = mrud.UseAsSource
                        Return True
                    End If
                Next item

                ' Second pass: documents checked out for editing, matched by their CheckOutPath.
                mostRecentlyUsedDocuments = CType(_AddinModule.CheckedOutDocuments, GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem))
                For Each item In mostRecentlyUsedDocuments
                    Dim mrud = CType(item, Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
                    ' With OneDrive in use the local and checked-out paths may differ in form, so
                    ' CheckOutPathConverter decides whether both point to one document. Otherwise
                    ' a case-insensitive equality test is used.
                    If useOneDriveFilePath Then
                        If Not OneDrive.CheckOutPathConverter.IsPathesToTheSameDocument(mrud.CheckOutPath, path) Then Continue For
                        documentId = mrud.RecordId
                        useAsSource = mrud.UseAsSource
                        Return True
                    ElseIf mrud.CheckOutPath.ToLower.Equals(path.ToLower) Then
                        documentId = mrud.RecordId
                        useAsSource = mrud.UseAsSource
                        Return True
                    End If
                Next item

                Return False

        End Function

        ''' <summary>
        ''' Path-based variant with no host application involved. The searchInEditingDocuments flag
        ''' picks which single list is searched, and only the most-recently-used search fills
        ''' documentId and useAsSource.
        ''' </summary>
        Public Function IsDocumentOpenedFromGartania(ByVal filePath As String, ByVal searchInEditingDocuments As Boolean, Optional ByRef documentId As Integer = 0, Optional ByRef useAsSource As Boolean = False, Optional includingAgendaItems As Boolean = False) As Boolean
            Dim path As String = filePath
            Dim mostRecentlyUsedDocuments As GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
            ' A checked-out match returns True after a case-insensitive path comparison, without
            ' setting documentId or useAsSource.
            If searchInEditingDocuments Then
                mostRecentlyUsedDocuments = CType(_AddinModule.CheckedOutDocuments, GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem))
                If mostRecentlyUsedDocuments Is Nothing OrElse mostRecentlyUsedDocuments.Any = False Then
                    Return False
                End If
                For Each item In mostRecentlyUsedDocuments
                    Dim mrud = CType(item, Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
                    If mrud.CheckOutPath.ToLower.Equals(path.ToLower) Then Return True
                Next item
            Else
                ' Same RecordString parsing and agenda-item rule as in the host-type overload,
                ' applied to filePath exactly as given.
                mostRecentlyUsedDocuments = CType(_AddinModule.MostRecentlyUsedDocuments, GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem))
                If mostRecentlyUsedDocuments Is Nothing OrElse mostRecentlyUsedDocuments.Any = False Then
                    Return False
                End If
                For Each item In mostRecentlyUsedDocuments
                    Dim mrud = CType(item, Fundamentals.Model.UsageLists.MostRecentlyUsedDocument)
                    If String.IsNullOrEmpty(mrud.RecordString) Then Continue For
                    Dim recordStringForCheck = mrud.RecordString.ToLower
                    Dim index As Integer = recordStringForCheck.IndexOf("|")
                    If index <> -1 Then
                        If recordStringForCheck.Length > index Then
                            recordStringForCheck = recordStringForCheck.Substring(index + 1)
                        End If
                    End If
                    If String.IsNullOrEmpty(recordStringForCheck) Then Continue For
                    If recordStringForCheck.Equals(path.ToLower) Then
                        If Not includingAgendaItems AndAlso (mrud.AgendaItemId > 0 OrElse mrud.DocumentType = GartaNia.Fundamentals.Enums.DocumentType.AgendaItem) Then Return False
                        documentId = mrud.RecordId
                        useAsSource = mrud.UseAsSource
                        Return True
                    End If
                Next item
            End If
            Return False
        End Function

#End Region
#Region "Save As PDF"

        ''' <summary>
        ''' Builds and shows the import dialog that saves the active Excel sheet as a PDF into
        ''' GartaNia. Only ExcelApp is configured in the Select below. Logout runs in the inner
        ''' Finally, so the early exits before the inner Try do not reach it.
        ''' </summary>
        Private Sub SaveAsPDF(hostType As AddinExpress.MSO.ADXOfficeHostApp, ByVal documentId As Integer)
            ' The outer Try catches failures of Track and CheckServerVersion as well as anything
            ' escaping the inner block, including exceptions raised while logging.
            Try
                Track("SaveFromOfficeApplication")
                If Not CheckServerVersion() Then
                    Exit Sub
                End If

                ' The form is set up to save a PDF: keeping the document in edit mode is turned
                ' off.
                Dim importOfficeDocumentForm As New GartaNia.Client.Common.ImportOfficeDocument
                importOfficeDocumentForm.KeepEditingAllowed = False
                importOfficeDocumentForm.SaveAsPDF = True

                Try
                    Dim titleOfPdfFile As String = ""
                    Dim pdfFileExtension As String = String.Empty
                    Dim saveAsPdfForNewlyCreatedDocument As Boolean = False

                    ' Only ExcelApp is handled. For any other host the title stays empty, no save
                    ' delegate is set, and the GartaNia lookup below still runs because the
                    ' workbook flag stays False.
                    Select Case hostType
                        Case AddinExpress.MSO.ADXOfficeHostApp.ExcelApp
                            Dim _xlsApp As Excel._Application = _AddinModule.ExcelApp
                            Dim sourceCultureInfo As CultureInfo
                            Dim currentCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture
                            sourceCultureInfo = New CultureInfo(_xlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                            Thread.CurrentThread.CurrentCulture = sourceCultureInfo
                            Try
                                If _xlsApp.ActiveWorkbook Is Nothing Then
                                    Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenWorkbookBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                                    ' This Exit Sub lies inside the inner Try, so both the
                                    ' culture-restoring Finally and the Logout Finally run before
                                    ' leaving.
                                    Exit Sub
                                Else
                                    ' An empty Path means the workbook has never been saved. The title
                                    ' then stays empty and the lookup of a GartaNia record is skipped
                                    ' further down.
                                    If Not String.IsNullOrEmpty(_xlsApp.ActiveWorkbook.Path) Then
                                        titleOfPdfFile = _xlsApp.ActiveWorkbook.Name
                                    Else
                                        titleOfPdfFile = ""
                                    End If
                                    ' The dialog calls GetExcelDocumentPathToSaveAsPDF to obtain
                                    ' the file to convert, and converts only the active sheet.
                                    importOfficeDocumentForm.SaveOfficeDocumentDelegate = AddressOf GetExcelDocumentPathToSaveAsPDF
                                    importOfficeDocumentForm.SaveAsPDF_ConvertActiveSheet = True
                                    ' Strips the extension from the title before both go to
                                    ' SetDocumentTitleAndExtension; for an unsaved workbook the
                                    ' empty title is passed through unchanged.
                                    titleOfPdfFile = RemoveExtensionFromTitle(titleOfPdfFile, pdfFileExtension)
                                    saveAsPdfForNewlyCreatedDocument = String.IsNullOrEmpty(_xlsApp.ActiveWorkbook.Path)
                                    ' The returned path is not kept here, and the needDeleteSource
                                    ' argument is a literal, so nothing set through it is seen by
                                    ' this method.
                                    GetPathForDocument(_xlsApp.ActiveWorkbook.Path, _xlsApp.ActiveWorkbook.Name, _xlsApp.ActiveWorkbook, Nothing, False, documentId)
                                    ' Deleting the source is switched off and its option hidden
                                    ' for the Excel case.
                                    importOfficeDocumentForm.DeleteSource = False
                                    importOfficeDocumentForm.DeleteSourceVisible = False
                                End If
                            Finally
                                Thread.CurrentThread.CurrentCulture = currentCultureInfo
                            End Try
                    End Select

                    ' For a saved workbook that was opened from GartaNia, the record's title
                    ' replaces the workbook name, and the PDF is placed under the same parent.
                    If Not saveAsPdfForNewlyCreatedDocument Then
                        ' Document was opened from GartaNia
                        Dim docFromGartania = GetDocumentOpenedFromGartania(hostType)
                        ' When no record matches, the title stays as taken from the workbook name
                        ' and no parent is set on the form.
                        If docFromGartania IsNot Nothing Then
                            importOfficeDocumentForm.OriginalDocumentParentID = docFromGartania.ParentId
                            importOfficeDocumentForm.OriginalDocumentParentType = docFromGartania.ParentType
                            titleOfPdfFile = docFromGartania.Title
                        End If
                    End If

                    importOfficeDocumentForm.SetDocumentTitleAndExtension(titleOfPdfFile, pdfFileExtension)

                    ' Cleanup of the source file happens only when the dialog ends with OK and the
                    ' form reports DeleteSource set.
                    If importOfficeDocumentForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        If importOfficeDocumentForm.DeleteSource Then
                            ' Don't want remove real path - in this moment source - temp file.
                            TryDeleteFile(importOfficeDocumentForm.SourcePath)
                        End If
                    End If

                Catch ex As Exception
                    ' An error inside the dialog flow is shown with its full text and logged, then
                    ' Logout still runs in the Finally.
                    Common.MyApplication.MsgBox_OldStyle(ex.ToString, MsgBoxStyle.OkOnly, Nothing)
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
                Finally
                    Logout()
                End Try
            Catch e As Exception
                ' An error counts as the server being unreachable when its inner exception is
                ' EndpointNotFoundException or its text names the communication failure or the
                ' service contract. That case is tracked and shown as an information message; any
                ' other error shows only its message.
                If ((Not e.InnerException Is Nothing) AndAlso (TypeOf e.InnerException Is ServiceModel.EndpointNotFoundException)) OrElse
                    e.ToString().Contains("The web service call encountered a Communication exception") OrElse
                    e.ToString().Contains("GartaNiaWcfService.ServiceSoap") Then
                    Track("SaveFromOfficeApplication: " & e.ToString)
                    Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                Else
                    Common.MyApplication.MsgBox_OldStyle(e.Message, MsgBoxStyle.Critical, Nothing)
                End If
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Returns a local file path for a document. Locations reached through http or https get a
        ''' fresh local copy in the user's home directory when no real record id is given. Every
        ''' other path returns what GetDocumentFullLocalPathIfOneDrive resolves. An empty or
        ''' whitespace path returns an empty string, as for a never-saved document.
        ''' </summary>
        Public Function GetPathForDocument(path As String, name As String, workBook As Object, instApp As Object, ByRef needDeleteSource As Boolean, documentId As Integer) As String
            If String.IsNullOrWhiteSpace(path) Then Return String.Empty
            Dim ret As Boolean = True
            Dim documentFullLocalPath As String = Gartania.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(path, name, ret)

            If path.ToLower.StartsWith("http://") OrElse path.ToLower.StartsWith("https://") Then
                ' Save file to local path and send copy to DN.
                If documentId <= 0 And documentId <> SPECIAL_DOCUMENTID Then
                    Dim homePath As String = Provider.CurrentUser.RealHomeDirectory
                    ' A GUID prefix keeps copies of same-named documents apart. For example,
                    ' "Report.xlsx" becomes "Name-<guid>Report.xlsx" inside RealHomeDirectory.
                    Dim guidName As String = "Name-" & System.Guid.NewGuid.ToString
                    documentFullLocalPath = System.IO.Path.Combine(homePath, guidName & name)

                    ' When a file already exists at the generated path, it is kept and no copy is
                    ' written.
                    If System.IO.File.Exists(documentFullLocalPath) Then

                    Else
                        ' Excel, PowerPoint and Project save a copy straight from the document
                        ' object, leaving the open document unchanged.
                        If TypeOf workBook Is Excel.Workbook Then
                            CType(workBook, Excel.Workbook).SaveCopyAs(documentFullLocalPath)
                        End If
                        If TypeOf workBook Is Word.Document Then
                            ' Word gets a new document created from the active document's full
                            ' name. That new document becomes the active one, is saved under the
                            ' local path and is then closed, so the user's open document is not
                            ' renamed.
                            Dim docs As Word.Documents = CType(instApp, Word.Application).Application.Documents
                            docs.Add(CType(instApp, Word.Application).Application.ActiveDocument.FullName)
                            ' The save format follows the name's extension: ".docx", ".doc" and
                            ' ".docm" map to their Word formats, and any other name uses SaveAs's
                            ' default format.
                            If (name.ToLower.EndsWith(".docx")) Then
                                CType(instApp, Word.Application).Application.ActiveDocument.SaveAs(documentFullLocalPath, Word.WdSaveFormat.wdFormatXMLDocument)
                            ElseIf (name.ToLower.EndsWith(".doc")) Then
                                CType(instApp, Word.Application).Application.ActiveDocument.SaveAs(documentFullLocalPath, Word.WdSaveFormat.wdFormatDocument)
                            ElseIf (name.ToLower.EndsWith(".docm")) Then
                                CType(instApp, Word.Application).Application.ActiveDocument.SaveAs(documentFullLocalPath, Word.WdSaveFormat.wdFormatXMLDocumentMacroEnabled)
                            Else
                                CType(instApp, Word.Application).Application.ActiveDocument.SaveAs(documentFullLocalPath)
                            End If
                            CType(instApp, Word.Application).Application.ActiveDocument.Close()
                            If CType(instApp, Word.Application).Application IsNot Nothing Then
                                Marshal.ReleaseComObject(CType(instApp, Word.Application).Application)
                            End If
                        End If
                        If TypeOf workBook Is PowerPoint.Presentation Then
                            CType(workBook, PowerPoint.Presentation).SaveCopyAs(documentFullLocalPath, PowerPoint.PpSaveAsFileType.ppSaveAsDefault)
                        End If
                        ' Visio follows the same pattern as Word: a new document from the active
                        ' one's full name, saved to the local path, then closed.
                        If TypeOf workBook Is Visio.DocumentClass Then
                            CType(instApp, Visio.Application).Application.Documents.Add(CType(instApp, Visio.Application).Application.ActiveDocument.FullName)
                            CType(instApp, Visio.Application).Application.ActiveDocument.SaveAs(documentFullLocalPath)
                            CType(instApp, Visio.Application).Application.ActiveDocument.Close()
                            If CType(instApp, Visio.Application).Application IsNot Nothing Then
                                Marshal.ReleaseComObject(CType(instApp, Visio.Application).Application)
                            End If
                        End If
                        If TypeOf workBook Is MSProject.Project Then
                            CType(workBook, MSProject.Project).SaveCopyAs(documentFullLocalPath)
                        End If
                    End If
                    ' Set even when an existing file was reused, telling the caller that the
                    ' returned path is a temporary copy it may delete.
                    needDeleteSource = True
                End If
            End If

            ' For http or https paths this is the local copy's path when one was made above;
            ' otherwise it is the value from GetDocumentFullLocalPathIfOneDrive.
            Return documentFullLocalPath
        End Function

    End Class
