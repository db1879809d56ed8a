' Represents a trusted site entry (its id, its url, and who created and last edited it) and moves
' it between memory, the provider and XML. The static members reject a Nothing provider and
' delegate to provider.WebTrustedSite. The instance Save and Delete use the object's own Provider
' and keep WebTrustedSiteId in step, storing the saved id or resetting it to 0 after deletion.
' ToXml and FromXml write and read every field under matching attribute names, so an object
' survives a round trip. CheckUrl hands a site id and a url to the provider and returns its answer
' unchanged.
Namespace Model.Web
  Public Class WebTrustedSite
    Inherits GartaNiaObject

#Region "Declaration"

    'Declaration
    Private _WebTrustedSiteId As Integer
    ''' <summary>
    ''' Upper bound on Url length offered to callers; nothing in this class checks it, including the
    ''' Url setter.
    ''' </summary>
    Public Const UrlMaxLength = 200
    Private _Url As String
    Private _Created As Date
    Private _CreatedBy As Integer
    Private _LastEdited As Date
    Private _LastEditedBy As Integer

#End Region

#Region "Properties"

    ' Properties
    Public Property WebTrustedSiteId() As Integer
      Get
        Return _WebTrustedSiteId
      End Get
      Set(ByVal value As Integer)
        _WebTrustedSiteId = value
      End Set
    End Property

    Public Property Url() As String
      Get
        Return _Url
      End Get
      Set(ByVal value As String)
        _Url = value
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

    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Public Property LastEdited() As Date
      Get
        Return _LastEdited
      End Get
      Set(ByVal value As Date)
        _LastEdited = value
      End Set
    End Property

    Public Property LastEditedBy() As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(ByVal value As Integer)
        _LastEditedBy = value
      End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Friend, so outside the assembly objects come from Create, FromXml or the provider's loaders.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    Public Shared Function Create(ByVal provider As Provider) As WebTrustedSite
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New WebTrustedSite(provider)
    End Function

    Public Overrides Sub Reload()

    End Sub


#Region "Xml"

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' This attribute name starts with a capital letter, unlike the rest. FromXml reads the same
      ' spelling, so both must change together.
      SetAttribute(currentElement, "WebTrustedSiteId", WebTrustedSiteId)
      SetAttribute(currentElement, "url", Url)
      SetAttribute(currentElement, "created", Created)
      SetAttribute(currentElement, "createdBy", CreatedBy)
      SetAttribute(currentElement, "lastEdited", LastEdited)
      SetAttribute(currentElement, "lastEditedBy", LastEditedBy)

      Return currentElement

    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebTrustedSite
      ' Rejects any element not named WebTrustedSite with ArgumentException before reading
      ' attributes.
      If currentElement.Name <> GetType(WebTrustedSite).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebTrustedSite).Name, currentElement.Name))

      ' The provider is not checked for Nothing on this path.
      Dim trustedSite As WebTrustedSite = New WebTrustedSite(provider)
      trustedSite.WebTrustedSiteId = GetInteger(currentElement, "WebTrustedSiteId")
      trustedSite.Url = GetString(currentElement, "url")
      trustedSite.Created = GetDate(currentElement, "created")
      trustedSite.CreatedBy = GetInteger(currentElement, "createdBy")
      trustedSite.LastEdited = GetDate(currentElement, "lastEdited")
      trustedSite.LastEditedBy = GetInteger(currentElement, "lastEditedBy")

      Return trustedSite
    End Function


#End Region

#Region "Operational"

    '' Optional
    Public Shared Function LoadById(ByVal provider As Provider, ByVal WebTrustedSiteId As Integer) As WebTrustedSite
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.WebTrustedSite.LoadById(WebTrustedSiteId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebTrustedSite)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Returns the provider's list as it is.
      Return provider.WebTrustedSite.LoadAll()
    End Function

    Public Shared Overloads Sub Delete(ByVal provider As Provider, ByVal WebTrustedSiteId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WebTrustedSite.Delete(WebTrustedSiteId)
    End Sub

    Public Overloads Sub Delete()
      Provider.WebTrustedSite.Delete(WebTrustedSiteId)
      ' The id is cleared only after the provider call returns, so if that call throws, the object
      ' still holds its id.
      WebTrustedSiteId = 0
    End Sub

    Public Shared Overloads Function Save(ByVal provider As Provider, ByVal WebTrustedSite As WebTrustedSite) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The returned id is not copied into the passed object; the instance Save does that.
      Return provider.WebTrustedSite.Save(WebTrustedSite)
    End Function

    Public Overloads Sub Save()
      ' No Nothing check on Provider here; the id the provider returns replaces WebTrustedSiteId.
      WebTrustedSiteId = Provider.WebTrustedSite.Save(Me)
    End Sub

    Public Shared Function CheckUrl(provider As Provider, webTrustedSiteId As Integer, url As String) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Both arguments are passed through untouched, and what counts as a match is decided by the
      ' provider.
      Return provider.WebTrustedSite.CheckUrl(webTrustedSiteId, url)
    End Function


#End Region

  End Class
End Namespace
