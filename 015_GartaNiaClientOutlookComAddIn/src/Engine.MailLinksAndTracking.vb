' Adds document links and shortcut attachments to the mail or appointment open in Outlook,
' prepares documents for PDF viewing together with a warning per document, copies a checked-out
' file to a send path, writes a size-capped trace file and finds the active window handle. For
' link insertion, the inspector's CurrentItem is type-tested. The link then goes in at the Word
' editor selection, or it is appended to HTMLBody when that editor is unavailable or fails. COM
' references obtained along the way are released through the shared ReleaseComObject helper, which
' tolerates Nothing and swallows errors.
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.App
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports GartaNia.GartaNiaEnvironments
Imports GartaNia.Fundamentals.Functions.String
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Model.Email
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class Engine

#Region "Create shortcut of selected Mail"
    ''' <summary>
    ''' Returns Nothing when no nodes are selected. Otherwise it loads each node, skips deleted ones
    ''' after a message, and maps each document to a two-slot array of warning text and version
    ''' filter. An empty warning means the document can be viewed. Example: a document whose active
    ''' version is 0.0 and is checked out to the current user gets the NoVersionsCreatedYet warning;
    ''' a 1.0 document the user may not view gets NoPermission.
    ''' </summary>
    Private Function GetMultiplyDocumentsToShowAsPdf(ByVal emailAttachDocument As EmailAttachDocument) As GartaNiaDictionary(Of Document, String())
        If emailAttachDocument.SelectedNodes Is Nothing OrElse emailAttachDocument.SelectedNodes.Count = 0 Then
            Return Nothing
        End If
        RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False)
        Dim showWarningMessage As Boolean = True
        Dim reducedDocuments As New GartaNiaDictionary(Of Document, String())
        Dim versionFilter As String = String.Empty
        Dim warningMessage As String = String.Empty
        For Each node As Fundamentals.Model.Nodes.NodeBase In emailAttachDocument.SelectedNodes
            warningMessage = String.Empty
            Dim tmpDoc = Document.LoadById(Provider, node.Id)
            If tmpDoc Is Nothing Then
                Dim message As String = Label.GetLabel("@General_DocumentXDeleted", node.Name)
                ' The progress indicator is hidden while the message box is up and shown again
                ' afterwards, so the box is not covered.
                RunningProcess.HideProgress()
                MyApplication.MsgBox_Old(message, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False)
                Continue For
            End If
            ' The checks run in a fixed order and the first match wins. A shortcut document is
            ' rejected before any version test.
            If tmpDoc.IsLinkedDocument Then
                warningMessage = Label.GetLabel("@General_ShortcutCannotBeConvertedToPDF")
            ElseIf tmpDoc.ActiveVersion IsNot Nothing AndAlso tmpDoc.ActiveVersion.MajorVersion = 0 AndAlso tmpDoc.ActiveVersion.MinorVersion = 0 AndAlso tmpDoc.CheckOutToId <> MyApplication.Provider.UserId Then
                warningMessage = Label.GetLabel("@Document_VersionNumberNeeded")
            ElseIf tmpDoc.ActiveVersion IsNot Nothing AndAlso tmpDoc.ActiveVersion.MajorVersion = 0 AndAlso tmpDoc.ActiveVersion.MinorVersion = 0 Then
                warningMessage = Label.GetLabel("@Document_NoVersionsCreatedYetToViewDocument")
            End If
            ' View permission is only queried when no earlier warning was set, so each document
            ' carries at most one reason.
            If String.IsNullOrEmpty(warningMessage) AndAlso Not DocumentAction.CheckDocumentViewPermission(tmpDoc) Then
                warningMessage = Label.GetLabel("@Document_NoPermissionForViewDocument")
            End If
            reducedDocuments.Add(tmpDoc, {warningMessage, versionFilter})
        Next
        If Not showWarningMessage AndAlso reducedDocuments.Count > 0 Then
            Dim message As String = Label.GetLabel("@General_DocumentWithVersionsWillBeShown", emailAttachDocument.SelectedNodes.Count.ToString())
            RunningProcess.HideProgress()
            MyApplication.MsgBox_Old(message, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
        End If
        ' When every selected node was deleted the dictionary is empty and the user is told, but
        ' the empty dictionary is still returned rather than Nothing.
        If reducedDocuments.Count = 0 Then
            Dim message As String = Label.GetLabel("@General_NoneDocumentsCouldBeShown", emailAttachDocument.SelectedNodes.Count.ToString())
            RunningProcess.HideProgress()
            MyApplication.MsgBox_Old(message, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
        End If
        Return reducedDocuments
    End Function

    ''' <summary>
    ''' Single-node variant with the same warning rules. A deleted document yields an empty
    ''' dictionary, with the progress indicator shown again before returning.
    ''' </summary>
    Private Function GetDocumentToShowAsPdf(ByVal nodeId As Integer) As GartaNiaDictionary(Of Document, String())
        RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False)
        Dim reducedDocuments As New GartaNiaDictionary(Of Document, String())
        Dim versionFilter As String = String.Empty
        Dim warningMessage As String = String.Empty
        Dim loadedDocument As Document = Document.LoadById(Provider, nodeId)
        If loadedDocument Is Nothing Then
            Dim message As String = Label.GetLabel("@General_DocumentXDeleted", nodeId.ToString())
            RunningProcess.HideProgress()
            MyApplication.MsgBox_Old(message, MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
            RunningProcess.ShowProgress(Label.GetLabel("@General_LoadingDocuments"), False)
            Return reducedDocuments
        End If
        ' Same check order as the multi-document version: shortcut first, then 0.0 versions by
        ' checkout owner, then permission.
        If loadedDocument.IsLinkedDocument Then
            warningMessage = Label.GetLabel("@General_ShortcutCannotBeConvertedToPDF")
        ElseIf loadedDocument.ActiveVersion IsNot Nothing AndAlso loadedDocument.ActiveVersion.MajorVersion = 0 AndAlso loadedDocument.ActiveVersion.MinorVersion = 0 AndAlso loadedDocument.CheckOutToId <> MyApplication.Provider.UserId Then
            warningMessage = Label.GetLabel("@Document_VersionNumberNeeded")
        ElseIf loadedDocument.ActiveVersion IsNot Nothing AndAlso loadedDocument.ActiveVersion.MajorVersion = 0 AndAlso loadedDocument.ActiveVersion.MinorVersion = 0 Then
            warningMessage = Label.GetLabel("@Document_NoVersionsCreatedYetToViewDocument")
        End If
        If String.IsNullOrEmpty(warningMessage) AndAlso Not DocumentAction.CheckDocumentViewPermission(loadedDocument) Then
            warningMessage = Label.GetLabel("@Document_NoPermissionForViewDocument")
        End If
        reducedDocuments.Add(loadedDocument, {warningMessage, versionFilter})
        Return reducedDocuments
    End Function

    ''' <summary>
    ''' Attaches a shortcut file for the selected nodes to a mail or appointment item. Nodes whose
    ''' object cannot be loaded are skipped without notice.
    ''' </summary>
    Private Shared Sub AttachObjectDnoLinkToMail(genericItem As Object, emailAttachDocument As EmailAttachDocument, Optional oneItemId As Integer = 0, Optional oneItemType As NodeType = Nothing, Optional releaseObjects As Boolean = True)
        Dim mailItem As Outlook.MailItem
        Dim calendarItem As Outlook.AppointmentItem
        For Each node As Fundamentals.Model.Nodes.NodeBase In emailAttachDocument.SelectedNodes
            ' A oneItemId of 0 or less takes every selected node. For example, oneItemId 42 with a
            ' given type attaches only the node matching both id and type.
            If oneItemId <= 0 OrElse (node.Id = oneItemId AndAlso node.NodeType = oneItemType) Then
                Dim id As Integer = node.Id
                Dim objectTableId As TableId = Convert.NodeTypeToTableId(node.NodeType)
                Dim linkedObject As GartaNiaObject = GartaNiaObject.LoadGartaniaObjectById(Provider, id, objectTableId)
                If linkedObject Is Nothing Then
                    Continue For
                End If
                If TypeOf genericItem Is Outlook.MailItem Then
                    mailItem = CType(genericItem, Outlook.MailItem)
                    mailItem.Attachments.Add(Gartania.EmailHelperFunctions.Email.GetShortcutAttachment(linkedObject))
                End If
                If TypeOf genericItem Is Outlook.AppointmentItem Then
                    calendarItem = CType(genericItem, Outlook.AppointmentItem)
                    calendarItem.Attachments.Add(Gartania.EmailHelperFunctions.Email.GetShortcutAttachment(linkedObject))
                End If
            End If
        Next
        ' mailItem and calendarItem are casts of genericItem and share its runtime wrapper.
        ' Releasing them leaves genericItem unusable, so callers that still need the item pass
        ' False.
        If releaseObjects Then
            ReleaseComObject(calendarItem)
            ReleaseComObject(mailItem)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' For a mail item, inserts a space and the document link after the Word editor selection. If
    ''' the editor is not Word or insertion throws, the link is appended to HTMLBody instead.
    ''' Appointment items go to the private overload.
    ''' </summary>
    Public Sub InsertDocumentUrlToMailBody(nodeId As Integer, nodeTypeId As NodeType)
        Dim currentInspector As Outlook.Inspector = OutlookApp.ActiveInspector
        Dim genericItem As Object = Nothing
        If TypeOf currentInspector.CurrentItem Is Outlook.MailItem Then

            genericItem = CType(currentInspector.CurrentItem, Outlook.MailItem)

            Dim mailTableId = Convert.NodeTypeToTableId(NodeType.E_Mail)

            Dim isCommunicationException As Boolean = False

            ' Only the Word editor exposes a selection, so only then can the link be placed at the
            ' cursor.
            If currentInspector.IsWordMail Then
                Dim wordDocument As Word.Document
                Dim wordWindow As Word.Window
                Dim selection As Word.Selection
                Try
                    wordDocument = CType(currentInspector.WordEditor, Word.Document)

                    If wordDocument IsNot Nothing Then

                        ' ElementAtOrDefault yields Nothing when the document has no windows. The
                        ' following Selection access then throws and the HTMLBody fallback is
                        ' used.
                        wordWindow = CType(wordDocument.Windows.Cast(Of Object)().ElementAtOrDefault(0), Word.Window)

                        selection = wordWindow.Selection
                        selection.InsertAfter(" " + Document.CreateLinkToDocument(Provider, nodeId))

                        ' Reaching here means the link was built without a communication error, so
                        ' the connection status is marked restored.
                        ConnectionCheck.ConnectionRestored()
                    End If
                Catch ex As Exception
                    ' Only communication errors mark the connection lost, but any exception
                    ' switches to the HTMLBody fallback.
                    If ConnectionCheck.IsCommunicationException(ex) Then
                        ConnectionCheck.ConnectionLost()
                    End If
                    isCommunicationException = True
                Finally
                    ReleaseComObject(selection)
                    ReleaseComObject(wordWindow)
                    ReleaseComObject(wordDocument)
                End Try
            Else
                isCommunicationException = True
            End If

            If isCommunicationException Then
                Dim mailItem As Outlook.MailItem = Nothing
                Dim appointmentItem As Outlook.AppointmentItem = Nothing
                If TypeOf genericItem Is Outlook.MailItem Then
                    mailItem = CType(genericItem, Outlook.MailItem)
                    ' The fallback appends the link at the end of the body rather than at the
                    ' cursor. In HTML the added newline only renders as whitespace.
                    mailItem.HTMLBody = mailItem.HTMLBody + vbNewLine + Document.CreateLinkToDocument(Provider, nodeId)
                End If
                If TypeOf genericItem Is Outlook.AppointmentItem Then
                    appointmentItem = CType(genericItem, Outlook.AppointmentItem)
                    ' CObj makes the HTMLBody access late-bound, resolved by name at run time.
                    With CObj(appointmentItem)
                        .HTMLBody = .HTMLBody + (vbNewLine + Document.CreateLinkToDocument(Provider, nodeId))
                    End With
                End If

                ReleaseComObject(appointmentItem)
                ReleaseComObject(mailItem)

                Return
            End If
        ElseIf TypeOf currentInspector.CurrentItem Is Outlook.AppointmentItem Then
            genericItem = CType(currentInspector.CurrentItem, Outlook.AppointmentItem)
            ' Appointments use the overload, which puts a line break after the link instead of a
            ' leading space.
            InsertDocumentUrlToMailBody(currentInspector, genericItem, nodeId, " ")
        End If
    End Sub

    ''' <summary>
    ''' Loads the object for the given id and type and attaches its shortcut to the open mail or
    ''' appointment. It exits quietly when the current item is neither or the object is not found.
    ''' Every exception is swallowed here, and communication errors also mark the connection lost.
    ''' </summary>
    Public Sub AttachObjectDnoLinkToMail(nodeId As Integer, nodeTypeId As NodeType)
        Try
            Dim currentInspector As Outlook.Inspector = OutlookApp.ActiveInspector

            Dim genericItem As Object = Nothing
            If TypeOf currentInspector.CurrentItem Is Outlook.MailItem Then
                genericItem = CType(currentInspector.CurrentItem, Outlook.MailItem)
            End If
            If TypeOf currentInspector.CurrentItem Is Outlook.AppointmentItem Then
                genericItem = CType(currentInspector.CurrentItem, Outlook.AppointmentItem)
            End If
            If genericItem Is Nothing Then Exit Sub

            Dim id As Integer = nodeId
            Dim objectTableId As TableId = Convert.NodeTypeToTableId(nodeTypeId)
            Dim linkedObject As GartaNiaObject = GartaNiaObject.LoadGartaniaObjectById(Provider, id, objectTableId)

            ' Marked restored once the load returns without throwing, even when it returned
            ' Nothing.
            ConnectionCheck.ConnectionRestored()

            If linkedObject IsNot Nothing Then
                Dim mailItem As Outlook.MailItem = Nothing
                Dim appointmentItem As Outlook.AppointmentItem = Nothing

                If TypeOf genericItem Is Outlook.MailItem Then
                    mailItem = CType(genericItem, Outlook.MailItem)
                    mailItem.Attachments.Add(Gartania.EmailHelperFunctions.Email.GetShortcutAttachment(linkedObject))
                End If
                If TypeOf genericItem Is Outlook.AppointmentItem Then
                    appointmentItem = CType(genericItem, Outlook.AppointmentItem)
                    appointmentItem.Attachments.Add(Gartania.EmailHelperFunctions.Email.GetShortcutAttachment(linkedObject))
                End If

                ReleaseComObject(appointmentItem)
                ReleaseComObject(mailItem)
            End If
        Catch ex As Exception
            If ConnectionCheck.IsCommunicationException(ex) Then
                ConnectionCheck.ConnectionLost()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' In the Word editor, inserts the link followed by vbVerticalTab, which Word treats as a
    ''' manual line break. Any exception, or a non-Word editor, falls back to appending to HTMLBody.
    ''' This overload does not touch the connection status.
    ''' </summary>
    Private Sub InsertDocumentUrlToMailBody(currentInspector As Outlook.Inspector, genericItem As Object, documentId As Integer, separator As String)
        Dim isCommunicationException As Boolean = False

        If currentInspector.IsWordMail Then

            Dim wordDocument As Word.Document
            Dim wordWindow As Word.Window
            Dim selection As Word.Selection

            Try
                wordDocument = CType(currentInspector.WordEditor, Word.Document)

                If wordDocument IsNot Nothing Then

                    wordWindow = CType(wordDocument.Windows.Cast(Of Object)().ElementAtOrDefault(0), Word.Window)

                    selection = wordWindow.Selection
                    selection.InsertAfter(Document.CreateLinkToDocument(Provider, documentId) & vbVerticalTab)
                End If

            Catch ex As Exception
                isCommunicationException = True
            Finally
                ReleaseComObject(selection)
                ReleaseComObject(wordWindow)
                ReleaseComObject(wordDocument)
            End Try
        Else
            isCommunicationException = True
        End If

        If isCommunicationException Then
            Dim mailItem As Outlook.MailItem = Nothing
            Dim appointmentItem As Outlook.AppointmentItem = Nothing
            If TypeOf genericItem Is Outlook.MailItem Then
                mailItem = CType(genericItem, Outlook.MailItem)
                mailItem.HTMLBody = mailItem.HTMLBody + vbNewLine + Document.CreateLinkToDocument(Provider, documentId)
            End If
            If TypeOf genericItem Is Outlook.AppointmentItem Then
                appointmentItem = CType(genericItem, Outlook.AppointmentItem)
                With CObj(appointmentItem)
                    .HTMLBody = .HTMLBody + (vbNewLine + Document.CreateLinkToDocument(Provider, documentId))
                End With
            End If

            ReleaseComObject(appointmentItem)
            ReleaseComObject(mailItem)
        End If
        Return
    End Sub

    ''' <summary>
    ''' Ignores Nothing and swallows release errors, so Finally blocks can pass variables that were
    ''' never assigned or were already released.
    ''' </summary>
    Private Shared Sub ReleaseComObject(ByVal obj As Object)
        Try
            If obj Is Nothing Then
                Return
            End If
            Marshal.ReleaseComObject(obj)
        Catch e As Exception
            ' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds the file name from the title setting and takes the extension from the checked-out
    ''' file. For example, title "Offer 12" and checkout "C:\co\x.docx" give
    ''' "&lt;GartaNiaTemp&gt;\Offer 12.docx". When the temp folder is missing, the copy goes next to
    ''' the checkout file instead.
    ''' </summary>
    Private Function GetSendPath(ByVal sourceDocument As Document, ByVal showDocumentTypeVersion As DocumentVersion.ShowDocumentTypeVersion) As String
        Dim documentPath As String
        Dim fileName As String = CommonDocumentAction.ReplaceTitleAccordingSetting(sourceDocument, showDocumentTypeVersion)
        ' We should fix the file name here also (this chars will crash the attachment) :
        Gartania.StringHelperFunctions.String.FixFileName(fileName, True)
        ' The name is shortened after invalid characters are replaced, so the final path stays
        ' within length limits.
        fileName = Gartania.StringHelperFunctions.String.CutLongFileName(fileName)
        Dim sendDir As String = Fundamentals.Functions.IO.Path.GartaNiaTemp
        If Not IO.Directory.Exists(sendDir) Then
            sendDir = IO.Path.GetDirectoryName(sourceDocument.CheckOutPath)
        End If
        documentPath = System.IO.Path.Combine(sendDir, fileName & System.IO.Path.GetExtension(sourceDocument.CheckOutPath))
        ' Clears a read-only attribute left on an earlier copy so the overwriting copy can
        ' succeed.
        If Functions.File.FileExists(documentPath) Then
            IO.File.SetAttributes(documentPath, IO.FileAttributes.Normal)
        End If
        ' Compared case-insensitively so a checkout file that already sits at the target path is
        ' not copied onto itself.
        If Not sourceDocument.CheckOutPath.ToLower().Equals(documentPath.ToLower()) Then
            Dim result As Boolean = Functions.File.CopyFile(sourceDocument.CheckOutPath, documentPath, True)
        End If
        ' Normalised again after copying, because the copy can inherit a read-only attribute from
        ' the checkout file.
        If Functions.File.FileExists(documentPath) Then
            IO.File.SetAttributes(documentPath, IO.FileAttributes.Normal)
        End If

        Return documentPath
    End Function

