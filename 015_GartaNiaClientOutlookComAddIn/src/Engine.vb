' The Engine partial class holds add-in state such as shared flags, the cached licence and
' event-log constants, and in this part attaches repository content to the mail or appointment
' open in Outlook's active inspector. AttachDocument shows the attach dialog owned by the
' inspector window and routes the chosen attachment type to link insertion, URL insertion,
' PerformForDocuments for native files or PerformForDocumentsAsPdf. Both Perform methods validate
' the document store only when MyApplication.IsDirectoryValidated is false. For each document they
' choose between the latest draft and the last published version, bring the file to disk, attach
' it under its title and write a send log entry. COM references taken along the way are released
' in Finally blocks, and the progress display is hidden on every exit path.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.UserControls
Imports GartaNia.Client.OutlookComAddIn.ConnectionCheck
Imports GartaNia.Client.UserInterface.UserControls.Login
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums.TableId
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Client.UserInterface.UserControls.Common
Imports GartaNia.Fundamentals.Model.Log.LogEntry
Imports GartaNia.Client.App
Imports System.Collections.Generic
Imports System.Linq
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Enums.NodeType
Imports System.Windows.Forms.DialogResult
Imports GartaNia.Client.OfficeCommon

Partial Public Class Engine

#Region " Fields "
    ''' <summary>
    ''' The string values are the user property keys themselves, so changing one stops matching
    ''' properties already stored on items under the old name.
    ''' </summary>
    Public Const SAVE_TO_GARTANIA_USER_PROPERTY As String = "SaveToGartania"
    Public Const USER_ID_USER_PROPERTY As String = "UserId"
    Public Const DELETE_PERMANENTLY_USER_PROPERTY As String = "DeletePermanently"
    Private Const TrackWriteCooldownMinutes As Integer = 15

    Private Event InvoiceChanged As InvoiceChangedEventHandler
    Private GartaNiaUrl As String
    Private GartaNiaCustomServerUrl As String
    Private UseOutlookAddIn As Boolean
    Private UseWordAddIn As Boolean
    Private UseExcelAddIn As Boolean
    Private UsePowerPointAddIn As Boolean
    Private UseVisioAddIn As Boolean
    Private UseProjectAddIn As Boolean
    Private ServerCheckLastDate As DateTime
    ''' <summary>
    ''' Brackets are required because Error is a Visual Basic keyword; the field is public and can
    ''' be read and written from outside the class.
    ''' </summary>
    Public [Error] As Exception
    Friend Shared _AddinModule As Object
    Public Shared UsageIntPtr As IntPtr
    Public Shared ErrorButtonIntPtr As IntPtr
    Public Shared InvoiceButtonsIntPtr As IntPtr
    Public Shared ShowButtonsDependingOnSettingIntPtr As IntPtr
    Public Shared SetOffice2007IconIntPtr As IntPtr
    Public Shared ConnectionCheckAsyncIntPtr As IntPtr
    Public Shared ShowEmailInformationButtonIntPrt As IntPtr
    Friend GartaNiaConfigurationOk As Boolean
    Private ExceptionHandler As ExceptionHandler


#End Region

#Region "OpenDocuments Property"

    ''' <summary>
    ''' Key: LogPath
    ''' Value: Document
    ''' This is the document collection for the MailItem Perform events to find the opened Word document.
    ''' </summary>
    Private _OpenedDocuments As Dictionary(Of String, GartaNia.Fundamentals.Model.Document)
    Private _GartaniaReadModeDocuments As Dictionary(Of Integer, DocumentVersionByPath)

#End Region

#Region "License Property"
    ''' <summary>
    ''' Shared, so one cached licence serves every Engine instance.
    ''' </summary>
    Private Shared _License As GartaNia.Fundamentals.Model.License.License

    ''' <summary>
    ''' The licence of the GartaNia installation, as the client application holds it; read once.
    ''' </summary>
    Public Shared ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
        Get
            ' Lazy read: the first access copies the application licence into the shared field. If
            ' that source yields Nothing, later reads try again because the test is on Nothing.
            If _License Is Nothing Then
                _License = Common.MyApplication.License
            End If
            Return _License
        End Get
    End Property

#End Region

#Region " Invoice "
    Private _InvoiceAssembly As System.Reflection.Assembly
    Private _InvoiceType As Type
    Private _InvoiceProxy As Object
    Private _Invoice As Object


#End Region

#Region " Provider "

    ''' <summary>
    ''' Shared, so all Engine instances see the same provider reference.
    ''' </summary>
    Private Shared _Provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider


