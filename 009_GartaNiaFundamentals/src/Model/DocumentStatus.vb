' A document status has a name, a sort order and a native status. It also has a set of behaviour
' flags, which come from its DocumentStatusPropertyDocumentStatus links. Those links load lazily
' once per instance, and each flag getter scans them once and caches its Boolean result. The
' shared helpers build status lists: LoadAvailableForUser drops statuses users may not set, and
' SelectAvailableStatuses filters by draft state and by the statuses related to the document's
' type. Persistence goes through provider.DocumentStatus. The XML methods round-trip four
' attributes, either as the standard element or under a caller-chosen name, and the user-friendly
' version 1.0 maps onto the standard form.
Option Explicit On
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model

  Public Class DocumentStatus
    Inherits GartaNiaObject

    Private _DocumentStatusId As Integer
    ''' <summary>
    ''' Nothing in this class enforces the limit. Callers are expected to check Status length
    ''' against it before saving.
    ''' </summary>
    Public Const StatusMaxLength As Integer = 100 'must be syncronized with documentdatabase
    Private _Status As String

    ''' <summary>
    ''' Nothing means the label has not been looked up yet.
    ''' </summary>
    Private _Title As String = Nothing
    Private _Sort As Integer

    ''' <summary>
    ''' Nothing means the links have not been loaded. The getter reloads them whenever it finds
    ''' Nothing, including after the setter assigns Nothing.
    ''' </summary>
    Private _DocumentStatusProperties As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)

    ''' <summary>
    ''' These are tri-state caches, where Nothing means not computed yet. Once a value is computed
    ''' it is never recomputed, even if DocumentStatusProperties is later replaced through its
    ''' setter.
    ''' </summary>
    Private _StatusOnlyOnDraft As Boolean? = Nothing
    Private _StatusOnlyOnPublished As Boolean? = Nothing
    Private _StatusNotSetByUser As Boolean? = Nothing
    Private _ShowIconInGreyTone As Boolean? = Nothing
    Private _SetWhenSentToDocumentBox As Boolean? = Nothing
    Private _ShowDocumentAsConfidential As Boolean? = Nothing
    Private _DocumentIsReadOnly As Boolean? = Nothing

    Private _NativeStatus As DocumentStatusNativeStatus = DocumentStatusNativeStatus.None

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Unlike most factories in this model, no provider null check is made here.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As DocumentStatus
      Return New DocumentStatus(provider)
    End Function

    Public Property DocumentStatusId() As Integer
      Get
        Return Me._DocumentStatusId
      End Get
      Set(ByVal value As Integer)
        Me._DocumentStatusId = value
      End Set
    End Property

    Public Property Status() As String
      Get
        Return Me._Status
      End Get
      Set(ByVal value As String)
        Me._Status = value
      End Set
    End Property

    Public ReadOnly Property Title() As String
      Get
        ' The label is resolved from Status once and then kept. Changing Status afterwards does
        ' not change Title.
        If Me._Title Is Nothing Then
          Me._Title = Label.GetLabel(Me.Status, Provider)
        End If
        Return Me._Title
      End Get
    End Property

    Public Property Sort() As Integer
      Get
        Return Me._Sort
      End Get
      Set(ByVal value As Integer)
        Me._Sort = value
      End Set
    End Property

    Public Property DocumentStatusProperties As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
      Get
        If Me._DocumentStatusProperties Is Nothing Then
          ' The first read loads the links through the provider. A Nothing result is swapped for
          ' an empty list, so this getter never returns Nothing.
          Me._DocumentStatusProperties = Me.Provider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatus(Me)
          If Me._DocumentStatusProperties Is Nothing Then Me._DocumentStatusProperties = New GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
        End If
        Return Me._DocumentStatusProperties
      End Get
      Set(value As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus))
        Me._DocumentStatusProperties = value
      End Set
    End Property

    '
    ' Document should be locked except when the document is a Draft
    '
    Public ReadOnly Property StatusOnlyOnDraft As Boolean
      Get
        ' Starts from False and sets True on the first link whose property id matches. For
        ' example, links with ids StatusNotSetByUser and StatusOnlyOnDraft give True here and
        ' False for StatusOnlyOnPublished.
        If Not _StatusOnlyOnDraft.HasValue Then
          _StatusOnlyOnDraft = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.StatusOnlyOnDraft Then 'StatusOnlyOnDraft
                _StatusOnlyOnDraft = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _StatusOnlyOnDraft.Value
      End Get
    End Property

    '
    ' Document should be locked except when the document is Published
    '
    Public ReadOnly Property StatusOnlyOnPublished As Boolean
      Get
        ' Same cached scan as StatusOnlyOnDraft, matching the StatusOnlyOnPublished property id.
        If Not _StatusOnlyOnPublished.HasValue Then
          _StatusOnlyOnPublished = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.StatusOnlyOnPublished Then 'StatusOnlyOnPublished
                _StatusOnlyOnPublished = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _StatusOnlyOnPublished.Value
      End Get
    End Property

    Public ReadOnly Property StatusNotSetByUser() As Boolean
      Get
        ' Same cached scan. LoadAvailableForUser relies on this flag to hide statuses from user
        ' selection.
        If Not _StatusNotSetByUser.HasValue Then
          _StatusNotSetByUser = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.StatusNotSetByUser Then 'StatusNotSetByUser
                _StatusNotSetByUser = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _StatusNotSetByUser.Value
      End Get
    End Property

    Public ReadOnly Property ShowIconInGreyTone As Boolean
      Get
        ' Same cached scan, keyed on the ShowIconInGreyTone property.
        If Not _ShowIconInGreyTone.HasValue Then
          _ShowIconInGreyTone = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.ShowIconInGreyTone Then
                _ShowIconInGreyTone = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _ShowIconInGreyTone.Value
      End Get
    End Property

    Public ReadOnly Property SetWhenSentToDocumentBox As Boolean
      Get
        ' Same cached scan, keyed on the SetWhenSentToDocumentBox property.
        If Not _SetWhenSentToDocumentBox.HasValue Then
          _SetWhenSentToDocumentBox = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.SetWhenSentToDocumentBox Then
                _SetWhenSentToDocumentBox = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _SetWhenSentToDocumentBox.Value
      End Get
    End Property

    Public ReadOnly Property ShowDocumentAsConfidential As Boolean
      Get
        ' Same cached scan, keyed on the ShowDocumentAsConfidential property.
        If Not _ShowDocumentAsConfidential.HasValue Then
          _ShowDocumentAsConfidential = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.ShowDocumentAsConfidential Then
                _ShowDocumentAsConfidential = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _ShowDocumentAsConfidential.Value
      End Get
    End Property
    Public ReadOnly Property DocumentIsReadOnly As Boolean
      Get
        If Not _DocumentIsReadOnly.HasValue Then
          _DocumentIsReadOnly = False
          If Me.DocumentStatusProperties IsNot Nothing Then
            For i = Me.DocumentStatusProperties.Count - 1 To 0 Step -1
              ' The matching enum member is spelled DocumentReadonly, which differs from this
              ' property's name.
              If Me.DocumentStatusProperties(i).DocumentStatusProperty.DocumentStatusPropertyId = Enums.DocumentStatusProperty.DocumentReadonly Then
                _DocumentIsReadOnly = True
                Exit For
              End If
            Next i
          End If
        End If
        Return _DocumentIsReadOnly.Value
      End Get
    End Property

    Public Property NativeStatus As DocumentStatusNativeStatus
      Get
        Return _NativeStatus
      End Get
      Set(value As DocumentStatusNativeStatus)
        _NativeStatus = value
      End Set
    End Property

    Public ReadOnly Property NativeStatusString As String
      Get
        ' The stored enum is converted through EnumValueToLabel, so the text depends on that
        ' helper, not on the enum member name.
        Return EnumValueToLabel.EnumValueToString(_NativeStatus)
      End Get
    End Property

    ''' <summary>
    ''' Reading Title here may trigger the one-time label lookup.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Title
    End Function

    Public Shared Function LoadByUniqueStatus(provider As Provider, documentStatusPropertyId As Enums.DocumentStatusProperty) As DocumentStatus
      ' Returns the status from the first link carrying the property, or Nothing when no status
      ' carries it. If several statuses carry it, only the first one returned is used.
      Dim documentStatuses As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus) = DocumentStatusPropertyDocumentStatus.LoadByDocumentStatusPropertyId(provider, documentStatusPropertyId)
      If documentStatuses IsNot Nothing AndAlso documentStatuses.Count > 0 Then
        Return documentStatuses(0).DocumentStatus
      End If
      Return Nothing
    End Function

    Public Shared Sub ResetUniqueStatus(provider As Provider, documentStatusPropertyId As Enums.DocumentStatusProperty)
      provider.DocumentStatus.ResetUniqueStatus(documentStatusPropertyId)
    End Sub

    Public Shared Function LoadAvailableStatusList(provider As Provider, document As Model.Document) As GartaNiaObjectList(Of DocumentStatus)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentStatus.LoadAvailableStatusList(document)
    End Function

    Public Shared Function LoadAvailableForUser(provider As Provider) As GartaNiaObjectList(Of DocumentStatus)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' The full list is filtered in place. Walking backwards keeps RemoveAt from shifting
      ' unvisited items. Each StatusNotSetByUser read may load that status's property links.
      Dim totalList As GartaNiaObjectList(Of DocumentStatus) = DocumentStatus.LoadAll(provider)

      If totalList Is Nothing Then 'no statuses
        ' When LoadAll yields Nothing, an empty list is returned instead, so callers always
        ' receive a list.
        totalList = New GartaNiaObjectList(Of DocumentStatus)
      Else 'Statuses exists, lets remove the once that cannot be choosen by user
        For i = totalList.Count - 1 To 0 Step -1
          Dim presentationStatus As DocumentStatus = totalList(i)
          If presentationStatus.StatusNotSetByUser Then
            totalList.RemoveAt(i)
          End If
        Next i
      End If
      Return totalList
    End Function

    Public Shared Function SelectAvailableStatuses(provider As Provider, document As Document, allDocumentStatusList As GartaNiaObjectList(Of DocumentStatus)) As GartaNiaObjectList(Of DocumentStatus)
      If document Is Nothing OrElse allDocumentStatusList Is Nothing Then Return Nothing
      ' The document counts as a draft when its latest version has minor version 0. Any other
      ' minor version takes the non-draft branch below.
      Dim draft As Boolean = document.LatestVersion.MinorVersion = 0

      ' Builds an id-keyed lookup of every status linked to StatusOnlyOnDraft, so the loop below
      ' can test membership by DocumentStatusId.
      Dim Publishedstatuses As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus) = provider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatusPropertyId(Enums.DocumentStatusProperty.StatusOnlyOnDraft)
      Dim onlyForDraft As New GartaNiaDictionary(Of Integer, DocumentStatus)
      If Publishedstatuses IsNot Nothing Then
        For Each thisDocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus In Publishedstatuses
          onlyForDraft.Add(thisDocumentStatusPropertyDocumentStatus.DocumentStatus.DocumentStatusId, thisDocumentStatusPropertyDocumentStatus.DocumentStatus)
        Next thisDocumentStatusPropertyDocumentStatus
      End If

      ' Builds the matching lookup for statuses linked to StatusOnlyOnPublished.
      Dim onlyForPublishedStatuses As GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus) = provider.DocumentStatusPropertyDocumentStatus.LoadByDocumentStatusPropertyId(Enums.DocumentStatusProperty.StatusOnlyOnPublished)
      Dim onlyForPublished As New GartaNiaDictionary(Of Integer, DocumentStatus)
      If onlyForPublishedStatuses IsNot Nothing Then
        For Each thisDocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus In onlyForPublishedStatuses
          onlyForPublished.Add(thisDocumentStatusPropertyDocumentStatus.DocumentStatus.DocumentStatusId, thisDocumentStatusPropertyDocumentStatus.DocumentStatus)
        Next thisDocumentStatusPropertyDocumentStatus
      End If

      ' The document's type decides whether the candidates are restricted to that type's
      ' RelatedStatuses.
      Dim currentDocumentType As DocumentType = DocumentType.LoadById(provider, document.DocumentTypeId)

      Dim documentTypeHasStatuses As Boolean = False
      If currentDocumentType IsNot Nothing AndAlso currentDocumentType.IsStatusesEnabled Then
        documentTypeHasStatuses = True
      End If
      Dim extractList As New GartaNiaObjectList(Of DocumentStatus)
      For Each st As DocumentStatus In allDocumentStatusList
        ' A status is a candidate when its type has statuses disabled or unset, when it is among
        ' the type's related statuses, or when it is the document's current status. Example: the
        ' type enables statuses with related ids {2, 3} and the document has status 5, so ids 2, 3
        ' and 5 are candidates.
        If documentTypeHasStatuses = False OrElse currentDocumentType.RelatedStatuses.ContainsId(st.DocumentStatusId) OrElse st.DocumentStatusId = document.Status Then 'Only try to remove from the allDocumentStatusList if the projecttype has statuses OR if the status is the one document has
          ' In the draft branch, candidates found in onlyForDraft are dropped. Otherwise,
          ' candidates found in onlyForPublished are dropped.
          If draft Then 'Draft is active. Remove all "only for published documents"
            If Not onlyForDraft.ContainsKey(st.DocumentStatusId) Then extractList.Add(st)
          Else
            If Not onlyForPublished.ContainsKey(st.DocumentStatusId) Then extractList.Add(st)
          End If
        End If
      Next st
      Return extractList
    End Function

    Public Shared Sub Delete(provider As Provider, documentStatusId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.DocumentStatus.Delete(documentStatusId)
    End Sub

    Public Shared Function InUse(provider As Provider, documentStatusId As Integer) As Boolean
      ' An id of 0 returns False before the provider is checked. Negative ids throw.
      If documentStatusId = 0 Then Return False
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If documentStatusId <= 0 Then Throw New ArgumentOutOfRangeException("documentStatusId", documentStatusId, "The parameter has the value of 0 or below")
      Return provider.DocumentStatus.InUse(documentStatusId)
    End Function

    Public Function CheckName() As Boolean
      ' The exception names "provider" even though it refers to this object's Provider property.
      If Me.Provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return Me.Provider.DocumentStatus.CheckName(Me.DocumentStatusId, Me.Status)
    End Function

    Public Shared Function CheckName(provider As Provider, documentStatusId As Integer, status As String) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentStatus.CheckName(documentStatusId, status)
    End Function

    ''' <summary>
    ''' Returns the provider's result without writing it into DocumentStatusId.
    ''' </summary>
    Public Function Save() As Integer
      Return Me.Provider.DocumentStatus.Save(Me)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentStatus)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.DocumentStatus.LoadAll()
    End Function

    Public Shared Function LoadById(provider As Provider, documentStatusId As Integer) As DocumentStatus
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Only positive ids are accepted, and 0 throws here.
      If documentStatusId <= 0 Then Throw New ArgumentOutOfRangeException("documentStatusId", documentStatusId, "The parameter have a value above 0")
      Return provider.DocumentStatus.LoadById(documentStatusId)
    End Function

    Public Overrides Sub Reload()
      ' Nothing to reload
    End Sub

    ''' <summary>
    ''' Without cloneLinkedObjects, the result is whatever MyBase.Clone produces. With it, the clone
    ''' gets a new list holding a Clone of each link. Reading Me.DocumentStatusProperties may load
    ''' the links first.
    ''' </summary>
    Public Shadows Function Clone(Optional ByVal cloneLinkedObjects As Boolean = False) As DocumentStatus
      Dim clonedStatus As DocumentStatus = DirectCast(MyBase.Clone, DocumentStatus)
      If cloneLinkedObjects Then
        ' The clone's list is assigned before copying, so items are added to the clone's own list
        ' and not to this object's list.
        clonedStatus.DocumentStatusProperties = New GartaNiaObjectList(Of DocumentStatusPropertyDocumentStatus)
        If Me.DocumentStatusProperties IsNot Nothing Then
          For Each thisDocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus In Me.DocumentStatusProperties
            clonedStatus.DocumentStatusProperties.Add(thisDocumentStatusPropertyDocumentStatus.Clone)
          Next thisDocumentStatusPropertyDocumentStatus
        End If
      End If
      Return clonedStatus
    End Function

    ''' <summary>
    ''' Stores the current state of the object as xml
    ''' </summary>
    ''' <param name="parentElement">The XmlElement to which this objects should be appended</param>
    ''' <returns>The XmlElement which represents the current object</returns>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' Only id, status, sort and native status are written. Title and the property links are not
      ' serialized.
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "documentStatusId", Me.DocumentStatusId)
      SetAttribute(currentElement, "status", Me.Status)
      SetAttribute(currentElement, "sort", Me.Sort)
      SetAttribute(currentElement, "nativeStatus", CInt(Me.NativeStatus))

      Return currentElement
    End Function

    ''' <summary>
    ''' Writes the same four attributes under a caller-chosen element name, without the base
    ''' element, and appends it to the parent. FromXml with a name argument reads this form back.
    ''' </summary>
    Public Overloads Sub ToXml(parentElement As System.Xml.XmlElement, name As String)
      Dim currentElement As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(name)
      SetAttribute(currentElement, "documentStatusId", Me.DocumentStatusId)
      SetAttribute(currentElement, "status", Me.Status)
      SetAttribute(currentElement, "sort", Me.Sort)
      SetAttribute(currentElement, "nativeStatus", CInt(Me.NativeStatus))

      parentElement.AppendChild(currentElement)
    End Sub

    ''' <summary>
    ''' User-friendly version 1.0 is the same as the standard XML form.
    ''' </summary>
    Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Return Me.ToXml(parentElement)
    End Function

    ''' <summary>
    ''' Restores a DocumentStatus from xml
    ''' </summary>
    ''' <param name="currentElement">The XmlElement which represents the DocumentStatus</param>
    ''' <returns>The restored DocumentStatus</returns>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStatus
      ' The element tag must be exactly the class name, otherwise an ArgumentException is thrown.
      If currentElement.Name <> GetType(DocumentStatus).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentStatus).Name, currentElement.Name))
      End If
      Dim restoredStatus As New DocumentStatus(provider)
      restoredStatus.DocumentStatusId = SerializableObject.GetInteger(currentElement, "documentStatusId")
      restoredStatus.Status = SerializableObject.GetString(currentElement, "status")
      restoredStatus.Sort = SerializableObject.GetInteger(currentElement, "sort")
      ' nativeStatus is optional, and when it is absent the status keeps None.
      If currentElement.HasAttribute("nativeStatus") Then restoredStatus.NativeStatus = CType(SerializableObject.GetInteger(currentElement, "nativeStatus"), DocumentStatusNativeStatus)

      Return restoredStatus
    End Function

    Public Overloads Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As DocumentStatus
      ' Only direct children are searched. The first element with the given name is restored, and
      ' Nothing is returned when none matches.
      If parentElement.HasChildNodes Then
        For Each node As Xml.XmlNode In parentElement.ChildNodes
          If node.Name = name Then
            Dim currentElement As System.Xml.XmlElement = TryCast(node, System.Xml.XmlElement)
            If currentElement IsNot Nothing Then
              Dim restoredStatus As New DocumentStatus(provider)
              restoredStatus.DocumentStatusId = SerializableObject.GetInteger(currentElement, "documentStatusId")
              restoredStatus.Status = SerializableObject.GetString(currentElement, "status")
              restoredStatus.Sort = SerializableObject.GetInteger(currentElement, "sort")
              If currentElement.HasAttribute("nativeStatus") Then restoredStatus.NativeStatus = CType(SerializableObject.GetInteger(currentElement, "nativeStatus"), DocumentStatusNativeStatus)

              Return restoredStatus
            End If
          End If
        Next node
      End If

      Return Nothing
    End Function

    Public Overloads Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As DocumentStatus
      ' Only version "1.0" is recognised. Any other version string throws NotImplementedException.
      Select Case version
        Case "1.0"
          Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
        Case Else
          Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(DocumentStatus).Name & """ in  version " & version)
      End Select
    End Function

    Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStatus
      Return DocumentStatus.FromXml(provider, currentElement)
    End Function
  End Class

End Namespace