#Region " TRACK EVENT LOG "
    ''' <summary>
    ''' TRACK FOR BUG FIXES ONLY
    ''' </summary>
    Public Shared Sub Track(ByVal message As String)
        Try
            ' The trace file lives next to the add-in assembly, and its path is recomputed from
            ' the assembly CodeBase on every call.
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "addin_track.txt")
            ' After an access-denied error, writes are skipped for 15 minutes.
            If DateTime.Now < TrackWriteDisabledUntil Then Return
            ' Nothing is written unless the file already exists, so tracing is enabled by creating
            ' the file.
            If System.IO.File.Exists(TrackPath) Then
                Dim fi As IO.FileInfo = New IO.FileInfo(TrackPath)
                ' The shared lock serialises writers from different threads.
                SyncLock TrackWriteLock
                    Try
                        ' Beyond 3 MiB (3,145,728 bytes) the file is overwritten with just the
                        ' current line, restarting the log.
                        If fi IsNot Nothing AndAlso fi.Length > (1024 * 1024 * 3) Then
                            IO.File.WriteAllText(TrackPath, DateTime.Now.ToShortDateString + " " + DateTime.Now.ToLongTimeString + " : " + message + vbCrLf)
                        Else
                            IO.File.AppendAllText(TrackPath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") + " : " + message + vbCrLf)
                        End If
                    Catch ex As UnauthorizedAccessException
                        ' Just ignore until we use diagnostics trace log
                        TrackWriteDisabledUntil = DateTime.Now.AddMinutes(15)
                    End Try
                End SyncLock
            End If
        Catch ex As Exception
            ' ignore all excteptions at this point
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Returns quietly for an empty message or when no provider is set. Logging failures are
    ''' swallowed so they cannot raise further exceptions.
    ''' </summary>
    Private Sub LogExceptionToModelLog(exceptionMessage As String, isTryCatched As Boolean)
        Try
            If String.IsNullOrEmpty(exceptionMessage) OrElse Provider Is Nothing Then Return
            ' The marker check appends the debug state only once, even when a message that already
            ' contains it is logged again.
            If Not exceptionMessage.Contains(Me.DEBUG_GET_STRING_MARK) Then
                exceptionMessage = exceptionMessage & vbCrLf + Me.DebugGetString()
            End If

            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, exceptionMessage, isTryCatched)

        Catch ex As Exception
            'ignore
        End Try
    End Sub

    ''' <summary>
    ''' Created on first access and reused for the rest of the Engine instance's life.
    ''' </summary>
    Friend ReadOnly Property Wizard As ImportEMail
        Get
            If _Wizard Is Nothing Then
                _Wizard = New ImportEMail()
            End If
            Return _Wizard
        End Get
    End Property

    ''' <summary>
    ''' Shared, so one server-check result is seen by all Engine instances.
    ''' </summary>
    Friend Shared Property CheckResult As Providers.WebService.Provider.CheckWebServerResult
        Get
            Return _CheckResult
        End Get
        Set(value As Providers.WebService.Provider.CheckWebServerResult)
            _CheckResult = value
        End Set
    End Property

#Region "Protected class"

    Public ReadOnly Property IsEnabledAdvancedPanel As Boolean
        Get
            ' True only when the user-level value of this drop-down setting equals 10017. Any
            ' other stored value reads as disabled.
            Return CType(Settings.AllSettings(Setting.SettingEnum.BoolShowAdvancedDetailsWhenCheckInDocument).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.UserSetting) = 10017
        End Get
    End Property

    ''' <summary>
    ''' Prefers the Outlook window handle and falls back to the Win32 active window when that yields
    ''' zero.
    ''' </summary>
    Private Function GetActiveWindow() As IntPtr
        Dim activeWindowHandle As IntPtr = GetActiveWindowFromOutlook()
        ' Comparing an IntPtr with Nothing tests against IntPtr.Zero.
        If activeWindowHandle = Nothing Then
            'if active window is Document window
            Track("Engine -> GetActiveWindow() -> ActiveWindowHandle = 0 -> call WinAPI.GetActiveWindow()")
            activeWindowHandle = WinAPI.GetActiveWindow()
        End If

        Return activeWindowHandle
    End Function

    ''' <summary>
    ''' Gets the handle through IOleWindow.GetWindow on the active explorer, or on the active
    ''' inspector when there is no explorer. It returns zero when Outlook is absent, no OLE window
    ''' is available, or a call throws.
    ''' </summary>
    Private Function GetActiveWindowFromOutlook() As IntPtr
        Dim expl As Outlook.Explorer = Nothing
        Dim insp As Outlook.Inspector = Nothing
        Try
            If Me.OutlookApp Is Nothing Then Return Nothing

            expl = Me.OutlookApp.ActiveExplorer
            Dim ole As AddinExpress.MSO.IOLEWindow

            ' The inspector is only queried when no explorer is active, so at most one of the two
            ' COM references is held.
            If Not expl Is Nothing Then
                ole = TryCast(expl, AddinExpress.MSO.IOLEWindow)
            Else
                insp = Me.OutlookApp.ActiveInspector
                ole = TryCast(insp, AddinExpress.MSO.IOLEWindow)
            End If

            If ole Is Nothing Then
                Track("Engine -> GetActiveWindowFromOutlook() -> IOleWindow is Nothing")
                Return Nothing
            End If

            'return active window handle
            Dim activeWindowHandle As IntPtr
            ole.GetWindow(activeWindowHandle)

            Return activeWindowHandle

        Catch ex As Exception
            Track("Engine -> GetActiveWindowFromOutlook() -> Exception:" + ex.ToString)
        Finally
            ' Both references are released here whichever path returned, so Outlook objects are
            ' not kept alive.
            If insp IsNot Nothing Then
                Marshal.ReleaseComObject(insp)
            End If
            If expl IsNot Nothing Then
                Marshal.ReleaseComObject(expl)
            End If
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Cache data is separated per environment instance name, so instances do not share a cache
    ''' folder.
    ''' </summary>
    Public Shared ReadOnly Property CachePath As String
        Get
            Return IO.Path.Combine(Fundamentals.Model.Provider.CacheFolderPath, GartaNia.GartaNiaEnvironments.GetInstance().InstanceName)
        End Get
    End Property

    ''' <summary>
    ''' Startup preferences are stored inside the per-instance cache folder.
    ''' </summary>
    Public Shared ReadOnly Property PreferencePath As String
        Get
            Return IO.Path.Combine(CachePath, "SuccessfulStartupPreferences.xml")
        End Get
    End Property

    ''' <summary>
    ''' Taken from FileAction on every read, with no value cached here.
    ''' </summary>
    Public ReadOnly Property OfflinePath As String
        Get
            Return FileAction.OfflineFolderPath
        End Get
    End Property

#End Region

End Class
