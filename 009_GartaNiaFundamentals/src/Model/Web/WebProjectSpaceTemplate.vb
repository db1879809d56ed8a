' Holds one web project space template record, which is either a top-level template (ParentId 0)
' or a page under one (ParentId pointing at the template's id). Every shared method checks the
' provider and then hands the work to provider.WebProjectSpaceTemplate. The instance Save and
' Delete methods keep WebProjectSpaceTemplateId in step with the store. SpaceTemplatePages and
' PageTemplate are filled lazily through the same provider on first read. ToXml and FromXml
' round-trip the scalar properties under matching attribute names, but not the two lazily loaded
' properties.
Imports System.Xml

Namespace Model.Web

  Public Class WebProjectSpaceTemplate
    Inherits GartaNiaObject

#Region " Constructors & Create Method"

    ''' <summary>
    ''' This constructor is used to instance a WebProjectSpaceTemplate object
    ''' </summary>
    Friend Sub New(ByVal provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' This function use to create a instance and a new database record for a WebProjectSpaceTemplate
    ''' </summary>
    ''' <returns>Instance representing the newly created database record.</returns>
    Public Shared Function Create(ByVal provider As Model.Provider) As WebProjectSpaceTemplate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim newWebProjectSpaceTemplate As New WebProjectSpaceTemplate(provider)
      Return newWebProjectSpaceTemplate
    End Function
#End Region

    ''' <summary>
    ''' This function loads a specific WebProjectSpaceTemplate by id.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Model.Provider, ByVal webProjectSpaceTemplateId As Integer) As WebProjectSpaceTemplate
      ' An id of 0 means "no template" and returns Nothing before the provider is checked, so
      ' LoadById(Nothing, 0) returns Nothing rather than throwing. Only non-zero ids reach the
      ' provider checks.
      If Not webProjectSpaceTemplateId = 0 Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        ' Reached only for non-zero ids, so this rejects negatives: id -3 throws
        ' ArgumentOutOfRangeException, while id 5 goes on to the provider.
        If webProjectSpaceTemplateId <= 0 Then
          Throw New ArgumentOutOfRangeException("WebProjectSpaceTemplateId", webProjectSpaceTemplateId, "The parameter have a value above 0")
        End If
        Return provider.WebProjectSpaceTemplate.LoadById(webProjectSpaceTemplateId)
      End If
      Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same rules as LoadById: page template id 0 returns Nothing, a negative id
    ''' throws, and a positive id returns the provider's list.
    ''' </summary>
    Public Shared Function LoadByPageTemplateId(provider As Model.Provider, pageTemplateId As Integer) As GartaNiaObjectList(Of WebProjectSpaceTemplate)
      If Not pageTemplateId = 0 Then
        If provider Is Nothing Then
          Throw New ArgumentNullException("provider")
        End If
        If pageTemplateId <= 0 Then
          Throw New ArgumentOutOfRangeException("PageTemplateId", pageTemplateId, "The parameter have a value above 0")
        End If
        Return provider.WebProjectSpaceTemplate.LoadByPageTemplateId(pageTemplateId)
      End If
      Return Nothing
    End Function


    ''' <summary>
    ''' All pages with paretId = id will be in SpaceTemplatePage
    ''' </summary>
    Public Shared Function LoadWebProjectSpaceTemplateById(ByVal provider As Model.Provider,
                                                    ByVal webProjectSpaceTemplateId As Integer) _
                                  As WebProjectSpaceTemplate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Expects the provider to return the template itself as the first item, followed by its
      ' pages.
      Dim all = provider.WebProjectSpaceTemplate.LoadWebProjectSpaceTemplateById(webProjectSpaceTemplateId)

      ' A Nothing or empty result yields Nothing, so callers must handle a missing template.
      If all IsNot Nothing AndAlso all.Count > 0 Then
        ' The first item must be a top-level template. If it carries a ParentId, the id did not
        ' name a root, and the load fails instead of returning a page.
        If CType(all(0), WebProjectSpaceTemplate).ParentId <> 0 Then
          Throw New Exception("Template not found")
        End If
        Dim wpst As WebProjectSpaceTemplate = CType(all(0), WebProjectSpaceTemplate)
        Dim result As New GartaNiaObjectList(Of WebProjectSpaceTemplate)
        ' Keeps only items with a non-zero ParentId, which drops the root itself. For example, [id
        ' 5 parent 0, id 7 parent 5, id 8 parent 5] gives template 5 with pages 7 and 8.
        For Each w As WebProjectSpaceTemplate In all
          If w.ParentId <> 0 Then
            result.Add(w)
          End If
        Next

        ' Goes through the setter, so the lazy getter of SpaceTemplatePages will not reload this
        ' list later.
        wpst.SpaceTemplatePages = result

        Return wpst
      End If
      Return Nothing
    End Function