#End Region

#Region "UserId"
#End Region

    Private _RunningProcess As App.RunningProcess
    ''' <summary>
    ''' Event-log settings: the event IDs 15000 to 15005 start at the same value used as the log
    ''' category.
    ''' </summary>
    Private Const IN_EXCEPTION As String = "~~~InException~~~"
    Private Const LOG_NAME As String = "GartaNia.Net"
    Private Const RESSOURCE_NAME As String = "Outlook XP Add-In"
    Private Const CATEGORY_LOG As Short = 15000
    Private Const OUTLOOK_SUCCESSFUL_STARTED_EVENTID As Integer = 15000
    Private Const OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID As Integer = 15001
    Private Const UNRECOGNIZED_EXCEPTION_EVENTID As Integer = 15002
    Private Const OUTLOOK_START_LOAD_LABELS_EVENTID As Integer = 15003
    Private Const OUTLOOK_FINISH_LOAD_LABELS_EVENTID As Integer = 15004
    Private Const OUTLOOK_EXCEPTION_LOAD_LABELS_EVENTID As Integer = 15005
    Private LastEntryId As String
    ''' <summary>
    ''' Nullable, so an unset value (Nothing) can be told apart from a known False.
    ''' </summary>
    Private _UserPresentInGartaNia As Boolean?
    Private _IsWindowStateChangePossible As Boolean
    Private _WindowState As Outlook.OlWindowState

#Region "IsOpenedEmail Property"
    Private _IsOpenedEmail As Boolean
#End Region

#Region "Counters"
#Region "ScheduledStart Property"
#End Region

#End Region

#Region "HasOutlookLicense Property"
#End Region

#Region "Wizard Property"
    Private _Wizard As ImportEMail


#End Region

#Region "Server check"
#Region "ServerCheckOK Property"


#End Region
#End Region

#Region "IsSend Property"
    Private _IsSend As Boolean

#End Region

#Region "IsCancelEmptyAddress Property"
    Private _IsCancelEmptyAddress As Boolean

#End Region

#Region "SeparateThread Property"
    Private _SeparateThread As Boolean

#End Region

#Region " Shared methods "
    ''' <summary>
    ''' The body is empty because DllImport binds the call to the User32 export named in EntryPoint;
    ''' the window handle is passed as an Integer.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="SetForegroundWindow")>
    Public Shared Function SetForegroundWindow(ByVal hWnd As Integer) As Integer
    End Function
#End Region


    Public Const SPECIAL_DOCUMENTID As Integer = -271828182


#Region "Save email to GartaNia user property check"


