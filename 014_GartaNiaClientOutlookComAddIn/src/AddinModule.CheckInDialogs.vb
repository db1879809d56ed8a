' Builds the state of the finish-editing ribbon menu and runs check-in or signing when a Word
' document closes. When the menu is created, the current document is looked up, all items are
' hidden if it is deleted, and each caption and visibility is set from document permissions, host
' application and file extension; CheckSigningButtons settles the signing items from
' AllowedSigningTypes. For a closing document, the DirectlyFromAddin routines poll Word once per
' second until the path in DocumentPathBeingClosed is gone from Word's document list.
' ShowCheckinDialog or ShowSigningForm then find the document in InteropInstance.OpenedDocuments
' by lowercased path and run a DocumentAction. Dialog styling is applied at most once through
' IsAppliedStyleForDialogs, and the debug members build strings for logging.
#Region "IMPORTS"

Imports AddinExpress.MSO
Imports AddinExpress.OL
Imports AddinExpress.Outlook
Imports GartaNia.Client
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNiaClientControls
Imports SigningEnums
Imports SigningHelperFunctions
Imports System.Threading
Imports System.ServiceModel
Imports DevComponents.DotNetBar

#End Region

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule


#Region "Properties"

    '26486, 25276, 25298, 26410, 26820

    'this list is passed as a parameter to RefreshMru in SetImageAccordingToPermission
    'added in order to avoid multiple execution for a same document
    'to be re-checked if it is performance oriented

