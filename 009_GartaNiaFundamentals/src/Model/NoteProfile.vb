' Holds a note profile: an id, a name and text lists of user names and user groups, plus an in-use
' flag. Shared methods reject a null provider and then delegate loading, saving, deleting, name
' checks and visibility checks to provider.NoteProfile. ToXml and FromXml round-trip every field
' except Position.
Imports System.Xml

Namespace Model
  Public Class NoteProfile
    Inherits GartaNiaObject

#Region "Constructor"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

    ''' <summary>
    ''' Public constructor for building a profile with a known id and name without going through
    ''' Create.
    ''' </summary>
    Public Sub New(ByVal provider As Provider, ByVal id As Integer, ByVal name As String)
      MyBase.New(provider)
      Me.Id = id
      Me.Name = name
    End Sub

#End Region

#Region "Properties"

    Private _Id As Integer
    Public Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal value As Integer)
        _Id = value
      End Set
    End Property

    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Private _Position As Integer
    Public Property Position() As Integer
      Get
        Return _Position
      End Get
      Set(value As Integer)
        _Position = value
      End Set
    End Property

    Private _UserNames As String
    ''' <summary>
    ''' The setter turns Nothing or "" into String.Empty. The getter still returns Nothing until a
    ''' value has been assigned.
    ''' </summary>
    Public Property UserNames() As String
      Get
        Return _UserNames
      End Get
      Set(ByVal value As String)
        If String.IsNullOrEmpty(value) Then
          value = String.Empty
        End If
        _UserNames = value
      End Set
    End Property

    Private _UserGroups As String
    ''' <summary>
    ''' Same normalisation as UserNames: a null or empty value is stored as String.Empty.
    ''' </summary>
    Public Property UserGroups() As String
      Get
        Return _UserGroups
      End Get
      Set(ByVal value As String)
        If String.IsNullOrEmpty(value) Then
          value = String.Empty
        End If
        _UserGroups = value
      End Set
    End Property

    Private _InUse As Boolean
    Public Property InUse() As Boolean
      Get
        Return _InUse
      End Get
      Set(ByVal value As Boolean)
        _InUse = value
      End Set
    End Property

#End Region

#Region "Methods"

#Region "Factory"

    Public Shared Function Create(provider As Provider) As NoteProfile
      ' A null provider raises ArgumentException here, not ArgumentNullException.
      If provider Is Nothing Then Throw New ArgumentException("provider")

      Return New NoteProfile(provider)
    End Function

    Public Shared Function CreateDummyNoteProfile(provider As Provider) As NoteProfile
      Dim dummyProfile = Create(provider)
      dummyProfile.Id = 0
      dummyProfile.Name = Label.GetLabel("@custom_none")

      Return dummyProfile
    End Function

#End Region

#Region "Data-handling"

    ''' <summary>
    ''' A Nothing result from the provider is replaced by an empty list, so callers can iterate the
    ''' result without a null check.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of NoteProfile)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Dim profiles = provider.NoteProfile.LoadAll()
      If (profiles Is Nothing) Then profiles = New GartaNiaObjectList(Of NoteProfile)

      Return profiles
    End Function

    ''' <summary>
    ''' Empty override: calling Reload leaves every field unchanged.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    Public Overloads Function Clone() As NoteProfile
      Return DirectCast(MyBase.Clone(), NoteProfile)
    End Function

    ''' <summary>
    ''' Position is not written, so it is lost on an XML round trip.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim xmlElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(xmlElement, "id", Me.Id)
      SetAttribute(xmlElement, "name", Me.Name)
      SetAttribute(xmlElement, "userGroups", Me.UserGroups)
      SetAttribute(xmlElement, "userNames", Me.UserNames)
      SetAttribute(xmlElement, "inUse", Me.InUse)

      Return xmlElement
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal noteProfileId As Integer, ByVal name As String) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.NoteProfile.CheckName(noteProfileId, name)
    End Function

    ''' <summary>
    ''' The element name must be "NoteProfile". Every attribute is read unconditionally. UserGroups
    ''' and UserNames pass through their setters, so an empty value ends up as String.Empty.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As NoteProfile
      If currentElement.Name <> GetType(NoteProfile).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(NoteProfile).Name, currentElement.Name))

      Dim newProfile As New NoteProfile(provider)
      newProfile.Id = GetInteger(currentElement, "id")
      newProfile.Name = GetString(currentElement, "name")
      newProfile.UserGroups = GetString(currentElement, "userGroups")
      newProfile.UserNames = GetString(currentElement, "userNames")
      newProfile.InUse = GetBoolean(currentElement, "inUse")

      Return newProfile
    End Function

    ''' <summary>
    ''' The id range check runs before the provider null check, so a non-positive id throws even
    ''' when the provider is null.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, noteProfileId As Integer)
      If noteProfileId <= 0 Then Throw New ArgumentOutOfRangeException("NoteProfileId", "NoteProfileId must be greater than 0.")

      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      provider.NoteProfile.Delete(noteProfileId)
    End Sub

    Public Shared Function Save(provider As Provider, noteProfile As NoteProfile) As Integer
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteProfile.Save(noteProfile)
    End Function

    Public Shared Function UserCanSeeProfile(provider As Provider, noteProfileId As Integer, userId As Integer) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteProfile.UserCanSeeProfile(noteProfileId, userId)
    End Function

#End Region

#End Region

  End Class
End Namespace