#Region " WebProjectSpaceTemplateId Property"

    Private _WebProjectSpaceTemplateId As Integer

    Public Property WebProjectSpaceTemplateId As Integer
      Get
        Return _WebProjectSpaceTemplateId
      End Get
      Set(ByVal value As Integer)
        _WebProjectSpaceTemplateId = value
      End Set
    End Property

#End Region

#Region " Name Property"

    ''' <summary>
    ''' Specifies the maximum length of the name value.
    ''' </summary>
    Public Const NameMaxLength As Integer = 200

    Private _Name As String

    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

#Region "Url Property"

    ''' <summary>
    ''' Specifies the maximum length of the url value.
    ''' </summary>
    Public Const UrlMaxLength As Integer = 200

    Private _Url As String

    Public Property Url As String
      Get
        Return _Url
      End Get
      Set(ByVal value As String)
        _Url = value
      End Set
    End Property

#End Region

#End Region

#Region " ParentId Property"

    ''' <summary>
    ''' 0 marks a top-level template. Any other value is the id of the template this page belongs
    ''' to, and both LoadWebProjectSpaceTemplateById and SpaceTemplatePages rely on this.
    ''' </summary>
    Private _ParentId As Integer

    Public Property ParentId As Integer
      Get
        Return _ParentId
      End Get
      Set(ByVal value As Integer)
        _ParentId = value
      End Set
    End Property

#End Region

#Region " PageTemplateId Property"

    Private _PageTemplateId As Integer

    Public Property PageTemplateId As Integer
      Get
        Return _PageTemplateId
      End Get
      Set(ByVal value As Integer)
        _PageTemplateId = value
      End Set
    End Property

#End Region

#Region " Created Property"

    Private _Created As DateTime

    Public Property Created As DateTime
      Get
        Return _Created
      End Get
      Set(ByVal value As DateTime)
        _Created = value
      End Set
    End Property

#End Region

#Region " CreatedBy Property"

    Private _CreatedBy As Integer

    Public Property CreatedBy As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As Integer)
        _CreatedBy = value
      End Set
    End Property

#End Region

#Region " LastEdited Property"

    Private _LastEdited As DateTime

    Public Property LastEdited As DateTime
      Get
        Return _LastEdited
      End Get
      Set(ByVal value As DateTime)
        _LastEdited = value
      End Set
    End Property

#End Region

#Region " LastEditedBy Property"

    Private _LastEditedBy As Integer

    Public Property LastEditedBy As Integer
      Get
        Return _LastEditedBy
      End Get
      Set(ByVal value As Integer)
        _LastEditedBy = value
      End Set
    End Property

#End Region

#Region " LastDraftCreated Property"

    Private _LastDraftCreated As DateTime

    Public Property LastDraftCreated As DateTime
      Get
        Return _LastDraftCreated
      End Get
      Set(ByVal value As DateTime)
        _LastDraftCreated = value
      End Set
    End Property

#End Region

#Region " LastDraftCreatedBy Property"

    Private _LastDraftCreatedBy As Integer

    Public Property LastDraftCreatedBy As Integer
      Get
        Return _LastDraftCreatedBy
      End Get
      Set(ByVal value As Integer)
        _LastDraftCreatedBy = value
      End Set
    End Property

#End Region

#Region " LastPublished Property"

    Private _LastPublished As DateTime

    Public Property LastPublished As DateTime
      Get
        Return _LastPublished
      End Get
      Set(ByVal value As DateTime)
        _LastPublished = value
      End Set
    End Property

#End Region

#Region " LastPublishedBy Property"

    Private _LastPublishedBy As Integer

    Public Property LastPublishedBy As Integer
      Get
        Return _LastPublishedBy
      End Get
      Set(ByVal value As Integer)
        _LastPublishedBy = value
      End Set
    End Property

#End Region

