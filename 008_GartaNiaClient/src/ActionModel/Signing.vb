' The signing request of a document (GartaNiaExplorer.PdfSigningAndPortalLinks.vb: the request-signing buttons start it as
' a document job), written from its caller: the envelope with its signer and the document's content
' goes to the signing service through 044 SigningServer, and is kept through 009's envelope model.
Namespace ActionModel

    Public NotInheritable Class DocumentSigning
        Private Sub New()
        End Sub

        ''' <summary>The signing type each request job (of one document or of the selected documents) asks for.</summary>
        Public Shared ReadOnly SigningTypeOfJob As New Dictionary(Of Fundamentals.Enums.Job, SigningType) From {
            {Fundamentals.Enums.Job.RequestElectronicSigningOfDocument, SigningType.Electronic},
            {Fundamentals.Enums.Job.RequestNemIDSigningOfDocument, SigningType.NemId},
            {Fundamentals.Enums.Job.RequestBankIDSigningOfDocument, SigningType.BankId},
            {Fundamentals.Enums.Job.RequestElectronicSigningOfMultipleDocuments, SigningType.Electronic},
            {Fundamentals.Enums.Job.RequestNemIDSigningOfMultipleDocuments, SigningType.NemId},
            {Fundamentals.Enums.Job.RequestBankIDSigningOfMultipleDocuments, SigningType.BankId}}

        ''' <summary>
        ''' Opens the signing request of the document action.Id, or (a job of multiple documents) of
        ''' the documents selected in the explorer, in one envelope; OK when it was sent (ActionId then
        ''' holds the envelope's id in GartaNia).
        ''' </summary>
        Public Shared Function RequestSigning(action As ActionBase) As DialogResult
            Dim ids As New List(Of Integer) From {action.Id}
            Dim explorer As OU.OUTreeExplorer = TryCast(action.Explorer, OU.OUTreeExplorer)
            If explorer IsNot Nothing AndAlso {Fundamentals.Enums.Job.RequestElectronicSigningOfMultipleDocuments, Fundamentals.Enums.Job.RequestNemIDSigningOfMultipleDocuments, Fundamentals.Enums.Job.RequestBankIDSigningOfMultipleDocuments}.Contains(action.Job) Then
                ids = explorer.SelectedItems.Where(Function(i) i.Type = Fundamentals.Enums.NodeType.Document).Select(Function(i) i.Id).ToList()
            End If
            Dim documents As List(Of Fundamentals.Model.Document) = ids.Select(Function(id) Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, id)).ToList()
            If documents.Count = 0 OrElse documents.Any(Function(d) DocumentAction.CanViewDocument(d) <> DocumentAction.ReasonForbiddenShow.None) Then Return DialogResult.Cancel
            Using field As New UserInterface.Signing.RequestSigningField(documents, SigningTypeOfJob(action.Job))
                Dim result As DialogResult = CommonFunctions.OpenGartaniaObjectDocument(field.Key, field, Client.Label.GetLabel("@Signing_RequestSigning"))
                If result = DialogResult.OK Then action.ActionId = field.Envelope.InternalEnvelopeId
                Return result
            End Using
        End Function
    End Class

End Namespace

Namespace UserInterface.Signing

    ''' <summary>
    ''' The signing request of documents (the first is the main document): who signs them (name and
    ''' e-mail address, which is mandatory) and the subject of the message. Sending creates the
    ''' envelope with the signer at the signing service, adds each document with its content, starts
    ''' it and keeps it in GartaNia.
    ''' </summary>
    Public Class RequestSigningField
        Inherits BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _Documents As List(Of Fundamentals.Model.Document)
        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _EmailBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _SubjectBox As New TextBox() With {.Dock = DockStyle.Top}

        Public Sub New(documents As List(Of Fundamentals.Model.Document), signingType As SigningType)
            _Documents = documents
            Dim document As Fundamentals.Model.Document = documents(0)
            Envelope = Fundamentals.Model.Signing.Envelope.Create(Provider)
            Envelope.SigningType = signingType
            ObjectData = Envelope
            Key = "RequestSigning_" & document.Id.ToString()
            Agenda.CommitteeEditField.AddFields(Me, {"@General_Name", _NameBox, "@General_Email", _EmailBox, "@General_Subject", _SubjectBox})
            _SubjectBox.Text = document.Title
        End Sub

        ''' <summary>The envelope the request sends.</summary>
        Public ReadOnly Property Envelope As Fundamentals.Model.Signing.Envelope

        Public Overrides Function ValidateAndSave() As Boolean
            Dim missing As Boolean = String.IsNullOrWhiteSpace(_EmailBox.Text)
            DocumentBaseErrorProvider.SetError(_EmailBox, If(missing, Client.Label.GetLabel("@General_FieldIsMandatory"), String.Empty))
            IsValidated = Not missing
            If missing Then Return False

            Dim signer As Fundamentals.Model.Signing.Signer = Fundamentals.Model.Signing.Signer.Create(Provider)
            signer.SignerFullName = _NameBox.Text.Trim()
            signer.SignerEmail = _EmailBox.Text.Trim()
            signer.SigningType = Envelope.SigningType
            Envelope.Signers(False) = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Signing.Signer) From {signer}
            Envelope.EnvelopeDocuments(False) = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Signing.EnvelopeDocument)
            Envelope.MessageSubject = _SubjectBox.Text.Trim()
            Envelope.MainDocumentDocumentId = _Documents(0).Id
            Envelope.MainDocumentTitle = _Documents(0).Title
            Envelope.MainDocumentExtension = _Documents(0).Extension
            Envelope.EnvelopeId = Global.SigningServer.Envelope.CreateEnvelope(Envelope)
            If Envelope.EnvelopeId = Guid.Empty Then Return False

            For Each document As Fundamentals.Model.Document In _Documents
                Dim envelopeDocument As Fundamentals.Model.Signing.EnvelopeDocument = Fundamentals.Model.Signing.EnvelopeDocument.Create(Provider)
                envelopeDocument.EnvelopeId = Envelope.EnvelopeId
                envelopeDocument.DocumentTitle = document.Title
                envelopeDocument.DocumentExtension = document.Extension
                envelopeDocument.Document = document
                Global.SigningServer.EnvelopeDocument.CreateEnvelopeDocument(envelopeDocument)
                Global.SigningServer.EnvelopeDocumenContent.SaveDocumentContent(Provider, envelopeDocument, DocumentBytes(document))
                Envelope.EnvelopeDocuments(False).Add(envelopeDocument)
            Next
            Global.SigningServer.Envelope.ChangeEnvelopeStatus(Provider, Envelope, SigningEnums.EnvelopeStatus.Running)
            Envelope.Save()
            AfterSaveSuccess()
            Return True
        End Function

        ''' <summary>The content of the document's active version.</summary>
        Private Function DocumentBytes(document As Fundamentals.Model.Document) As Byte()
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & "." & document.Extension)
            Try
                If Not Fundamentals.Model.DocumentContent.GetContent(Provider, document.Id, 0, path, Nothing, Nothing, False, False) Then Return New Byte() {}
                Return IO.File.ReadAllBytes(path)
            Finally
                If IO.File.Exists(path) Then IO.File.Delete(path)
            End Try
        End Function
    End Class

End Namespace
