' The document jobs as the Office add-in runs them (the client, 008, holds its own DocumentAction):
' written from the add-in's callers, only the members they use.
Namespace Global.GartaNia.Client.ActionModel
    ''' <summary>
    ''' The document jobs. New DocumentAction(owner) with Job and Document set runs the job through
    ''' Execute (or New Action(documentAction).Execute). DocumentAction_CheckIn checks Document in
    ''' as a new minor version from its checked-out file.
    ''' </summary>
    Public Class DocumentAction
        Inherits ActionBase

        Public Sub New()
        End Sub

        Public Sub New(owner As Object)
            Me.Owner = owner
        End Sub

        ''' <summary>The window (or control) that started the action; Nothing for none.</summary>
        Public Property Owner As Object

        Public Property Document As Global.GartaNia.Fundamentals.Model.Document

        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            If Document Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            Select Case Job
                Case Global.GartaNia.Fundamentals.Enums.Job.DocumentAction_CheckIn
                    Dim feedBack As String = String.Empty
                    Dim entryId As Integer = Document.CheckIn("", Global.GartaNia.Fundamentals.Enums.ActionType.NewMinorVersion, False,
                                                              Global.GartaNia.Fundamentals.Enums.DocumentVersionLogAction.CreateVersion,
                                                              Globalization.CultureInfo.CurrentCulture.Name, Document.Provider.UserId, 0, feedBack)
                    Return If(entryId > 0, System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
                Case Else
                    Return System.Windows.Forms.DialogResult.Cancel
            End Select
        End Function

        ''' <summary>
        ''' Checks the file at path in as a new version of document (logged as logAction); job names
        ''' the server operation that allows it. True when a version was made.
        ''' </summary>
        Public Shared Function UploadNewVersion(document As Global.GartaNia.Fundamentals.Model.Document, path As String, job As Global.GartaNia.Fundamentals.Enums.Job,
                                                logAction As Global.GartaNia.Fundamentals.Enums.DocumentVersionLogAction) As Boolean
            If document Is Nothing OrElse String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return False
            document.CheckOutPath = path
            Return document.CheckIn("", Global.GartaNia.Fundamentals.Enums.ActionType.PdfVersion, False, path, logAction,
                                    Globalization.CultureInfo.CurrentCulture.Name, True, True, False, False) > 0
        End Function

        ''' <summary>True while a form of the document with this id is open (see CommonDocumentAction.Document_Edit).</summary>
        Public Shared Function ExistsDialogWithTheSameDocument(documentId As Integer) As Boolean
            For Each form As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                If TypeOf form.Tag Is String AndAlso CStr(form.Tag) = "Document_" & documentId.ToString() Then Return True
            Next
            Return False
        End Function

        ''' <summary>True when the current user may view document.</summary>
        Public Shared Function CheckDocumentViewPermission(document As Global.GartaNia.Fundamentals.Model.Document) As Boolean
            If document Is Nothing Then Return False
            Return CommonFunctions.DocumentPermission(document.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Document_View)
        End Function

        ''' <summary>
        ''' Copies each document's version (showTypes by document id: the latest draft or the
        ''' published version) to the user's send folder and converts it to PDF; the document's
        ''' CheckOutPath then names the PDF. A document that can't be copied or converted keeps its path.
        ''' </summary>
        Public Shared Sub ShowDocumentsAsPdf(documents As Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Global.GartaNia.Fundamentals.Model.Document, String()), updateRecentlyUsed As Boolean,
                                             showTypes As Global.GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, Global.GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion))
            If documents Is Nothing Then Return
            For Each document As Global.GartaNia.Fundamentals.Model.Document In documents.Keys
                Try
                    Dim showType As Global.GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion = Global.GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastPublish
                    If showTypes IsNot Nothing AndAlso showTypes.ContainsKey(document.Id) Then showType = showTypes(document.Id)
                    Dim reason As CommonDocumentAction.CantShowDocumentReason = CommonDocumentAction.CantShowDocumentReason.None
                    Dim copied As Boolean
                    If showType = Global.GartaNia.Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.ShowLastDraft AndAlso document.LatestVersion IsNot Nothing Then
                        copied = CommonDocumentAction.CopySpecificVersion(document, document.LatestVersion, "", Nothing, False) = System.Windows.Forms.DialogResult.OK
                    Else
                        copied = CommonDocumentAction.ShowActiveVersion(document, document.Provider, updateRecentlyUsed, False, Nothing, False, reason, False, False, True, Global.GartaNia.Fundamentals.Model.Document.PathType.SendTo)
                    End If
                    If copied AndAlso Not document.CheckOutPath.ToLower().EndsWith(".pdf") Then
                        Dim pdfPath As String = Global.Document2PDFConvertor.PdfConvertor.GetPdfDocument(document.CheckOutPath, True)
                        If Not String.IsNullOrEmpty(pdfPath) AndAlso IO.File.Exists(pdfPath) Then document.CheckOutPath = pdfPath
                    End If
                Catch ex As Exception
                    Trace.WriteLine("ShowDocumentsAsPdf: " & ex.Message)
                End Try
            Next
        End Sub
    End Class

End Namespace