#Region " SpaceTemplatePages Property"

    ''' <summary>
    ''' Stays Nothing until it is set or first read, and the getter then loads it.
    ''' </summary>
    Private _SpaceTemplatePages As GartaNiaObjectList(Of WebProjectSpaceTemplate)
    Public Property SpaceTemplatePages As GartaNiaObjectList(Of WebProjectSpaceTemplate)
      Get
        If _SpaceTemplatePages Is Nothing Then
          ' A root loads by its own id, and a page loads by its ParentId, so a page with ParentId
          ' 5 gets the page list of template 5, which includes itself. The result is cached even
          ' when empty, so later reads do not hit the provider again.
          _SpaceTemplatePages = LoadWebProjectSpaceTemplateById(Provider, If(ParentId = 0, WebProjectSpaceTemplateId, ParentId)).SpaceTemplatePages
        End If
        Return _SpaceTemplatePages
      End Get
      Set(value As GartaNiaObjectList(Of WebProjectSpaceTemplate))
        _SpaceTemplatePages = value
      End Set
    End Property

#End Region

#Region " MenuItems Property"

    ''' <summary>
    ''' Starts as String.Empty rather than Nothing, so ToXml writes an empty value for an object
    ''' that never had menu items set.
    ''' </summary>
    Private _MenuItems As String = String.Empty
    Public Property MenuItems As String
      Get
        Return _MenuItems
      End Get
      Set(value As String)
        _MenuItems = value
      End Set
    End Property

    ''' <summary>
    ''' Initialised the same way as _MenuItems, to String.Empty until assigned.
    ''' </summary>
    Private _SpaceMenuItems As String = String.Empty
    Public Property SpaceMenuItems As String
      Get
        Return _SpaceMenuItems
      End Get
      Set(value As String)
        _SpaceMenuItems = value
      End Set
    End Property

#End Region