#End Region

    ''' <summary>
    ''' Runs each time the ribbon builds this menu. NeedRefreshMruCashe is set before anything can
    ''' exit, so even a deleted or missing document leaves the flag set. Every exception ends in a
    ''' message box instead of leaving the handler.
    ''' </summary>
    Private Sub FinishEditingAdxRibbonMenu_OnCreate(ByVal sender As System.Object, ByVal e As AddinExpress.MSO.ADXRibbonCreateMenuEventArgs) Handles FinishEditingAdxRibbonMenu.OnCreate
        Try
            Dim fromDialog As Boolean = False
            NeedRefreshMruCashe = True
            Dim doc As MostRecentlyUsedDocument = GetCurrentDocument(e.Control.Context, fromDialog)
            If doc Is Nothing Then Exit Sub

            '22634
            Dim isCheckInCheckOutEnabled As Boolean = True

            ' A source document that already has a major version, such as 2.x, keeps every item
            ' except draft check-in, because isCheckInCheckOutEnabled is read only by
            ' CheckInDraftAdxRibbonButton below.
            If doc.UseAsSource AndAlso doc.MajorVersion > 0 Then
                isCheckInCheckOutEnabled = False
            End If

            Dim documentId As Integer = doc.RecordId

            ' Any value other than NotDeleted (in the recycle bin or deleted permanently) is treated as deleted and hides the menu
            ' items.
            Dim isDeleted As Fundamentals.Model.Document.TypeDelete = Fundamentals.Model.Document.IsDeleted(Common.MyApplication.Provider, documentId)
            ' Both recycle-bin and permanent deletion take this branch. Captions and the remaining
            ' visibility settings are skipped, so items not covered by
            ' ShowOrHideFinishEditingSubItems keep their state from the previous pass.
            If isDeleted <> Fundamentals.Model.Document.TypeDelete.NotDeleted Then
                ' 7331, message went off when moving into deleted files folder
                ShowOrHideFinishEditingSubItems(False)

                ' The shared style is applied before the message box is shown so the box uses it.
                ApplyCommonStyleForForms()
                Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@GartaniaExplorer_DocumentDeletedToRecyleBin"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))

                Exit Sub
            End If

            CheckInPublishedAdxRibbonButton.Caption = Label.GetLabel("@CheckInPublished")
            CheckInDraftAdxRibbonButton.Caption = Label.GetLabel("@CheckInDraft")
            CheckinDraftAndContinueEditingAdxRibbonButton.Caption = Label.GetLabel("@General_SaveAsDraftAndContinue")
            CheckInAdxRibbonButton.Caption = Label.GetLabel("@dnwe_checkin")
            UndoEditAdxRibbonButton.Caption = Label.GetLabel("@document_undocheckout")
            PublishWordAsPDF.Caption = Label.GetLabel("@dnwe_converttopdf")
            PublishAndSignAdxRibbonButton.Caption = Label.GetLabel("@AddinModule_PublishAndrequestSigning")
            PublishAndSignAdxRibbonMenu.Caption = Label.GetLabel("@AddinModule_PublishAndrequestSigning")
            SignElectronicallyAdxRibbonButton.Caption = Label.GetLabel("@AddinModule_SignElectronically")
            SignWithBankIDAdxRibbonButton.Caption = Label.GetLabel("@AddinModule_SignBankId")
            SignWithNemIDAdxRibbonButton.Caption = Label.GetLabel("@AddinModule_SignNemId")
            ShowPropertiesRibbonButton.Caption = Label.GetLabel("@general_properties")


            '2954
            PdfUaAdxRibbonButton.Caption = Label.GetLabel("@PDFUA_TestAccessibility")


            ' Both caches are cleared before any HasPermission call below, so every permission
            ' check in this pass runs after the reset.
            CommonFunctions.ResetDocumentPermission()
            Common.PermissionCashe.ClearCashe()

            ' Each item does its own permission lookup. Draft check-in also needs
            ' isCheckInCheckOutEnabled, and draft-and-continue is hidden for any document used as
            ' a source.
            CheckInPublishedAdxRibbonButton.Visible = CommonFunctions.DocumentPermission(documentId).HasPermission(RUN_MESSAGE)
            CheckInDraftAdxRibbonButton.Visible = isCheckInCheckOutEnabled AndAlso CommonFunctions.DocumentPermission(documentId).HasPermission(SHOW_RIBBON_MESSAGE)
            CheckinDraftAndContinueEditingAdxRibbonButton.Visible = doc.UseAsSource = False AndAlso CommonFunctions.DocumentPermission(documentId).HasPermission(SHOW_RIBBON_MESSAGE)

            ' Only a Version string equal to "0.0" disables undo edit; "0.1" or "1.0" enable it.
            ' The button stays visible either way.
            Const DefVersion As String = "0.0"
            UndoEditAdxRibbonButton.Enabled = (doc.Version <> DefVersion)
            UndoEditAdxRibbonButton.Visible = True

            CheckInAdxRibbonButton.Visible = True

            ' The PDF/UA accessibility test appears only when the host is Word.
            PdfUaAdxRibbonButton.Visible = HostType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord

            ' A blank Word document with FileId -1 keeps only check-in, plus the PDF/UA test in
            ' Word, and loses the properties button. This branch runs before the signing block,
            ' which can still show signing items afterwards.
            If Not doc Is Nothing AndAlso doc.FileId = -1 AndAlso doc.DocumentType = Fundamentals.Enums.DocumentType.blankWord Then
                ShowOrHideFinishEditingSubItems(False)
                CheckInAdxRibbonButton.Visible = True

                ShowPropertiesRibbonButton.Visible = False
                PdfUaAdxRibbonButton.Visible = HostType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord
            End If


            'Do not change the order of IF statements for signing, because BankID will never be called as the first item in the list (only NemID and Eletrical one are returned)
            If HostType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord AndAlso CommonFunctions.DocumentPermission(documentId).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_SendForSigning) _
                                            AndAlso CommonFunctions.DocumentPermission(documentId).HasPermission(GartaNia.Fundamentals.Enums.Function.Document_VersionPublish) Then
                ' In Word, signing items are recalculated only for .doc, .docx and .docm, compared
                ' in lower case. For other Word files, the signing items keep whatever visibility
                ' they already had.
                If doc.Extension.ToLower.Equals(".doc") OrElse doc.Extension.ToLower.Equals(".docx") OrElse doc.Extension.ToLower.Equals(".docm") Then
                    CheckSigningButtons(documentId)
                End If
                ' allow only signing button for doc/x files in Outlook
            ElseIf HostType = AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook Then
                ' In Outlook no permission check happens here; CheckSigningButtons does its own
                ' PublishAndRequestSigning check.
                CheckSigningButtons(documentId)
            Else
                ' Any other host, or Word without both signing and publish permissions, hides both
                ' signing entries.
                PublishAndSignAdxRibbonMenu.Visible = False
                PublishAndSignAdxRibbonButton.Visible = False
            End If

            ' The properties button is shown only in Word, Outlook and OneNote. Its enabled state
            ' below comes from the document returned by GetCurrentDocumentId.
            If HostType <> AddinExpress.MSO.ADXOfficeHostApp.ohaWord AndAlso HostType <> AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook AndAlso HostType <> AddinExpress.MSO.ADXOfficeHostApp.ohaOneNote Then
                ShowPropertiesRibbonButton.Visible = False
            End If

            ShowPropertiesRibbonButton.Enabled = CommonFunctions.DocumentPermission(GetCurrentDocumentId()).HasPermission(SET_OFFICE2007_ICON_MESSAGE)

            ' Project files (.mpp, .mpx, .mpd) never get draft-and-continue, whatever the
            ' permission check above returned.
            Select Case doc.Extension.ToLower()
                Case ".mpp", ".mpx", ".mpd"
                    CheckinDraftAndContinueEditingAdxRibbonButton.Visible = False
            End Select

        Catch ex As Exception
            ' AndAlso binds tighter than OrElse, so this reads as (inner exception is
            ' EndpointNotFoundException) OrElse (the text contains the communication message).
            ' Either case shows the unresponsive-server label; anything else shows the raw
            ' message.
            If ex.InnerException IsNot Nothing AndAlso (TypeOf (ex.InnerException) Is EndpointNotFoundException) OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                Common.MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With one allowed type, only the single button can show and the menu is hidden. With several,
    ''' the menu shows if permitted, and each listed type's sub-button is made visible. For example,
    ''' [Electronic, MitID] shows the electronic and NemID buttons. Sub-buttons for unlisted types
    ''' are not changed here. An empty list hides both.
    ''' </summary>
    Private Sub CheckSigningButtons(ByVal documentId As Integer)
        If AllowedSigningTypes.Count > 0 Then
            If AllowedSigningTypes.Count = 1 Then
                PublishAndSignAdxRibbonButton.Visible = CommonFunctions.DocumentPermission(documentId).HasPermission(GartaNia.Fundamentals.Enums.Function.PublishAndRequestSigning)
                PublishAndSignAdxRibbonMenu.Visible = False
            Else
                PublishAndSignAdxRibbonMenu.Visible = CommonFunctions.DocumentPermission(documentId).HasPermission(GartaNia.Fundamentals.Enums.Function.PublishAndRequestSigning)

                If PublishAndSignAdxRibbonMenu.Visible Then
                    For Each signType As SigningType In AllowedSigningTypes
                        Select Case signType
                            Case SigningType.Electronic
                                SignElectronicallyAdxRibbonButton.Visible = True
                            Case SigningType.MitID
                                SignWithNemIDAdxRibbonButton.Visible = True
                            Case SigningType.BankId
                                SignWithBankIDAdxRibbonButton.Visible = True
                        End Select
                    Next
                End If
            End If
        Else
            PublishAndSignAdxRibbonMenu.Visible = False
            PublishAndSignAdxRibbonButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Covers the check-in, undo, signing and PDF/UA items only. The properties button and the
    ''' signing sub-buttons are left as they are.
    ''' </summary>
    Private Sub ShowOrHideFinishEditingSubItems(visibility As Boolean)
        CheckInPublishedAdxRibbonButton.Visible = visibility
        CheckInDraftAdxRibbonButton.Visible = visibility
        CheckinDraftAndContinueEditingAdxRibbonButton.Visible = visibility
        CheckInAdxRibbonButton.Visible = visibility
        UndoEditAdxRibbonButton.Visible = visibility
        PublishAndSignAdxRibbonButton.Visible = visibility
        PublishAndSignAdxRibbonMenu.Visible = visibility
        PdfUaAdxRibbonButton.Visible = visibility
    End Sub

    ''' <summary>
    ''' Replaces the whole finish-editing menu with the save button, which gets its caption here.
    ''' </summary>
    Public Sub SwitchToBlankWindowButtons()
        FinishEditingAdxRibbonMenu.Visible = False
        SaveToDNButton.Visible = True
        SaveToDNButton.Caption = Label.GetLabel("@outlookwizard_saveingartania")
    End Sub

    ''' <summary>
    ''' Runs check-in synchronously on the calling thread. DocumentPathBeingClosed is cleared, and
    ''' the OpenedDocuments entry removed, only after Execute returns. An exception leaves both in
    ''' place and is logged when a provider exists.
    ''' </summary>
    Private Sub ShowCheckinDialog()
        Try
            Dim sourcePath As String = DocumentPathBeingClosed
            ' Keys are compared in lower case, so the lookup matches only entries that were stored
            ' under lowercased paths.
            If Not InteropInstance Is Nothing AndAlso Not String.IsNullOrEmpty(sourcePath) _
                AndAlso InteropInstance.OpenedDocuments.ContainsKey(sourcePath.ToLower()) Then
                Dim doc As Fundamentals.Model.Document = InteropInstance.OpenedDocuments.Item(sourcePath.ToLower)
                Dim act As New DocumentAction(Nothing)
                act.Job = Job.DocumentAction_CheckIn
                act.Document = doc
                'Call Action in the same thread
                Call New ActionModel.Action(act).Execute()
                DocumentPathBeingClosed = ""
                InteropInstance.OpenedDocuments.Remove(sourcePath.ToLower)
            End If
        Catch ex As Exception
            If Engine.Provider IsNot Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
            End If
        End Try
    End Sub

    Private Sub ShowSigningForm()

        Try
            Dim sourcePath As String = DocumentPathBeingClosed
            If Not InteropInstance Is Nothing AndAlso Not String.IsNullOrEmpty(sourcePath) _
                AndAlso InteropInstance.OpenedDocuments.ContainsKey(sourcePath.ToLower()) Then
                Dim doc As Fundamentals.Model.Document = InteropInstance.OpenedDocuments.Item(sourcePath.ToLower)
                Dim act As New DocumentAction(Nothing)
                ' The job comes from FinishEditingMode. Modes 4, 6 and 7 each choose a job, and
                ' any other mode falls back to the same job as 4.
                Select Case FinishEditingMode
                    Case 4
                        act.Job = 10012303
                    Case 7
                        act.Job = 10012325
                    Case 6
                        act.Job = 10012323
                    Case Else
                        act.Job = 10012303
                End Select

                ' Unlike ShowCheckinDialog, this leaves DocumentPathBeingClosed and the
                ' OpenedDocuments entry unchanged after the action runs.
                act.Document = doc
                act.Execute()
            End If
        Catch ex As Exception
            If Engine.Provider IsNot Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
            End If
        End Try
    End Sub

    'Because the DocumentBeforeClose event is triggered before the document is closed this sub is necessary

    Private Sub ShowCheckinDialogDirectlyFromAddin()
        Try


            Dim sourcePath As String = DocumentPathBeingClosed
            Dim blnSourceFound As Boolean = False
            ' Keeps waiting while Word still lists the closing path or the file cannot yet be
            ' opened. Within one pass, a match exits the For with blnSourceFound False, so one
            ' open copy keeps the loop going. Each pass sleeps one second.
            While Not blnSourceFound OrElse Not GartaNia.Functions.File.FileIsAccessible(sourcePath)
                If HostApplication IsNot Nothing Then
                    Dim documents As Microsoft.Office.Interop.Word.Documents = Nothing
                    ' The lock serializes reading WordApp.Documents with other code that locks
                    ' HostApplication. The inner check catches HostApplication becoming Nothing,
                    ' which ends the wait.
                    SyncLock HostApplication
                        If HostApplication IsNot Nothing Then
                            If Not WordApp Is Nothing Then
                                documents = WordApp.Documents
                            End If
                        Else
                            blnSourceFound = True
                        End If
                    End SyncLock
                    ' An empty or unavailable document collection counts as the path being gone.
                    If documents IsNot Nothing AndAlso documents.Count > 0 Then
                        For Each doc As Microsoft.Office.Interop.Word.Document In documents
                            If doc.FullName = sourcePath Then
                                blnSourceFound = False
                                Exit For
                            Else
                                blnSourceFound = True
                            End If
                        Next
                    Else
                        blnSourceFound = True
                    End If
                    Thread.Sleep(1000)
                Else
                    blnSourceFound = True
                End If

            End While

            ShowCheckinDialog()

        Catch ex As Exception
            ' After a failure the check-in is tried once more after one second, and the first
            ' exception is logged afterwards. An exception from this retry leaves the method,
            ' because it is raised inside the Catch.
            Thread.Sleep(1000) ' Retry after one second
            ShowCheckinDialog()

            If Engine.Provider IsNot Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
            End If

        End Try
    End Sub

    Private Sub ShowSigningFormDirectlyFromAddin()

        Try

            Dim sourcePath As String = DocumentPathBeingClosed

            Dim blnSourceFound As Boolean = False
            ' Same one-second polling as the check-in variant, but without the file-accessibility
            ' condition. It proceeds as soon as Word no longer lists the path.
            While Not blnSourceFound

                If HostApplication IsNot Nothing Then
                    Dim documents As Microsoft.Office.Interop.Word.Documents = Nothing
                    SyncLock HostApplication
                        If HostApplication IsNot Nothing Then
                            If Not WordApp Is Nothing Then
                                documents = WordApp.Documents
                            End If
                        Else
                            blnSourceFound = True
                        End If
                    End SyncLock
                    If documents IsNot Nothing AndAlso documents.Count > 0 Then
                        For Each doc As Microsoft.Office.Interop.Word.Document In documents
                            If doc.FullName = sourcePath Then
                                blnSourceFound = False
                                Exit For
                            Else
                                blnSourceFound = True
                            End If
                        Next
                    Else
                        blnSourceFound = True
                    End If
                    Thread.Sleep(1000)
                Else
                    blnSourceFound = True
                End If
            End While

            ShowSigningForm()

        Catch ex As Exception
            ' Retries the signing form once after one second, then logs the original exception. A
            ' failure in the retry propagates.
            Thread.Sleep(1000) ' Retry after one second
            ShowSigningForm()

            If Engine.Provider IsNot Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
            End If

        End Try



    End Sub

    Private Sub adxOutlookEvents_ExplorerSelectionChange(ByVal sender As Object, ByVal explorer As Object) Handles adxOutlookEvents.ExplorerSelectionChange
        ' Forwards Outlook selection changes into the add-in's own message handling.
        SendMessage(OUTLOOK_EXPLORER_SELECTION_CHANGED_MESSAGE)
    End Sub

    Public Sub ApplyCommonStyleForForms()
        Try
            ' The flag is set only after the style and tint succeed, so a failed attempt is
            ' retried on the next call.
            If IsAppliedStyleForDialogs Then Exit Sub
            StyleManager.ChangeStyle(eStyle.OfficeMobile2014, Color.Empty)

            ' The user's tint is applied only when a colour is stored; otherwise the base style's
            ' default colours remain.
            If Not Common.MyApplication.ApplicationUserPreferences.IsColorEmpty Then
                StyleManager.ColorTint = Common.MyApplication.ApplicationUserPreferences.StyleColor
            End If
            IsAppliedStyleForDialogs = True
        Catch ex As Exception
            If Not Engine.Provider Is Nothing Then
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the mail and appointment attach buttons. OOM security warnings are suppressed only
    ''' for the duration of the attach call.
    ''' </summary>
    Private Sub AttachAdxRibbonButton_OnClick(ByVal sender As Object, ByVal control As AddinExpress.MSO.IRibbonControl, ByVal pressed As Boolean) Handles AttachAdxRibbonButton.OnClick, AttachToAppointmentAdxRibbonButton.OnClick
        '6018 - refresh the recently used list after every operation which modifies a document
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True
        InteropInstance.AttachGartaNiaItem_OnClick(sender, control, pressed, AttachmentType.clip)
        SecurityManager.DisableOOMWarnings = False
    End Sub

    Private Sub AddinModule_OnRegister(sender As Object, e As EventArgs) Handles Me.OnRegister
    End Sub

    Private Sub AddinModule_OnRibbonLoaded(ByVal sender As System.Object, ByVal ribbon As AddinExpress.MSO.IRibbonUI) Handles Me.OnRibbonLoaded
    End Sub

    '#5986
    Private Sub DebugGuidAndTimeCreateSet()
        Try
            ' Produces 32 hex characters, an underscore and the local time; at 14:30:05 the suffix
            ' is "_143005". Any failure stores a fixed marker string instead, so the property
            ' never returns Nothing after this runs.
            Dim uid As String = Guid.NewGuid().ToString().Replace("-", "")
            Dim time As String = DateTime.Now.ToString("HHmmss")
            _DebugGuidAndTimeCreate = $"{uid}_{time}"
        Catch ex As Exception
            _DebugGuidAndTimeCreate = "DEBUG_DEBUGGUIDANDTIMECREATE_IF_ERROR"
        End Try
    End Sub

    Public ReadOnly Property DebugGuidAndTimeCreate() As String
        Get
            Return _DebugGuidAndTimeCreate
        End Get
    End Property

    '#5986
    Private Function DebugGetString() As String
        Try
            Dim builder As New System.Text.StringBuilder()

            ' Each line is indented by four spaces. The inner Try keeps the first two lines when
            ' the source-path lookup fails. The outer Catch returns the exception text itself as
            ' the debug string.
            Dim shift As String = New String(" "c, 4)
            builder.AppendLine(shift & $"DebugGuidAndTimeCreate: {DebugGuidAndTimeCreate}")
            builder.AppendLine(shift & $"The latest edit: {DEBUG_THE_LATEST_EDIT_DATE}")

            Dim sourcePath As String = String.Empty
            Try
                Dim fromDialog As Boolean = False
                sourcePath = GetSourcePath(fromDialog)
                If Not String.IsNullOrEmpty(sourcePath) Then
                    builder.AppendLine(shift & $"SourcePath: {sourcePath}")
                End If
                ' Counts are added only for collections that exist, so a missing collection leaves
                ' its line out rather than failing.
                If _CheckedOutDocuments IsNot Nothing Then
                    builder.AppendLine(shift & $"_CheckedOutDocuments count: {_CheckedOutDocuments.Count}")
                End If
                If OpenedFiles IsNot Nothing Then
                    builder.AppendLine(shift & $"OpenedFiles count: {OpenedFiles.Count}")
                End If
            Catch innerEx As Exception
                Track(innerEx.ToString())
            End Try

            Return builder.ToString()
        Catch ex As Exception
            Track(ex.ToString())
            Return $"{ex}"
        End Try
    End Function

    Private Sub Debug_LogByDocumentNumber(sourcePath As String, fullNameOfDoc As String, isBlankWindowsDocument As Boolean, eMessage As Integer)
        Try
            ' Logs only for a non-blank path that Debug_IsPathOrNameContainsDocNumber accepts.
            ' Every exception, including one from logging, is swallowed.
            If (String.IsNullOrWhiteSpace(sourcePath)) Then
                Exit Sub
            End If
            If Engine.Provider IsNot Nothing AndAlso
                 InteropInstance.Debug_IsPathOrNameContainsDocNumber(sourcePath, False) Then

                Dim content As New System.Text.StringBuilder
                content.AppendLine("AddinModule_OnSendMessage. SourcePath: " & vbCrLf & sourcePath)

                If (Not String.IsNullOrWhiteSpace(fullNameOfDoc)) Then
                    content.AppendLine("FullNameOfDoc:")
                    content.AppendLine(fullNameOfDoc)
                End If
                content.AppendLine($"SaveToDNButton.Visible: {SaveToDNButton.Visible.ToString()}")
                content.AppendLine($"FinishEditingAdxRibbonMenu.Visible: {FinishEditingAdxRibbonMenu.Visible.ToString()}")
                content.AppendLine($"GartaNiaRibbon.Visible: {GartaNiaRibbon.Visible.ToString()}")
                content.AppendLine($"IsBlankWindowsDocument: {isBlankWindowsDocument.ToString()}")

                ' In VB, CInt(True) is -1, so Math.Abs turns visibility into 1 or 0. For example,
                ' a visible save button with image 5, a hidden ribbon and message -12 give
                ' "_SV_1_SI_5_RV_0_E_12" after the prefix.
                Dim sCode As String = $"138106_SV_{Math.Abs(CInt(SaveToDNButton.Visible)).ToString()}_SI_{Math.Abs(SaveToDNButton.Image).ToString()}_RV_{Math.Abs(CInt(GartaNiaRibbon.Visible)).ToString()}_E_{Math.Abs(eMessage).ToString()}"
                GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(Common.MyApplication.Provider, sCode, content.ToString, GartaNia.Fundamentals.Model.Log.ExceptionType.Information, False, 3)
            End If

        Catch ex As Exception
        End Try
    End Sub

#Region "Check Down Menu items Class"
    ''' <summary>
    ''' Plain data holder pairing an id with a file extension and node type. The parameterless
    ''' constructor leaves 0, an empty string and 0.
    ''' </summary>
    Public Class CustomRibbonMenuItemsData
        Public ID As Integer = 0
        Public FileExtension As String = ""
        Public NodeTypeId As NodeType = 0

        Public Sub New()
            'Do nothing
        End Sub
        Public Sub New(ByVal id As Integer, ByVal fileExtension As String, ByVal nodeTypeId As NodeType)
            Me.ID = id
            Me.FileExtension = fileExtension
            Me.NodeTypeId = nodeTypeId
        End Sub
    End Class
#End Region


End Class
