' Runs when the ribbon's switch-to-edit-mode button is clicked, in whichever Office host raised it
' (Excel, Word, PowerPoint, Visio or Project). The first host branch reads the active file's name
' and path, and GetDocumentOpenedFromGartania supplies the record. The record then passes a chain
' of guards that each exit early. A check-out path is then built, moved to OneDrive when the
' settings call for it, or else kept on the hard disk. A second host branch saves the open file
' there, and the record is persisted, the ribbon refreshed and the entry removed from the shared
' GartaniaReadModeDocuments dictionary. TouchExcelWorkbook supports the OneDrive save by changing
' the workbook's content.
Imports AddinExpressWordEN.ErrorHelper
Imports GartaNia.Client.Common
Imports GartaNia.Client.Common.Configuration
Imports GartaNia.Client.DataStructure
Imports GartaNia.Client.Dialog
Imports GartaNia.Client.DocumentProcess
Imports GartaNia.Client.LocalEventsHandler
Imports GartaNia.Client.OutlookComAddIn.FormM
Imports GartaNia.Client.Settings
Imports GartaNia.Client.Translation
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.OneDrive
Imports GartaNia.ClientObjectsWebservice
Imports GartaNia.Fundamentals.Controllers.Entity
Imports GartaNia.Fundamentals.Entity.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Common
Imports GartaNia.Fundamentals.Model.Document
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Parameters
Imports GartaNia.Fundamentals.StaticClasses
Imports GartaNia.Functions
Imports GartaNia.Functions.Permission
Imports CyneDor.User
Imports System.Reflection

Partial Public Class Engine

#Region "Public Variables"


#End Region

