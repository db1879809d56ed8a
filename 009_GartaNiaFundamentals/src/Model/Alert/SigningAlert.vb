' Defines an alert that carries the state of a signing envelope and turns it into a user-facing
' message. AlertMessage checks causes in a fixed order: signers with wrong emails first, then the
' envelope sub-status (Rejected, Voided, Error, Expired), then a Completed status, and finally a
' generic "status changed" label. When CaseName is filled, the Rejected, Expired and Completed
' cases use the case-aware "New" builders. PackXml and UnpackXml round-trip every field through
' the CustomData XML string. The shared FillInfoAboutParentFileOfMainDocument fills CaseName,
' ParentFileIdOfMainDocument and SignersList, and reports each failure through the logging
' handlers and an optional track file.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Signing
Imports SigningEnums
Imports System.Text
Imports System.Xml

Namespace Model.Alert

    ''' <summary>
    ''' Holds ids, counts and display strings that are copied onto the alert. The envelope and
    ''' document themselves are loaded lazily from those ids only when a caller asks for them.
    ''' </summary>
    Public Class SigningAlert
        Inherits Alert

        ''' <summary>
        ''' Friend, so code outside the assembly builds instances through Create, which rejects a
        ''' Nothing provider first. EventType is set here, so every instance is tagged as a signing
        ''' alert before any field is filled.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New()

            Me.SetProvider(provider)

            Me.EventType = AlertEventType.SigningAlert
        End Sub

        ''' <summary>
        ''' Validates the provider before the constructor stores it. A Nothing provider would
        ''' otherwise only fail later, when Document or Envelope tries to load through Me.Provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SigningAlert
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New SigningAlert(provider)
        End Function

        ''' <summary>
        ''' Id used by Envelope(True) to load the envelope. Values of 0 or less mean no envelope is
        ''' loaded.
        ''' </summary>
        Private _InternalEnvelopeId As Integer
        ''' <summary>Gets or sets envelope id.</summary>
        Public Property InternalEnvelopeId As Integer
            Get
                Return _InternalEnvelopeId
            End Get
            Set(value As Integer)
                _InternalEnvelopeId = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at Unknown, which no branch of AlertMessage matches. An alert whose status was
        ''' never set or unpacked therefore falls through to the generic "status changed" labels.
        ''' </summary>
        Private _EnvelopeStatus As EnvelopeStatus = EnvelopeStatus.Unknown
        Public Property EnvelopeStatus As EnvelopeStatus
            Get
                Return _EnvelopeStatus
            End Get
            Set(value As EnvelopeStatus)
                _EnvelopeStatus = value
            End Set
        End Property

        Private _EnvelopeSubStatus As EnvelopeSubStatus = EnvelopeSubStatus.Unknown
        Public Property EnvelopeSubStatus As EnvelopeSubStatus
            Get
                Return _EnvelopeSubStatus
            End Get
            Set(value As EnvelopeSubStatus)
                _EnvelopeSubStatus = value
            End Set
        End Property

        ''' <summary>
        ''' The message builders test this for exactly 1 to choose between the singular wording,
        ''' which names DocumentTitle, and the plural wording. Zero and negative values get the
        ''' plural wording.
        ''' </summary>
        Private _DocumentsCount As Integer
        Public Property DocumentsCount As Integer
            Get
                Return _DocumentsCount
            End Get
            Set(value As Integer)
                _DocumentsCount = value
            End Set
        End Property

        Private _DocumentId As Integer
        Public Property DocumentId As Integer
            Get
                Return _DocumentId
            End Get
            Set(value As Integer)
                _DocumentId = value
            End Set
        End Property

        Private _Document As Document
        ''' <summary>
        ''' Default indexed property. It loads the document only when nothing is cached, DocumentId
        ''' &gt; 0 and loadIfNotLoaded is True. Once loaded, the document stays cached, and changing
        ''' DocumentId afterwards does not clear it. Passing False returns whatever is cached,
        ''' possibly Nothing.
        ''' </summary>
        Default Public Property Document(loadIfNotLoaded As Boolean) As Document
            Get
                If _Document Is Nothing AndAlso DocumentId > 0 Then
                    If loadIfNotLoaded Then
                        _Document = Fundamentals.Model.Document.LoadById(Me.Provider, DocumentId, False, False, False, False, False, False, False)
                    End If
                End If

                Return _Document
            End Get
            Set(value As Document)
                _Document = value
            End Set
        End Property

        Private _Envelope As Fundamentals.Model.Signing.Envelope = Nothing
        ''' <summary>
        ''' Lazily loads the envelope from InternalEnvelopeId, following the same rules as Document.
        ''' The wrong-email message reads it with True to show the envelope's creation time.
        ''' </summary>
        Public ReadOnly Property Envelope(loadIfNotLoaded As Boolean) As Fundamentals.Model.Signing.Envelope
            Get
                If _Envelope Is Nothing AndAlso InternalEnvelopeId > 0 Then
                    If loadIfNotLoaded Then
                        _Envelope = Fundamentals.Model.Signing.Envelope.LoadById(Me.Provider, InternalEnvelopeId)
                    End If
                End If

                Return _Envelope
            End Get
        End Property

        Private _DocumentTitle As String
        Public Property DocumentTitle As String
            Get
                Return _DocumentTitle
            End Get
            Set(value As String)
                _DocumentTitle = value
            End Set
        End Property

        Private _InternalSignerId As Integer
        Public Property InternalSignerId As Integer
            Get
                Return _InternalSignerId
            End Get
            Set(value As Integer)
                _InternalSignerId = value
            End Set
        End Property

        Private _SignerFullName As String
        Public Property SignerFullName As String
            Get
                Return _SignerFullName
            End Get
            Set(value As String)
                _SignerFullName = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty string rather than Nothing. The rejected-envelope message adds it in
        ''' parentheses only when it is non-empty.
        ''' </summary>
        Private _RejectorEmail As String = String.Empty
        Public Property RejectorEmail As String
            Get
                Return _RejectorEmail
            End Get
            Set(value As String)
                _RejectorEmail = value
            End Set
        End Property

        ''' <summary>
        ''' Optional free text, such as a rejection reason or error details. When it is empty, the
        ''' builders pick label keys that take fewer arguments.
        ''' </summary>
        Private _Details As String
        Public Property Details As String
            Get
                Return _Details
            End Get
            Set(value As String)
                _Details = value
            End Set
        End Property

        ''' <summary>
        ''' Switches both the image and every message builder between form-filling wording and
        ''' document-signing wording.
        ''' </summary>
        Private _IsSigningForm As Boolean = False
        Public Property IsSigningForm As Boolean
            Get
                Return _IsSigningForm
            End Get
            Set(value As Boolean)
                _IsSigningForm = value
            End Set
        End Property

        Private _SignersWithWrongEmailList As GartaNiaObjectList(Of SignerWithWrongEmail) = Nothing
        Public Property SignersWithWrongEmailList As GartaNiaObjectList(Of SignerWithWrongEmail)
            Get
                ' The getter creates an empty list when none is set, even right after Nothing was
                ' assigned, so readers get an empty list instead of Nothing.
                If _SignersWithWrongEmailList Is Nothing Then
                    _SignersWithWrongEmailList = New GartaNiaObjectList(Of SignerWithWrongEmail)()
                End If

                Return _SignersWithWrongEmailList
            End Get
            Set(value As GartaNiaObjectList(Of SignerWithWrongEmail))
                _SignersWithWrongEmailList = value
            End Set
        End Property

        ''' <summary>
        ''' The name of Case
        ''' </summary>
        Public Property CaseName() As String

        ''' <summary>
        ''' If the number of signers is greater than 1, a comma-separated list of signers
        ''' </summary>
        Public Property SignersList() As String

        ''' <summary>
        ''' Id of the file that holds the envelope's first document.
        ''' FillInfoAboutParentFileOfMainDocument sets it, and PackXml and UnpackXml persist it.
        ''' </summary>
        Private _ParentFileIdOfMainDocument As Integer = 0
        ''' <summary>
        ''' Id Parent file of main document
        ''' </summary>
        Public Property ParentFileIdOfMainDocument As Integer
            Get
                Return Me._ParentFileIdOfMainDocument
            End Get
            Set(value As Integer)
                Me._ParentFileIdOfMainDocument = value
            End Set
        End Property

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                ' Forms and documents get different icons. No other field affects the image.
                If Me.IsSigningForm Then
                    Return Images.FormSigningLittle
                Else
                    Return Images.DocumentSigning
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the message in priority order. Each later stage runs only while msg is still
        ''' empty, so an earlier non-empty result always wins.
        ''' </summary>
        Public Overrides ReadOnly Property AlertMessage As String
            Get
                Dim msg As String = String.Empty

                ' A non-empty wrong-email list takes precedence over any status. If that builder
                ' returns an empty string, the status checks below still run.
                If Me.SignersWithWrongEmailList IsNot Nothing AndAlso Me.SignersWithWrongEmailList.Count > 0 Then
                    msg = GetAlertMessageForEnvelopeWithWrongEmail()
                End If

                If String.IsNullOrEmpty(msg) Then
                    ' Sub-status is checked before the main status. For example, an envelope with
                    ' status Completed and sub-status Expired produces the expired message, not
                    ' the completed one.
                    If Me.EnvelopeSubStatus = EnvelopeSubStatus.Rejected Then
                        If String.IsNullOrEmpty(Me.CaseName) Then
                            msg = Me.GetAlertMessageForRegectedEnvelope()
                        Else
                            msg = Me.GetAlertMessageForRegectedEnvelopeNew()
                        End If
                    ElseIf Me.EnvelopeSubStatus = EnvelopeSubStatus.Voided Then
                        msg = Me.GetAlertMessageForVoidedEnvelope()
                    ElseIf Me.EnvelopeSubStatus = EnvelopeSubStatus.[Error] Then
                        msg = Me.GetAlertMessageForEnvelopeWithError()
                    ElseIf Me.EnvelopeSubStatus = EnvelopeSubStatus.Expired Then
                        If String.IsNullOrEmpty(Me.CaseName) Then
                            msg = Me.GetAlertMessageForExpiredEnvelope()
                        Else
                            msg = Me.GetAlertMessageForExpiredEnvelopeNew()
                        End If

                    ElseIf Me.EnvelopeStatus = EnvelopeStatus.Completed Then
                        If String.IsNullOrEmpty(Me.CaseName) Then
                            msg = Me.GetAlertMessageForCompletedEnvelope()
                        Else
                            msg = Me.GetAlertMessageForCompletedEnvelopeNew()
                        End If
                    End If
                End If

                ' Fallback for every case above that produced nothing, including an Unknown status
                ' and builders that return empty. With a single titled document the title is
                ' named; otherwise a generic envelope-status label is used.
                If String.IsNullOrEmpty(msg) Then
                    If Me.IsSigningForm Then
                        If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                            msg = Label.GetLabel("@SignAlert_ChangeFormStatus", Me.DocumentTitle)
                        Else
                            msg = Label.GetLabel("@EnvelopeStatusChanged")
                        End If
                    Else
                        If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                            msg = Label.GetLabel("@StatusSigningTheDocumentChanged", Me.DocumentTitle)
                        Else
                            msg = Label.GetLabel("@EnvelopeStatusChanged")
                        End If
                    End If
                End If

                Return msg
            End Get
        End Property

        ''' <summary>
        ''' Serializes all fields into CustomData as &lt;object&gt;&lt;TypeName
        ''' .../&gt;&lt;/object&gt;, one attribute per field. UnpackXml reads back exactly these
        ''' attribute names, so a rename must change both methods.
        ''' </summary>
        Friend Overrides Sub PackXml()
            Dim block As XmlDocument = New XmlDocument()
            Dim objectElement As XmlElement = block.CreateElement("object")
            ' The element name comes from the runtime type name, not a fixed string. UnpackXml
            ' accepts whatever its first child element is called.
            Dim currentElement As XmlElement = objectElement.OwnerDocument.CreateElement(Me.[GetType]().Name)

            objectElement.AppendChild(currentElement)
            block.AppendChild(objectElement)

            Me.SetAttribute(currentElement, "internalEnvelopeId", Me.InternalEnvelopeId)
            ' Enums are stored as their integer values. UnpackXml casts them back with CType, so
            ' the numeric values of EnvelopeStatus and EnvelopeSubStatus must stay stable for
            ' stored alerts.
            Me.SetAttribute(currentElement, "envelopeStatus", CInt(Me.EnvelopeStatus))
            Me.SetAttribute(currentElement, "envelopeSubStatus", CInt(Me.EnvelopeSubStatus))
            Me.SetAttribute(currentElement, "documentsCount", Me.DocumentsCount)
            Me.SetAttribute(currentElement, "documentId", Me.DocumentId)
            Me.SetAttribute(currentElement, "documentTitle", Me.DocumentTitle)
            Me.SetAttribute(currentElement, "internalSignerId", Me.InternalSignerId)
            Me.SetAttribute(currentElement, "signerFullName", Me.SignerFullName)
            Me.SetAttribute(currentElement, "details", Me.Details)
            Me.SetAttribute(currentElement, "isSigningForm", Me.IsSigningForm)
            Me.SetAttribute(currentElement, "caseName", Me.CaseName)
            Me.SetAttribute(currentElement, "signersList", Me.SignersList)
            Me.SetAttribute(currentElement, "parentFileIdOfMainDocument", Me.ParentFileIdOfMainDocument)
            Me.SetAttribute(currentElement, "rejectorEmail", Me.RejectorEmail)

            ' The list is written only when it has items. Its own XML string is stored as one
            ' attribute value, and UnpackXml rebuilds it with FromXmlString.
            If Me.SignersWithWrongEmailList IsNot Nothing AndAlso Me.SignersWithWrongEmailList.Count > 0 Then
                Dim newXmlString As String = Me.SignersWithWrongEmailList.ToXmlString()
                Me.SetAttribute(currentElement, "signersWithWrongEmailList", newXmlString)
            End If

            ' Replaces any previous CustomData completely. Fields that are not written above are
            ' not preserved.
            Me.CustomData = block.OuterXml
        End Sub

        ''' <summary>
        ''' Reverses PackXml. Each attribute is applied only when present, so a missing attribute
        ''' leaves the current value or the field default.
        ''' </summary>
        Friend Overrides Sub UnpackXml()
            Dim block As XmlDocument = New XmlDocument()
            ' Turns off resolution of external resources while CustomData is parsed.
            block.XmlResolver = Nothing
            block.LoadXml(Me.CustomData)

            ' Finds the <object> wrapper at the document root and takes its first child as the
            ' data element.
            Dim objectElement As XmlElement = TryCast(block.SelectSingleNode("object"), XmlElement)
            Dim currentElement As XmlElement

            If objectElement IsNot Nothing AndAlso objectElement.HasChildNodes AndAlso
            objectElement.ChildNodes.Count > 0 Then
                currentElement = TryCast(objectElement.ChildNodes.Item(0), XmlElement)
            Else
                ' When the root is not <object>, or <object> has no children, the root element
                ' itself is used. This accepts data that was stored without the wrapper.
                currentElement = TryCast(block.SelectSingleNode("/*"), XmlElement)
            End If

            ' An unusable first child, such as a text node, fails the TryCast. In that case
            ' nothing is changed.
            If currentElement IsNot Nothing Then
                If currentElement.HasAttribute("internalEnvelopeId") Then
                    Me.InternalEnvelopeId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "internalEnvelopeId")
                End If

                If currentElement.HasAttribute("envelopeStatus") Then
                    ' The integer is cast without range checking. A stored value outside the enum
                    ' is kept as is and matches no branch in AlertMessage.
                    Me.EnvelopeStatus = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "envelopeStatus"), SigningEnums.EnvelopeStatus)
                End If

                If currentElement.HasAttribute("envelopeSubStatus") Then
                    Me.EnvelopeSubStatus = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "envelopeSubStatus"), SigningEnums.EnvelopeSubStatus)
                End If

                If currentElement.HasAttribute("documentsCount") Then
                    Me.DocumentsCount = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "documentsCount")
                End If

                If currentElement.HasAttribute("documentId") Then
                    Me.DocumentId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "documentId")
                End If

                If currentElement.HasAttribute("documentTitle") Then
                    Me.DocumentTitle = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "documentTitle")
                End If

                If currentElement.HasAttribute("internalSignerId") Then
                    Me.InternalSignerId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "internalSignerId")
                End If

                If currentElement.HasAttribute("signerFullName") Then
                    Me.SignerFullName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "signerFullName")
                End If

                If currentElement.HasAttribute("details") Then
                    Me.Details = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "details")
                End If

                If currentElement.HasAttribute("isSigningForm") Then
                    Me.IsSigningForm = GartaNia.Fundamentals.SerializableObject.GetBoolean(currentElement, "isSigningForm")
                End If

                If currentElement.HasAttribute("caseName") Then
                    Me.CaseName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "caseName")
                End If

                If currentElement.HasAttribute("signersList") Then
                    Me.SignersList = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "signersList")
                End If

                If currentElement.HasAttribute("parentFileIdOfMainDocument") Then
                    Me.ParentFileIdOfMainDocument = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "parentFileIdOfMainDocument")
                End If

                If currentElement.HasAttribute("rejectorEmail") Then
                    Me.RejectorEmail = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "rejectorEmail")
                End If

                If currentElement.HasAttribute("signersWithWrongEmailList") Then
                    Dim xmlString As String = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "signersWithWrongEmailList")

                    ' An empty attribute value leaves the current list unchanged instead of
                    ' replacing it.
                    If Not String.IsNullOrEmpty(xmlString) Then
                        Me.SignersWithWrongEmailList = GartaNiaObjectList(Of SignerWithWrongEmail).FromXmlString(xmlString)
                    End If
                End If
            End If
        End Sub

        Public Overrides Function IsFollowAllowed() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Used for rejections when CaseName is empty. Each branch picks a label key by whether a
        ''' form is involved, whether there is exactly one titled document, whether the signer name
        ''' is known and whether Details holds a reason.
        ''' </summary>
        Private Function GetAlertMessageForRegectedEnvelope() As String
            Dim message As String = String.Empty

            If Me.IsSigningForm Then
                If String.IsNullOrEmpty(Me.SignerFullName) Then
                    If String.IsNullOrEmpty(Me.Details) Then
                        message = Label.GetLabel("@SignAlert_RejectToFillOutForm", Me.DocumentTitle)
                    Else
                        message = Label.GetLabel("@SignAlert_RejectFillOutFormReason1", Me.DocumentTitle, Me.Details)
                    End If
                Else
                    If String.IsNullOrEmpty(Me.Details) Then
                        message = Label.GetLabel("@SignAlert_RejectFillOutForm1", Me.SignerFullName, Me.DocumentTitle)
                    Else
                        message = Label.GetLabel("@SignAlert_RejectFillOutFormReason2", Me.SignerFullName, Me.DocumentTitle, Me.Details)
                    End If
                End If
            Else
                ' The single-document wording requires both DocumentsCount = 1 and a non-empty
                ' title. Otherwise the multi-document labels below are used.
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    If String.IsNullOrEmpty(Me.SignerFullName) Then
                        If String.IsNullOrEmpty(Me.Details) Then
                            message = Label.GetLabel("@RejectSignTheDocument", Me.DocumentTitle)
                        Else
                            message = Label.GetLabel("@SignerRejectedSignRejectionReason", Me.DocumentTitle, Me.Details)
                        End If
                    Else
                        If String.IsNullOrEmpty(Me.Details) Then
                            message = Label.GetLabel("@Sign_RejectSignTheDocument", Me.SignerFullName, Me.DocumentTitle)
                        Else
                            message = Label.GetLabel("@SignerRejectedSignRejectionReason2", Me.SignerFullName, Me.DocumentTitle, Me.Details)
                        End If
                    End If
                Else
                    ' With several documents the title is not passed. Only the signer name and
                    ' Details can be added to the label.
                    If String.IsNullOrEmpty(Me.SignerFullName) Then
                        If String.IsNullOrEmpty(Me.Details) Then
                            message = Label.GetLabel("@SignerRejectedToSignDocuments")
                        Else
                            message = Label.GetLabel("@SignerRejectedToSignRejectionReason", Me.Details)
                        End If
                    Else
                        If String.IsNullOrEmpty(Me.Details) Then
                            message = Label.GetLabel("@Sign_RejectSignTheDocuments", Me.SignerFullName)
                        Else
                            message = Label.GetLabel("@SignerRejectedSignRejectionReason", Me.SignerFullName, Me.Details)
                        End If
                    End If
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Case-aware rejection text, built as "&lt;CaseName&gt; : &lt;DocumentTitle&gt;
        ''' &lt;label&gt;", with the signer name appended after the "rejected by" label when it is
        ''' known.
        ''' </summary>
        Private Function GetAlertMessageForRegectedEnvelopeNew() As String
            Dim message As String = String.Empty
            ' Both labels are looked up up front, although each branch uses at most one of them.
            Dim rejectedMessage As String = Label.GetLabel("@Alert_WasRejected")
            Dim rejectedByMessage As String = Label.GetLabel("@Alert_WasRejectedBy")

            If Me.IsSigningForm Then
                If String.IsNullOrEmpty(Me.SignerFullName) Then
                    message = String.Format("{0} : {1} {2}", Me.CaseName, Me.DocumentTitle, rejectedMessage)
                Else
                    message = String.Format("{0} : {1} {2} {3}", Me.CaseName, Me.DocumentTitle, rejectedByMessage, Me.SignerFullName)
                End If
            Else
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    If String.IsNullOrEmpty(Me.SignerFullName) Then
                        message = String.Format("{0} : {1} {2}", Me.CaseName, Me.DocumentTitle, rejectedMessage)
                    Else
                        ' RejectorEmail is added in parentheses only on the single-document,
                        ' named-signer path. For example, CaseName "C", DocumentTitle "T",
                        ' SignerFullName "N" and a RejectorEmail "E" give "C : T <rejected by> N
                        ' (E)".
                        If String.IsNullOrEmpty(Me.RejectorEmail) Then
                            message = String.Format("{0} : {1} {2} {3}", Me.CaseName, Me.DocumentTitle, rejectedByMessage, Me.SignerFullName)
                        Else
                            message = String.Format("{0} : {1} {2} {3} ({4})", Me.CaseName, Me.DocumentTitle, rejectedByMessage, Me.SignerFullName, Me.RejectorEmail)
                        End If
                    End If
                Else
                    ' For several documents, the same labels as the older builder are used, and
                    ' CaseName is not included.
                    If String.IsNullOrEmpty(Me.SignerFullName) Then
                        message = Label.GetLabel("@SignerRejectedToSignDocuments")
                    Else
                        message = Label.GetLabel("@Sign_RejectSignTheDocuments", Me.SignerFullName)
                    End If
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Completion text when there is no CaseName: the title for one document, the title plus
        ''' the spelled-out count for several, and a generic label when there is no title.
        ''' </summary>
        Private Function GetAlertMessageForCompletedEnvelope() As String
            Dim message As String = String.Empty

            If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                If Me.IsSigningForm Then
                    message = Label.GetLabel("@SignForms_FilledOutSignForm", Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@TheDocumentIsSigned", Me.DocumentTitle)
                End If
            ElseIf Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                Dim documentsCountText As String = Functions.String.ConvertNumberToText(Me.DocumentsCount)
                message = Label.GetLabel("@WereSignDoc", Me.DocumentTitle, documentsCountText)

            Else
                message = Label.GetLabel("@DocumentsAreSigned")
            End If

            Return message
        End Function

        ''' <summary>
        ''' Case-aware completion text. Without a title or signer list it can end up empty, and
        ''' AlertMessage then falls back to the generic status label.
        ''' </summary>
        Private Function GetAlertMessageForCompletedEnvelopeNew() As String
            Dim message As String = String.Empty

            ' DocumentsCount = 1 uses the form label or a "signed by" label. For documents, the
            ' label needs both a title and CaseName, and the SignersList is added when present. If
            ' any of these is missing, the message stays empty.
            If CInt(Me.DocumentsCount) = 1 Then
                If Me.IsSigningForm Then
                    message = Label.GetLabel("@SignForms_FilledOutSignForm", Me.DocumentTitle)
                Else
                    If Not String.IsNullOrEmpty(Me.DocumentTitle) AndAlso
                           Not String.IsNullOrEmpty(Me.CaseName) AndAlso Not String.IsNullOrEmpty(Me.SignersList) Then
                        message = Label.GetLabel("@SignAlert_1WasSignedBy2", Me.CaseName, Me.DocumentTitle, Me.SignersList)
                    ElseIf Not String.IsNullOrEmpty(Me.DocumentTitle) AndAlso Not String.IsNullOrEmpty(Me.CaseName) Then
                        message = Label.GetLabel("@SignAlert_1WasSigned", Me.CaseName, Me.DocumentTitle)
                    End If
                End If
            Else
                ' Counts the documents other than the named one, using ConvertNumberToText. For
                ' example, DocumentsCount 4 passes the text for 3 into the "two more" label.
                Dim twoOrMore As String = Functions.String.ConvertNumberToText(CInt(Me.DocumentsCount) - 1)

                If Not String.IsNullOrEmpty(Me.DocumentTitle) AndAlso Not String.IsNullOrEmpty(Me.SignersList) Then
                    ' With exactly two documents, an empty string takes the count's place in the
                    ' label. The twoOrMore text computed above is used only for three or more
                    ' documents.
                    If Me.DocumentsCount = 2 Then
                        message = Label.GetLabel("@Signing_DocumentsSignedBy", Me.CaseName, Me.DocumentTitle, "", Me.SignersList)
                    Else
                        message = Label.GetLabel("@SignAlert_TwoMoreWereSignedBy3", Me.CaseName, Me.DocumentTitle, twoOrMore, Me.SignersList)
                    End If
                Else
                    ' Without a title or signer list, several documents get only the generic
                    ' "documents are signed" label. The same happens for a DocumentsCount of 0.
                    message = Label.GetLabel("@DocumentsAreSigned")
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Expiry text when there is no CaseName. Forms need only a title; documents also need
        ''' DocumentsCount = 1 to be named.
        ''' </summary>
        Private Function GetAlertMessageForExpiredEnvelope() As String
            Dim message As String = String.Empty

            If Me.IsSigningForm Then
                If Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    message = Label.GetLabel("@SignAlert_ExpiredRequestForFormFilling1", Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SignAlert_SignFormExpiredRequest")
                End If
            Else
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    message = Label.GetLabel("@SigningOfDocumementExpired", Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SigningOfDocumementsIsExpired")
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' The status of the signing (IsSigningForm=true ? 'Filling of form' : 'Signing of document') has changed to SigningEnums.EnvelopeSubStatus.Expired.
        ''' </summary>
        Private Function GetAlertMessageForExpiredEnvelopeNew() As String
            ' Uses the same conditions as GetAlertMessageForExpiredEnvelope. The only difference
            ' is that the named cases pass CaseName together with the title to a shared "has
            ' expired" label.
            Dim message As String = String.Empty

            If Me.IsSigningForm Then
                If Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    message = Label.GetLabel("@SignAlert_1HasExpired", Me.CaseName, Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SignAlert_SignFormExpiredRequest")
                End If
            Else
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    message = Label.GetLabel("@SignAlert_1HasExpired", Me.CaseName, Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SigningOfDocumementsIsExpired")
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Error text. For documents, one titled document is named, and Details is passed when
        ''' present to a label key that takes the extra argument.
        ''' </summary>
        Private Function GetAlertMessageForEnvelopeWithError() As String
            Dim message As String = String.Empty

            ' The form branch uses one label key on both paths, passing Details as an extra
            ' argument only when it is non-empty.
            If Me.IsSigningForm Then
                If String.IsNullOrEmpty(Me.Details) Then
                    message = Label.GetLabel("@SignAlert_FormFillingOutError1", Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SignAlert_FormFillingOutError1", Me.DocumentTitle, Me.Details)
                End If
            Else
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    If String.IsNullOrEmpty(Me.Details) Then
                        message = Label.GetLabel("@ErrorWhileSigningTheDocument", Me.DocumentTitle)
                    Else
                        message = Label.GetLabel("@ErrorWhileSigningTheDocumentDetails1", Me.DocumentTitle, Me.Details)
                    End If
                Else
                    If String.IsNullOrEmpty(Me.Details) Then
                        message = Label.GetLabel("@ErrorWhileSigningDocuments")
                    Else
                        message = Label.GetLabel("@ErrorWhileSigningTheDocumentDetails0", Me.Details)
                    End If
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Voided text. Forms always pass DocumentTitle, even when it is empty; documents follow
        ''' the single-titled-document rule.
        ''' </summary>
        Private Function GetAlertMessageForVoidedEnvelope() As String
            Dim message As String = String.Empty

            If Me.IsSigningForm Then
                message = Label.GetLabel("@SignAlert_FormFillinngOutAborted", Me.DocumentTitle)
            Else
                If Me.DocumentsCount = 1 AndAlso Not String.IsNullOrEmpty(Me.DocumentTitle) Then
                    message = Label.GetLabel("@SigningOfDocumentVoided", Me.DocumentTitle)
                Else
                    message = Label.GetLabel("@SigningOfDocumentsIsVoided")
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Builds the wrong-email text. With exactly one bad signer, that signer's name and email
        ''' appear; with several, only the count-free "invalid addresses" label is used.
        ''' </summary>
        Private Function GetAlertMessageForEnvelopeWithWrongEmail() As String
            Dim message As String = String.Empty

            If Me.SignersWithWrongEmailList IsNot Nothing AndAlso Me.SignersWithWrongEmailList.Count > 0 Then
                ' Passing True may load the envelope from the database using InternalEnvelopeId,
                ' just to get its Created time, which is shown in local time.
                Dim currentEnvelope As Fundamentals.Model.Signing.Envelope = Me.Envelope(True)

                If currentEnvelope IsNot Nothing Then
                    ' Item 0 is the only entry here, so the message names that signer's full name
                    ' and email directly.
                    If Me.SignersWithWrongEmailList.Count = 1 Then
                        message = Label.GetLabel("@SignAlert_WrongEmail", currentEnvelope.Created.ToLocalTime().ToString(), Me.SignersWithWrongEmailList(0).SignerFullName, Me.SignersWithWrongEmailList(0).Email)
                    Else
                        message = Label.GetLabel("@SignAlert_InvalidEmailAddresses", currentEnvelope.Created.ToLocalTime().ToString())
                    End If
                Else
                    ' When the envelope cannot be loaded, for example because InternalEnvelopeId
                    ' is 0, the label is used without the date argument.
                    message = Label.GetLabel("@SignAlert_InvalidEmailAddresses")
                End If
            End If

            Return message
        End Function

        ''' <summary>
        ''' Fills CaseName, ParentFileIdOfMainDocument and SignersList on the alert from the first
        ''' envelope document's parent file and the envelope's signers. Every non-NoErrors outcome
        ''' is logged in Finally. The handlers take the result ByRef and reset it to NoErrors, so
        ''' they are given a copy and every path returns its own code.
        ''' </summary>
        Public Shared Function FillInfoAboutParentFileOfMainDocument(provider As Provider, ByRef alert As SigningAlert,
                                                            envelope As Fundamentals.Model.Signing.Envelope,
                                                            envelopeDocuments As GartaNiaObjectList(Of EnvelopeDocument),
                                                            exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType) As ResultOfCurrentMethod
            ' Accumulates detail text for the log. It is only reported when the result code is not
            ' NoErrors.
            Dim errorMessage As String = String.Empty
            Dim resultOfMethod As ResultOfCurrentMethod = ResultOfCurrentMethod.NoErrors

            Try
                ' A Nothing alert and an empty document list are both reported as EmptyEnvelope.
                ' Note that envelope itself is not checked here.
                If alert Is Nothing OrElse envelopeDocuments Is Nothing OrElse envelopeDocuments.Count = 0 Then
                    resultOfMethod = ResultOfCurrentMethod.EmptyEnvelope
                    errorMessage = "FillInfoAboutParentFileOfMainDocument - alert or envelope is Nothing"
                    Return resultOfMethod
                End If

                If envelopeDocuments.Count = 0 Then
                    resultOfMethod = ResultOfCurrentMethod.NotLoadedAnyEnvelopeDocuments
                    errorMessage = "FillInfoAboutParentFileOfMainDocument - envelopeDocuments is emtpy"
                    Return resultOfMethod
                End If

                ' Only the first envelope document is treated as the main document. Its model is
                ' loaded on demand.
                Dim docModel As GartaNia.Fundamentals.Model.Document = envelopeDocuments(0).Document(True)

                If docModel Is Nothing Then
                    resultOfMethod = ResultOfCurrentMethod.ModelDocumentIsNull
                    errorMessage = "FillInfoAboutParentFileOfMainDocument - ModelDocument is Nothing"
                    Return resultOfMethod
                ElseIf (docModel.FileId <= 0) Then
                    resultOfMethod = ResultOfCurrentMethod.ModelDocumentWrongFileId
                    errorMessage = String.Format("FillInfoAboutParentFileOfMainDocument - ModelDocument.FileId = {0}", docModel.FileId.ToString())
                    Return resultOfMethod
                End If

                ' Loads the parent file by the document's FileId. Its Id and Title become the
                ' alert's ParentFileIdOfMainDocument and CaseName.
                Dim parentFileOfDoc As GartaNia.Fundamentals.Model.File = GartaNia.Fundamentals.Model.File.LoadById(provider, docModel.FileId, False, False, False, False, False, False)

                If parentFileOfDoc Is Nothing Then
                    resultOfMethod = ResultOfCurrentMethod.FailLoadParentFile
                    errorMessage = "FillInfoAboutParentFileOfMainDocument - ParentFile is Nothing"
                    Return resultOfMethod
                End If

                ' These fields are set before the signer checks. A later SignersListIsEmpty or
                ' SignerInfoNotCompleted result still leaves CaseName filled, which switches
                ' AlertMessage to the case-aware builders.
                alert.ParentFileIdOfMainDocument = parentFileOfDoc.Id
                alert.CaseName = parentFileOfDoc.Title

                ' Any exception from reading the signers, including a Nothing envelope, is caught
                ' below and reported as UnhandledException.
                If envelope.Signers(True) Is Nothing OrElse envelope.Signers(False).Count = 0 Then
                    resultOfMethod = ResultOfCurrentMethod.SignersListIsEmpty
                    errorMessage = "FillInfoAboutParentFileOfMainDocument - Signers is empty"
                    Return resultOfMethod
                End If

                ' Builds the list "Name1 (Mail1), Name2 (Mail2), " and trims the trailing
                ' separator afterwards.
                Dim sb As String = String.Empty
                For Each sig As Signer In envelope.Signers(False)

                    ' Only signers with RoleId 0 are listed, and a signer whose record is the user
                    ' that created the envelope is skipped.
                    If sig IsNot Nothing AndAlso sig.RoleId = 0 AndAlso
                        Not (sig.RecordId = envelope.CreatedById And sig.TableId = GartaNia.Fundamentals.Enums.TableId.Users) Then
                        ' A signer missing a name or email is left out of the list. The result
                        ' becomes SignerInfoNotCompleted, but the loop goes on, so the remaining
                        ' signers are still listed and each skipped InternalSignerId is appended
                        ' to errorMessage.
                        If String.IsNullOrEmpty(sig.SignerFullName) OrElse String.IsNullOrEmpty(sig.SignerEmail) Then
                            resultOfMethod = ResultOfCurrentMethod.SignerInfoNotCompleted
                            If String.IsNullOrEmpty(errorMessage) Then errorMessage = "FillInfoAboutParentFileOfMainDocument - SignerFullName or SignerEmail is empty "
                            errorMessage = errorMessage & String.Format("InternalSignerId: {0}", sig.InternalSignerId.ToString())
                        Else
                            sb = sb & String.Format("{0} ({1}), ", sig.SignerFullName, sig.SignerEmail)
                        End If
                    End If
                Next

                ' Removes the final ", " so that, for example, "A (x), B (y), " becomes "A (x), B
                ' (y)".
                If Not String.IsNullOrEmpty(sb) AndAlso sb.EndsWith(", ") Then
                    sb = sb.Substring(0, sb.Length - 2)
                End If

                ' When no signer qualified, SignersList keeps its previous value instead of being
                ' cleared.
                If Not String.IsNullOrEmpty(sb) Then
                    alert.SignersList = sb
                End If

            Catch ex As Exception
                errorMessage = ex.ToString()
                resultOfMethod = ResultOfCurrentMethod.UnhandledException
            Finally
                ' Runs on every exit path, including the early Returns, so each non-NoErrors code
                ' is logged exactly once.
                If resultOfMethod <> ResultOfCurrentMethod.NoErrors Then
                    ' The message gets a fixed heading so that log entries from this method share
                    ' the same prefix.
                    errorMessage = "Method FileRollout_ProcessOfRollout: " & vbCrLf & errorMessage
                    ' The handlers reset their ByRef result to NoErrors. Passing this copy keeps
                    ' resultOfMethod intact for the Return below.
                    Dim loggedResult As ResultOfCurrentMethod = resultOfMethod

                    ' Exceptions go to HandleError, which always writes to the log with the
                    ' envelope dump. Other codes go to HandleResult with needWriteToDB False, so
                    ' they reach only the track file, and only when it is enabled.
                    If resultOfMethod = ResultOfCurrentMethod.UnhandledException Then
                        AlertCreatorProcess_HandleError(provider, envelope, loggedResult, errorMessage, exceptionType)
                    Else
                        AlertCreatorProcess_HandleResult(provider, envelope, loggedResult, errorMessage, needWriteToDB:=False, exceptionType:=exceptionType)
                    End If
                End If
            End Try

            Return resultOfMethod
        End Function

        ''' <summary>
        ''' Result codes returned to callers and written to logs as both name and number.
        ''' </summary>
        Public Enum ResultOfCurrentMethod
            NoErrors = 0
            UnhandledException = 1
            EmptyEnvelope = 2
            NotLoadedAnyEnvelopeDocuments = 3
            ModelDocumentIsNull = 4
            ModelDocumentWrongFileId = 5
            FailLoadParentFile = 6
            SignersListIsEmpty = 7
            SignerInfoNotCompleted = 8
        End Enum

#Region "FileRollout_ProcessOfRollout"
        ''' <summary>
        ''' Tags the message, appends the result code, writes to the log when needWriteToDB is set,
        ''' and adds a line to the track file. Any failure in these steps is swallowed.
        ''' </summary>
        Private Shared Sub AlertCreatorProcess_HandleResult(provider As Provider,
                                            envelope As Fundamentals.Model.Signing.Envelope,
                                            ByRef resultOfMethod As ResultOfCurrentMethod,
                                            ByRef errorMessage As String, needWriteToDB As Boolean,
                                            exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType)
            Try
                ' An empty message returns from inside the Try. This skips the reset at the end,
                ' so the ByRef arguments stay unchanged.
                If String.IsNullOrEmpty(errorMessage) Then Return

                ' The marker is added only once, even if a message passes through here again.
                If Not errorMessage.Contains("109176") Then
                    errorMessage = "109176 " & errorMessage
                End If

                ' Example: SignersListIsEmpty appends "resultOfMethod: - SignersListIsEmpty (7)".
                errorMessage = errorMessage & vbCrLf & String.Format("resultOfMethod: - {0} ({1})", resultOfMethod.ToString(), CInt(resultOfMethod).ToString())

                If needWriteToDB Then
                    Model.Log.LogException.LogFromService(provider, errorMessage, exceptionType)
                End If

                ' The track method returns immediately unless the debug marker file exists, so in
                ' normal runs this step writes nothing.
                SigningFormProcess_Track109176(provider, errorMessage, "!"c, exceptionType)

            Catch ex As Exception
            End Try

            ' Both ByRef arguments are cleared after handling, even when logging failed. Callers
            ' that want to keep them must pass copies.
            resultOfMethod = ResultOfCurrentMethod.NoErrors
            errorMessage = String.Empty
        End Sub

        ''' <summary>
        ''' Logs the envelope, the result code and the error message.
        ''' </summary>
        Private Shared Sub AlertCreatorProcess_HandleError(provider As Provider, envelope As Fundamentals.Model.Signing.Envelope,
                                ByRef resultOfMethod As ResultOfCurrentMethod, ByRef errorMessage As String,
                                exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType)
            ' Builds a multi-line log entry: a header, a dump of the envelope, the result code,
            ' and the message after a separator line.
            Try
                Dim sb As New StringBuilder()

                sb.AppendLine("AlertCreator_HandleError: Result of FileRollout process")
                Dim envelopeString As String = "Envelope: "
                ' DebugGetString adds the envelope's details on a new line after "Envelope: ".
                If envelope IsNot Nothing Then
                    envelopeString = envelopeString & vbCrLf & envelope.DebugGetString
                Else
                    ' Replaces the whole "Envelope: " prefix, so the line reads only "is null".
                    envelopeString = "is null"
                End If
                sb.AppendLine(envelopeString)

                sb.AppendLine(String.Format("resultOfMethod: - {0} ({1})", resultOfMethod.ToString(), CInt(resultOfMethod).ToString()))

                If Not String.IsNullOrEmpty(errorMessage) Then
                    sb.AppendLine("~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~")
                    sb.AppendLine(errorMessage)
                End If

                ' Always written through LogFromService, unlike HandleResult, which writes only
                ' when needWriteToDB is set.
                Model.Log.LogException.LogFromService(provider, sb.ToString(), exceptionType)
            Catch ex As Exception
            End Try

            ' Resets the ByRef arguments just as HandleResult does. Callers keep their own copy of
            ' the code.
            resultOfMethod = ResultOfCurrentMethod.NoErrors
            errorMessage = String.Empty
        End Sub
#End Region

#Region "109176 Track"
        ''' <summary>
        ''' Caches whether the debug marker file exists. Nothing means not yet checked. Because the
        ''' field is Shared, the check runs at most once per process.
        ''' </summary>
        Private Shared _ExistsDebugFile As Boolean? = Nothing

        ''' <summary>
        ''' Adds a line to the track file.
        ''' </summary>
        Private Shared Sub SigningFormProcess_Track109176(provider As Provider, message As String, infoChar As Char, exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType)
            ' Writes nothing for an empty message or when the debug marker file is absent.
            Try
                If String.IsNullOrEmpty(message) Then Return

                ' Tracking is turned on by the presence of a file, not by configuration. The
                ' result is cached, so adding or removing the file takes effect only after a
                ' restart.
                If Not ExistsDebugFile Then Return
                If Not message.Contains("109176") Then message = "109176 " & message

                Dim str As String = String.Empty

                ' A non-space infoChar prefixes the line with ten copies of it. For example, '!'
                ' gives "!!!!!!!!!!:  109176 ...". A space writes the message alone.
                If infoChar <> " "c Then
                    str = str & New String(infoChar, 10) & ":  " & message & vbCrLf
                Else
                    str = str & message & vbCrLf
                End If

                ' Appends the line to the named track file through General.Track.
                General.Track(str, "track_109176.txt")
            Catch ex As Exception
                ' A failure while tracking is logged instead, and a failure of that logging is
                ' ignored. Tracking therefore never throws to its caller.
                Try
                    Model.Log.LogException.LogFromService(provider, ex.ToString(), exceptionType)
                Catch
                End Try
            End Try
        End Sub

        Private Shared ReadOnly Property ExistsDebugFile As Boolean
            Get
                ' The file check runs only on the first read. Every later read returns the cached
                ' value.
                If _ExistsDebugFile Is Nothing Then _ExistsDebugFile = General.Debug_CheckExistsDebugFile("DEBUG_109176.txt")

                Return _ExistsDebugFile.Value
            End Get
        End Property
#End Region
    End Class
End Namespace
