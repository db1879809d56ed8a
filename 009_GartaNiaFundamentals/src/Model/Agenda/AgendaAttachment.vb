' Links a document to an agenda item as an attachment. It keeps the original document and version
' it came from, display data (title, extension, version strings, document type, Outlook item
' kind), a sort position, and internal and external publish flags. ToXml and FromXml turn these
' values into element attributes and back. The shared methods check the provider for null and then
' pass saving, deleting, loading, sorting, bulk updates, version refresh, creation and title
' saving to provider.AgendaAttachment. The Image property picks an image through Document.GetImage
' from the extension, type and Outlook item kind.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Agenda

#Region "AgendaAttachment"
  Public Class AgendaAttachment
    Inherits GartaNiaObject


#Region "Constructors"
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub
    Public Shared Function Create(ByVal provider As Provider) As AgendaAttachment
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return New AgendaAttachment(provider)
    End Function

#End Region

#Region "Properties"
    Private _AgendaAttachmentId As Integer
    Public Property AgendaAttachmentId As Integer
      Get
        Return _AgendaAttachmentId
      End Get
      Set(ByVal value As Integer)
        _AgendaAttachmentId = value
      End Set
    End Property
    Private _AgendaItemId As Integer
    Public Property AgendaItemId As Integer
      Get
        Return _AgendaItemId
      End Get
      Set(ByVal value As Integer)
        _AgendaItemId = value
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
    ''' The DocumentTitle, Extension and OriginalDocumentVersionString getters replace a stored
    ''' Nothing with an empty string, so callers and ToXml always get a string.
    ''' CurrentDocumentVersionString below has no such check and returns Nothing if Nothing was
    ''' assigned.
    ''' </summary>
    Private _DocumentTitle As String = String.Empty
    Public Property DocumentTitle As String
      Get
        If _DocumentTitle Is Nothing Then _DocumentTitle = String.Empty
        Return _DocumentTitle
      End Get
      Set(ByVal value As String)
        _DocumentTitle = value
      End Set
    End Property

    Private _CurrentDocumentVersionString As String = String.Empty
    Public Property CurrentDocumentVersionString As String
      Get
        Return _CurrentDocumentVersionString
      End Get
      Set(ByVal value As String)
        _CurrentDocumentVersionString = value
      End Set
    End Property

    Private _OriginalDocumentVersionString As String = String.Empty
    Public Property OriginalDocumentVersionString As String
      Get
        If _OriginalDocumentVersionString Is Nothing Then _OriginalDocumentVersionString = String.Empty
        Return _OriginalDocumentVersionString
      End Get
      Set(ByVal value As String)
        _OriginalDocumentVersionString = value
      End Set
    End Property

    Private _Extension As String
    Public Property Extension As String
      Get
        If _Extension Is Nothing Then _Extension = String.Empty
        Return _Extension
      End Get
      Set(ByVal value As String)
        _Extension = value
      End Set
    End Property

    ''' <summary>
    ''' ToXml does not write this flag, so a copy rebuilt by FromXml always has False here.
    ''' </summary>
    Private _UsePdfExtension As Boolean = False
    Public Property UsePdfExtension As Boolean
      Get
        Return _UsePdfExtension
      End Get
      Set(ByVal value As Boolean)
        _UsePdfExtension = value
      End Set
    End Property

    Private _DocumentType As Enums.DocumentType
    Public Property DocumentType As Enums.DocumentType
      Get
        Return _DocumentType
      End Get
      Set(ByVal value As Enums.DocumentType)
        _DocumentType = value
      End Set
    End Property

    Private _OutlookItemKind As OutlookItemKind
    Public Property OutlookItemKind As OutlookItemKind
      Get
        Return _OutlookItemKind
      End Get
      Set(ByVal value As OutlookItemKind)
        _OutlookItemKind = value
      End Set
    End Property

    Public ReadOnly Property Image As Images
      Get
        ' The Extension getter never returns Nothing, so an unset extension reaches GetImage as an
        ' empty string instead of failing on ToLower.
        Dim extension = Me.Extension
        ' When UsePdfExtension is True, the stored extension is ignored. An attachment with
        ' Extension ".docx" is then shown with the image for ".pdf".
        If Me.UsePdfExtension Then extension = ".pdf"
        ' The extension is lowercased before lookup, so ".DOCX" and ".docx" give the same image.
        Return Document.GetImage(extension.ToLower, Me.DocumentType, False, LinkType.FolderPath, False, False, False, False, Me.OutlookItemKind, False, False, False, False, CType(-1, SigningEnums.SigningType))
      End Get
    End Property

    Private _Sorting As Integer
    Public Property Sorting As Integer
      Get
        Return _Sorting
      End Get
      Set(ByVal value As Integer)
        _Sorting = value
      End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so a new attachment, and one read from XML without an internalPublish
    ''' attribute, is published internally. ExternalPublish is an auto-property and defaults to
    ''' False.
    ''' </summary>
    Private _InternalPublish As Boolean = True
    Public Property InternalPublish As Boolean
      Get
        Return _InternalPublish
      End Get
      Set(ByVal value As Boolean)
        _InternalPublish = value
      End Set
    End Property

    Public Property ExternalPublish As Boolean

#End Region

#Region "Serialization"
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "agendaAttachmentId", AgendaAttachmentId)
      SetAttribute(currentElement, "agendaItemId", AgendaItemId)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "originalDocumentId", OriginalDocumentId)
      SetAttribute(currentElement, "originalDocumentVersionId", OriginalDocumentVersionId)
      SetAttribute(currentElement, "documentTitle", DocumentTitle)
      SetAttribute(currentElement, "extension", Extension)
      ' DocumentType and OutlookItemKind are enum values. FromXml reads them back with GetInteger
      ' and converts them implicitly to the enum types.
      SetAttribute(currentElement, "documentType", Me.DocumentType)
      SetAttribute(currentElement, "outlookItemKind", Me.OutlookItemKind)

      SetAttribute(currentElement, "currentDocumentVersionString", CurrentDocumentVersionString)
      SetAttribute(currentElement, "originalDocumentVersionString", OriginalDocumentVersionString)

      SetAttribute(currentElement, "sorting", Sorting)
      SetAttribute(currentElement, "internalPublish", Me.InternalPublish)
      SetAttribute(currentElement, "externalPublish", Me.ExternalPublish)
      Return currentElement
    End Function
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As AgendaAttachment
      ' Throws unless the element's tag is exactly "AgendaAttachment"; the attribute names read
      ' below must match those written by ToXml.
      If Not currentElement.Name = GetType(AgendaAttachment).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaAttachment).Name, currentElement.Name))
      End If
      Dim n = New AgendaAttachment(provider)
      With n
        .AgendaAttachmentId = GetInteger(currentElement, "agendaAttachmentId")
        .AgendaItemId = GetInteger(currentElement, "agendaItemId")
        .DocumentId = GetInteger(currentElement, "documentId")
        .OriginalDocumentId = GetInteger(currentElement, "originalDocumentId")
        .OriginalDocumentVersionId = GetInteger(currentElement, "originalDocumentVersionId")
        .DocumentTitle = GetString(currentElement, "documentTitle")
        .Extension = GetString(currentElement, "extension")
        .DocumentType = GetInteger(currentElement, "documentType")
        .OutlookItemKind = GetInteger(currentElement, "outlookItemKind")
        .CurrentDocumentVersionString = GetString(currentElement, "currentDocumentVersionString")
        .OriginalDocumentVersionString = GetString(currentElement, "originalDocumentVersionString")

        .Sorting = GetInteger(currentElement, "sorting")
        ' The publish flags are read only when their attributes exist. If an attribute is missing,
        ' InternalPublish stays True and ExternalPublish stays False.
        If Not currentElement.Attributes("internalPublish") Is Nothing Then .InternalPublish = GetBoolean(currentElement, "internalPublish")
        If Not currentElement.Attributes("externalPublish") Is Nothing Then .ExternalPublish = GetBoolean(currentElement, "externalPublish")
      End With
      Return n
    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns the provider's id without storing it on the passed attachment. The instance Save
    ''' writes it back.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal agendaAttachment As AgendaAttachment) As Integer
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAttachment.Save(agendaAttachment)
    End Function
    Public Function Save() As Integer
      ' The stored id lets Delete() act later, because Delete() skips ids of 0 or less.
      AgendaAttachmentId = Me.Provider.AgendaAttachment.Save(Me)
      Return AgendaAttachmentId
    End Function
    ''' <summary>
    ''' Calls provider.AgendaAttachment.DeleteEntirely, a separate provider operation from the
    ''' Delete methods below; the provider decides how the two differ.
    ''' </summary>
    Public Shared Sub DeleteEntirely(ByVal provider As Provider, ByVal agendaAttachmentId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAttachment.DeleteEntirely(agendaAttachmentId)
    End Sub
    Public Shared Sub Delete(ByVal provider As Provider, ByVal agendaAttachmentId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAttachment.Delete(agendaAttachmentId)
    End Sub
    Public Sub Delete()
      ' An unsaved attachment with an id of 0 or less is skipped without calling the provider.
      If Me.AgendaAttachmentId > 0 Then Me.Provider.AgendaAttachment.Delete(Me.AgendaAttachmentId)
    End Sub
    Public Shared Function LoadById(ByVal provider As Provider, ByVal agendaAttachmentId As Integer) As AgendaAttachment
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAttachment.LoadById(agendaAttachmentId)
    End Function
    Public Shared Function LoadByAgendaItemId(ByVal provider As Provider, ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachment)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaAttachment.LoadByAgendaItemId(agendaItemId)
    End Function
    ''' <summary>
    ''' Changes the sort value of one attachment by id. SaveSortingList below passes a whole
    ''' dictionary of integer pairs to the provider in one call.
    ''' </summary>
    Public Shared Sub SaveSorting(ByVal provider As Provider, ByVal agendaAttachmentId As Integer, ByVal sorting As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAttachment.SaveSorting(agendaAttachmentId, sorting)
    End Sub
    Public Shared Sub SaveSortingList(ByVal provider As Provider, ByVal sortingList As GartaNiaDictionary(Of Integer, Integer))
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAttachment.SaveSortingList(sortingList)
    End Sub

    ''' <summary>
    ''' Passes the item id, the added, deleted, edited and updated attachment lists and the sorting
    ''' dictionary to the provider in a single call, instead of separate Save, Delete and
    ''' SaveSorting calls per attachment.
    ''' </summary>
    Public Shared Sub UpdateAttachments(ByVal provider As Provider,
                                        ByVal agendaItemId As Integer,
                                        ByVal addedAttachments As GartaNiaObjectList(Of AgendaAttachment),
                                        ByVal deletedAttachments As GartaNiaObjectList(Of AgendaAttachment),
                                        ByVal editedAttachments As GartaNiaObjectList(Of AgendaAttachment),
                                        ByVal updatedAttachments As GartaNiaObjectList(Of AgendaAttachment),
                                        ByVal sortingList As GartaNiaDictionary(Of Integer, Integer))
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.AgendaAttachment.UpdateAttachments(agendaItemId, addedAttachments, deletedAttachments, editedAttachments, updatedAttachments, sortingList)
    End Sub

    ''' <summary>
    ''' This method, CreateAttachment and SaveTitle return the provider's string result as is,
    ''' without reading it here.
    ''' </summary>
    Public Shared Function UpdateAttachmentToTheLatestVersion(ByVal provider As Provider, ByVal agendaAttachmentId As Integer) As String
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AgendaAttachment.UpdateAttachmentToTheLatestVersion(agendaAttachmentId)
    End Function

    ''' <summary>
    ''' The target agenda item is passed as its own argument next to the attachment object.
    ''' </summary>
    Public Shared Function CreateAttachment(ByVal provider As Provider, addedAttachment As AgendaAttachment, ByVal agendaItemId As Integer) As String
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AgendaAttachment.CreateAttachment(addedAttachment, agendaItemId)
    End Function
    Public Shared Function SaveTitle(ByVal provider As Provider, ByVal attachment As AgendaAttachment) As String
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AgendaAttachment.SaveTitle(attachment)
    End Function
#End Region
  End Class
#End Region

End Namespace
