' Represents one icon folder record with an id, a name and a parent id. Every load, save, delete,
' name check and usage check goes to the IconFolder member of a Provider, either the one held by
' the instance or the one passed to a shared method. The constructor is Friend, so outside code
' gets instances through Create, FromXml or the provider's load calls. ToXml writes the same three
' attributes that FromXml reads back, so an element written by ToXml round-trips. Save is where
' the instance takes its key from storage, so a later Delete on the same instance targets that
' key.
Namespace Model.Icon
Public Class IconFolder
  Inherits GartaNiaObject

#Region " Private fields "
  ''' <summary>
  ''' Key of the record; it stays 0 until FromXml, the setter or a Save that returns a non-zero
  ''' value sets it.
  ''' </summary>
  Private _IconFolderId As Integer
#End Region

#Region " Constants "
  ''' <summary>
  ''' Limit on Name length, made public for callers to check against.
  ''' </summary>
  Public Const NameMaxLength As Integer = 50
#End Region

#Region " Private fields "
  Private _Name As String
  ''' <summary>
  ''' Id of the containing folder, the same kind of value passed to LoadByParentId and CheckName.
  ''' </summary>
  Private _ParentId As Integer
#End Region

#Region " Constructors "
  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub
#End Region

#Region " Create "
  ''' <summary>
  ''' Because the constructor is Friend, this is the public way to get a blank instance, and all its
  ''' fields start at their defaults.
  ''' </summary>
  Public Shared Function Create(ByVal provider As Provider) As IconFolder
    Return New IconFolder(provider)
  End Function
#End Region

#Region " Reload "
  ''' <summary>
  ''' Does nothing: the properties keep their current values and no provider call is made.
  ''' </summary>
  Public Overrides Sub Reload()
  End Sub
#End Region

#Region " Properties "
  ''' <summary>
  ''' IconFolderId (primary key)
  ''' </summary>
  Public Property IconFolderId() As Integer
    Get
      Return _IconFolderId
    End Get
    Set(ByVal value As Integer)
      _IconFolderId = value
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

  Public Property ParentId() As Integer
    Get
      Return _ParentId
    End Get
    Set(ByVal value As Integer)
      _ParentId = value
    End Set
  End Property
#End Region

#Region " Save "
  ''' <summary>
  ''' Saves the icon folder through the data provider.
  ''' </summary>
  ''' <returns>The provider's result; a non-zero value is stored as IconFolderId</returns>
  Public Overloads Function Save() As Integer
    ' The provider receives the whole object, and its return value is read as the key. Example: a
    ' result of 42 sets IconFolderId to 42, while 0 leaves the current id unchanged and is still
    ' returned to the caller.
    Dim results As Integer = Me.Provider.IconFolder.Save(Me)
    If results <> 0 Then
      IconFolderId = results
    End If
    Return results
  End Function
#End Region

#Region " Delete "
  ''' <summary>
  ''' Deletes by id without loading an object first; a Nothing provider throws before any call is
  ''' made.
  ''' </summary>
  Public Overloads Shared Sub Delete(ByVal provider As Provider, ByVal iconFolderId As Integer)
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    provider.IconFolder.Delete(iconFolderId)
  End Sub

  Public Overloads Sub Delete()
    ' Uses the instance's current key, so on an object that was never saved, loaded or given an id
    ' it passes 0.
    Me.Provider.IconFolder.Delete(IconFolderId)
  End Sub

#End Region

#Region " Serialization "
  ''' <summary>
  ''' A shared factory method to instantiate an object of the type
  ''' </summary>
  ''' <param name="provider">Data source provider</param>
  ''' <param name="currentElement">The element containing the XML</param>
  ''' <returns>An instance of this class</returns>
  ''' <remarks>Because the class constructor is declared as Friend, this shared factory method provides an API for creating new objects based on XML data</remarks>
  Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As IconFolder
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    ' The element must be named after this class, so only tags named IconFolder are accepted; any
    ' other tag raises ArgumentException before any attribute is read.
    If currentElement.Name <> GetType(IconFolder).Name Then
      Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(IconFolder).Name, currentElement.Name))
    End If
    ' These attribute names must match the ones written in ToXml for a round trip to restore the
    ' same values.
    Dim iconFolder As New IconFolder(provider) With
    {
    .IconFolderId = GetInteger(currentElement, "iconFolderId"),
    .Name = GetString(currentElement, "name"),
    .ParentId = GetInteger(currentElement, "parentId")
    }
    Return iconFolder
  End Function

  Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
    ' The base class returns the element made under parentElement; this override only adds the
    ' three attributes that FromXml reads.
    Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
    SetAttribute(currentElement, "iconFolderId", IconFolderId)
    SetAttribute(currentElement, "name", Name)
    SetAttribute(currentElement, "parentId", ParentId)
    Return currentElement
  End Function

#End Region

#Region " Other methods "
  ''' <summary>
  ''' Passes the candidate name together with the folder's own id and its parent id; the Boolean
  ''' comes straight from the provider.
  ''' </summary>
  Public Shared Function CheckName(ByVal provider As Provider, ByVal iconFolderId As Integer, ByVal name As String, ByVal parentId As Integer) As Boolean
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return provider.IconFolder.CheckName(iconFolderId, name, parentId)
  End Function

  Public Shared Function InUse(ByVal provider As Provider, ByVal iconFolderId As Integer) As Boolean
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return provider.IconFolder.InUse(iconFolderId)
  End Function

  ''' <summary>
  ''' The load methods return the provider's result unchanged, so what comes back for an unknown id
  ''' is decided by the provider.
  ''' </summary>
  Public Overloads Shared Function LoadByParentId(provider As Provider, parentId As Integer) As GartaNiaObjectList(Of IconFolder)
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return provider.IconFolder.LoadByParentId(parentId)
  End Function

  Public Overloads Shared Function LoadById(provider As Provider, iconFolderId As Integer) As IconFolder
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return provider.IconFolder.LoadById(iconFolderId)
  End Function

#End Region

End Class

End Namespace
