' Records which user has an annotated document made from a given original document and version,
' storing the annotated document's id next to the original's ids. CreateFromDocument fills in the
' original ids and the current user. Save then stores the object through
' provider.AgendaAnnotatedDocument and writes the returned id back. Deletion, deletion by meeting
' and lookups by original document use the same provider member. RelatedDocument loads the
' annotated Document itself on demand. ToXml and FromXml convert the five ids to and from XML
' attributes.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Agenda
  Public Class AgendaAnnotatedDocument
    Inherits GartaNiaObject

#Region "Constructors"
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As AgendaAnnotatedDocument
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return New AgendaAnnotatedDocument(provider)
    End Function
#End Region

#Region "Properties"
    Private _AgendaAnnotatedDocumentId As Integer
    Public Property AgendaAnnotatedDocumentId As Integer
      Get
        Return _AgendaAnnotatedDocumentId
      End Get
      Set(ByVal value As Integer)
        _AgendaAnnotatedDocumentId = value
      End Set
    End Property
    Private _UserId As Integer
    Public Property UserId As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property
    Private _DocumentId As Integer
    Public Property DocumentId As Integer
      Get
        Return _DocumentId
      End Get
      Set(ByVal value As Integer)
        _DocumentId = value
      End Set
    End Property
    Private _OriginalDocumentId As Integer
    Public Property OriginalDocumentId As Integer
      Get
        Return _OriginalDocumentId
      End Get
      Set(ByVal value As Integer)
        _OriginalDocumentId = value
      End Set
    End Property
    Private _OriginalDocumentVersionId As Integer
    Public Property OriginalDocumentVersionId As Integer
      Get
        Return _OriginalDocumentVersionId
      End Get
      Set(ByVal value As Integer)
        _OriginalDocumentVersionId = value
      End Set
    End Property

    ''' <summary>
    ''' Always asks Document.GetImage for the image of a ".pdf" file of type Annotated, whatever
    ''' document is stored. The result does not depend on any field of this object.
    ''' </summary>
    Public ReadOnly Property Image As Images
      Get
        Return Document.GetImage(".pdf".ToLower, Enums.DocumentType.Annotated, False, LinkType.FolderPath, False, False, False, False, 0, False, False, False, False, SigningEnums.SigningType.NotDefined)
      End Get
    End Property

    Private _RelatedDocument As Document
    ''' <summary>
    ''' The first read with loadIfEmpty True loads the Document whose id is DocumentId and caches
    ''' it. With loadIfEmpty False and nothing cached, the getter returns Nothing. The cache is not
    ''' cleared when DocumentId changes, so assign Nothing to force a reload for the new id.
    ''' </summary>
    Public Property [RelatedDocument](ByVal loadIfEmpty As Boolean) As Document
      Get
        If _RelatedDocument Is Nothing Then
          If (loadIfEmpty) Then
            _RelatedDocument = Document.LoadById(Provider, Me.DocumentId, False, False, False, False, False, False, False)
          End If
        End If
        Return _RelatedDocument
      End Get
      Set(ByVal value As Document)
        _RelatedDocument = value
      End Set
    End Property

#End Region

#Region "Serialization"
    ''' <summary>
    ''' The id attribute is spelled "AgendaAnnotatedDocumentId" with a capital A, unlike the other
    ''' camelCase names. FromXml reads the same spellings, so renaming any attribute means changing
    ''' both methods.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As XmlElement
      Dim currentElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "AgendaAnnotatedDocumentId", AgendaAnnotatedDocumentId)
      SetAttribute(currentElement, "userId", UserId)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "originalDocumentId", OriginalDocumentId)
      SetAttribute(currentElement, "originalDocumentVersionId", OriginalDocumentVersionId)
      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As AgendaAnnotatedDocument
      ' Throws unless the element's tag is exactly "AgendaAnnotatedDocument", the class name.
      If Not currentElement.Name = GetType(AgendaAnnotatedDocument).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaAnnotatedDocument).Name, currentElement.Name))
      End If
      Return New AgendaAnnotatedDocument(provider) With {.AgendaAnnotatedDocumentId = GetInteger(currentElement, "AgendaAnnotatedDocumentId"), .UserId = GetInteger(currentElement, "userId"), .DocumentId = GetInteger(currentElement, "documentId"), .OriginalDocumentId = GetInteger(currentElement, "originalDocumentId"), .OriginalDocumentVersionId = GetInteger(currentElement, "originalDocumentVersionId")}
    End Function
#End Region

#Region "Methods"

#Region "Shared Methods"

#Region "Save"
    ''' <summary>
    ''' Returns the provider's result without storing it on the passed object. The instance Save
    ''' below stores it.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal AgendaAnnotatedDocument As AgendaAnnotatedDocument) As Integer
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAnnotatedDocument.Save(AgendaAnnotatedDocument)
    End Function

    Public Function Save() As Integer
      ' Writing the provider's id back into AgendaAnnotatedDocumentId matters because Delete()
      ' does nothing unless that id is positive.
      AgendaAnnotatedDocumentId = Me.Provider.AgendaAnnotatedDocument.Save(Me)
      Return AgendaAnnotatedDocumentId
    End Function

#End Region

#Region "Delete"
    Public Shared Sub Delete(ByVal provider As Provider, ByVal AgendaAnnotatedDocumentId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAnnotatedDocument.Delete(AgendaAnnotatedDocumentId)
    End Sub

    Public Sub Delete()
      ' An object with an id of 0 or less is skipped without calling the provider.
      If Me.AgendaAnnotatedDocumentId > 0 Then Me.Provider.AgendaAnnotatedDocument.Delete(Me.AgendaAnnotatedDocumentId)
    End Sub
#End Region

#Region "LoadByOriginal"

    Public Shared Function LoadByOriginal(ByVal provider As Provider, ByVal userId As Integer, ByVal originalDocumentId As Integer, ByVal originalDocumentVersionId As Integer) As AgendaAnnotatedDocument
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAnnotatedDocument.LoadByOriginal(userId, originalDocumentId, originalDocumentVersionId)
    End Function
    Public Shared Function LoadAllByOriginal(ByVal provider As Provider, ByVal originalDocumentId As Integer) As GartaNiaObjectList(Of AgendaAnnotatedDocument)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAnnotatedDocument.LoadAllByOriginal(originalDocumentId)
    End Function

#End Region

    Public Shared Sub DeleteByMeetingId(ByVal provider As Provider, ByVal meetingId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' A meeting id of 0 or less returns quietly without a provider call.
      If meetingId > 0 Then
        provider.AgendaAnnotatedDocument.DeleteByMeetingId(meetingId)
      End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for a null document. A null provider makes Create throw before CurrentUser
    ''' is read. The document must have an ActiveVersion, because its Id becomes
    ''' OriginalDocumentVersionId, tying the annotation to the version active at this moment. The
    ''' result is not saved, so its own id and DocumentId stay 0 until Save and later updates set
    ''' them.
    ''' </summary>
    Public Shared Function CreateFromDocument(ByVal provider As Provider, ByVal originalDocument As Document) As AgendaAnnotatedDocument
      If originalDocument Is Nothing Then Return Nothing


      Dim act As AgendaAnnotatedDocument = AgendaAnnotatedDocument.Create(provider)
      act.OriginalDocumentId = originalDocument.Id
      act.OriginalDocumentVersionId = originalDocument.ActiveVersion.Id

      act.UserId = provider.CurrentUser.UserId

      Return act

    End Function

#End Region

#End Region
  End Class
End Namespace