#End Region

    Private Const DEBUG_GET_STRING_MARK As String = "+++DebugString+++"
    Private Const NO_DEBUG_DOC_NUMBER_STRING As String = "~~~NoDebugDocNumber~~~"

    ''' <summary>
    ''' These fields are shared by all instances; TrackWriteLock is ReadOnly, so every SyncLock on
    ''' it uses the same object. TrackWriteDisabledUntil starts at DateTime.MinValue, so it is
    ''' already in the past when first compared with the current time.
    ''' </summary>
    Private Shared TrackPath As String = ""
    Private Shared TrackWriteDisabledUntil As DateTime = DateTime.MinValue
    Private Shared ReadOnly TrackWriteLock As Object = New Object()
    Public Shared ConnectionCheckInProgress As Boolean = False
    ''' <summary>
    ''' Before any check has run, the server counts as Available, provider exceptions are shown and
    ''' the user is taken to have client access.
    ''' </summary>
    Private Shared _CheckResult As GartaNia.Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult = GartaNia.Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.Available
    Private Shared _HideProviderException As Boolean = False
    Private Shared _UserHasClientAccess As Boolean = True

#Region " Attach documents "

    ''' <summary>
    ''' Shows the attach dialog for the item in the active inspector and carries out the chosen
    ''' attachment type. Errors are reported to the user and are not rethrown.
    ''' </summary>
    Private Sub AttachDocument(ByVal selectedAttachmentType As AttachmentType)
        Dim openInspectors As Outlook.Inspectors = Nothing
        Dim activeInspector As Outlook.Inspector = Nothing
        Dim mail As Outlook.MailItem = Nothing
        Dim appointment As Outlook.AppointmentItem = Nothing
        Try
            ' With no inspector window open there is no mail or appointment to attach to, so the
            ' method returns before ActiveInspector is read.
            openInspectors = OutlookApp.Inspectors
            If openInspectors.Count <= 0 Then
                Return
            End If
            activeInspector = OutlookApp.ActiveInspector()
            ' The inspector's window handle is wrapped as the dialog owner, so the dialog is modal
            ' to the item window and not to Outlook's main window.
            Dim handle As IntPtr = AddinExpress.MSO.ADXAddinModule.CurrentInstance.GetOutlookWindowHandle(activeInspector)
            Dim owner As New WindowWrapper(handle)
            If TypeOf activeInspector.CurrentItem Is Outlook.MailItem Then
                mail = CType(activeInspector.CurrentItem, Outlook.MailItem)
                Using mailDialog As New EmailAttachDocument()
                    ConnectionCheck.ConnectionRestored()
                    mailDialog.AttachmentType = selectedAttachmentType
                    If mailDialog.ShowDialog(owner) = DialogResult.OK Then
                        Select Case mailDialog.AttachmentType
                            ' Id 0, NodeType.None and True are passed here, unlike the per-node
                            ' calls in PerformForDocuments, which pass a real id and False.
                            Case AttachmentType.DnoLink
                                AttachObjectDnoLinkToMail(mail, mailDialog, 0, NodeType.None, True)
                            Case AttachmentType.Document
                                PerformForDocuments(mailDialog, mail)
                            Case AttachmentType.Url
                                ' For mail the URLs are inserted with an empty separator; the
                                ' appointment branch below uses a single space.
                                Dim urlSeparator As String = ""
                                For Each node As NodeBase In mailDialog.SelectedNodes
                                    InsertDocumentUrlToMailBody(activeInspector, mail, node.Id, urlSeparator)
                                Next
                            Case AttachmentType.Pdf
                                PerformForDocumentsAsPdf(mailDialog, mail)
                            Case Else
                                ' An unknown enum value becomes an exception, so the Catch below
                                ' shows its full text.
                                Throw New NotImplementedException("Not implemented AttachmentType value: " & mailDialog.AttachmentType.ToString())
                        End Select
                    End If
                End Using
            End If
            ' A separate If rather than ElseIf: CurrentItem is tested again, and an item that is a
            ' MailItem is not an AppointmentItem, so only one branch does any work.
            If TypeOf activeInspector.CurrentItem Is Outlook.AppointmentItem Then
                appointment = CType(activeInspector.CurrentItem, Outlook.AppointmentItem)
                Using appointmentDialog As New EmailAttachDocument()
                    appointmentDialog.AttachmentType = selectedAttachmentType
                    If appointmentDialog.ShowDialog(owner) = DialogResult.OK Then
                        Select Case appointmentDialog.AttachmentType
                            Case AttachmentType.DnoLink
                                AttachObjectDnoLinkToMail(appointment, appointmentDialog, 0, NodeType.None, True)
                            Case AttachmentType.Document
                                PerformForDocuments(appointmentDialog, appointment)
                            Case AttachmentType.Url
                                Dim urlSeparator As String = " "
                                For Each node As NodeBase In appointmentDialog.SelectedNodes
                                    InsertDocumentUrlToMailBody(activeInspector, appointment, node.Id, urlSeparator)
                                Next
                            Case AttachmentType.Pdf
                                PerformForDocumentsAsPdf(appointmentDialog, appointment)
                            Case Else
                                Throw New NotImplementedException("Not implemented AttachmentType value: " & appointmentDialog.AttachmentType.ToString())
                        End Select
                    End If
                End Using
            End If
        Catch ex As Exception
            ' A communication failure first marks the connection as lost, and only then is the
            ' message chosen.
            If ConnectionCheck.IsCommunicationException(ex) Then
                ConnectionCheck.ConnectionLost()
            End If
            ' When the flag is already set, the unresponsive-server message is not shown again and
            ' the flag is cleared for the next call. Otherwise the message appears for an
            ' endpoint-not-found inner exception, and any other error shows its full text.
            If OutlookComAddIn.ExceptionHandler.IsEndPointNotFoundException Then
                OutlookComAddIn.ExceptionHandler.IsEndPointNotFoundException = False
            ElseIf ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is ServiceModel.EndpointNotFoundException Then
                MyApplication.MsgBox_Old(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Critical, "GartaNia")
            Else
                MyApplication.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
            End If
        Finally
            ' Every COM variable starts as Nothing, so this block releases whatever was acquired,
            ' even when an exception came early. WaitForPendingFinalizers blocks until the
            ' finalizer queue has run, so released wrappers are finalized before the call returns.
            ReleaseComObject(appointment)
            ReleaseComObject(mail)
            ReleaseComObject(activeInspector)
            ReleaseComObject(openInspectors)
            GC.WaitForPendingFinalizers()
        End Try
    End Sub

    ''' <summary>
    ''' Attaches the native file of each selected document node to the mail or appointment; a
    ''' selected node of any other type is attached as a link instead. genericItem is cast to
    ''' whichever of the two Outlook types it is.
    ''' </summary>
    Private Sub PerformForDocuments(ByVal attachDialog As EmailAttachDocument, ByVal genericItem As Object)
        Dim mail As Outlook.MailItem = Nothing
        Dim appointment As Outlook.AppointmentItem = Nothing
        ' With a Nothing or empty selection nothing happens, and no progress display is shown.
        If attachDialog.SelectedNodes IsNot Nothing AndAlso attachDialog.SelectedNodes.Count() <> 0 Then
            Try
                If TypeOf genericItem Is Outlook.MailItem Then
                    mail = CType(genericItem, Outlook.MailItem)
                End If
                If TypeOf genericItem Is Outlook.AppointmentItem Then
                    appointment = CType(genericItem, Outlook.AppointmentItem)
                End If
                ' When validation fails, the Return is inside Try, so the Finally still releases
                ' the items and hides progress.
                If Not MyApplication.IsDirectoryValidated Then
                    Dim checkDirectory As Boolean = True
                    Dim showMessage As Boolean = True
                    Dim messages As List(Of String) = Nothing
                    Dim validationError As Exception = Nothing
                    If Not MyApplication.ValidateDocumentStore(checkDirectory, showMessage, messages, True, validationError) Then
                        Return
                    End If
                End If
                App.RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False, Nothing)
                For Each node As NodeBase In attachDialog.SelectedNodes
                    If node.NodeType <> NodeType.DocumentNode Then
                        ' The dialog's AttachmentType is overwritten for each node.
                        ' AttachObjectDnoLinkToMail therefore sees link mode for non-document
                        ' nodes, and it is set back to Document for document nodes, so a mixed
                        ' selection switches back and forth.
                        attachDialog.AttachmentType = AttachmentType.DnoLink
                        If TypeOf genericItem Is Outlook.MailItem Then
                            AttachObjectDnoLinkToMail(mail, attachDialog, node.Id, node.NodeType, False)
                        End If
                        If TypeOf genericItem Is Outlook.AppointmentItem Then
                            AttachObjectDnoLinkToMail(appointment, attachDialog, node.Id, node.NodeType, False)
                        End If
                    Else
                        attachDialog.AttachmentType = AttachmentType.Document
                        ' LoadListFromIdList takes ids as a string, here only this node's id, so
                        ' each pass loads just this node's document.
                        Dim documentIds As String = node.Id.ToString()
                        Dim documents As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)()
                        documents = GartaNia.Fundamentals.Model.Document.LoadListFromIdList(MyApplication.Provider, documentIds, True)
                        ' Declared inside the loop, so the linked and failed messages below are
                        ' shown once per document node, not once for the whole selection.
                        Dim linkedTitles As String = String.Empty
                        Dim failedTitles As String = String.Empty
                        If documents IsNot Nothing AndAlso documents.Count > 0 Then
                            For Each doc As GartaNia.Fundamentals.Model.Document In documents
                                If doc.IsLinkedDocument Then
                                    linkedTitles = linkedTitles & doc.Title & ", "
                                End If
                                Dim showType As GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion
                                ' Example: the latest version has MinorVersion 3. A user holding
                                ' neither Document_CheckOut nor
                                ' Document_ShowOthersUnpublishedDocuments gets ShowLastPublish,
                                ' and holding either one gives ShowLastDraft. With MinorVersion 0
                                ' the choice is always ShowLastPublish.
                                If doc.LatestVersion.MinorVersion > 0 Then
                                    If Not CommonFunctions.DocumentPermission(doc.Id).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_CheckOut) AndAlso Not CommonFunctions.DocumentPermission(doc.Id).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_ShowOthersUnpublishedDocuments) Then
                                        showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish
                                    Else
                                        showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastDraft
                                    End If
                                Else
                                    showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish
                                End If
                                If showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish Then
                                    Try
                                        Dim reason As CommonDocumentAction.CantShowDocumentReason = CommonDocumentAction.CantShowDocumentReason.None
                                        ' The active version is brought out with PathType.SendTo.
                                        ' When that fails, progress is hidden so the message box
                                        ' is not covered, then shown again, and the document is
                                        ' skipped.
                                        If Not CommonDocumentAction.ShowActiveVersion(doc, MyApplication.Provider, True, False, App.RunningProcess.GetProgress(), False, reason, False, False, True, GartaNia.Fundamentals.Model.Document.PathType.SendTo) Then
                                            App.RunningProcess.HideProgress()
                                            MyApplication.MsgBox_Old(Label.GetLabel("@General_DocNoActiveVersNumber", New String() {doc.Title}), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ConflictWithDoc"))
                                            App.RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False, Nothing)
                                            Continue For
                                        End If
                                    Catch ex As Exception
                                        failedTitles = failedTitles & doc.Title & ", "
                                    End Try
                                Else
                                    ' The draft path copies the latest version; any result other
                                    ' than OK skips the document without a message.
                                    Dim progress As App.RunningProcess = App.RunningProcess.GetProgress()
                                    If CommonDocumentAction.CopySpecificVersion(doc, doc.LatestVersion, "", progress, False) <> DialogResult.OK Then
                                        Continue For
                                    End If
                                End If
                                ' The file is attached only when CheckOutPath is set and exists on
                                ' disk. Missing.Value fills the optional COM parameters, and the
                                ' display name is built from title plus extension.
                                If Not String.IsNullOrEmpty(doc.CheckOutPath) AndAlso Functions.File.FileExists(doc.CheckOutPath) Then
                                    If TypeOf genericItem Is Outlook.MailItem Then
                                        mail.Attachments.Add(GetSendPath(doc, showType), Reflection.Missing.Value, Reflection.Missing.Value, doc.Title & doc.Extension)
                                        ' One SendDocumentTo log entry is written for each file
                                        ' actually attached, recording the active version data.
                                        GartaNia.Fundamentals.Model.Log.LogEntry.Log(MyApplication.Provider, doc.Id, GartaNia.Fundamentals.Enums.TableId.Documents, MyApplication.Provider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SendDocumentTo, "", GartaNia.Fundamentals.Model.Log.LogEntry.GetActiveVersionAsEntryData(doc), 0)
                                    End If
                                    If TypeOf genericItem Is Outlook.AppointmentItem Then
                                        appointment.Attachments.Add(GetSendPath(doc, showType), Reflection.Missing.Value, Reflection.Missing.Value, doc.Title & doc.Extension)
                                        GartaNia.Fundamentals.Model.Log.LogEntry.Log(MyApplication.Provider, doc.Id, GartaNia.Fundamentals.Enums.TableId.Documents, MyApplication.Provider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SendDocumentTo, "", GartaNia.Fundamentals.Model.Log.LogEntry.GetActiveVersionAsEntryData(doc), 0)
                                    End If
                                End If
                            Next
                            ' TrimEnd on space and then on comma removes the trailing separator,
                            ' so "A, B, " becomes "A, B".
                            If Not String.IsNullOrEmpty(linkedTitles) Then
                                MyApplication.MsgBox_Old(Label.GetLabel("@General_CannotAttachLinkedDocuments", New String() {linkedTitles.TrimEnd(" "c).TrimEnd(","c)}), MsgBoxStyle.OkOnly, Label.GetLabel("@General_GartaNia"))
                            End If
                            If Not String.IsNullOrEmpty(failedTitles) Then
                                MyApplication.MsgBox_Old(vbCrLf & Label.GetLabel("@General_FailedWhileLoading", New String() {failedTitles.TrimEnd(" "c).TrimEnd(","c)}) & vbCrLf & Label.GetLabel("@General_DocumentsDeletedOrCorrupted"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_GartaNia"))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Hides progress before showing the error text; the Finally hides it again, so
                ' every exit path ends with it hidden.
                App.RunningProcess.HideProgress()
                MyApplication.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
            Finally
                ReleaseComObject(appointment)
                ReleaseComObject(mail)
                App.RunningProcess.HideProgress()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works like PerformForDocuments, but converts all selected documents to PDF in one call and
    ''' attaches only the resulting PDF files, named title plus ".pdf".
    ''' </summary>
    Private Sub PerformForDocumentsAsPdf(ByVal attachDialog As EmailAttachDocument, ByVal genericItem As Object)
        Dim mail As Outlook.MailItem = Nothing
        Dim appointment As Outlook.AppointmentItem = Nothing
        Dim documents As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Document, String())
        Dim showTypes As GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion)
        Dim showType As GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion
        If attachDialog.SelectedNodes IsNot Nothing AndAlso attachDialog.SelectedNodes.Count() <> 0 Then
            Try
                If TypeOf genericItem Is Outlook.MailItem Then
                    mail = CType(genericItem, Outlook.MailItem)
                End If
                If TypeOf genericItem Is Outlook.AppointmentItem Then
                    appointment = CType(genericItem, Outlook.AppointmentItem)
                End If
                If Not MyApplication.IsDirectoryValidated Then
                    Dim checkDirectory As Boolean = True
                    Dim showMessage As Boolean = True
                    Dim messages As List(Of String) = Nothing
                    Dim validationError As Exception = Nothing
                    If Not MyApplication.ValidateDocumentStore(checkDirectory, showMessage, messages, True, validationError) Then
                        Return
                    End If
                End If
                ' The documents to convert come back as a dictionary keyed by document. Progress
                ' shown while they were gathered is hidden before the version choice and the
                ' conversion.
                documents = GetMultiplyDocumentsToShowAsPdf(attachDialog)
                App.RunningProcess.HideProgress()
                showTypes = New GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion)()
                ' Applies the same draft-or-published rule as PerformForDocuments and stores the
                ' result by document id, so the conversion and GetSendPath below use the same
                ' choice for each document.
                For Each doc As GartaNia.Fundamentals.Model.Document In documents.Keys
                    If doc.LatestVersion.MinorVersion > 0 Then
                        If Not CommonFunctions.DocumentPermission(doc.Id).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_CheckOut) AndAlso Not CommonFunctions.DocumentPermission(doc.Id).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_ShowOthersUnpublishedDocuments) Then
                            showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish
                        Else
                            showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastDraft
                        End If
                    Else
                        showType = GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish
                    End If
                    showTypes.Add(doc.Id, showType)
                Next
                ' Converts every collected document in one call, passing the per-document version
                ' choices.
                DocumentAction.ShowDocumentsAsPdf(documents, False, showTypes)
                For Each doc As GartaNia.Fundamentals.Model.Document In documents.Keys
                    ' Only files whose CheckOutPath ends in "pdf" (compared after ToLower) and
                    ' exists are attached. A document whose path does not end in pdf after the
                    ' conversion is skipped without a message.
                    If Not String.IsNullOrEmpty(doc.CheckOutPath) AndAlso doc.CheckOutPath.ToLower().EndsWith("pdf") AndAlso Functions.File.FileExists(doc.CheckOutPath) Then
                        If TypeOf genericItem Is Outlook.MailItem Then
                            mail.Attachments.Add(GetSendPath(doc, showTypes(doc.Id)), Reflection.Missing.Value, Reflection.Missing.Value, doc.Title & ".pdf")
                            ' Logged as SendAsPDFTo, so PDF sends can be told apart from
                            ' native-file sends in the log.
                            GartaNia.Fundamentals.Model.Log.LogEntry.Log(MyApplication.Provider, doc.Id, GartaNia.Fundamentals.Enums.TableId.Documents, MyApplication.Provider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SendAsPDFTo, "", GartaNia.Fundamentals.Model.Log.LogEntry.GetActiveVersionAsEntryData(doc), 0)
                        End If
                        If TypeOf genericItem Is Outlook.AppointmentItem Then
                            appointment.Attachments.Add(GetSendPath(doc, showTypes(doc.Id)), Reflection.Missing.Value, Reflection.Missing.Value, doc.Title & ".pdf")
                            GartaNia.Fundamentals.Model.Log.LogEntry.Log(MyApplication.Provider, doc.Id, GartaNia.Fundamentals.Enums.TableId.Documents, MyApplication.Provider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.SendAsPDFTo, "", GartaNia.Fundamentals.Model.Log.LogEntry.GetActiveVersionAsEntryData(doc), 0)
                        End If
                    End If
                Next
            Catch ex As Exception
                App.RunningProcess.HideProgress()
                MyApplication.MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
            Finally
                ReleaseComObject(appointment)
                ReleaseComObject(mail)
                App.RunningProcess.HideProgress()
            End Try
        End If
    End Sub

#End Region
End Class
