' Represents one website theme as an in-memory record: plain properties hold its scalar fields,
' and shared methods check that a provider was given and then forward load, save, delete and
' name-check calls to that provider's WebSiteTheme member. The linked popular-theme record and the
' background image list are fetched on first read through the object's own Provider and then
' cached. ToXml and FromXml round-trip only the scalar fields as attributes, so the cached Popular
' and BackgroundImages are neither written nor restored. WebSiteThemeId must hold the saved id
' before BackgroundImages is first read, because that read keys the lookup on it.
Imports GartaNia.Fundamentals.Model.Base
Imports GartaNia.Fundamentals.Enums

Namespace Model.Web
  Public Class WebSiteTheme : Inherits GartaNiaObject
#Region "Private fields"
    Private _WebSiteThemeId As Integer
    ''' <summary>
    ''' Upper bound for Name that callers can check against; the Name setter below stores strings of
    ''' any length.
    ''' </summary>
    Public Const NameMaxLength As Integer = 50
    Private _Name As String
    Private _Description As String
    Private _PopularId As Integer
    ''' <summary>
    ''' Cache for Popular; stays Nothing until the getter loads it or a caller assigns it.
    ''' </summary>
    Private _Popular As WebSiteThemePopular
    Private _InUse As Boolean
    ''' <summary>
    ''' Cache for BackgroundImages; there is no setter, so it is filled only by the getter.
    ''' </summary>
    Private _BackgroundImages As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
    Private _Created As Date
    Private _CreatedBy As Integer
    Private _LastEdited As Date
    Private _LastEditedBy As Integer
#End Region ' Private fields

#Region "Constructors"
    ''' <summary>
    ''' Friend, so callers outside this assembly get instances through Create, LoadById or FromXml.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region ' Constructors

#Region "Create"
    ''' <summary>
    ''' Throws before constructing if the provider is Nothing; the new theme has every field at its
    ''' type default, so its id is 0 until something assigns one.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As WebSiteTheme
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New WebSiteTheme(provider)
    End Function 'Create
#End Region ' Create

#Region "LoadById"
    Public Shared Function LoadById(ByVal provider As Provider, ByVal webSiteThemeId As Integer) As WebSiteTheme
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteTheme.LoadById(webSiteThemeId)
    End Function 'LoadById
#End Region ' LoadById

#Region "Properties"
    Public Property WebSiteThemeId() As Integer
      Get
        Return _WebSiteThemeId
      End Get
      Set(ByVal value As Integer)
        _WebSiteThemeId = value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property

    Public Property PopularId() As Integer
      Get
        Return _PopularId
      End Get
      Set(ByVal value As Integer)
        _PopularId = value
      End Set
    End Property

    ''' <summary>
    ''' Lazy link to the popular-theme record; changing PopularId after the first read does not
    ''' refresh it, and the setter replaces the cache without touching PopularId.
    ''' </summary>
    Public Property Popular() As WebSiteThemePopular
      Get
        If _Popular Is Nothing Then
          ' Loads by whatever PopularId holds at this moment, including 0 on a new theme.
          _Popular = WebSiteThemePopular.LoadById(Provider, PopularId)
        End If
        Return _Popular
      End Get
      Set(ByVal value As WebSiteThemePopular)
        _Popular = value
      End Set
    End Property

    Public Property InUse() As Boolean
      Get
        Return _InUse
      End Get
      Set(ByVal value As Boolean)
        _InUse = value
      End Set
    End Property

    Public ReadOnly Property BackgroundImages() As GartaNiaObjectList(Of WebSiteThemeBackgroundImage)
      Get
        If _BackgroundImages Is Nothing Then
          ' LoadByParentId returns Nothing when the id is 0, and Nothing is not a cached value, so
          ' an unsaved theme retries on every read until it has an id; after a non-Nothing load,
          ' the list is cached for the object's lifetime.
          _BackgroundImages = WebSiteThemeBackgroundImage.LoadByParentId(Provider, NodeType.WebSiteTheme, WebSiteThemeId)
        End If
        Return _BackgroundImages
      End Get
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
#End Region ' Properties

#Region "Reload"
    ''' <summary>
    ''' Empty override, so the cached Popular and BackgroundImages are not cleared by a reload.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub
#End Region ' Reload

#Region "ToXml"
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Only scalar fields are written; FromXml reads back exactly these nine attribute names.
      SetAttribute(element, "webSiteThemeId", WebSiteThemeId)
      SetAttribute(element, "name", Name)
      SetAttribute(element, "description", Description)
      SetAttribute(element, "popularId", PopularId)
      SetAttribute(element, "inUse", InUse)

      SetAttribute(element, "created", Created)
      SetAttribute(element, "createdBy", CreatedBy)
      SetAttribute(element, "lastEdited", LastEdited)
      SetAttribute(element, "lastEditedBy", LastEditedBy)

      Return element
    End Function
#End Region ' ToXml

#Region "FromXml"
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebSiteTheme
      ' The element name must equal the class name, "WebSiteTheme"; any other tag raises
      ' ArgumentException before any attribute is read.
      If currentElement.Name <> GetType(WebSiteTheme).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSiteTheme).Name, currentElement.Name))
      ' The new object starts with empty caches, so Popular and BackgroundImages load later
      ' through the provider passed here.
      Return New WebSiteTheme(provider) With
        {
          .WebSiteThemeId = GetInteger(currentElement, "webSiteThemeId"),
          .Name = GetString(currentElement, "name"),
          .Description = GetString(currentElement, "description"),
          .PopularId = GetInteger(currentElement, "popularId"),
          .InUse = GetBoolean(currentElement, "inUse"),
          .Created = GetDate(currentElement, "created"),
          .CreatedBy = GetInteger(currentElement, "createdBy"),
          .LastEdited = GetDate(currentElement, "lastEdited"),
          .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
        }
    End Function 'FromXml
#End Region ' FromXml

#Region "Load"
#Region "LoadAll"
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteTheme)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteTheme.LoadAll()
    End Function 'LoadAll
#End Region ' LoadAll

    Public Shared Function LoadByWebSiteThemeFontFamilyId(provider As Provider, webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of WebSiteTheme)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteTheme.LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId)
    End Function 'LoadByWebSiteThemeFontFamilyId
#End Region ' Load

#Region "Delete"
    Public Shared Sub Delete(ByVal provider As Provider, ByVal webSiteThemeId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.WebSiteTheme.Delete(webSiteThemeId)
    End Sub
#End Region ' Delete

#Region "Save"
    ''' <summary>
    ''' The Integer from the provider is returned to the caller but is not written back into
    ''' webSiteTheme.WebSiteThemeId here.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal webSiteTheme As WebSiteTheme) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteTheme.Save(webSiteTheme)
    End Function 'Save
#End Region ' Save

#Region "CheckName"
    ''' <summary>
    ''' Passes both the theme id and the name to the provider and returns its Boolean unchanged.
    ''' </summary>
    Public Shared Function CheckName(ByVal provider As Provider, ByVal webSiteThemeId As Integer, ByVal name As String) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.WebSiteTheme.CheckName(webSiteThemeId, name)
    End Function 'CheckName
#End Region ' CheckName
  End Class
End Namespace
