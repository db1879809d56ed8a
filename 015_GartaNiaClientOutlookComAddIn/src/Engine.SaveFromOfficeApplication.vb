' Runs the save command for the active document in the Excel, Word, PowerPoint, Visio or Project
' host and hands it to the import dialog. Each host case reads the document's name and path, binds
' that host's save delegate to the form and sets the delete-source defaults. For a document
' already on disk, the source path is first compared with the user's checked-out documents; a
' match is saved and closed in place instead of being imported again. After the dialog returns OK,
' the document is either closed, or re-saved or reopened at its new checkout path. Logout runs in
' the inner Finally, and the outer handler turns server and authentication failures into messages.
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.ServiceModel
Imports System.Web.Services.Protocols

Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports AddinExpress.MSO
Imports AddinExpress.XP

Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices

Partial Public Class Engine

    ''' <summary>
    ''' hostType picks one of five cases below; any other value runs no case, so the title stays
    ''' empty, isNew stays False and the checkout comparison and dialog still run with an empty
    ''' source path.
    ''' </summary>
    Private Sub SaveFromOfficeApplication(ByVal hostType As ADXOfficeHostApp)
        ' The host references are declared outside the Try so the post-dialog close and save steps
        ' can reuse them; each one is set only in its own host's case.
        Dim oXlsApp As Excel._Application
        Dim oWordApp As Word.Application
        Dim oPPApp As PowerPoint._Application
        Dim oPresentation As PowerPoint.Presentation
        Dim oVsApp As Visio.Application
        Dim oProjApp As MSProject.Application
        Try
            Me.Track("SaveFromOfficeApplication")

            ' Excel calls run under the culture of Excel's UI language, and the previous thread
            ' culture is put back afterwards; this swap is repeated at every Excel step below.
            Dim oCulture As CultureInfo
            Dim oCultureOld As CultureInfo

            Dim strFileTitle As String = ""
            Dim strFileExtension As String = String.Empty
            Dim strSourcePath As String = ""
            ' isNew is True when the host document has no path, meaning it was never saved to
            ' disk; such documents skip the checkout comparison and the server title lookup.
            Dim isNew As Boolean = False
            ' Becomes True when the document path starts with the user's home directory;
            ' StartsWith here is case-sensitive, so "C:\home\a.docx" does not match "C:\Home".
            Dim isFromGartaNia As Boolean = False

            Dim homeDirectory As String = ""
            ' If the home directory cannot be read it stays empty, so isFromGartaNia stays
            ' False for every host.
            Try
                homeDirectory = Me.Provider.CurrentUser.HomeDirectoryReadOnly
            Catch ex As Exception

            End Try

            ' This Return comes before the inner Try, so the Logout in its Finally does not run on
            ' this path.
            If CheckServerVersion() = False Then
                Return
            End If


            Dim oForm As New Common.ImportOfficeDocument()
            ' Keep editing is offered only for Word, and only when no login mode is configured;
            ' `And` evaluates both sides.
            oForm.KeepEditingAllowed = (hostType = ADXOfficeHostApp.ohaWord) And Not Me.IsLoginModeConfigured

            Try
                ' Every case fills the same set of values in roughly the same order: title, save
                ' delegate, stripped title and extension, home-directory flag, isNew, source path,
                ' then the delete-source defaults.
                Select Case hostType
                    Case ADXOfficeHostApp.ohaExcel
                        oXlsApp = CType(_AddinModule.ExcelApp, Excel._Application)
                        oCultureOld = Thread.CurrentThread.CurrentCulture
                        ' The culture is built from the LCID that Excel reports for its
                        ' user-interface language.
                        oCulture = New CultureInfo(oXlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                        Thread.CurrentThread.CurrentCulture = oCulture

                        ' With no workbook open, the culture is restored before the message box,
                        ' so the early Return leaves the thread as it was.
                        If oXlsApp.ActiveWorkbook Is Nothing Then
                            Thread.CurrentThread.CurrentCulture = oCultureOld
                            Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenWorkbookBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                            Return
                        End If

                        Dim wb = DirectCast(oXlsApp.ActiveWorkbook, Excel._Workbook)
                        ' An unsaved workbook has no path, so its title is left empty rather than
                        ' taken from its name.
                        If Not String.IsNullOrEmpty(wb.Path) Then
                            strFileTitle = wb.Name
                        Else
                            strFileTitle = ""
                        End If
                        oForm.SaveOfficeDocumentDelegate = AddressOf SaveExcelDocument

                        ' The stripped title and strFileExtension are later passed together to
                        ' SetDocumentTitleAndExtension.
                        strFileTitle = RemoveExtensionFromTitle(strFileTitle, strFileExtension)

                        If homeDirectory <> "" Then
                            isFromGartaNia = wb.Path.StartsWith(homeDirectory)
                        End If
                        isNew = String.IsNullOrEmpty(DirectCast(oXlsApp.ActiveWorkbook, Excel._Workbook).Path)

                        Dim deleteSource As Boolean = False
                        ' The returned path is the one compared with checkout paths below;
                        ' deleteSource is read back afterwards to force deletion of the source.
                        strSourcePath = GetPathForDocument(wb.Path, wb.Name, oXlsApp.ActiveWorkbook, Nothing, deleteSource, 0)

                        'if it is a ZDN document - then make it default delete the source path
                        If deleteSource = True Then
                            oForm.DeleteSource = True
                        Else
                            ' With no forced deletion, only an unsaved workbook defaults to
                            ' deleting its source.
                            oForm.DeleteSource = String.IsNullOrEmpty(wb.Path)
                        End If

                        ' The delete option is shown only when deletion is not already set, so an
                        ' unsaved workbook gets DeleteSource True with the option hidden.
                        oForm.DeleteSourceVisible = Not oForm.DeleteSource

                        ' The culture is restored here because the later Excel steps set it again
                        ' themselves.
                        Thread.CurrentThread.CurrentCulture = oCultureOld

                    Case ADXOfficeHostApp.ohaWord
                        oWordApp = CType(_AddinModule.WordApp, Word.Application)

                        ' Reading ActiveDocument can throw instead of returning Nothing; an
                        ' exception whose text holds this specific code gets the same message as
                        ' an empty Word, and any other exception is swallowed and execution
                        ' continues.
                        Try
                            If oWordApp.ActiveDocument Is Nothing Then
                                Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenDocumentBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                                Return
                            End If
                        Catch ex As Exception
                            If ex.ToString().Contains("0x800A1098") Then
                                Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenDocumentBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                                Return
                            End If
                        End Try


                        ' The cast to Word._Document gives direct access to Path and Name for the
                        ' steps below.
                        Dim doc = DirectCast(oWordApp.ActiveDocument, Word._Document)

                        If Not String.IsNullOrEmpty(doc.Path) Then
                            strFileTitle = doc.Name
                        Else
                            strFileTitle = ""
                        End If
                        oForm.SaveOfficeDocumentDelegate = AddressOf SaveWordDocument

                        strFileTitle = RemoveExtensionFromTitle(strFileTitle, strFileExtension)

                        If homeDirectory <> "" Then
                            isFromGartaNia = doc.Path.StartsWith(homeDirectory)
                        End If
                        isNew = String.IsNullOrEmpty(doc.Path)

                        Dim deleteSource As Boolean = False
                        ' For Word the application object is also passed along with the document.
                        strSourcePath = GetPathForDocument(doc.Path, doc.Name, oWordApp.ActiveDocument, oWordApp, deleteSource, 0)

                        'if it is a ZDN document - then make it default delete the source path
                        If deleteSource = True Then
                            oForm.DeleteSource = True
                        Else
                            oForm.DeleteSource = String.IsNullOrEmpty(doc.Path)
                        End If

                        oForm.DeleteSourceVisible = Not oForm.DeleteSource


                    Case ADXOfficeHostApp.ohaPowerPoint
                        oPPApp = CType(_AddinModule.PowerPointApp, PowerPoint._Application)

                        ' In PowerPoint, any exception while reading ActivePresentation is treated
                        ' the same as no presentation being open.
                        Try
                            oPresentation = oPPApp.ActivePresentation
                            If oPresentation Is Nothing Then
                                Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenPresentationBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                                Return
                            End If
                        Catch ex As Exception
                            Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenPresentationBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                            Return
                        End Try

                        If Not String.IsNullOrEmpty(oPresentation.Path) Then
                            strFileTitle = oPresentation.Name
                        Else
                            strFileTitle = ""
                        End If

                        oForm.SaveOfficeDocumentDelegate = AddressOf SavePowerPointDocument

                        If homeDirectory <> "" Then
                            ' This reads ActivePresentation again rather than using oPresentation;
                            ' both refer to the active presentation.
                            isFromGartaNia = DirectCast(oPPApp.ActivePresentation, PowerPoint.Presentation).Path.StartsWith(homeDirectory)
                        End If

                        strFileTitle = RemoveExtensionFromTitle(strFileTitle, strFileExtension)
                        isNew = String.IsNullOrEmpty(DirectCast(oPPApp.ActivePresentation, PowerPoint.Presentation).Path)

                        Dim deleteSource As Boolean = False
                        strSourcePath = GetPathForDocument(oPresentation.Path, oPresentation.Name, oPresentation, Nothing, deleteSource, 0)

                        'if it is a ZDN document - then make it default delete the source path
                        If deleteSource = True Then
                            oForm.DeleteSource = True
                        Else
                            oForm.DeleteSource = String.IsNullOrEmpty(oPresentation.Path)
                        End If

                        oForm.DeleteSourceVisible = Not oForm.DeleteSource


                    Case ADXOfficeHostApp.ohaVisio
                        oVsApp = CType(_AddinModule.VisioApp, Visio.Application)
                        ' A Visio host with no active document stops here with a message, before
                        ' any cast.
                        If (oVsApp.ActiveDocument Is Nothing) Then
                            Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenDocumentBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                            Return
                        End If

                        ' The cast to IVDocument gives the Path, Name and ReadOnly members used
                        ' here and in the checkout step.
                        Dim doc As Visio.IVDocument = DirectCast(oVsApp.ActiveDocument, Visio.IVDocument)
                        If Not String.IsNullOrEmpty(doc.Path) Then
                            strFileTitle = doc.Name
                        Else
                            strFileTitle = ""
                        End If
                        oForm.SaveOfficeDocumentDelegate = AddressOf SaveVisioDocument

                        If homeDirectory <> "" Then
                            isFromGartaNia = doc.Path.StartsWith(homeDirectory)
                        End If

                        strFileTitle = RemoveExtensionFromTitle(strFileTitle, strFileExtension)
                        isNew = String.IsNullOrEmpty(doc.Path)

                        Dim deleteSource As Boolean = False
                        strSourcePath = GetPathForDocument(doc.Path, doc.Name, oVsApp.ActiveDocument, oVsApp, deleteSource, 0)

                        'if it is a ZDN document - then make it default delete the source path
                        If deleteSource = True Then
                            oForm.DeleteSource = True
                        Else
                            oForm.DeleteSource = String.IsNullOrEmpty(doc.Path)
                        End If

                        oForm.DeleteSourceVisible = Not oForm.DeleteSource


                    Case ADXOfficeHostApp.ohaProject
                        oProjApp = CType(_AddinModule.MSProjectApp, MSProject.Application)
                        If oProjApp.ActiveProject Is Nothing Then
                            Common.MyApplication.MsgBox_OldStyle(GetLabel("@SKI_OpenProjectBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                            Return
                        End If

                        If Not String.IsNullOrEmpty(oProjApp.ActiveProject.Path) Then
                            strFileTitle = oProjApp.ActiveProject.Name
                        Else
                            strFileTitle = ""
                        End If
                        oForm.SaveOfficeDocumentDelegate = AddressOf SaveProjectDocument

                        strFileTitle = RemoveExtensionFromTitle(strFileTitle, strFileExtension)

                        ' A missing Project path is turned into "" so StartsWith and
                        ' GetPathForDocument always get a string; the path string itself is passed
                        ' where the other hosts pass a document object.
                        Dim path As String = oProjApp.ActiveProject.Path
                        If String.IsNullOrEmpty(path) Then
                            path = ""
                        End If

                        isNew = String.IsNullOrEmpty(path)
                        Dim deleteSource As Boolean = False
                        If homeDirectory <> "" Then
                            isFromGartaNia = path.StartsWith(homeDirectory)
                        End If
                        strSourcePath = GetPathForDocument(path, oProjApp.ActiveProject.Name, path, Nothing, deleteSource, 0)
                        ' The source path must carry the .mpp extension to match checkout
                        ' paths, for example "C:\x\Plan" becomes "C:\x\Plan.mpp". The test
                        ' ignores case, so ".MPP" gets no second extension.
                        If Not strSourcePath.EndsWith(".mpp", StringComparison.OrdinalIgnoreCase) Then
                            strSourcePath = strSourcePath + ".mpp"
                        End If

                        'if it is a ZDN document - then make it default delete the source path
                        If deleteSource = True Then
                            oForm.DeleteSource = True
                        Else
                            ' With no forced deletion, DeleteSource is True only when the active
                            ' project has never been saved.
                            oForm.DeleteSource = String.IsNullOrEmpty(oProjApp.ActiveProject.Path)
                        End If

                        oForm.DeleteSourceVisible = Not oForm.DeleteSource

                End Select


                ' Only documents already on disk can match a checked-out copy, so new documents go
                ' straight to the title and dialog steps.
                If Not isNew Then
                    ' A cloned provider is used for the load and is disposed in the Finally even
                    ' if the load throws; the original provider stays open for the rest of the
                    ' method.
                    Dim cloneProvider As Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider = Me.Provider.Clone()

                    Dim checkoutdocs As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem)
                    Try
                        checkoutdocs = Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(cloneProvider, True, True, -1)
                    Finally
                        If (Not cloneProvider Is Nothing) Then
                            cloneProvider.Dispose()
                        End If
                        cloneProvider = Nothing
                    End Try


                    ' When the load returns Nothing, no comparison is made and the dialog is shown
                    ' as usual.
                    If Not checkoutdocs Is Nothing Then
                        For Each usageDoc As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In checkoutdocs
                            ' Both sides are lowercased, so "C:\Docs\A.docx" matches
                            ' "c:\docs\a.docx"; each item is taken as a MostRecentlyUsedDocument
                            ' to reach CheckOutPath and RecordId.
                            If usageDoc.CheckOutPath.ToLower.Equals(strSourcePath.ToLower) Then
                                ' If a save dialog for the same record is already open, the method
                                ' stops here without saving or showing a second dialog.
                                If Global.GartaNia.Client.ActionModel.DocumentAction.ExistsDialogWithTheSameDocument(usageDoc.RecordId) Then
                                    'there is already save dialog open though - close..
                                    Return
                                End If
                                ' A writable match is saved over its checkout copy and its window
                                ' closed, and the method returns without the import dialog; a
                                ' read-only match asks the user, where No returns and Yes
                                ' continues towards the dialog.
                                Select Case hostType
                                    Case ADXOfficeHostApp.ohaWord
                                        If (CType(oWordApp.ActiveDocument, Word.Document).ReadOnly = False) Then
                                            oWordApp.ActiveDocument.Save()

                                            oWordApp.ActiveWindow.Close()
                                            ' The host is quit only when closing this window left
                                            ' it with no open documents.
                                            If (oWordApp.Documents.Count = 0) Then
                                                oWordApp.Quit()
                                            End If

                                            Return
                                        Else
                                            If (Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_SourceDocumentMissing"), MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No) Then
                                                Return
                                            End If
                                        End If
                                    Case ADXOfficeHostApp.ohaExcel
                                        ' The culture swap is repeated here because the first
                                        ' Excel case restored it.
                                        oCultureOld = Thread.CurrentThread.CurrentCulture
                                        oCulture = New CultureInfo(oXlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))

                                        Thread.CurrentThread.CurrentCulture = oCulture

                                        If (CType(oXlsApp.ActiveWorkbook, Excel._Workbook).ReadOnly = False) Then
                                            oXlsApp.ActiveWorkbook.Save()

                                            oXlsApp.ActiveWindow.Close()
                                            If (oXlsApp.Workbooks.Count = 0) Then
                                                oXlsApp.Quit()
                                            End If

                                            ' The culture is restored before returning so the
                                            ' thread does not keep Excel's culture.
                                            Thread.CurrentThread.CurrentCulture = oCultureOld
                                            Return
                                        Else
                                            ' The culture is restored before the message box,
                                            ' since the Yes answer continues to the dialog.
                                            Thread.CurrentThread.CurrentCulture = oCultureOld
                                            If (Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_SourceWorkbookMissing"), MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No) Then
                                                Return
                                            End If
                                        End If
                                    Case ADXOfficeHostApp.ohaPowerPoint
                                        ' Unlike the other hosts, PowerPoint is not quit here even
                                        ' when no presentations remain.
                                        If Not CType(oPPApp.ActivePresentation, PowerPoint._Presentation).ReadOnly Then
                                            oPPApp.ActivePresentation.Save()
                                            oPPApp.ActiveWindow.Close()


                                            Return
                                        Else
                                            If (Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_SourcePresentationMissing"), MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No) Then
                                                Return
                                            End If
                                        End If
                                    Case ADXOfficeHostApp.ohaVisio
                                        If Not CType(oVsApp.ActiveDocument, Visio.IVDocument).ReadOnly Then
                                            oVsApp.ActiveDocument.Save()
                                            oVsApp.ActiveWindow.Close()
                                            If (oVsApp.Documents.Count = 0) Then
                                                oVsApp.Quit()
                                            End If

                                            Return
                                        Else
                                            If (Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_SourceDocumentMissing"), MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No) Then
                                                Return
                                            End If
                                        End If
                                    Case ADXOfficeHostApp.ohaProject
                                        If (Not CType(oProjApp.ActiveProject, MSProject._IProjectDoc).ReadOnly = True) Then
                                            ' FileClose with pjSave saves and closes the active
                                            ' project in one call, so no separate Save is needed.
                                            oProjApp.FileClose(MSProject.PjSaveType.pjSave)
                                            If (oProjApp.Projects.Count = 0) Then
                                                oProjApp.Quit()
                                            End If


                                            Return
                                        Else
                                            If (Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_SourceProjectMissing"), MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No) Then
                                                Return
                                            End If
                                        End If
                                End Select
                            End If
                        Next
                    End If
                End If


                If Not isNew Then
                    ' For a saved document that was opened from the server, the server document's
                    ' title replaces the one taken from the file name.
                    Dim doc = GetDocumentOpenedFromGartania(hostType)
                    If Not doc Is Nothing Then
                        strFileTitle = doc.Title
                    End If
                End If

                oForm.IsDocumentFromGartania = isFromGartaNia
                ' The title and extension split earlier are handed over together to preset the
                ' dialog.
                oForm.SetDocumentTitleAndExtension(strFileTitle, strFileExtension)

                ' Only OK leads to closing, re-saving or deleting files; Cancel leaves the host
                ' document as it is.
                If oForm.ShowDialog() = DialogResult.OK Then
                    Dim deleteSource As Boolean = oForm.DeleteSource

                    ' Without keep editing the document is closed in its host, and the host is
                    ' quit when that leaves it with no documents, except PowerPoint, which is
                    ' never quit here.
                    If Not oForm.KeepEditing Then

                        Select Case hostType
                            Case ADXOfficeHostApp.ohaWord
                                oWordApp.ActiveDocument.Close()

                                If (oWordApp.Documents.Count = 0) Then
                                    oWordApp.Quit()
                                End If

                            Case ADXOfficeHostApp.ohaExcel
                                oCultureOld = Thread.CurrentThread.CurrentCulture
                                ' Excel's culture is set again for the close, because every
                                ' earlier swap was undone.
                                oCulture = New CultureInfo(oXlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                                Thread.CurrentThread.CurrentCulture = oCulture

                                oXlsApp.ActiveWorkbook.Close()
                                If (oXlsApp.Workbooks.Count = 0) Then
                                    oXlsApp.Quit()
                                End If
                                Thread.CurrentThread.CurrentCulture = oCultureOld
                            Case ADXOfficeHostApp.ohaPowerPoint
                                ' PowerPoint closes its active window and then releases the
                                ' presentation reference taken at the start, so the add-in holds
                                ' no COM reference to it.
                                oPPApp.ActiveWindow.Close()
                                Marshal.ReleaseComObject(oPresentation)

                            Case ADXOfficeHostApp.ohaVisio
                                oVsApp.ActiveDocument.Close()
                                If (oVsApp.Documents.Count = 0) Then
                                    oVsApp.Quit()
                                End If

                            Case ADXOfficeHostApp.ohaProject
                                ' pjPromptSave lets Project ask the user about unsaved changes
                                ' before it closes.
                                oProjApp.FileClose(MSProject.PjSaveType.pjPromptSave)
                                If (oProjApp.Projects.Count = 0) Then
                                    oProjApp.Quit()
                                End If

                        End Select
                    Else
                        ' Keep editing: the new server document is loaded by the id the form
                        ' holds, to get its checkout path, and is registered in OpenedDocuments
                        ' under the lowercased path, once only.
                        Dim originalNewDoc As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Provider, oForm.Document.Id, False, False, False, False, False, False, False)
                        If Not Me.OpenedDocuments.ContainsKey(originalNewDoc.CheckOutPath.ToLower()) Then
                            Me.OpenedDocuments.Add(originalNewDoc.CheckOutPath.ToLower(), originalNewDoc)
                        End If

                        ' The file is checked once, then up to 20 more times with a 300 ms pause
                        ' after each miss, so the wait tops out at about 20 × 300 = 6000 ms; the
                        ' code goes on even if the file never appears.
                        Dim fileExists As Boolean = Global.GartaNia.Functions.File.FileExists(originalNewDoc.CheckOutPath)
                        Dim retries As Integer = 20
                        Dim i As Integer = 0
                        While Not fileExists AndAlso i < retries
                            fileExists = Global.GartaNia.Functions.File.FileExists(originalNewDoc.CheckOutPath)
                            i = i + 1
                            If Not fileExists Then
                                System.Threading.Thread.Sleep(300)
                            End If
                        End While
                        'I don't like this - but it is only done to verify that the file is in place before opening
                        Select Case hostType
                            Case ADXOfficeHostApp.ohaWord
                                Dim saved As Boolean = False
                                i = 0
                                ' SaveAs is tried up to 20 times with no pause between tries; each
                                ' exception is swallowed, and after 20 failures the method
                                ' continues without reporting it.
                                While Not saved AndAlso i < retries 'Try 20 times
                                    Try
                                        oWordApp.ActiveDocument.SaveAs(originalNewDoc.CheckOutPath)

                                        saved = True
                                    Catch ex As Exception
                                        saved = False
                                    End Try
                                    i = i + 1
                                End While
                            Case ADXOfficeHostApp.ohaExcel
                                oCultureOld = Thread.CurrentThread.CurrentCulture
                                ' Excel's SaveAs runs under its UI-language culture, and the old
                                ' culture is restored once the retry loop ends.
                                oCulture = New CultureInfo(oXlsApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))

                                Thread.CurrentThread.CurrentCulture = oCulture
                                Dim saved As Boolean = False
                                i = 0
                                While Not saved AndAlso i < retries 'Try 20 times
                                    Try
                                        oXlsApp.ActiveWorkbook.SaveAs(originalNewDoc.CheckOutPath)
                                        saved = True
                                    Catch ex As Exception
                                        saved = False
                                    End Try
                                    i = i + 1
                                End While
                                Thread.CurrentThread.CurrentCulture = oCultureOld
                            Case ADXOfficeHostApp.ohaPowerPoint
                                ' PowerPoint closes the presentation and opens the checkout copy
                                ' instead; the arguments after the path are ReadOnly False,
                                ' Untitled False and WithWindow True, retried up to 20 times.
                                oPPApp.ActivePresentation.Close()
                                Dim saved As Boolean = False
                                i = 0
                                While Not saved AndAlso i < retries 'Try 20 times
                                    Try
                                        oPPApp.Presentations.Open(originalNewDoc.CheckOutPath, Office.MsoTriState.msoFalse, Office.MsoTriState.msoFalse, Office.MsoTriState.msoTrue)
                                        saved = True
                                    Catch ex As Exception
                                        saved = False
                                    End Try
                                    i = i + 1
                                End While
                            Case ADXOfficeHostApp.ohaVisio
                                Dim saved As Boolean = False
                                i = 0
                                While Not saved AndAlso i < retries 'Try 20 times
                                    Try
                                        oVsApp.ActiveDocument.SaveAs(originalNewDoc.CheckOutPath)
                                        saved = True
                                    Catch ex As Exception
                                        saved = False
                                    End Try
                                    i = i + 1
                                End While
                            Case ADXOfficeHostApp.ohaProject
                                Dim saved As Boolean = False
                                i = 0
                                While Not saved AndAlso i < retries 'Try 20 times
                                    Try
                                        ' The active project is taken as _IProjectDoc so SaveAs
                                        ' can write it to the checkout path.
                                        Dim pDoc As MSProject._IProjectDoc = oProjApp.ActiveProject
                                        pDoc.SaveAs(originalNewDoc.CheckOutPath)
                                        saved = True
                                    Catch ex As Exception
                                        saved = False
                                    End Try
                                    i = i + 1
                                End While
                        End Select
                        ' After keep editing, the add-in module is sent its ribbon-refresh
                        ' message.
                        _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)
                    End If

                    ' deleteSource holds the user's final choice from the form, not the default
                    ' set in the host case.
                    If deleteSource Then
                        TryDeleteFile(oForm.SourcePath)
                        ' The host's own source path is deleted only if it still exists and the
                        ' document was closed rather than kept open; any error from that delete is
                        ' swallowed.
                        If File.Exists(strSourcePath) AndAlso oForm.KeepEditing = False Then
                            Try
                                TryDeleteFile(strSourcePath)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' When the document was closed, the copy the form reports in the home
                    ' directory is deleted too.
                    If (Not oForm.KeepEditing AndAlso Not String.IsNullOrWhiteSpace(oForm.DocumentPathInHomeDir)) Then
                        TryDeleteFile(oForm.DocumentPathInHomeDir)
                    End If
                End If
            Catch ex As Exception
                ' Errors after the server version check show their full text and are logged; the
                ' Finally runs Logout on every path that enters this Try, early Returns included.
                Common.MyApplication.MsgBox_OldStyle(ex.ToString(), MsgBoxStyle.OkOnly, Nothing)
                Fundamentals.Model.Log.LogException.LogFromOutlook(Me.Provider, ex.ToString(), True)
            Finally
                Me.Logout()
            End Try
        Catch ex As Exception
            ' The outer handler catches exceptions raised before the inner Try and those thrown by
            ' the inner Catch or Finally; an endpoint-not-found or SOAP inner exception is shown
            ' as an unresponsive server.
            If ex.InnerException IsNot Nothing Then
                If TypeOf ex.InnerException Is EndpointNotFoundException OrElse TypeOf ex.InnerException Is SoapException Then
                    Me.Track("SaveFromOfficeApplication: " + ex.ToString())
                    Common.MyApplication.MsgBox_OldStyle(GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                    Return
                End If
            End If
            ' A user-not-found failure during web-service authentication is detected from the
            ' inner exception's text and starts an asynchronous connection check instead of
            ' showing a message.
            If (ex.InnerException IsNot Nothing) AndAlso (ex.InnerException.ToString().Contains("WebService.PerformAuthentication")) AndAlso (ex.InnerException.ToString().Contains("UserNotFoundException")) Then
                Me.Track("StartCheckProcess called: SaveFromOfficeApplication")
                Me.StartCheckProcess(Engine.ConnectionCheckMode.Async)

            Else
                ' Any other outer failure shows only the exception message, as a critical message
                ' box.
                Global.GartaNia.Client.Common.MyApplication.MsgBox_OldStyle(ex.Message, Microsoft.VisualBasic.MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub
End Class
