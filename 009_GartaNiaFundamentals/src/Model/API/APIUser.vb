' Models the link between a user and an API application, keyed by the pair UserId and
' ApplicationId, with a hashed key, a display name and domain/account strings. Only the ids, key
' and name fields travel through ToXml and FromXml; the Application object, IsNew, IsDeleted and
' the thumbnails live in memory only and come back unset after a round trip. CRUD calls forward to
' Provider.APIUser with that id pair. ThumbImage loads lazily through LinkedPicture, at most once
' per instance, guarded by a private flag.
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports System.Xml

Namespace Model.API
  Public Class APIUser
    Inherits GartaNiaObject

#Region " Constructors "

    ''' <summary>
    ''' Friend: outside code goes through Create, which throws on a Nothing provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As APIUser
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New APIUser(provider)
    End Function

#End Region

#Region " Private vars "

    Private _UserId As Integer
    Private _ApplicationId As Integer
    ''' <summary>
    ''' FromXml leaves this Nothing; only ApplicationId is serialized, so this object must be set
    ''' separately when it is needed.
    ''' </summary>
    Private _Application As APIApplication
    Private _HashedKey As String
    Private _UserDisplayName As String
    Private _Domain As String
    Private _Account As String
    Private _IsNew As Boolean
    Private _IsDeleted As Boolean
    Private _ThumbImageIsLoaded As Boolean
    Private _ThumbImage As Bitmap
    Private _ThumbImage_24x24 As Bitmap

#End Region

#Region " Public properties "

    Public Property UserId As Integer
      Get
        Return _UserId
      End Get
      Set(value As Integer)
        _UserId = value
      End Set
    End Property

    Public Property ApplicationId As Integer
      Get
        Return _ApplicationId
      End Get
      Set(value As Integer)
        _ApplicationId = value
      End Set
    End Property

    Public Property Application As APIApplication
      Get
        Return _Application
      End Get
      Set(value As APIApplication)
        _Application = value
      End Set
    End Property

    Public Property HashedKey As String
      Get
        Return _HashedKey
      End Get
      Set(value As String)
        _HashedKey = value
      End Set
    End Property

    Public Property UserDisplayName As String
      Get
        Return _UserDisplayName
      End Get
      Set(value As String)
        _UserDisplayName = value
      End Set
    End Property

    Public Property Domain As String
      Get
        Return _Domain
      End Get
      Set(value As String)
        _Domain = value
      End Set
    End Property

    Public Property Account As String
      Get
        Return _Account
      End Get
      Set(value As String)
        _Account = value
      End Set
    End Property

    Public Property IsNew As Boolean
      Get
        Return _IsNew
      End Get
      Set(value As Boolean)
        _IsNew = value
      End Set
    End Property

    Public Property IsDeleted As Boolean
      Get
        Return _IsDeleted
      End Get
      Set(value As Boolean)
        _IsDeleted = value
      End Set
    End Property

    ''' <summary>
    ''' Remembers that a load was attempted, so a Nothing thumbnail is not fetched again on every
    ''' read.
    ''' </summary>
    Private Property ThumbImageIsLoaded As Boolean
      Get
        Return _ThumbImageIsLoaded
      End Get
      Set(value As Boolean)
        _ThumbImageIsLoaded = value
      End Set
    End Property

    Public Property ThumbImage As Bitmap
      Get
        ' The flag is set before the fetch, so if GetThumbImage returns Nothing or throws, later
        ' reads return Nothing without retrying; assigning ThumbImage directly skips the fetch.
        If _ThumbImage Is Nothing AndAlso ThumbImageIsLoaded = False Then
          ThumbImageIsLoaded = True
          If Me.UserId = -3 Then
            _ThumbImage = LinkedPicture.GetThumbImage(Me.Provider, TableId.User, -3)
          Else
            _ThumbImage = LinkedPicture.GetThumbImage(Me.Provider, TableId.User, Me.UserId)
          End If
        End If
        Return _ThumbImage
      End Get
      Set(value As Bitmap)
        _ThumbImage = value
      End Set
    End Property

    ''' <summary>
    ''' Not filled lazily like ThumbImage; it holds only what a caller assigned.
    ''' </summary>
    Public Property ThumbImage_24x24 As Bitmap
      Get
        Return _ThumbImage_24x24
      End Get
      Set(value As Bitmap)
        _ThumbImage_24x24 = value
      End Set
    End Property

#End Region

#Region " Methods for XML serialization "

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentXmlElement As XmlElement = MyBase.ToXml(parentElement)

      ' These attribute names must stay in step with FromXml below.
      SetAttribute(currentXmlElement, "userId", Me.UserId)
      SetAttribute(currentXmlElement, "applicationId", Me.ApplicationId)
      SetAttribute(currentXmlElement, "hashedKey", Me.HashedKey)
      SetAttribute(currentXmlElement, "userDisplayName", Me.UserDisplayName)
      SetAttribute(currentXmlElement, "domain", Me.Domain)
      SetAttribute(currentXmlElement, "account", Me.Account)

      Return currentXmlElement
    End Function
    ''' <summary>
    ''' Builds an instance with the given provider and reads back exactly the six attributes that
    ''' ToXml writes.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As APIUser
      Dim currentObject As APIUser = New APIUser(provider)
      currentObject.UserId = GetInteger(currentElement, "userId")
      currentObject.ApplicationId = GetInteger(currentElement, "applicationId")
      currentObject.HashedKey = GetString(currentElement, "hashedKey")
      currentObject.UserDisplayName = GetString(currentElement, "userDisplayName")
      currentObject.Domain = GetString(currentElement, "domain")
      currentObject.Account = GetString(currentElement, "account")

      Return currentObject
    End Function

#End Region

#Region " CRUD-operations "

#Region " Create and Update "

    ''' <summary>
    ''' Unlike APIApplication.Save, no id is returned or written back; the key pair must already be
    ''' set on the object.
    ''' </summary>
    Public Sub Save()
      Me.Provider.APIUser.Save(Me)
    End Sub

#End Region

#Region " Delete "

    ''' <summary>
    ''' Deletes by the pair of keys, so UserId and ApplicationId must both be set; the object's own
    ''' provider is used.
    ''' </summary>
    Public Sub Delete()
      Me.Provider.APIUser.Delete(Me.UserId, Me.ApplicationId)
    End Sub

    Public Shared Sub Delete(provider As Provider, userId As Integer, applicationId As Integer)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      provider.APIUser.Delete(userId, applicationId)
    End Sub

#End Region

#Region " LoadById "

    Public Overloads Shared Function LoadByIdUserIdandApplicationId(provider As Provider, userId As Integer, applicationId As Integer) As APIUser
      ' Only userId 0 returns Nothing early, and it does so before the provider check; an
      ' applicationId of 0 is still passed on to the provider.
      If userId = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.APIUser.LoadByIdUserIdandApplicationId(userId, applicationId)
    End Function

#End Region

#Region " LoadAll "

    ''' <summary>
    ''' Rejects a Nothing provider, then returns whatever list Provider.APIUser.LoadAll yields.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of APIUser)
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return provider.APIUser.LoadAll()
    End Function

#End Region

#End Region

  End Class

End Namespace
