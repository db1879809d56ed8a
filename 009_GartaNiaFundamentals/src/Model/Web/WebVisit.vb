' Records a user's visit to one record of a table, identified by a TableId value and a record id,
' together with when it was created, when it was last visited and the last read version id. The
' static members reject a Nothing provider and delegate to provider.WebVisit. The instance Save
' writes the returned id back into WebVisitId. Visit is the single call that registers a visit for
' a table and record, optionally updating the last read version, and it leaves the lookup and
' update to the provider. ToXml and FromXml write and read all seven fields, with TableId stored
' as an integer.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web
  Public Class WebVisit
    Inherits GartaNiaObject

#Region "Declaration"

    'Declaration
    Private _WebVisitId As Integer
    Private _UserId As Integer
    Private _RecordId As Integer
    ''' <summary>
    ''' Kept as the TableId enum from the imported Enums namespace. FromXml casts the stored integer
    ''' back without checking that it is a defined member.
    ''' </summary>
    Private _TableId As TableId
    Private _Created As Date
    Private _LastVisited As Date
    ''' <summary>
    ''' Round-tripped through XML like the other fields; Visit can also ask the provider to update
    ''' it through its optional flag.
    ''' </summary>
    Private _LastReadVersionId As Integer

#End Region

#Region "Properties"

    ' Properties
    Public Property WebVisitId() As Integer
      Get
        Return _WebVisitId
      End Get
      Set(ByVal value As Integer)
        _WebVisitId = value
      End Set
    End Property

    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Public Property TableId() As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property


    Public Property Created() As Date
      Get
        Return _Created
      End Get
      Set(ByVal value As Date)
        _Created = value
      End Set
    End Property

    Public Property LastVisited() As Date
      Get
        Return _LastVisited
      End Get
      Set(ByVal value As Date)
        _LastVisited = value
      End Set
    End Property

    Public Property LastReadVersionId() As Integer
      Get
        Return _LastReadVersionId
      End Get
      Set(ByVal value As Integer)
        _LastReadVersionId = value
      End Set
    End Property

#End Region


#Region "Constructors"

    '' Required
    Public Sub New(ByVal provider As Provider)
      ' Public, so callers can bypass the Nothing check that Create performs.
      MyBase.New(provider)
    End Sub


    '' Required
    Public Shared Function Create(ByVal provider As Provider) As WebVisit
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New WebVisit(provider)
    End Function


    Public Overrides Sub Reload()

    End Sub

#End Region

#Region "Operational"

    '' Optional
    Public Shared Function LoadById(ByVal provider As Provider, ByVal webVisitId As Integer) As WebVisit
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The result for an unknown id is whatever the provider returns.
      Return provider.WebVisit.LoadById(webVisitId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebVisit)
      Throw New NotImplementedException("Exception Occured")
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal webVisitId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WebVisit.Delete(webVisitId)
    End Sub

    Public Shared Overloads Function Save(ByVal provider As Provider, ByVal webVisit As WebVisit) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The returned id is not copied into the passed visit.
      Return provider.WebVisit.Save(webVisit)
    End Function

    Public Overloads Sub Save()
      ' Overwrites WebVisitId with the id from the provider; Provider is used without a Nothing
      ' check.
      WebVisitId = Provider.WebVisit.Save(Me)
    End Sub

#End Region


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "webVisitId", WebVisitId)
      SetAttribute(currentElement, "userId", UserId)
      SetAttribute(currentElement, "recordId", RecordId)
      SetAttribute(currentElement, "tableId", TableId)
      SetAttribute(currentElement, "created", Created)
      SetAttribute(currentElement, "lastVisited", LastVisited)
      SetAttribute(currentElement, "lastReadVersionId", LastReadVersionId)
      Return currentElement
    End Function

#Region "Custom"

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebVisit
      ' Rejects elements not named WebVisit before reading any attribute.
      If currentElement.Name <> GetType(WebVisit).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebVisit).Name, currentElement.Name))

      Dim currentVisit As WebVisit = New WebVisit(provider)
      currentVisit.WebVisitId = GetInteger(currentElement, "webVisitId")
      currentVisit.UserId = GetInteger(currentElement, "userId")
      currentVisit.RecordId = GetInteger(currentElement, "recordId")
      ' CType accepts any integer, so a stored 99 becomes TableId 99 even if no member has that
      ' value.
      currentVisit.TableId = CType(GetInteger(currentElement, "tableId"), TableId)
      currentVisit.Created = GetDate(currentElement, "created")
      currentVisit.LastVisited = GetDate(currentElement, "lastVisited")
      currentVisit.LastReadVersionId = GetInteger(currentElement, "lastReadVersionId")

      Return currentVisit
    End Function

    Public Shared Sub Visit(ByVal provider As Provider, ByVal tableId As TableId, ByVal recordId As Integer, Optional updateLastReadVersionId As Boolean = False)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The optional flag defaults to False, so a plain Visit(provider, table, id) call asks the
      ' provider not to update the last read version.
      provider.WebVisit.Visit(tableId, recordId, updateLastReadVersionId)
    End Sub

#End Region

  End Class
End Namespace
