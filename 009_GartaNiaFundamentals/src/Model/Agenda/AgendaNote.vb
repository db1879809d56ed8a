' Represents a user's note attached to a parent node identified by ParentId and NodeType, with
' saving, deleting and loading delegated to the provider's AgendaNote store. Sharing is held as a
' comma-separated id string: setting SharedWithString clears both caches and parses it at once,
' SharedWith turns it into distinct ids, and SharedWithUsers loads a user for each id through the
' provider. Callers outside the assembly get instances only from Create, FromXml or LoadByParent,
' because the constructor is Friend. ToXml writes only the core fields, leaving out UserName and
' the sharing data.
Imports System.Xml

Namespace Model.Agenda
  Public Class AgendaNote
    Inherits GartaNiaObject

#Region " Private Members "
    Private _AgendaNoteId As Integer
    Private _UserId As Integer
    Private _ParentId As Integer
    Private _NodeType As Enums.NodeType
    Private _Edited As Date
    Private _Note As String
    Private _UserName As String
    Private _SharedWithString As String
    ''' <summary>
    ''' List of the user_ids of the users, the note is shared with
    ''' </summary>
    Private _SharedWith As New List(Of Integer)
    ''' <summary>
    ''' The list of users this note is shared with.
    ''' </summary>
    Private _SharedWithUsers As New GartaNiaObjectList(Of Users.User)
#End Region

#Region " Constructors "
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As AgendaNote
      ' Rejects a missing provider up front because the instance Save, Delete and SharedWithUsers
      ' all go through Me.Provider.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New AgendaNote(provider)
    End Function
#End Region

#Region " Public Properties "
    Public Property AgendaNoteId() As Integer
      Get
        Return _AgendaNoteId
      End Get
      Set(Value As Integer)
        _AgendaNoteId = Value
      End Set
    End Property


    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(Value As Integer)
        _UserId = Value
      End Set
    End Property


    Public Property ParentId() As Integer
      Get
        Return _ParentId
      End Get
      Set(Value As Integer)
        _ParentId = Value
      End Set
    End Property


    Public Property NodeType() As Enums.NodeType
      Get
        Return _NodeType
      End Get
      Set(Value As Enums.NodeType)
        _NodeType = Value
      End Set
    End Property


    Public Property Edited() As Date
      Get
        Return _Edited
      End Get
      Set(Value As Date)
        _Edited = Value
      End Set
    End Property


    Public Property Note() As String
      Get
        Return _Note
      End Get
      Set(Value As String)
        _Note = Value
      End Set
    End Property

    Public Property UserName As String
      Get
        Return _UserName
      End Get
      Set

        _UserName = value
      End Set
    End Property

    Public Property SharedWithString As String
      Get
        Return _SharedWithString
      End Get
      Set(value As String)
        _SharedWithString = value
        ' Both caches are dropped first so that lists built from an earlier string are not
        ' returned for the new one.
        _SharedWith = New List(Of Integer)
        _SharedWithUsers = New GartaNiaObjectList(Of Users.User)
        Try
          ' Parses immediately as a check. With "4,9,4" the id cache becomes [4, 9]. With "4,x",
          ' Integer.Parse throws, the string is cleared and the cache stays empty, so a malformed
          ' value is not kept.
          Dim temp1 = Me.SharedWith(True)
        Catch ex As Exception
          _SharedWithString = String.Empty
        End Try
      End Set
    End Property

    ''' <summary>
    ''' List of the user_ids of the users, the note is shared with
    ''' </summary>
    Default Public ReadOnly Property SharedWith(loadIfEmpty As Boolean) As List(Of Integer)
      Get
        ' An empty cache counts as not loaded; with loadIfEmpty False it is returned untouched
        ' without looking at SharedWithString. The cached list itself is returned, so a caller
        ' that changes it changes the note's ids.
        If _SharedWith.Count < 1 Then
          If Not loadIfEmpty Then Return _SharedWith
          If Not String.IsNullOrEmpty(Me.SharedWithString) Then
            ' Duplicates are removed, so "3,3,8" yields [3, 8]. A non-numeric or empty part, as in
            ' "3,,8", makes Integer.Parse throw out of this getter.
            _SharedWith = (From s In Me.SharedWithString.Split(",") Let c = Integer.Parse(s) Select c).Distinct.ToList
          End If
        End If
        Return _SharedWith
      End Get
    End Property

    ''' <summary>
    ''' Note: Loads the users based on SharedWithString
    ''' </summary>
    Public ReadOnly Property SharedWithUsers(loadIfEmpty As Boolean) As GartaNiaObjectList(Of Users.User)
      Get
        ' As with SharedWith, an empty list means not loaded, so if no user could be loaded, every
        ' later call with loadIfEmpty True queries the provider again.
        If _SharedWithUsers.Count < 1 Then
          If Not loadIfEmpty Then
            Return _SharedWithUsers
          End If
          For Each sw In Me.SharedWith(True)
            If Not _SharedWithUsers.Any(Function(s) s.UserId = sw) Then
              ' Each id costs one provider lookup. Ids for which no user is found are left out
              ' silently, so this list can be shorter than SharedWith.
              Dim u As Users.User = Users.User.LoadById(Me.Provider, sw, False, False)
              If u IsNot Nothing Then
                _SharedWithUsers.Add(u)
              End If
            End If
          Next
        End If
        Return _SharedWithUsers
      End Get
    End Property