#Region " PageTemplate Property"

    ''' <summary>
    ''' Lazily loaded from PageTemplateId and then cached.
    ''' </summary>
    Private _PageTemplate As WebSite

    Public Property PageTemplate As WebSite
      Get
        If _PageTemplate Is Nothing Then
          ' Only a non-Nothing result is kept. If WebSite.LoadById returns Nothing, the next read
          ' tries again.
          _PageTemplate = WebSite.LoadById(Provider, PageTemplateId)
        End If
        Return _PageTemplate
      End Get
      Set(ByVal value As WebSite)
        _PageTemplate = value
      End Set
    End Property

#End Region

#Region " CompoundUrl"

    ''' <summary>
    ''' Evaluates to 401. It is a literal sum rather than being built from UrlMaxLength, so a change
    ''' to UrlMaxLength does not change it.
    ''' </summary>
    Public Const CompoundUrlMaxLength As Integer = 200 + 1 + 200 'Url + / + Url


    Private _CompoundUrl As String

    Public Property CompoundUrl As String
      Get
        Return _CompoundUrl
      End Get
      Set(value As String)
        _CompoundUrl = value
      End Set
    End Property

#End Region

    'CoverageExclude
    Public Overrides Sub Reload()
    End Sub
    'CoverageInclude


#Region " Serialization "

    ''' <summary>
    ''' Exports the contents of current WebProjectSpaceTemplate to XML Serialization
    ''' </summary>
    ''' <returns>XmlElement containing the serialized WebProjectSpaceTemplate object.</returns>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

      ' The base call creates the element. The attribute names written below must match those
      ' FromXml reads, or a round trip loses the value.
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "webProjectSpaceTemplateId", Me.WebProjectSpaceTemplateId)
      SetAttribute(element, "name", Me.Name)
      SetAttribute(element, "url", Me.Url)
      SetAttribute(element, "parentId", Me.ParentId)
      SetAttribute(element, "pageTemplateId", Me.PageTemplateId)
      SetAttribute(element, "created", Me.Created)
      SetAttribute(element, "createdBy", Me.CreatedBy)
      SetAttribute(element, "lastEdited", Me.LastEdited)
      SetAttribute(element, "lastEditedBy", Me.LastEditedBy)
      SetAttribute(element, "lastDraftCreated", Me.LastDraftCreated)
      SetAttribute(element, "lastDraftCreatedBy", Me.LastDraftCreatedBy)
      SetAttribute(element, "lastPublished", Me.LastPublished)
      SetAttribute(element, "lastPublishedBy", Me.LastPublishedBy)
      SetAttribute(element, "menuItems", Me.MenuItems)
      SetAttribute(element, "spaceMenuItems", Me.SpaceMenuItems)
      ' SpaceTemplatePages and PageTemplate are not written. A deserialized object therefore
      ' fetches them again through its provider on first access.
      SetAttribute(element, "compoundUrl", Me.CompoundUrl)

      Return element
    End Function


    ''' <summary>
    ''' Creates and initializes an WebProjectSpaceTemplate object from its XML serialization.
    ''' </summary>
    ''' <returns>Instance of WebProjectSpaceTemplate initialized from Xml Element.</returns>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As WebProjectSpaceTemplate

      ' The element's tag must be the class name, WebProjectSpaceTemplate. Any other tag throws
      ' before a single attribute is read.
      If currentElement.Name <> GetType(WebProjectSpaceTemplate).Name Then
        Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(WebProjectSpaceTemplate).Name}. Was {currentElement.Name}.")
      End If

      ' The provider passed in is attached to the new object, so its lazy properties and instance
      ' Save and Delete work after deserialization.
      Dim newWebProjectSpaceTemplate As New WebProjectSpaceTemplate(provider)

      With newWebProjectSpaceTemplate
        .WebProjectSpaceTemplateId = GetInteger(currentElement, "webProjectSpaceTemplateId")
        .Name = GetString(currentElement, "name")
        .Url = GetString(currentElement, "url")
        .ParentId = GetInteger(currentElement, "parentId")
        .PageTemplateId = GetInteger(currentElement, "pageTemplateId")
        .Created = GetDate(currentElement, "created")
        .CreatedBy = GetInteger(currentElement, "createdBy")
        .LastEdited = GetDate(currentElement, "lastEdited")
        .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
        .LastDraftCreated = GetDate(currentElement, "lastDraftCreated")
        .LastDraftCreatedBy = GetInteger(currentElement, "lastDraftCreatedBy")
        .LastPublished = GetDate(currentElement, "lastPublished")
        .LastPublishedBy = GetInteger(currentElement, "lastPublishedBy")
        .MenuItems = GetString(currentElement, "menuItems")
        .SpaceMenuItems = GetString(currentElement, "spaceMenuItems")
        ' Reads the same attribute names that ToXml writes. Any rule about missing or malformed
        ' attributes comes from GetString, GetInteger and GetDate.
        .CompoundUrl = GetString(currentElement, "compoundUrl")

      End With

      Return newWebProjectSpaceTemplate

    End Function

#End Region

    ''' <summary>
    ''' This function loads all WebProjectSpaceTemplate
    ''' </summary>
    ''' <returns>List of loaded WebProjectSpaceTemplate</returns>
    Public Shared Function LoadAll(ByVal provider As Provider, Optional loadChildItems As Boolean = False) As GartaNiaObjectList(Of WebProjectSpaceTemplate)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' loadChildItems is passed through unchanged, and the default of False leaves the choice of
      ' what to load to the provider.
      Return provider.WebProjectSpaceTemplate.LoadAll(loadChildItems)
    End Function

    ''' <summary>
    ''' This function deletes a WebProjectSpaceTemplate given its by id.
    ''' </summary>
    Public Shared Sub Delete(ByVal provider As Provider, ByVal WebProjectSpaceTemplateId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Unlike LoadById, this has no id range check, so any integer, including 0 or a negative,
      ' reaches the provider.
      provider.WebProjectSpaceTemplate.Delete(WebProjectSpaceTemplateId)
    End Sub

    ''' <summary>
    ''' This method will delete this WebProjectSpaceTemplate and then set the ID to null
    ''' </summary>
    Public Sub [Delete]()
      Provider.WebProjectSpaceTemplate.Delete(Me.WebProjectSpaceTemplateId)
      ' Assigning Nothing to an Integer sets it to 0, which LoadById treats as "no template".
      Me.WebProjectSpaceTemplateId = Nothing
    End Sub

    ''' <summary>
    ''' will save all data
    ''' </summary>
    ''' <returns>Returns and Sets the ID of the WebProjectSpaceTemplate</returns>
    Public Shared Function Save(ByVal provider As Provider, ByVal WebProjectSpaceTemplate As WebProjectSpaceTemplate) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Returns the provider's id but does not write it back to the passed object. The instance
      ' Save does that.
      Return provider.WebProjectSpaceTemplate.Save(WebProjectSpaceTemplate)
    End Function

    ''' <summary>
    ''' Will save all data into current WebProjectSpaceTemplate
    ''' </summary>
    Public Sub Save()
      ' Stores the id the provider returns, so a new object has its id after its first save and
      ' later saves use it.
      WebProjectSpaceTemplateId = Provider.WebProjectSpaceTemplate.Save(CType(Me, WebProjectSpaceTemplate))
    End Sub


    Public Shared Function CheckUrl(ByVal provider As Provider, WebProjectSpaceTemplateId As Integer, url As String, parentId As Integer) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' Passes the id, the url and the parent id through unchanged. What True means is decided by
      ' the provider.
      Return provider.WebProjectSpaceTemplate.CheckUrl(WebProjectSpaceTemplateId, url, parentId)
    End Function

    Public Function CheckUrl() As Boolean
      ' Uses the object's current Url and ParentId, so set those before calling.
      Return Provider.WebProjectSpaceTemplate.CheckUrl(WebProjectSpaceTemplateId, Url, ParentId)
    End Function

    Public Shared Function LoadByCompoundUrl(provider As Provider, compoundUrl As String) As WebProjectSpaceTemplate
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      ' No check is made on compoundUrl here; Nothing or empty strings go straight to the
      ' provider.
      Return provider.WebProjectSpaceTemplate.LoadByCompoundUrl(compoundUrl)
    End Function

    Public Overrides Function ToString() As String
      ' Returns Nothing when Name has not been set.
      Return Name
    End Function

  End Class


End Namespace
