' Ribbon and context-menu handlers for the document add-in: several check-in variants (publish,
' draft, keep editing, sign), undo edit, the properties dialog, Word-to-PDF publishing and the
' PDF/UA test form, plus an extension-to-index map, a custom-field helper and a link builder. Most
' handlers raise the shared NeedRefreshMruCashe flag and resolve the current document with
' GetCurrentDocumentId, doing nothing when it is 0. They then hand over to InteropInstance,
' usually DocumentSilentCheckIn with an ActionType and a DocumentFinishEditingMode. Exceptions in
' most handlers are caught and shown in a message box: a localized "server unresponsive" text for
' connection failures, and the raw message otherwise.
Imports AddinExpress.MSO
Imports AddinExpress.WD
Imports AddinExpress.XL
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Adm
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class AddinModule
    Inherits ADXAddinModule


#Region "Button events"

    ''' <summary>
    ''' Matching ignores case because of ToLower, so ".PDF" becomes ".pdf" and returns 14. ".html"
    ''' and ".htm" share index 11, and any other text, including an empty string, falls through to
    ''' 18. The extension must not be Nothing, since ToLower is called on it.
    ''' </summary>
    Private Function GetImageIndexByExtension(extension As String) As Integer
        Select Case extension.ToLower
            Case ".docx"
                Return 0
            Case ".docm"
                Return 1
            Case ".doc"
                Return 2
            Case ".xlsx"
                Return 3
            Case ".xlsm"
                Return 4
            Case ".msg"
                Return 5
            Case ".pptx"
                Return 6
            Case ".pptm"
                Return 7
            Case ".vsdx"
                Return 8
            Case ".vsd"
                Return 9
            Case ".xps"
                Return 10
            Case ".html", ".htm"
                Return 11
            Case ".dwg"
                Return 12
            Case ".mpp"
                Return 13
            Case ".pdf"
                Return 14
            Case ".map"
                Return 15
            Case ".onetoc2"
                Return 16
            Case ".psd"
                Return 17
            Case Else
                Return 18
        End Select
    End Function

    ''' <summary>
    ''' Called when the attachment context menu button are clicked in outlook
    ''' </summary>
    ''' <param name="sender">Ribbon button that's clicked</param>
    ''' <param name="control">Control executed</param>
    ''' <param name="pressed">Status of the execution</param>
    Public Sub AttachmentAdxRibbonMenu_OnClick(sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean) Handles AttachmentAdxRibbonMenu.OnClick, AdxRibbonMenu1.OnClick
        ' The thread's DPI context is set from the active window before delegating. The same
        ' handler serves both the attachment menu and AdxRibbonMenu1.
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())
        AttachGartaNiaItemAdxRibbonButton_OnClick(sender, control, pressed)
    End Sub

    Private Sub CheckInPublishedAdxRibbonButton_OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean) Handles CheckInPublishedAdxRibbonButton.OnClick
        ' The flag is set before the Try, so it is raised even when no document is current or the
        ' check-in throws.
        NeedRefreshMruCashe = True
        Try
            Dim documentId As Integer = GetCurrentDocumentId()
            ' A zero id means there is no current document, and the click is ignored without any
            ' message.
            If documentId = 0 Then Return
            ' Publishing always creates a new major version.
            InteropInstance.DocumentSilentCheckIn(documentId, ActionType.NewMajorVersion, DocumentFinishEditingMode.Publish)
        Catch ex As Exception
            ' AndAlso binds tighter than OrElse, so this reads as (inner exception is
            ' EndpointNotFoundException) OrElse (text contains the phrase). ex.ToString includes
            ' inner exceptions, so the phrase can match anywhere in the chain.
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    Private Sub CheckInDraftAdxRibbonButton_OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean) Handles CheckInDraftAdxRibbonButton.OnClick
        ' True selects Save mode in CheckInDraft, so the draft is checked in as a minor version
        ' and the document is not kept open for editing.
        CheckInDraft(True)
    End Sub

    Private Sub CheckinDraftAndContinueEditingAdxRibbonButton_OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean) Handles CheckinDraftAndContinueEditingAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        Try
            Dim documentId As Integer = GetCurrentDocumentId()
            If documentId = 0 Then Return
            ' This is a minor version with SaveAndContinueEditing, the same check-in that
            ' CheckInDraft(False) performs.
            InteropInstance.DocumentSilentCheckIn(documentId, ActionType.NewMinorVersion, DocumentFinishEditingMode.SaveAndContinueEditing)
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    Private Sub CheckInAdxRibbonButton_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles CheckInAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        Try
            Dim documentId As Integer = GetCurrentDocumentId()
            If documentId = 0 Then Return
            ' The shared FinishEditingMode is reset to Undefined before the interactive check-in.
            ' Unlike the silent variants, no ActionType or mode is passed to it.
            FinishEditingMode = DocumentFinishEditingMode.Undefined
            InteropInstance.CheckInAdxRibbonButton_OnClick(documentId, sender, control, pressed)
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    Private Sub UndoEditAdxRibbonButton_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles UndoEditAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        Try
            ' Unlike the check-in handlers, this one does not look up the document id first.
            ' Nothing is passed as the last argument.
            InteropInstance.UndoEditAdxRibbonButton_OnClick(sender, control, pressed, Nothing)
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    Private Sub PublishWordAsPDF_OnClick(sender As Object, control As IRibbonControl, pressed As Boolean) Handles PublishWordAsPDF.OnClick

        NeedRefreshMruCashe = True
        Try
            Dim documentId As Integer = GetCurrentDocumentId()
            If documentId = 0 Then Return
            ' If the document cannot be loaded, the rest of the handler is skipped and no message
            ' is shown.
            Dim loadedDocument As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(MyApplication.Provider, documentId)

            If loadedDocument IsNot Nothing Then

                Dim licenseWord As New Aspose.Words.License()
                ' The Words license is applied on every click, before any conversion runs.
                licenseWord.SetLicense("Aspose.Total.lic")

                Dim homeDirectories = New GartaNiaObjectList(Of String)
                Dim documentExists As Boolean = Directory.Exists(loadedDocument.HomeDirectoryPath(GartaNia.Fundamentals.Model.Document.PathType.CheckOut))

                ' An empty list is handed to CheckHomeDirectory. Both this check and the interop
                ' home-directory validation must pass, or the user gets the "home directory not
                ' validated" message.
                Dim homeDirectoriesValidate As Boolean = MyApplication.CheckHomeDirectory(homeDirectories)

                Dim documentCheckedOutExists As Boolean = System.IO.File.Exists(loadedDocument.CheckOutPath)

                If homeDirectoriesValidate AndAlso InteropInstance.DocumentSilentCheckInForPdfValidateHD() Then
                    ' The checked-out path is read before the next call closes the document, and
                    ' conversion then works from that file path.
                    Dim checkedOutPath = loadedDocument.CheckOutPath
                    InteropInstance.DocumentSilentCheckInForPdfCloseDocument(loadedDocument, DocumentFinishEditingMode.PublishAndContinueEditing)

                    ' The checked-out file is converted to PDF. The resulting path is uploaded
                    ' below.
                    Dim pdfDocumentPath = Document2PDFConvertor.PdfConvertor.GetPdfDocument(checkedOutPath, True)

                    ' The stored extension is switched to .pdf before the new version is uploaded,
                    ' so the version is recorded with the PDF extension.
                    loadedDocument.SaveExtension(".pdf", True)

                    ' The PDF is uploaded as a new version, logged as PublishPdf.
                    DocumentAction.UploadNewVersion(loadedDocument, pdfDocumentPath, Job.FindPdfOperationAllowed, DocumentVersionLogAction.PublishPdf)

                    ' When LoggedUserUsed is set, the handler stops after the upload and skips the
                    ' final silent check-in.
                    If MyApplication.Provider.LoggedUserUsed Then Return

                    ' Otherwise the document is checked in as a new major version and kept open
                    ' for editing.
                    InteropInstance.DocumentSilentCheckInForPdf(loadedDocument, ActionType.NewMajorVersion, DocumentFinishEditingMode.PublishAndContinueEditing)

                Else
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@Application_HomedirNotValidated"), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try

    End Sub

    Private Sub ShowPropertiesRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles ShowPropertiesRibbonButton.OnClick
        ' Both providers are shared static properties. They are created lazily on the first click
        ' and reused on later clicks.
        If GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider Is Nothing Then
            GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New GartaNia.Client.ClientServices.MsmqDebugMessageProvider
        End If

        If GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider Is Nothing Then
            GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider = New GartaNia.Client.ClientServices.WinFormsScreenBoundsProvider
        End If

        Dim dr As DialogResult
        Dim doc As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(MyApplication.Provider, GetCurrentDocument.Document.Id, False, True)
        Dim hidePermissions As Boolean
        ' Permissions are hidden unless the current document grants the
        ' SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE permission.
        hidePermissions = Not CommonFunctions.DocumentPermission(GetCurrentDocumentId()).HasPermission(SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE)
        ApplyCommonStyleForForms()
        ' The last argument is True on the first opening and False on each reopening.
        dr = CommonDocumentAction.Document_Edit(doc, Nothing, 0, False, hidePermissions, Nothing, True, True)
        ' The dialog reopens while the shared ActionBase.TempIsNeedToReopenProperties flag stays
        ' set. On OK, the document and its permissions are reloaded from the provider before
        ' reopening. On Cancel, the flag is cleared, which ends the loop.
        Do While ActionBase.TempIsNeedToReopenProperties
            If dr = Windows.Forms.DialogResult.OK Then
                Dim doc1 As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(MyApplication.Provider, GetCurrentDocument.Document.Id, False, True)
                hidePermissions = Not CommonFunctions.DocumentPermission(GetCurrentDocumentId()).HasPermission(SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE)
                dr = CommonDocumentAction.Document_Edit(doc1, Nothing, 0, False, hidePermissions, Nothing, True, False)
            ElseIf dr = Windows.Forms.DialogResult.Cancel Then
                ActionBase.TempIsNeedToReopenProperties = False
            End If
        Loop
    End Sub

    Private Sub PdfUaAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles PdfUaAdxRibbonButton.OnClick

        ' The license module is checked before any document work. Without it, the user sees a
        ' "feature not enabled" message.
        If Not MyApplication.License.HasModule(Global.GartaNia.Fundamentals.Model.License.LicenseType.PdfUaSupport) Then
            MyApplication.MsgBox(Label.GetLabel("@License_FeatureNotEnabled"))
            Exit Sub
        End If

        Dim documentId As Integer = GetCurrentDocumentId()
        ' This lookup sits outside the Try, and a zero id exits silently.
        If documentId = 0 Then Exit Sub

        Try
            Dim loadedDocument As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(MyApplication.Provider, documentId)

            If loadedDocument IsNot Nothing Then
                ' The Word document is saved before the checked-out file's existence is tested.
                InteropInstance.SaveWordDocument(documentId)
                Dim homeDirectories = New GartaNiaObjectList(Of String)
                Dim documentExists As Boolean = Directory.Exists(loadedDocument.HomeDirectoryPath(GartaNia.Fundamentals.Model.Document.PathType.CheckOut))

                Dim homeDirectoriesValidate As Boolean = MyApplication.CheckHomeDirectory(homeDirectories)

                Dim documentCheckedOutExists As Boolean = System.IO.File.Exists(loadedDocument.CheckOutPath)

                ' The form opens only when the checked-out file exists on disk. Otherwise the
                ' click does nothing visible.
                If documentCheckedOutExists Then
                    Using pdfUaForm = New GartaNia.Client.PdfUa.PdfUaTestForm(loadedDocument)
                        ' When the form raises NeedToSaveDraft, OnNeedSaveDraft checks in a minor
                        ' version and keeps the document open.
                        AddHandler pdfUaForm.NeedToSaveDraft, AddressOf OnNeedSaveDraft

                        ' A separate path is built for the active Word document and given to the
                        ' form as its document path. The file at that path is deleted after the
                        ' dialog closes, and Using disposes the form.
                        Dim customDocumentPath As String = InteropInstance.GetPathForDocument("http://itsahack", WordApp.ActiveDocument.Name, WordApp.ActiveDocument, WordApp, False, loadedDocument.Id)
                        pdfUaForm.OverrideDocumentPath = customDocumentPath

                        pdfUaForm.ShowDialog()
                        InteropInstance.TryDeleteFile(customDocumentPath)
                    End Using
                End If

            End If
        Catch ex As Exception
            ' Unlike the other handlers, failures here are only logged and no message box is
            ' shown.
            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex)
        End Try

    End Sub

    Private Sub OnNeedSaveDraft(sender As Object, e As EventArgs)
        CheckInDraft(False)
    End Sub

    ''' <summary>
    ''' Both modes check in a minor version. The ribbon draft button passes True (Save), and the
    ''' PDF/UA form passes False (SaveAndContinueEditing).
    ''' </summary>
    Private Sub CheckInDraft(closeDocument As Boolean)
        NeedRefreshMruCashe = True
        Try
            Dim documentId As Integer = GetCurrentDocumentId()
            If documentId = 0 Then Exit Sub
            Dim editingMode = DocumentFinishEditingMode.SaveAndContinueEditing
            If closeDocument Then
                editingMode = DocumentFinishEditingMode.Save
            End If
            InteropInstance.DocumentSilentCheckIn(documentId, ActionType.NewMinorVersion, editingMode)
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The custom fields are taken from the cache for the document type's design, and a
    ''' "conversation" textbox field is added when that key is absent. The field is added to the
    ''' dictionary returned by CustomFieldsCache.CustomFields itself, before the copy is made.
    ''' </summary>
    Public Function ConfigureAndGetCustomData(docTypeId As Integer) As Dictionary(Of String, Field)
        Dim docType = GartaNia.Fundamentals.Model.DocumentType.LoadById(MyApplication.Provider, docTypeId)
        Dim fields = Functions.CustomFieldsCache.CustomFields(MyApplication.Provider, docType.DesignId)
        If Not fields.ContainsKey("conversation") Then
            Dim conversationField = Field.Create(MyApplication.Provider)
            conversationField.Type = Designer.BaseFieldType.Textbox
            conversationField.Name = "conversation"
            conversationField.Label = "conversation"
            fields.Add("conversation", conversationField)
        End If

        ' The returned copy ignores case, so "Conversation" and "conversation" are the same key.
        ' If the source holds two keys that differ only in case, the constructor throws
        ' ArgumentException.
        Dim clone As New Dictionary(Of String, Field)(fields, StringComparer.CurrentCultureIgnoreCase)

        Return clone
    End Function

    ''' <summary>
    ''' Four buttons share this handler, and the finishing mode is chosen by comparing button
    ''' captions.
    ''' </summary>
    Private Sub PublishAndSignAdxRibbonButton_OnClick(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean) Handles PublishAndSignAdxRibbonButton.OnClick, SignElectronicallyAdxRibbonButton.OnClick, SignWithNemIDAdxRibbonButton.OnClick, SignWithBankIDAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        Try
            Dim mode As DocumentFinishEditingMode = DocumentFinishEditingMode.PublishAndSign
            Dim firstType = SigningEnums.SigningType.NotDefined
            ' For plain publish-and-sign, the first allowed signing type decides the mode. MitID
            ' redirects to the NemID button and BankId to the BankID button, while any other type
            ' keeps PublishAndSign. If the list is empty, First throws, and the error reaches the
            ' message box below.
            If CType(sender, ADXRibbonButton).Caption.Equals(PublishAndSignAdxRibbonButton.Caption) Then
                'If publish and sign, publish and sign directly with the first allowed signing type.
                firstType = AllowedSigningTypes.First()

                Select Case firstType
                    Case SigningEnums.SigningType.MitID
                        sender = SignWithNemIDAdxRibbonButton
                    Case SigningEnums.SigningType.BankId
                        sender = SignWithBankIDAdxRibbonButton
                End Select

            End If

            ' For example, with BankId first, the sender becomes the BankID button, its caption
            ' matches, and the mode becomes PublishAndSignWithBankId. The electronic-signature
            ' button matches neither caption and keeps PublishAndSign.
            Dim captionText = CType(sender, ADXRibbonButton).Caption

            If captionText = SignWithNemIDAdxRibbonButton.Caption Then
                mode = DocumentFinishEditingMode.PublishAndSignWithNemId
            ElseIf captionText = SignWithBankIDAdxRibbonButton.Caption Then
                mode = DocumentFinishEditingMode.PublishAndSignWithBankId
            End If
            ' The document id is checked only after the mode is resolved. A zero id returns
            ' without a check-in.
            Dim documentId As Integer = GetCurrentDocumentId()
            If documentId = 0 Then Return
            InteropInstance.DocumentSilentCheckIn(documentId, ActionType.NewMajorVersion, mode)
        Catch ex As Exception
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' An empty string is returned when there is no provider or no current document. Otherwise the
    ''' link is built from the document number and the step is written to the operation log.
    ''' </summary>
    Private Function GenerateDnoLink() As String

        Dim currentDocument As GartaNia.Fundamentals.Model.UsageLists.MostRecentlyUsedDocument = GetCurrentDocument(Nothing, False)
        If Engine.Provider Is Nothing OrElse currentDocument Is Nothing Then Return String.Empty

        StartOperationLog()

        Dim content = String.Empty
        Try
            If currentDocument Is Nothing Then Return String.Empty
            StartOperationLog()
            ' A document with Number 1234 gives "gartania:/LocateDocumentNumber=1234".
            content = String.Format("gartania:/LocateDocumentNumber={0}", currentDocument.Number)
            WriteOperationLog("Create link to dno")
        Catch ex As Exception
            ' On failure, content keeps whatever was assigned before the exception, so it is empty
            ' if String.Format itself threw.
            WriteOperationLog("Generating .dno link failed with exception: " & ex.ToString)
            Try
                ' The inner Try with an empty Catch keeps a failure while logging to the server
                ' from escaping this method.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromWordAddIn(Engine.Provider, ex.ToString, True)
            Catch
            End Try
        End Try

        Return content
    End Function

#End Region

End Class
