' Models one document inside a signing envelope: ids linking it to an envelope and a stored
' document, display metadata, signature tabs, and fields used while the file is processed. The
' envelope, the document and the document status are loaded lazily through the inherited Provider
' and cached in the private fields at the end of the class. The constructor is private, so
' instances come from Create, FromXml or Clone. ToXml and FromXml round-trip the metadata and
' tabs. Save, Delete and LoadByEnvelopeId hand off to provider.EnvelopeDocument.
Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports SigningEnums
Imports Gartania

Namespace Model.Signing
  Public Class EnvelopeDocument
    Inherits GartaNiaObject

    Public Property InternalEnvelopeId As Integer
    Public Property EnvelopeId As Guid
    ''' <summary>
    ''' Default indexed property. When loadIfNotLoaded is True and InternalEnvelopeId is positive,
    ''' the first read loads the envelope by that id and caches it. With False it only returns the
    ''' cached value, which may be Nothing. Once a value is cached, changing InternalEnvelopeId does
    ''' not reload it.
    ''' </summary>
    Default Public Property Envelope(loadIfNotLoaded As Boolean) As Envelope
      Get
        If _Envelope Is Nothing AndAlso InternalEnvelopeId > 0 Then
          If loadIfNotLoaded Then
            _Envelope = Signing.Envelope.LoadById(Provider, InternalEnvelopeId)
          Else
            ' Only get the envelope
          End If
        End If
        Return _Envelope
      End Get
      Set(value As Envelope)
        _Envelope = value
      End Set
    End Property
    Public Property InternalDocumentId As Integer
    Public Property EnvelopeDocumentId As Guid
    Public Property DocumentTitle As String
    ''' <summary>
    ''' Uses the same lazy pattern as the envelope, but here loading is the default. ToXml, Clone
    ''' and DocumentImage pass False so that no load happens. A load passes seven False flags to
    ''' Document.LoadById.
    ''' </summary>
    Public Property [Document](Optional loadIfNotLoaded As Boolean = True) As Document
      Get
        If _Document Is Nothing AndAlso InternalDocumentId > 0 Then
          If loadIfNotLoaded Then
            _Document = Model.Document.LoadById(Provider, InternalDocumentId, False, False, False, False, False, False, False)
          Else
            ' Only get the document
          End If
        End If

        Return _Document
      End Get
      Set(value As Document)
        _Document = value
      End Set
    End Property
    ''' <summary>
    ''' Never triggers a load. When an extension is set and the document is already cached, the icon
    ''' comes from Document.GetImage, using the lowercased extension, the type and the document's
    ''' shortcut and source flags. Otherwise the generic document image is returned.
    ''' </summary>
    Public ReadOnly Property DocumentImage() As Images
      Get
        If String.IsNullOrEmpty(Me.DocumentExtension) = False AndAlso [Document](False) IsNot Nothing Then
          Dim _Document As Document = [Document](False)

          Return Model.Document.GetImage(Me.DocumentExtension.ToLower(), Me.DocumentType, False, LinkType.DocumentPath, _Document.IsShortcut, False, False, False, OutlookItemKind.None, _Document.UseAsSource, False, False, False, SigningType.NotSpecified)
        Else
          Return Images.Document
        End If
      End Get
    End Property
    Public Property DocumentExtension As String = ""
    Public Property DocumentType As GartaNia.Fundamentals.Enums.DocumentType
    Public Property DocumentVersionMajorVersion As Integer = 0
    Public Property DocumentVersionMinorVersion As Integer = 0
    Public Property HasPermissionDocumentView As Boolean
    Public ReadOnly Property DocumentVersionString As String
      Get
        ' Example: major 2 and minor 5 give 2.5, and the defaults give 0.0.
        Return DocumentVersionMajorVersion.ToString() & "." & DocumentVersionMinorVersion.ToString()
      End Get
    End Property
    Public Property DocumentLastEdited As Date = Date.MinValue
    Public ReadOnly Property DocumentLastEdited_LocalTime As String
      Get
        ' Dates up to one day after Date.MinValue count as unset and yield an empty string. Other
        ' values go through ToLocalTime, which treats a Kind of Unspecified as UTC, and are
        ' formatted with the current culture.
        If DocumentLastEdited > Date.MinValue.AddDays(1) Then
          Dim _DocumentLastEdited As Date = DocumentLastEdited
          _DocumentLastEdited = _DocumentLastEdited.ToLocalTime()
          Return _DocumentLastEdited.ToString
        Else
          Return String.Empty
        End If
      End Get
    End Property
    Public Property DocumentLastEditedByName As String = ""
    Public Property DocumentLocked As Boolean
    Public Property OUTreePath As String ' Tabbed! with a \ between every sector
      Set(value As String)
        ' Values are trimmed on the way in, so Nothing must not be assigned because Trim would
        ' throw.
        _OUTreePath = value.Trim
      End Set
      Get
        Return _OUTreePath
      End Get
    End Property
    Public ReadOnly Property OUTreePathParts As System.Collections.Generic.List(Of String)
      Get
        ' Returns Nothing, not an empty list, for an empty path; the list is rebuilt on every
        ' read.
        If String.IsNullOrEmpty(OUTreePath) Then
          Return Nothing
        Else
          Dim arr() As String
          Dim toreturn As System.Collections.Generic.List(Of String) = Nothing

          ' A doubled backslash stands for a literal backslash inside one segment. It is swapped
          ' for a placeholder token before the split and restored afterwards. Example: the path
          ' A\\B\C yields the parts A\B and C. A trailing backslash adds an empty last part.
          arr = OUTreePath.Replace("\\", "#^)*#+").Split("\"c)

          If arr.Length > 0 Then
            For i As Integer = 0 To arr.Length - 1 Step 1
              If Not String.IsNullOrEmpty(arr(i)) Then arr(i) = arr(i).Replace("#^)*#+", "\")
            Next
            toreturn = New Generic.List(Of String)
            toreturn.AddRange(arr)

          End If

          Return toreturn
        End If
      End Get
    End Property
    ''' <summary>
    ''' Builds an indented tree of the OU path for display. Every part except the last becomes one
    ''' line, indented by two spaces per level, prefixed with +-- and passed to CutLongText with
    ''' maxLengthOfString and an ellipsis marker. realMaxLengthOfString is ByRef and ends as the
    ''' larger of its incoming value and the longest line. Example: the parts A, B, C give "+-- A"
    ''' and "  +-- B" joined by CrLf. A single part gives an empty string.
    ''' </summary>
    Public Function GetDescriptionAboutMovedPath(maxLengthOfString As Integer, Optional ByRef realMaxLengthOfString As Integer = 0) As String

      '/- 	MovedDocuments\
      '+-- 	SubMovedDocuments1\
      '+--    SubMovedDocuments1\
      '	  +-- 		SubMovedDocuments2\

      If OUTreePathParts Is Nothing OrElse OUTreePathParts.Count = 0 Then
        Return String.Empty
      Else
        Dim loopParts As System.Text.StringBuilder = New StringBuilder()
        Dim intLoopCounter As Integer = 0

        For Each _Part As String In OUTreePathParts
          ' The last part never gets a line of its own.
          If intLoopCounter = OUTreePathParts.Count - 1 Then Exit For
          ' New String with n spaces, each space then doubled, gives 2×n spaces: level 0 has none
          ' and level 2 has four.
          Dim strTmp As String = New String(" "c, intLoopCounter).Replace(" ", "  ") & "+-- " & _Part
          strTmp = StringHelperFunctions.String.CutLongText(strTmp, maxLengthOfString, "...")
          realMaxLengthOfString = Math.Max(realMaxLengthOfString, strTmp.Length)
          loopParts.Append(strTmp & vbCrLf)
          intLoopCounter += 1
        Next

        ' Drops the trailing CrLf so the result ends on the last line's text.
        If loopParts.ToString.EndsWith(vbCrLf) Then loopParts.Length -= Len(vbCrLf)

        Return loopParts.ToString()
      End If
    End Function
    Public Property DocumentStatusId As Integer
    Public ReadOnly Property DocumentStatus As DocumentStatus
      Get
        ' Loaded once when DocumentStatusId is positive. A Nothing result is retried on the next
        ' read. Changing DocumentStatusId after a successful load does not refresh the cached
        ' status.
        If _DocumentStatus Is Nothing AndAlso DocumentStatusId > 0 Then _DocumentStatus = Model.DocumentStatus.LoadById(Provider, DocumentStatusId)

        Return _DocumentStatus
      End Get
    End Property
    Public Property ShowDocumentAsConfidential As Boolean
      Get
        ' Nullable cache. The first read takes the flag from DocumentStatus, which may load it
        ' through the provider, or uses False when there is no status. An explicit assignment
        ' overrides this for good.
        If _ShowDocumentAsConfidential Is Nothing Then
          _ShowDocumentAsConfidential = False
          If Me.DocumentStatus IsNot Nothing Then
            _ShowDocumentAsConfidential = Me.DocumentStatus.ShowDocumentAsConfidential
          End If
        End If

        Return _ShowDocumentAsConfidential.Value
      End Get
      Set(value As Boolean)
        _ShowDocumentAsConfidential = value
      End Set
    End Property
    Public Property CertifiedBySigning As SigningType = SigningType.NotSpecified
    Public Property ShowIconInGreyTone As Boolean
      Get
        ' Follows the same caching rule as ShowDocumentAsConfidential, using the status's
        ' grey-tone flag.
        If _ShowIconInGreyTone Is Nothing Then
          _ShowIconInGreyTone = False
          If Me.DocumentStatus IsNot Nothing Then
            _ShowIconInGreyTone = Me.DocumentStatus.ShowIconInGreyTone
          End If
        End If

        Return _ShowIconInGreyTone.Value
      End Get
      Set(value As Boolean)
        _ShowIconInGreyTone = value
      End Set
    End Property
    Public Property Sort As Integer
    Public Property Tabs As GartaNiaObjectList(Of EnvelopeDocumentTab)
      Set(value As GartaNiaObjectList(Of EnvelopeDocumentTab))
        _Tabs = value
      End Set
      Get
        ' Created on first read, so the getter never returns Nothing, even after Nothing is
        ' assigned.
        If _Tabs Is Nothing Then _Tabs = New GartaNiaObjectList(Of EnvelopeDocumentTab)
        Return _Tabs
      End Get
    End Property

    Public Property ContentAsBase64String As String

    ' Document processing
    Private Sub ClearMemory()
      ' Empty the memory regarding the file just processed in HD
      If ContentAsBase64String IsNot Nothing Then
        ' Releases the Base64 content and forces a garbage collection to reclaim the large
        ' string's memory.
        ContentAsBase64String = Nothing
        GC.Collect()
      End If
    End Sub
    Public Property Status As String
    Public Property NumberOfPages As Integer
    Public Property PathToThumbnail As String
    Public Property PdfPathInHD As String
    Public Property PathesToThumbnailsInAppDataReadOnly As GartaNiaObjectList(Of String)
      Set(value As GartaNiaObjectList(Of String))
        _PathesToThumbnailsInAppDataReadOnly = value
      End Set
      Get
        If _PathesToThumbnailsInAppDataReadOnly Is Nothing Then _PathesToThumbnailsInAppDataReadOnly = New GartaNiaObjectList(Of String)
        Return _PathesToThumbnailsInAppDataReadOnly
      End Get
    End Property
    Public Property ConversionError As String = ""
    Public Property Processed As Boolean = False
    Public Property DocumentPathToDocumentStore As String = ""
    Public Property DocumentVersionIdAsResultOfProcessDocument As Integer = 0
    Public Property ExtensionBeforeCreateNewVersion As String = ""

    ''' <summary>
    ''' Private, so construction goes through Create, FromXml or Clone.
    ''' </summary>
    Private Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Shared Function Create(provider As Provider) As EnvelopeDocument
      ' Create rejects a Nothing provider. FromXml passes its provider through without a check.
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New EnvelopeDocument(provider)
    End Function
    ''' <summary>
    ''' Processing fields such as Status, NumberOfPages, thumbnail paths and the Base64 content are
    ''' not serialized.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "internalEnvelopeId", InternalEnvelopeId)
      SetAttribute(currentElement, "envelopeId", EnvelopeId)
      ' Nested envelope and document elements are written only when already cached, because both
      ' are read with False and nothing is loaded here.
      If Envelope(False) IsNot Nothing Then Envelope(False).ToXml(currentElement, "envelope")
      SetAttribute(currentElement, "internalDocumentId", InternalDocumentId)
      If [Document](False) IsNot Nothing Then [Document](False).ToXml(currentElement, "document")
      SetAttribute(currentElement, "envelopeDocumentId", EnvelopeDocumentId)
      SetAttribute(currentElement, "sort", Sort)
      SetAttribute(currentElement, "documentTitle", DocumentTitle)
      SetAttribute(currentElement, "documentExtension", DocumentExtension)
      SetAttribute(currentElement, "documentType", CInt(DocumentType))
      SetAttribute(currentElement, "documentLastEdited", DocumentLastEdited)
      SetAttribute(currentElement, "documentLastEditedByName", DocumentLastEditedByName)
      SetAttribute(currentElement, "documentVersionMajorVersion", DocumentVersionMajorVersion)
      SetAttribute(currentElement, "documentVersionMinorVersion", DocumentVersionMinorVersion)
      SetAttribute(currentElement, "hasPermissionDocumentView", HasPermissionDocumentView)
      SetAttribute(currentElement, "documentLocked", DocumentLocked)
      SetAttribute(currentElement, "documentStatusId", DocumentStatusId)
      SetAttribute(currentElement, "certifiedBySigning", CInt(CertifiedBySigning))

      ' Written only when non-empty; Tabs itself is never Nothing.
      If Tabs IsNot Nothing AndAlso Tabs.Count > 0 Then Tabs.ToXml(currentElement, "tabs")
      SetAttribute(currentElement, "oUTreePath", OUTreePath)

      Return currentElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As EnvelopeDocument
      ' The element must be named exactly after this class; otherwise an ArgumentException is
      ' raised.
      If currentElement.Name <> GetType(EnvelopeDocument).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(EnvelopeDocument).Name}. Was {currentElement.Name}.")

      Dim _EnvelopeDocument As New EnvelopeDocument(provider)

      With _EnvelopeDocument

        ' The two internal ids, envelopeDocumentId and sort are read without a presence check. The
        ' other attributes are read only when present, so absent ones keep their defaults.
        .InternalEnvelopeId = SerializableObject.GetInteger(currentElement, "internalEnvelopeId")
        If currentElement.Attributes("envelopeId") IsNot Nothing Then .EnvelopeId = SerializableObject.GetGuid(currentElement, "envelopeId")

        ' currentElement(name) returns the first child element with that name, or Nothing. The
        ' nested readers receive the parent element and the child name.
        If currentElement("envelope") IsNot Nothing Then .Envelope(False) = Signing.Envelope.FromXml(provider, currentElement, "envelope")

        .InternalDocumentId = SerializableObject.GetInteger(currentElement, "internalDocumentId")
        If currentElement("document") IsNot Nothing Then .Document(False) = Model.Document.FromXml(provider, currentElement, "document")

        .EnvelopeDocumentId = SerializableObject.GetGuid(currentElement, "envelopeDocumentId")
        .Sort = SerializableObject.GetInteger(currentElement, "sort")
        If currentElement("tabs") IsNot Nothing Then .Tabs = GartaNiaObjectList(Of EnvelopeDocumentTab).FromXml(currentElement("tabs"))

        If currentElement.Attributes("documentTitle") IsNot Nothing Then .DocumentTitle = SerializableObject.GetString(currentElement, "documentTitle")
        If currentElement.Attributes("documentExtension") IsNot Nothing Then .DocumentExtension = SerializableObject.GetString(currentElement, "documentExtension")
        If currentElement.Attributes("documentType") IsNot Nothing Then .DocumentType = CType(SerializableObject.GetInteger(currentElement, "documentType"), Enums.DocumentType)
        If currentElement.Attributes("documentLastEdited") IsNot Nothing Then .DocumentLastEdited = SerializableObject.GetDate(currentElement, "documentLastEdited")
        If currentElement.Attributes("documentLastEditedByName") IsNot Nothing Then .DocumentLastEditedByName = SerializableObject.GetString(currentElement, "documentLastEditedByName")
        If currentElement.Attributes("documentVersionMajorVersion") IsNot Nothing Then .DocumentVersionMajorVersion = SerializableObject.GetInteger(currentElement, "documentVersionMajorVersion")
        If currentElement.Attributes("documentVersionMinorVersion") IsNot Nothing Then .DocumentVersionMinorVersion = SerializableObject.GetInteger(currentElement, "documentVersionMinorVersion")
        If currentElement.Attributes("hasPermissionDocumentView") IsNot Nothing Then .HasPermissionDocumentView = SerializableObject.GetBoolean(currentElement, "hasPermissionDocumentView")
        If currentElement.Attributes("documentLocked") IsNot Nothing Then .DocumentLocked = SerializableObject.GetBoolean(currentElement, "documentLocked")
        If currentElement.Attributes("documentStatusId") IsNot Nothing Then .DocumentStatusId = SerializableObject.GetInteger(currentElement, "documentStatusId")

        If currentElement.Attributes("certifiedBySigning") IsNot Nothing Then
          .CertifiedBySigning = CType(SerializableObject.GetInteger(currentElement, "certifiedBySigning"), SigningEnums.SigningType)
        End If

        Try
          ' Reads the document a second time, straight into the backing field. An exception leaves
          ' the earlier value in place and is otherwise ignored.
          ._Document = Model.Document.FromXml(provider, currentElement, "document")
        Catch ex As Exception
          ' Not important
        End Try

        ' Assigned through the property, so the path is trimmed.
        If currentElement.Attributes("oUTreePath") IsNot Nothing Then .OUTreePath = SerializableObject.GetString(currentElement, "oUTreePath")
      End With

      Return _EnvelopeDocument
    End Function
    Public Overloads Sub Save()
      Save(Provider, Me)
    End Sub
    Public Overloads Sub Delete()
      ' An envelope document is identified by its envelope id and document internal id together.
      Delete(Provider, InternalEnvelopeId, InternalDocumentId)
    End Sub
    ''' <summary>
    ''' Copies the internal ids, EnvelopeId, the cached envelope and document, title, sort and
    ''' processing fields. EnvelopeDocumentId, extension, type, version, edit info, permission,
    ''' lock, status id, certification, OU path, the two status flags, store path, version id and
    ''' Base64 content are not copied and keep their defaults.
    ''' </summary>
    Public Function Clone() As EnvelopeDocument
      Dim _Return As EnvelopeDocument = New EnvelopeDocument(Provider)

      _Return.InternalEnvelopeId = InternalEnvelopeId
      _Return.EnvelopeId = EnvelopeId
      _Return.Envelope(False) = Envelope(False)
      _Return.InternalDocumentId = InternalDocumentId
      _Return.Document(False) = Document(False)
      _Return.DocumentTitle = DocumentTitle
      _Return.NumberOfPages = NumberOfPages
      _Return.Sort = Sort
      _Return.Status = Status
      _Return.PdfPathInHD = PdfPathInHD
      _Return.PathToThumbnail = PathToThumbnail
      _Return.ConversionError = ConversionError
      _Return.Processed = Processed
      ' Thumbnail paths go into the clone's own list, and each tab is cloned through
      ' EnvelopeDocumentTab.Clone.
      If PathesToThumbnailsInAppDataReadOnly IsNot Nothing AndAlso PathesToThumbnailsInAppDataReadOnly.Count > 0 Then
        For Each _Path As String In PathesToThumbnailsInAppDataReadOnly
          _Return.PathesToThumbnailsInAppDataReadOnly.Add(_Path)
        Next
      End If
      If Tabs IsNot Nothing AndAlso Tabs.Count > 0 Then
        For Each _Tab As EnvelopeDocumentTab In Tabs
          _Return.Tabs.Add(_Tab.Clone)
        Next
      End If

      Return _Return
    End Function

#Region " Shared "
    Public Overloads Shared Sub Save(provider As Provider, envelopeDocument As EnvelopeDocument)
      ' For a Nothing provider the shared helpers throw ArgumentException rather than
      ' ArgumentNullException; otherwise they delegate to provider.EnvelopeDocument.
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

      provider.EnvelopeDocument.Save(envelopeDocument)
    End Sub
    Public Overloads Shared Sub Delete(provider As Provider, internalEnvelopeId As Integer, internalDocumentId As Integer)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

      provider.EnvelopeDocument.Delete(internalEnvelopeId, internalDocumentId)
    End Sub
    Public Overloads Shared Function LoadByEnvelopeId(provider As Provider, internalEnvelopeId As Integer, loadDocuments As Boolean) As GartaNiaObjectList(Of EnvelopeDocument)
      If provider Is Nothing Then Throw New ArgumentException("provider is nothing")

      Return provider.EnvelopeDocument.LoadByEnvelopeId(internalEnvelopeId, loadDocuments)
    End Function

#End Region

    ''' <summary>
    ''' Backing caches for the lazy properties above. The two Boolean? fields use Nothing to mean
    ''' "not yet resolved".
    ''' </summary>
    Private _Envelope As Envelope
    Private _Document As Document
    Private _OUTreePath As String = ""
    Private _ShowDocumentAsConfidential As Boolean? = Nothing
    Private _ShowIconInGreyTone As Boolean? = Nothing
    Private _Tabs As GartaNiaObjectList(Of EnvelopeDocumentTab)
    Private _PathesToThumbnailsInAppDataReadOnly As GartaNiaObjectList(Of String)
    Private _DocumentStatus As DocumentStatus

  End Class

End Namespace
