' Represents an API application record (id, active flag, name, key and created/edited audit
' fields) as a model object bound to a provider. Instances come from Create, FromXml or the
' provider's loaders. ToXml and FromXml mirror each other attribute by attribute, so renaming an
' attribute means changing both. Persistence is delegated: Save, Delete, LoadById and LoadAll all
' forward to Provider.APIApplication, and Save writes the id it gets back onto the object, so
' later Delete calls act on that id.
Imports System.Xml

Namespace Model.API
  Public Class APIApplication
    Inherits GartaNiaObject

#Region " Constructors "

    ''' <summary>
    ''' Friend, so outside code must go through Create, which rejects a Nothing provider; FromXml
    ''' calls this constructor directly and passes its provider unchecked.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As APIApplication
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New APIApplication(provider)
    End Function

#End Region


#Region " Private vars "

    Private _Id As Integer
    Private _IsActive As Boolean
    ''' <summary>
    ''' Length limit exposed to callers; the Name setter below stores values of any length without
    ''' checking it.
    ''' </summary>
    Public Const NameMaxLength As Integer = 20
    Private _Name As String
    ''' <summary>
    ''' Same for ApiKey: 50 is exposed, but the setter does not check it.
    ''' </summary>
    Public Const ApiKeyMaxLength As Integer = 50
    Private _ApiKey As String
    Private _CreatedBy As Integer
    Private _CreatedDate As Date
    Private _CreatedByName As String
    Private _LastEditedBy As Integer
    Private _LastEdited As Date
    Private _LastEditedByName As String

#End Region


#Region " Public properties "

    Public Property Id As Integer
      Get
        Return _Id
      End Get
      Set(value As Integer)
        _Id = value
      End Set
    End Property
    Public Property IsActive As Boolean
      Get
        Return _IsActive
      End Get
      Set(value As Boolean)
        _IsActive = value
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
    Public Property ApiKey As String
      Get
        Return _ApiKey
      End Get
      Set(value As String)
        _ApiKey = value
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
    Public Property CreatedDate As Date
      Get
        Return _CreatedDate
      End Get
      Set(value As Date)
        _CreatedDate = value
      End Set
    End Property
    Public Property CreatedByName As String
      Get
        Return _CreatedByName
      End Get
      Set(value As String)
        _CreatedByName = value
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
    Public Property LastEdited As Date
      Get
        Return _LastEdited
      End Get
      Set(value As Date)
        _LastEdited = value
      End Set
    End Property
    Public Property LastEditedByName As String
      Get
        Return _LastEditedByName
      End Get
      Set(value As String)
        _LastEditedByName = value
      End Set
    End Property

#End Region

#Region " Methods for XML serialization "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentXmlElement As XmlElement = MyBase.ToXml(parentElement)

      ' The attribute name is "Id" with a capital letter, unlike the others; FromXml reads the
      ' same spelling, so both must change together.
      SetAttribute(currentXmlElement, "Id", Me.Id)
      SetAttribute(currentXmlElement, "isActive", Me.IsActive)
      SetAttribute(currentXmlElement, "name", Me.Name)
      SetAttribute(currentXmlElement, "apiKey", Me.ApiKey)
      SetAttribute(currentXmlElement, "createdBy", Me.CreatedBy)
      SetAttribute(currentXmlElement, "createdDate", Me.CreatedDate)
      SetAttribute(currentXmlElement, "createdByName", Me.CreatedByName)
      SetAttribute(currentXmlElement, "lastEditedBy", Me.LastEditedBy)
      SetAttribute(currentXmlElement, "lastEdited", Me.LastEdited)
      SetAttribute(currentXmlElement, "lastEditedByName", Me.LastEditedByName)

      Return currentXmlElement
    End Function
    ''' <summary>
    ''' Shadows, not Overrides: a call made through a GartaNiaObject reference reaches the base
    ''' FromXml, not this one. Each attribute is read back under the name ToXml wrote.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As APIApplication
      Dim currentObject As APIApplication = New APIApplication(provider)
      currentObject.Id = GetInteger(currentElement, "Id")
      currentObject.IsActive = GetBoolean(currentElement, "isActive")
      currentObject.Name = GetString(currentElement, "name")
      currentObject.ApiKey = GetString(currentElement, "apiKey")
      currentObject.CreatedBy = GetInteger(currentElement, "createdBy")
      currentObject.CreatedDate = GetDate(currentElement, "createdDate")
      currentObject.CreatedByName = GetString(currentElement, "createdByName")
      currentObject.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
      currentObject.LastEdited = GetDate(currentElement, "lastEdited")
      currentObject.LastEditedByName = GetString(currentElement, "lastEditedByName")

      Return currentObject
    End Function

#End Region

#Region " CRUD-operations "

#Region " Create and Update "

    ''' <summary>
    ''' The provider returns the stored id, which is copied onto Id and then returned; e.g. a new
    ''' object with Id 0 that comes back with 42 will later be deleted by id 42.
    ''' </summary>
    Public Function Save() As Integer
      Me.Id = Me.Provider.APIApplication.Save(Me)
      Return Me.Id
    End Function

#End Region

#Region " Delete "

    ''' <summary>
    ''' Uses the object's own provider and current Id, so on an object that was never saved or
    ''' loaded it passes the field default 0.
    ''' </summary>
    Public Sub Delete()
      Me.Provider.APIApplication.Delete(Me.Id)
    End Sub

    Public Shared Sub Delete(provider As Provider, Id As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.APIApplication.Delete(Id)
    End Sub

#End Region

#Region " LoadById "

    Public Shared Function LoadById(provider As Provider, Id As Integer) As APIApplication
      ' Id 0 returns Nothing before the provider is checked, so LoadById(Nothing, 0) returns
      ' Nothing instead of throwing.
      If Id = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.APIApplication.LoadById(Id)
    End Function

#End Region

#Region " LoadAll "

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of APIApplication)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.APIApplication.LoadAll()
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Shadows the base Clone to give a typed result; CType throws InvalidCastException if the base
    ''' copy is not an APIApplication.
    ''' </summary>
    Public Shadows Function Clone() As APIApplication
      Return CType(MyBase.Clone(), APIApplication)
    End Function


  End Class

End Namespace
