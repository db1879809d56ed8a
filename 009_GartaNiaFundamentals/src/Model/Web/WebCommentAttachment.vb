' Models one attachment on a web comment: ids linking it to a comment, a web file, a record and a
' parent document, plus its display name, type and audit fields. Instances come from Create,
' FromXml or the provider's WebCommentAttachment data layer. The shared Load, Save and Delete
' methods reject a null provider and then forward to that layer, while the instance methods use
' the Provider inherited from GartaNiaObject. The linked WebFile is fetched lazily and cached.
' ToXml and FromXml round-trip only the ids, record type, name, extension and type, so the other
' fields fall back to their defaults after a round trip.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web

    Public Class WebCommentAttachment

        Inherits GartaNiaObject

#Region " Members "

        Private _WebCommentAttachmentId As Integer

        Private _WebCommentId As Integer

        Private _WebFileId As Integer

        Private _Name As String

        Private _Extension As String

        Private _IsImage As Boolean

        Private _WebFile As WebFile

        Private _Type As WebCommentAttachmentType

        Private _FileId As Integer
        Private _ParentDocumentId As Integer

        Private _RecordId As Integer
        ''' <summary>
        ''' A new instance starts with RecordType set to its own node type. FromXml replaces it with
        ''' whatever integer the XML holds.
        ''' </summary>
        Private _RecordType As NodeType = NodeType.WebCommentAttachment

        ''' <summary>
        ''' Assigning Nothing to a Date gives Date.MinValue, the same value that _LastEdited holds
        ''' without an initializer.
        ''' </summary>
        Private _Created As Date = Nothing
        Private _CreatedBy As Integer

        Private _LastEdited As Date
        Private _LastEditedBy As Integer

        Private _IsBroken As Boolean
        ''' <summary>
        ''' The setters store strings of any length, so these constants are the only place the
        ''' limits appear. Callers must apply them before saving.
        ''' </summary>
        Public Const DocumentNumberMaxLength As Integer = 30
        Private _DocumentNumber As String
        Public Const DocumentTitleMaxLength As Integer = 255
        ''' <summary>
        ''' A new instance reads DocumentTitle and DocumentNumber both as "". The title gets there
        ''' through this initializer and the number through its getter's Nothing check. Setting the
        ''' title to Nothing afterwards makes it return Nothing.
        ''' </summary>
        Private _DocumentTitle As String = ""
        Private _DocumentType As Enums.DocumentType
#End Region

#Region " Properties "

        Public Property WebCommentAttachmentId As Integer
            Get
                Return _WebCommentAttachmentId
            End Get
            Set(value As Integer)
                _WebCommentAttachmentId = value
            End Set
        End Property


        Public Property WebCommentId As Integer
            Get
                Return _WebCommentId
            End Get
            Set(value As Integer)
                _WebCommentId = value
            End Set
        End Property


        Public Property WebFileId As Integer
            Get
                Return _WebFileId
            End Get
            Set(value As Integer)
                _WebFileId = value
            End Set
        End Property


        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property

        Public Property Extension As String
            Get
                Return _Extension
            End Get
            Set(value As String)
                _Extension = value
            End Set
        End Property


        Public Property IsImage As Boolean
            Get
                Return _IsImage
            End Get
            Set(value As Boolean)
                _IsImage = value
            End Set
        End Property

        ''' <summary>
        ''' Name and Extension are joined with no separator, so Extension must carry its own dot.
        ''' For example, "report" and ".pdf" give "report.pdf". A Nothing part is formatted as
        ''' empty, so a Nothing Extension yields just the name.
        ''' </summary>
        Public ReadOnly Property FullName As String
            Get
                Return String.Format("{0}{1}", Name, Extension)
            End Get
        End Property

        ''' <summary>
        ''' The first read loads the file for the WebFileId current at that moment and caches it.
        ''' Changing WebFileId afterwards does not refresh this property, because _WebFile is no
        ''' longer Nothing.
        ''' </summary>
        Public ReadOnly Property WebFile As WebFile
            Get
                If _WebFile Is Nothing Then _WebFile = Global.GartaNia.Fundamentals.Model.Web.WebFile.LoadById(Provider, WebFileId, String.Empty, String.Empty)
                Return _WebFile
            End Get
        End Property


        Public Property Type As WebCommentAttachmentType
            Get
                Return _Type
            End Get
            Set(value As WebCommentAttachmentType)
                _Type = value
            End Set
        End Property


        Public Property FileId As Integer
            Get
                Return _FileId
            End Get
            Set(value As Integer)
                _FileId = value
            End Set
        End Property

        Public Property ParentDocumentId As Integer
            Get
                Return _ParentDocumentId
            End Get
            Set(value As Integer)
                _ParentDocumentId = value
            End Set
        End Property

        Public Property RecordId As Integer
            Get
                Return _RecordId
            End Get
            Set(value As Integer)
                _RecordId = value
            End Set
        End Property

        Public Property RecordType As NodeType
            Get
                Return _RecordType
            End Get
            Set(value As NodeType)
                _RecordType = value
            End Set
        End Property


        Public Property Created As Date
            Get
                Return _Created
            End Get
            Set(value As Date)
                _Created = value
            End Set
        End Property


        Public Property CreatedBy As Integer
            Get
                Return _CreatedBy
            End Get
            Set(value As Integer)
                _CreatedBy = value
            End Set
        End Property


        Public Property LastEdited As Date
            Get
                Return _LastEdited
            End Get
            Set(value As Date)
                _LastEdited = value
            End Set
        End Property


        Public Property LastEditedBy As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(value As Integer)
                _LastEditedBy = value
            End Set
        End Property


        Public Property IsBroken As Boolean
            Get
                Return _IsBroken
            End Get
            Set(value As Boolean)
                _IsBroken = value
            End Set
        End Property


        Public Property DocumentNumber As String
            Get
                ' Maps a stored Nothing to "", so readers never get Nothing even though the field
                ' has no initializer.
                Return If(_DocumentNumber Is Nothing, "", _DocumentNumber)
            End Get
            Set(value As String)
                _DocumentNumber = value
            End Set
        End Property


        Public Property DocumentTitle As String
            Get
                Return _DocumentTitle
            End Get
            Set(value As String)
                _DocumentTitle = value
            End Set
        End Property


        Public Property DocumentType As Enums.DocumentType
            Get
                Return _DocumentType
            End Get
            Set(value As Enums.DocumentType)
                _DocumentType = value
            End Set
        End Property

#End Region

#Region " Constructors "

        ''' <summary>
        ''' The constructor is Friend, so code outside this assembly obtains instances only through
        ''' Create, FromXml or the shared Load methods.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Create checks the provider itself because the constructor accepts Nothing without
        ''' complaint.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As WebCommentAttachment
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New WebCommentAttachment(provider)
        End Function

#End Region

#Region " XML "

        ''' <summary>
        ''' Adds this type's attributes to the element built by the base class, writing enums as
        ''' integers. FileId, ParentDocumentId, IsImage, the audit fields and the document fields
        ''' are not written.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim oElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(oElement, "webCommentAttachmentId", Me.WebCommentAttachmentId)
            SetAttribute(oElement, "webCommentId", Me.WebCommentId)
            SetAttribute(oElement, "webFileId", Me.WebFileId)
            SetAttribute(oElement, "recordId", Me.RecordId)
            SetAttribute(oElement, "recordType", CInt(Me.RecordType))
            SetAttribute(oElement, "name", Me.Name)
            SetAttribute(oElement, "extension", Me.Extension)
            SetAttribute(oElement, "type", CInt(Me.Type))
            Return oElement
        End Function


        ''' <summary>
        ''' Reads the attributes that ToXml writes. The integer values are cast straight to NodeType
        ''' and WebCommentAttachmentType without checking that they are defined members. Unlike
        ''' Create, this method does not check the provider for Nothing. Fields absent from the XML
        ''' keep their defaults, for example DocumentTitle stays "" and Created stays Date.MinValue.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As WebCommentAttachment
            Dim WebCommentAttachment As WebCommentAttachment = New WebCommentAttachment(provider)
            WebCommentAttachment.WebCommentAttachmentId = GetInteger(currentElement, "webCommentAttachmentId")
            WebCommentAttachment.WebCommentId = GetInteger(currentElement, "webCommentId")
            WebCommentAttachment.WebFileId = GetInteger(currentElement, "webFileId")
            WebCommentAttachment.RecordId = GetInteger(currentElement, "recordId")
            WebCommentAttachment.RecordType = CType(GetInteger(currentElement, "recordType"), NodeType)
            WebCommentAttachment.Name = GetString(currentElement, "name")
            WebCommentAttachment.Extension = GetString(currentElement, "extension")
            WebCommentAttachment.Type = CType(GetInteger(currentElement, "type"), WebCommentAttachmentType)
            Return WebCommentAttachment
        End Function