#End Region

#Region " Public Methods "
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim elem = MyBase.ToXml(parentElement)
      SetAttribute(elem, "agendaNoteId", Me.AgendaNoteId)
      SetAttribute(elem, "userId", Me.UserId)
      SetAttribute(elem, "parentId", Me.ParentId)
      ' NodeType is written under the attribute name parentType, and FromXml reads it back from
      ' that same name.
      SetAttribute(elem, "parentType", CInt(Me.NodeType))
      SetAttribute(elem, "note", Me.Note)
      SetAttribute(elem, "edited", Me.Edited)

      Return elem
    End Function

    Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As AgendaNote
      ' The element passed must itself be named AgendaNote; passing its parent element throws
      ' here.
      If currentElement.Name <> GetType(AgendaNote).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AgendaNote).Name, currentElement.Name))
      End If

      Return New AgendaNote(provider) With {
        .AgendaNoteId = SerializableObject.GetInteger(currentElement, "agendaNoteId"),
        .UserId = SerializableObject.GetInteger(currentElement, "userId"),
        .ParentId = SerializableObject.GetInteger(currentElement, "parentId"),
        .NodeType = SerializableObject.GetInteger(currentElement, "parentType"),
        .Edited = SerializableObject.GetDate(currentElement, "edited"),
        .Note = SerializableObject.GetString(currentElement, "note")
      }

    End Function

    ''' <summary>
    ''' Returns the store's result without writing it into the passed note, whereas the instance
    ''' Save below assigns it to AgendaNoteId.
    ''' </summary>
    Public Shared Function Save(provider As Provider, AgendaNote As AgendaNote) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AgendaNote.Save(AgendaNote)
    End Function

    Public Function Save() As Integer
      Me.AgendaNoteId = Me.Provider.AgendaNote.Save(Me)
      Return Me.AgendaNoteId
    End Function

    Public Shared Sub Delete(provider As Provider, agendaNoteId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.AgendaNote.Delete(agendaNoteId)
    End Sub

    Public Sub Delete()
      ' A note whose AgendaNoteId is 0 or below is skipped without calling the provider; the
      ' shared Delete above has no such check.
      If Me.AgendaNoteId > 0 Then
        Me.Provider.AgendaNote.Delete(Me.AgendaNoteId)
      End If
    End Sub

    Public Shared Function LoadByParent(provider As Provider, parentId As Integer, parentType As Enums.NodeType) As GartaNiaObjectList(Of AgendaNote)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.AgendaNote.LoadByParent(parentId, parentType)
    End Function

#End Region

  End Class
End Namespace