#Region "Switch document to edit mode"

    ''' <summary>
    ''' Switches the active Office document from read mode to edit mode. The host's file name is
    ''' resolved first, then the document record. The record must pass the source, lock,
    ''' check-out, permission, extension and version checks. Only then is the document saved to
    ''' the check-out path, checked out to the current user and dropped from read-mode
    ''' tracking. Every refusal shows a message and exits without changing the record.
    ''' </summary>
    Sub SwitchToEditModeAdxRibbonButton_OnClick(ByVal sender As System.Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean, ByVal hostType As AddinExpress.MSO.ADXOfficeHostApp)
        ' Only the handle for the host named by hostType is assigned. The second Select Case reads
        ' the same handle for the same hostType, so it is never read unassigned there.
        Dim wbExcel As Excel._Application
        Dim wbInstance As Word.Application
        Dim PowerPointInstance As PowerPoint._Application
        Dim VisioInstance As Visio.Application
        Dim MSProjectInstance As MSProject.Application
        Dim LocalFullPath As String = ""
        Dim FileName As String = ""
        Dim GartaniaDocument As GartaNia.Fundamentals.Model.Document

        ' Each host case exits with a message when no file is open. A host not listed here leaves
        ' FileName and LocalFullPath empty and goes on to the record lookup.
        Select Case hostType
            Case AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
                wbExcel = _AddinModule.ExcelApp
                If wbExcel.ActiveWorkbook Is Nothing Then
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenWorkbookBeforeSave"))
                    Exit Sub
                End If

                ' The thread culture is set to Excel's UI language only while the workbook's name
                ' and path are read, and the backup is restored right after.
                Dim currentCultureBackup As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                Dim newCulture As New Globalization.CultureInfo(wbExcel.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                System.Threading.Thread.CurrentThread.CurrentCulture = newCulture


                FileName = wbExcel.ActiveWorkbook.Name
                LocalFullPath = Global.GartaNia.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(wbExcel.ActiveWorkbook.Path, FileName, True)
                System.Threading.Thread.CurrentThread.CurrentCulture = currentCultureBackup

            Case AddinExpress.MSO.ADXOfficeHostApp.ohaWord
                wbInstance = _AddinModule.WordApp
                Try
                    ' Reading ActiveDocument can throw instead of returning Nothing. Only an
                    ' exception whose text contains that code is treated as no open document. Any
                    ' other exception is swallowed, and the method goes on to read ActiveDocument
                    ' again below.
                    If wbInstance.ActiveDocument Is Nothing Then
                        MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenDocumentBeforeSave"))
                        Exit Sub
                    End If
                Catch ex As System.Exception
                    If ex.ToString().Contains("0x800A1098") Then
                        MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenDocumentBeforeSave"))
                        Exit Sub
                    End If
                End Try

                FileName = wbInstance.ActiveDocument.Name
                LocalFullPath = Global.GartaNia.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(wbInstance.ActiveDocument.Path, FileName, True)

            Case AddinExpress.MSO.ADXOfficeHostApp.ohaPowerPoint
                PowerPointInstance = _AddinModule.PowerPointApp
                Try
                    ' Unlike the Word case, any exception from reading ActivePresentation counts
                    ' as no open presentation.
                    If PowerPointInstance.ActivePresentation Is Nothing Then
                        MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenPresentationBeforeSave"))
                        Exit Sub
                    End If
                Catch ex As System.Exception
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenPresentationBeforeSave"))
                    Exit Sub
                End Try

                FileName = PowerPointInstance.ActivePresentation.Name
                LocalFullPath = Global.GartaNia.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(PowerPointInstance.ActivePresentation.Path, FileName, True)

            Case AddinExpress.MSO.ADXOfficeHostApp.ohaVisio
                VisioInstance = _AddinModule.VisioApp

                If VisioInstance.ActiveDocument Is Nothing Then
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenDocumentBeforeSave"))
                    Exit Sub
                End If

                FileName = VisioInstance.ActiveDocument.Name
                LocalFullPath = Global.GartaNia.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(VisioInstance.ActiveDocument.Path, FileName, True)

            Case AddinExpress.MSO.ADXOfficeHostApp.ohaProject
                MSProjectInstance = _AddinModule.MSProjectApp

                If MSProjectInstance.ActiveProject Is Nothing Then
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@SKI_OpenProjectBeforeSave"))
                    Exit Sub
                End If

                FileName = MSProjectInstance.ActiveProject.Name
                LocalFullPath = Global.GartaNia.FileHelperFunctions.File.GetDocumentFullLocalPathIfOneDrive(MSProjectInstance.ActiveProject.Path, FileName, True)

                ' The Project name can lack its extension, so ".mpp" is added to both values. For
                ' example, a project named "Plan" becomes "Plan.mpp".
                If Not LocalFullPath.EndsWith(".mpp") Then
                    LocalFullPath &= ".mpp"
                    FileName &= ".mpp"
                End If
        End Select

        ' The record is looked up by hostType alone and doesn't use the FileName or LocalFullPath
        ' found above.
        GartaniaDocument = GetDocumentOpenedFromGartania(hostType)

        ' No record means the file is not tracked, so the ribbon is told to refresh and its
        ' buttons match that state.
        If GartaniaDocument Is Nothing Then
            _AddinModule.ApplyCommonStyleForForms()
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_RemovedOrNotOpenedFromDN"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)
            Exit Sub
        End If

        ' A document opened as a source is refused before any lock or permission check.
        If GartaniaDocument.UseAsSource Then
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_SwitchingToEditModeNotAllowed"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            Exit Sub
        End If

        If GartaniaDocument.Locked Then
            _AddinModule.ApplyCommonStyleForForms()
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@LockedEditMode"))
            Exit Sub
        End If

        ' A CheckOutToId above zero means some user holds the check-out, and the switch is refused
        ' in both cases. Only the message differs between the current user and someone else.
        If GartaniaDocument.CheckOutToId > 0 Then 'if it is checked out to any user
            _AddinModule.ApplyCommonStyleForForms()
            If GartaniaDocument.CheckOutToId = Provider.UserId Then
                'special case for same user: he was opening the same document in a new Excel/PPT/Word and got for this second instance "use/source" mode, then switches to Read-Only manually and then tries to switch to edit mode
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@Document_BeingEditedByYouCanNotSwitchToEdit"))
                Exit Sub
            Else
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@Engine_DocPreviewEditedByUser"))
                Exit Sub
            End If
        End If

        ' The two flags pick which rule decides. With an agenda item whose CommitteeId is above
        ' zero, the agenda rule decides and document permission is skipped. With an agenda item
        ' whose CommitteeId is zero, or with no agenda item id, Document_CheckOut permission
        ' decides. With an agenda item id whose item can't be loaded, the switch is refused
        ' outright.
        Dim allowSwitchToEditMode As Boolean = False
        Dim needCheckDocumentPermission As Boolean = True

        If GartaniaDocument.AgendaItemId > 0 Then
            If GartaniaDocument.AgendaItem(True) IsNot Nothing Then
                If GartaniaDocument.AgendaItem(True).CommitteeId > 0 Then
                    needCheckDocumentPermission = False
                    'Use the more error tolerant if rule for the new Agenda permission
                    Dim funcRule As GartaNia.Fundamentals.Enums.Function = GartaniaDocument.Agenda_FunctionToCheckUserCanEditItem
                    ' AllowEverybody grants the switch without a lookup, and NotDefined refuses
                    ' it. Any other function value is checked against the cached agenda permission
                    ' for the user and committee.
                    If funcRule = GartaNia.Fundamentals.Enums.Function.AllowEverybody Then
                        allowSwitchToEditMode = True
                    ElseIf funcRule = GartaNia.Fundamentals.Enums.Function.NotDefined Then
                        allowSwitchToEditMode = False
                        needCheckDocumentPermission = False
                    ElseIf funcRule <> GartaNia.Fundamentals.Enums.Function.NotDefined Then
                        allowSwitchToEditMode = AgendaPemissionCache.CheckAgendaPermission(Provider, Provider.UserId, GartaniaDocument.AgendaItem(True).CommitteeId, funcRule)
                    End If
                Else
                    needCheckDocumentPermission = True
                End If
            Else
                allowSwitchToEditMode = False
                needCheckDocumentPermission = False
            End If
        End If

        ' Reached when there is no agenda item id, or when the agenda item has no committee.
        If needCheckDocumentPermission Then
            allowSwitchToEditMode = CommonFunctions.DocumentPermission(GartaniaDocument.Id).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_CheckOut)
        End If

        If allowSwitchToEditMode = False Then
            _AddinModule.ApplyCommonStyleForForms()
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@NoEditPermission"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
            Exit Sub
        End If

        ' The extension is checked only after permission, so a user without rights sees the
        ' permission message first.
        If GartaniaDocument.ReadOnlyExtension Then
            _AddinModule.ApplyCommonStyleForForms()
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@AddIn_ReadonlyExtension"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
            Exit Sub
        End If

        ' The check applies only to a document tracked in read mode. If the version recorded when
        ' it was opened differs from the latest stored version, the open copy is outdated and the
        ' switch is refused. The last editor's display name is formatted into the message only
        ' when that editor is someone else.
        If GartaniaReadModeDocuments.ContainsKey(GartaniaDocument.Id) AndAlso Not GartaniaReadModeDocuments(GartaniaDocument.Id).Version = GartaniaDocument.LatestVersion.Version Then
            _AddinModule.ApplyCommonStyleForForms()
            Dim msg As String
            If GartaniaDocument.LastEditedBy = Provider.UserId Then
                msg = Label.GetLabel("@Engine_DocPreviewEditedByUser")
            Else
                msg = String.Format(Label.GetLabel("@Engine_DocPreviewEditedByUser"), GartaniaDocument.LastEditedBy_DisplayName)
            End If

            MyApplication.MsgBox_OldStyle(msg, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
            Exit Sub
        End If

        ' The check-out folder and file name are built for the latest version. CheckOutPath and
        ' CheckOutToId are set on the in-memory record only, and SaveCheckOutInfo later persists
        ' them on the success branch alone.
        Dim checkOutFolder As String = GartaniaDocument.HomeDirectoryPath(GartaNia.Fundamentals.Model.Document.PathType.CheckOut)
        Dim checkoutFileName As String = GartaniaDocument.FileName(GartaNia.Fundamentals.Model.Document.PathType.CheckOut, GartaniaDocument.LatestVersion.Version, MyApplication.License, "", "", False, False, 50)
        GartaniaDocument.CheckOutPath = IO.Path.Combine(checkOutFolder, checkoutFileName)
        GartaniaDocument.CheckOutToId = Provider.UserId

        ' These copies of the hard-disk path and folder let the OneDrive attempt be undone
        ' completely.
        Dim originalHDCheckoutPath As String = GartaniaDocument.CheckOutPath
        Dim originalHDCheckOutFolder As String = checkOutFolder

        'startegy 2: if OneDrive is used for this extension and document, then move check-out file to OneDrive
        Dim needUseOneDrive As Boolean = OneDriveHelper.CheckOutInOneDrive_NeedUseOneDrive(GartaniaDocument.Extension, Nothing)
        ' The flag becomes True only when a conversion returns OneDrivePathIsReturned with a
        ' non-empty path and the OneDrive directory check passes. Every other outcome, exceptions
        ' included, leaves a reason in oneDriveConversionError.
        Dim oneDrive_CheckOut_Switched As Boolean = False
        If needUseOneDrive Then
            Dim oneDriveConversionError As String = String.Empty
            Try
                Dim conversionResult As CheckOutPathConverter.CheckOutPathConversionResult = CheckOutPathConverter.ConvertCheckOutPathFromHDtoOneDrive(GartaniaDocument.CheckOutPath, Nothing)
                If conversionResult.PathType = CheckOutPathConverter.CheckOutPathType.OneDrivePathIsReturned AndAlso
                   Not String.IsNullOrEmpty(conversionResult.OneDrivePath) Then
                    If ClientObjects.Document.CheckOutDocument.CheckOutInOneDrive_CheckExistOneDriveDirectory(conversionResult, Nothing) Then
                        checkOutFolder = IO.Path.GetDirectoryName(conversionResult.OneDrivePath)
                        GartaniaDocument.CheckOutPath = conversionResult.OneDrivePath
                        oneDrive_CheckOut_Switched = True
                        Track(String.Format("Switched to OneDrive path for checkout: {0}; OriginalHDDestinationPath: {1}", GartaniaDocument.CheckOutPath, originalHDCheckOutFolder))
                    Else
                        oneDriveConversionError = String.Format("Failed to create OneDrive directory for: {0}.", conversionResult.OneDrivePath)
                    End If
                Else
                    oneDriveConversionError = String.Format("OneDrive path conversion returned PathType={0}, OneDrivePath='{1}'.", conversionResult.PathType, conversionResult.OneDrivePath)
                End If
            Catch ex As Exception
                oneDriveConversionError = String.Format("Exception during OneDrive path conversion: {0}", ex.Message)
            End Try

            ' Both the path and the folder are restored, so the folder check and the save below
            ' target the hard disk. The model-log call sits in an empty Catch so that a logging
            ' failure can't stop the switch.
            If Not oneDrive_CheckOut_Switched Then
                'fall back to hard disk
                GartaniaDocument.CheckOutPath = originalHDCheckoutPath
                checkOutFolder = originalHDCheckOutFolder
                Track("SwitchToEditMode OneDrive fallback to HD: " & oneDriveConversionError)

                Try
                    LogExceptionToModelLog("138242 SwitchToEditMode: OneDrive fallback to HD." & vbCrLf & oneDriveConversionError, True)
                Catch
                End Try
            End If
        End If

        ' The folder is created when missing. On failure the error is only tracked and logged: no
        ' message is shown, nothing is saved and the check-out info isn't persisted.
        Dim checkoutFolderExistsOrCreated As Boolean = Global.GartaNia.Functions.File.CheckExistsOrCreateFolder(checkOutFolder)

        If checkoutFolderExistsOrCreated = False Then
            'the folder where CheckOutPath lies does not exist -> cannot create the file for checkout
            Dim errorMessage As String = String.Format("138242 SwitchToEditMode: Failed to create checkout directory: {0}", checkOutFolder)
            Track(errorMessage)
            Try
                LogExceptionToModelLog(errorMessage, False)
            Catch
            End Try
        Else
            ' Each host saves the open file under CheckOutPath, so the open window now edits the
            ' checked-out copy.
            Select Case hostType
                Case AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
                    ' As when the path was read, the thread culture follows Excel's UI language
                    ' during the save and is restored on both the success and failure paths.
                    Dim currentCultureBackup As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                    Dim newCulture As New Globalization.CultureInfo(wbExcel.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
                    System.Threading.Thread.CurrentThread.CurrentCulture = newCulture

                    'special case: the user opens an excel sheet, we allow opening output of workflows in ReadOnly because of the rules defined by customers
                    'he wants to save a document with the original path (the one for output of worflows), but has "use and save" rights only for this document
                    'Without ExitEditMode here, the MsgBox for the permission warning that comes in that case up on the method SaveAs pops up behind the form
                    'even if the code opens the window in ToolServer!
                    Excel_ExitEditMode(wbExcel)

                    ' Alerts are off so Excel shows no prompts during SaveAs. Finally turns them
                    ' back on. The Catch restores the culture and rethrows, so a failed save
                    ' leaves the handler before the check-out info is persisted.
                    wbExcel.DisplayAlerts = False
                    Try
                        wbExcel.ActiveWorkbook.SaveAs(GartaniaDocument.CheckOutPath, wbExcel.ActiveWorkbook.FileFormat, _
                        Password:=Missing.Value, WriteResPassword:=Missing.Value, _
                        ReadOnlyRecommended:=False, CreateBackup:=Missing.Value, _
                        AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange, ConflictResolution:=Missing.Value, AddToMru:=Missing.Value, _
                        TextCodepage:=Missing.Value, TextVisualLayout:=Missing.Value)
                    Catch
                        System.Threading.Thread.CurrentThread.CurrentCulture = currentCultureBackup
                        Throw
                    Finally
                        wbExcel.DisplayAlerts = True
                    End Try

                    ' For a OneDrive path, the workbook's content is changed, marked unsaved and
                    ' saved a second time, and a file-change notice is sent. Any failure is logged
                    ' as 138282 and doesn't stop the check-out.
                    If oneDrive_CheckOut_Switched Then
                        Try
                            TouchExcelWorkbook(wbExcel.ActiveWorkbook)
                            wbExcel.ActiveWorkbook.Saved = False
                            wbExcel.ActiveWorkbook.Save()
                            NotifyFileChangedHelper.NotifyFileChanged(GartaniaDocument.CheckOutPath)
                        Catch ex As Exception
                            Gartania.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, "138282: " & vbCrLf & ex.ToString(), True)
                        End Try
                    End If

                    ' The culture is restored on the success path; the Catch above covers the
                    ' failure path.
                    System.Threading.Thread.CurrentThread.CurrentCulture = currentCultureBackup

                Case AddinExpress.MSO.ADXOfficeHostApp.ohaWord
                    ' The file keeps the document's current SaveFormat, and the seventh positional
                    ' argument sets ReadOnlyRecommended to False.
                    wbInstance.ActiveDocument.SaveAs(GartaniaDocument.CheckOutPath, wbInstance.ActiveDocument.SaveFormat, , , , , False)

                    ' This is the same OneDrive re-save sequence as Excel, with a Word-specific
                    ' touch helper.
                    If oneDrive_CheckOut_Switched Then
                        Try
                            TouchWordDocument(wbInstance.ActiveDocument)
                            wbInstance.ActiveDocument.Saved = False
                            wbInstance.ActiveDocument.Save()
                            NotifyFileChangedHelper.NotifyFileChanged(GartaniaDocument.CheckOutPath)
                        Catch ex As Exception
                            Gartania.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, "138282: " & vbCrLf & ex.ToString(), True)
                        End Try
                    End If

                Case AddinExpress.MSO.ADXOfficeHostApp.ohaPowerPoint
                    ' The PowerPoint file format comes from the record's extension rather than
                    ' from the open presentation, and the third argument is EmbedTrueTypeFonts.
                    PowerPointInstance.ActivePresentation.SaveAs(GartaniaDocument.CheckOutPath, GetPowerPointSaveTypeByExtension(GartaniaDocument.Extension), Office.MsoTriState.msoTriStateMixed)

                    If oneDrive_CheckOut_Switched Then
                        Try
                            TouchPowerPointPresentation(PowerPointInstance.ActivePresentation)
                            ' PowerPoint's Saved property takes an MsoTriState, not a Boolean.
                            PowerPointInstance.ActivePresentation.Saved = Office.MsoTriState.msoFalse
                            PowerPointInstance.ActivePresentation.Save()
                            NotifyFileChangedHelper.NotifyFileChanged(GartaniaDocument.CheckOutPath)
                        Catch ex As Exception
                            Gartania.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, "138282: " & vbCrLf & ex.ToString(), True)
                        End Try
                    End If

                Case AddinExpress.MSO.ADXOfficeHostApp.ohaVisio
                    VisioInstance.ActiveDocument.SaveAs(GartaniaDocument.CheckOutPath)

                    ' Visio gets no touch step: its re-save only marks the document unsaved and
                    ' saves it again.
                    If oneDrive_CheckOut_Switched Then
                        Try
                            VisioInstance.ActiveDocument.Saved = False
                            VisioInstance.ActiveDocument.Save()
                            NotifyFileChangedHelper.NotifyFileChanged(GartaniaDocument.CheckOutPath)
                        Catch ex As Exception
                            Gartania.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, "138282: " & vbCrLf & ex.ToString(), True)
                        End Try
                    End If

                Case AddinExpress.MSO.ADXOfficeHostApp.ohaProject
                    ' Alerts are off only around SaveAs. The first 0 requests the current Project
                    ' file format.
                    MSProjectInstance.DisplayAlerts = False
                    MSProjectInstance.ActiveProject.SaveAs(GartaniaDocument.CheckOutPath, 0, Missing.Value, False, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value, Missing.Value)   ' the first 0 is CURRENT MS Project file format
                    MSProjectInstance.DisplayAlerts = True

                    ' The second save is made late-bound through CObj, and FileSave is called on
                    ' the application, not on the project.
                    If oneDrive_CheckOut_Switched Then
                        Try
                            ' ActiveProject and FileSave are accessed late-bound through CObj.
                            CObj(MSProjectInstance).ActiveProject.Saved = False
                            CObj(MSProjectInstance).FileSave()
                            NotifyFileChangedHelper.NotifyFileChanged(GartaniaDocument.CheckOutPath)
                        Catch ex As Exception
                            Gartania.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Provider, "138282: " & vbCrLf & ex.ToString(), True)
                        End Try
                    End If
            End Select

            ' The check-out info is persisted only after the save above has written the file to
            ' the stored check-out path.
            GartaniaDocument.SaveCheckOutInfo()

            ' The flag marks the MRU cache for a refresh, and the message makes the ribbon show
            ' the new edit state.
            _AddinModule.NeedRefreshMruCashe = True
            _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)

            ' Only a document tracked in read mode is removed, and its removal signal is created
            ' only then.
            If GartaniaReadModeDocuments.ContainsKey(GartaniaDocument.Id) Then
                GartaniaReadModeDocuments.Remove(GartaniaDocument.Id)
                DocumentProcessBase.CreateReadOnlyRemovedSignal(GartaniaDocument.Id)
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Writes the current UTC time into the custom property "GartaNiaSyncTouch", so the workbook
    ''' content differs on each call. If Item fails because the property doesn't exist, the
    ''' property is added as a string property (type 4) that isn't linked to content. Any other
    ''' failure is only tracked and never thrown to the caller.
    ''' </summary>
    Private Sub TouchExcelWorkbook(workbook As Excel.Workbook)
        ' The timestamp is UTC with milliseconds and a trailing Z. It changes on every call, so
        ' each touch writes a new value.
        Try
            Dim touchValue As String = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ss.fffZ")
            ' The property collection is reached as a plain Object, so its members are called by
            ' name through reflection.
            Dim customProps As Object = workbook.CustomDocumentProperties
            Dim propType As System.Type = customProps.GetType()
            Try
                Dim prop As Object = propType.InvokeMember("Item", Reflection.BindingFlags.GetProperty, Nothing, customProps, New Object() {"GartaNiaSyncTouch"})
                prop.GetType().InvokeMember("Value", Reflection.BindingFlags.SetProperty, Nothing, prop, New Object() {touchValue})
            Catch
                ' The arguments follow Name, LinkToContent, Type and Value. This Catch also runs
                ' when setting Value on an existing property fails. In that case Add with the same
                ' name is expected to throw, and the outer Catch handles it.
                propType.InvokeMember("Add", Reflection.BindingFlags.InvokeMethod, Nothing, customProps, New Object() {"GartaNiaSyncTouch", False, 4, touchValue})
            End Try
        Catch ex As Exception
            ' After a tracked failure the caller still marks the workbook unsaved and saves it,
            ' only without the content change.
            Track("TouchExcelWorkbook failed. Exception: " & ex.ToString())
        End Try
    End Sub

End Class