#End Region

#Region " Methods "

        ''' <summary>
        ''' Overrides the base reload with an empty body, so calling Reload on an attachment leaves
        ''' every field as it is.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Each shared loader follows the same pattern: it rejects a null provider and returns
        ''' whatever the provider's WebCommentAttachment layer returns.
        ''' </summary>
        Public Shared Function LoadById(provider As Provider, webCommentAttachmentId As Integer) As WebCommentAttachment
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadById(webCommentAttachmentId)
        End Function

        Public Shared Function LoadByCommentId(provider As Provider, webCommentId As Integer) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadByCommentId(webCommentId)
        End Function

        ''' <summary>
        ''' The ids are sent as a single comma-joined string. For example, {4, 17, 9} becomes
        ''' "4,17,9", and an empty list becomes "".
        ''' </summary>
        Public Shared Function LoadByWebCommentIds(provider As Provider, webCommentIds As GartaNiaObjectList(Of Integer)) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim _WebCommentIds As GartaNiaObjectList(Of String) = New GartaNiaObjectList(Of String)
            For Each commentId As Integer In webCommentIds
                _WebCommentIds.Add(commentId.ToString)
            Next
            ' String.Join inserts no spaces and adds no trailing comma.
            Dim stringOfIds As String = String.Join(",", _WebCommentIds.ToArray)
            Return provider.WebCommentAttachment.LoadByWebCommentIds(stringOfIds)
        End Function

        ''' <summary>
        ''' Builds the same comma-joined id string as LoadByWebCommentIds, here from document ids,
        ''' despite the loop variable's name.
        ''' </summary>
        Public Shared Function LoadDocumentStreamImagesByDocumentIds(provider As Provider, documentIds As GartaNiaObjectList(Of Integer)) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim _documentIds As GartaNiaObjectList(Of String) = New GartaNiaObjectList(Of String)
            For Each commentId As Integer In documentIds
                _documentIds.Add(commentId.ToString)
            Next
            Dim stringOfIds As String = String.Join(",", _documentIds.ToArray)
            Return provider.WebCommentAttachment.LoadDocumentStreamImagesByDocumentIds(stringOfIds)
        End Function

        ''' <summary>
        ''' Single-document form of the method above, passing the integer id directly instead of a
        ''' joined string.
        ''' </summary>
        Public Shared Function LoadDocumentStreamImagesByDocumentId(provider As Provider, documentId As Integer) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadDocumentStreamImagesByDocumentId(documentId)
        End Function

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadAll()
        End Function

        Public Shared Function LoadOld(provider As Provider) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadOld()
        End Function


        ''' <summary>
        ''' Both the record id and its NodeType are forwarded, so the same numeric id under
        ''' different record types selects different attachments.
        ''' </summary>
        Public Shared Function LoadByRecordId(provider As Provider, recordId As Integer, recordType As NodeType) As GartaNiaObjectList(Of WebCommentAttachment)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.WebCommentAttachment.LoadByRecordId(recordId, recordType)
        End Function

        ''' <summary>
        ''' Deletes by id alone, without loading or changing any instance that holds that id.
        ''' </summary>
        Public Shared Sub Delete(provider As Provider, WebCommentAttachmentId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.WebCommentAttachment.Delete(WebCommentAttachmentId)
        End Sub

        ''' <summary>
        ''' Uses the inherited Provider without a null check. It then assigns Nothing, which for an
        ''' Integer sets the id to 0, so this object no longer carries the deleted row's id.
        ''' </summary>
        Public Sub Delete()
            Provider.WebCommentAttachment.Delete(WebCommentAttachmentId)
            Me.WebCommentAttachmentId = Nothing
        End Sub

        ''' <summary>
        ''' Returns the id produced by the data layer but does not write it into the passed object.
        ''' Callers who need it on the object must assign it themselves or use the instance Save.
        ''' </summary>
        Public Shared Function Save(provider As Provider, WebCommentAttachment As WebCommentAttachment) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' False is passed for skipLastEdited, matching the parameterless instance Save.
            Return provider.WebCommentAttachment.Save(WebCommentAttachment, False)
        End Function

        Public Sub Save()
            ' Stores the returned id on this instance, so a new attachment carries its id after
            ' its first save.
            WebCommentAttachmentId = Provider.WebCommentAttachment.Save(Me, False)
        End Sub

        ''' <summary>
        ''' Same as Save() except that skipLastEdited is passed through to the data layer unchanged.
        ''' </summary>
        Public Sub Save(skipLastEdited As Boolean)
            WebCommentAttachmentId = Provider.WebCommentAttachment.Save(Me, skipLastEdited)
        End Sub

        Public Shared Function CheckName(provider As Provider, WebCommentAttachmentId As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return False
        End Function

#End Region

    End Class
End Namespace
