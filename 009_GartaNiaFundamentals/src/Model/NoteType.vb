' Holds a note type: a name, an optional icon, a default public-access value, a default subject
' and a modification policy that GetNoteModificationMessage reads for new notes. Shared methods
' reject a null provider and then delegate persistence and queries to provider.NoteType.
' LoadAllForCB prepends a "none" entry built by CreateDummyNoteType. The Icon is loaded lazily
' from IconId and cached until IconId changes. ToXml and FromXml round-trip the six stored fields.
Imports System.Xml

Namespace Model
  Public Class NoteType
    Inherits GartaNiaObject

#Region "Constructor"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Methods"

#Region "Factory"

    Public Shared Function Create(provider As Provider) As NoteType
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New NoteType(provider)
    End Function

    ''' <summary>
    ''' NoteTypeId 0 matches what Note.NoteType treats as "no type", so picking this entry leaves a
    ''' note without a loadable type. Access is set to AllUsers and the subject to empty.
    ''' </summary>
    Public Shared Function CreateDummyNoteType(provider As Provider) As NoteType
      Dim dummyNoteType = Create(provider)
      dummyNoteType.NoteTypeId = 0
      dummyNoteType.Name = Label.GetLabel("@custom_none")
      dummyNoteType.PublicAccess = Enums.PublicAccess.AllUsers
      dummyNoteType.DefaultSubject = String.Empty

      Return dummyNoteType
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' ID for the note type. Can be selected as profile for a note
    ''' </summary>
    Private _NoteTypeId As Integer
    Public Property NoteTypeId() As Integer
      Get
        Return _NoteTypeId
      End Get
      Set(ByVal value As Integer)
        _NoteTypeId = value
      End Set
    End Property

    Public Const NameMaxLength As Integer = 255
    ''' <summary>
    ''' Name of the note type.
    ''' </summary>
    Private _Name As String
    Public Property Name() As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Private _IconId As Integer
    Public Property IconId() As Integer
      Get
        Return _IconId
      End Get
      Set(value As Integer)
        ' Clearing the cached icon makes the next Icon read load the icon for the new id.
        _IconId = value
        _Icon = Nothing
      End Set
    End Property

    'used on note window
    Private _Icon As Icon.Icon
    ''' <summary>
    ''' Loads only when nothing is cached and IconId is positive, so an IconId of 0 gives Nothing.
    ''' If LoadById returns Nothing, a new blank Icon from Create is cached instead, so later reads
    ''' stop retrying. In that case Note.HasOwnImage still depends on that icon's Image16x16.
    ''' </summary>
    Public ReadOnly Property Icon() As Icon.Icon
      Get
        If _Icon Is Nothing AndAlso IconId > 0 Then

          _Icon = Global.GartaNia.Fundamentals.Model.Icon.Icon.LoadById(Provider, IconId, True)

          If _Icon Is Nothing Then
            _Icon = Global.GartaNia.Fundamentals.Model.Icon.Icon.Create(Provider)
          End If
        End If

        Return _Icon
      End Get
    End Property

    ''' <summary>
    ''' Gets or sets a value that specifies 
    ''' who have public access to the note(s).
    ''' </summary>
    Private _PublicAccess As Enums.PublicAccess = Enums.PublicAccess.AllUsers
    ''' <summary>
    ''' Starts at AllUsers, whereas a Note's own PublicAccess starts at None.
    ''' </summary>
    Public Property PublicAccess() As Enums.PublicAccess
      Get
        Return _PublicAccess
      End Get
      Set(ByVal value As Enums.PublicAccess)
        _PublicAccess = value
      End Set
    End Property


    Public Const DefaultSubjectMaxLength As Integer = 500
    Private _DefaultSubject As String
    Public Property DefaultSubject() As String
      Get
        Return _DefaultSubject
      End Get
      Set(ByVal value As String)
        _DefaultSubject = value
      End Set
    End Property

    ''' <summary>
    ''' Determines the number of hours the modification should be allowed.
    ''' </summary>
    Private _Modifications As Enums.NoteTypeModifications

    Public Property Modifications As Enums.NoteTypeModifications
      Get
        Return _Modifications
      End Get
      Set
        _Modifications = Value
      End Set
    End Property

#End Region

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(xmlElement, "noteTypeId", Me.NoteTypeId)
      SetAttribute(xmlElement, "name", Me.Name)
      SetAttribute(xmlElement, "iconId", Me.IconId)
      SetAttribute(xmlElement, "publicAccess", Me.PublicAccess)
      SetAttribute(xmlElement, "defaultSubject", Me.DefaultSubject)
      SetAttribute(xmlElement, "modifications", Me.Modifications)

      Return xmlElement
    End Function

    ''' <summary>
    ''' The element name must be "NoteType". All six attributes are read unconditionally. IconId
    ''' goes through its setter, which also clears the icon cache.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As NoteType
      If currentElement.Name <> GetType(NoteType).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(NoteType).Name, currentElement.Name))

      Dim newNoteType As New NoteType(provider)
      newNoteType.NoteTypeId = GetInteger(currentElement, "noteTypeId")
      newNoteType.Name = GetString(currentElement, "name")
      newNoteType.IconId = GetInteger(currentElement, "iconId")
      newNoteType.PublicAccess = CType(GetInteger(currentElement, "publicAccess"), Enums.PublicAccess)
      newNoteType.DefaultSubject = GetString(currentElement, "defaultSubject")
      newNoteType.Modifications = CType(GetInteger(currentElement, "modifications"), Enums.NoteTypeModifications)

      Return newNoteType
    End Function

    ''' <summary>
    ''' Stores the id returned by the provider back into NoteTypeId.
    ''' </summary>
    Public Function Save() As Integer
      Me.NoteTypeId = Save(Provider, Me)
      Return Me.NoteTypeId
    End Function

    Public Shared Function Save(provider As Provider, noteType As NoteType) As Integer
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteType.Save(noteType)
    End Function

    ''' <summary>
    ''' A non-positive id returns without doing anything and without checking the provider. Only a
    ''' positive id with a null provider throws.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, noteTypeId As Integer)
      If noteTypeId > 0 Then
        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

        provider.NoteType.Delete(noteTypeId)
      End If
    End Sub

    Public Shared Function InUse(provider As Provider, noteTypeId As Integer) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteType.InUse(noteTypeId)
    End Function

    Public Shared Function CheckName(provider As Provider, noteTypeId As Integer, name As String) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteType.CheckName(noteTypeId, name)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of NoteType)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteType.LoadAll()
    End Function

    Public Shared Function LoadById(provider As Provider, noteTypeId As Integer) As NoteType
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.NoteType.LoadById(noteTypeId)
    End Function

    ''' <summary>
    ''' LoadAll throws on a null provider before the dummy is built. A Nothing list becomes an empty
    ''' one, and the "none" dummy always goes to index 0. For example, three stored types yield four
    ''' entries with the dummy first.
    ''' </summary>
    Public Shared Function LoadAllForCB(provider As Provider) As GartaNiaObjectList(Of NoteType)
      Dim list = NoteType.LoadAll(provider)
      If (list Is Nothing) Then list = New GartaNiaObjectList(Of NoteType)

      list.Insert(0, CreateDummyNoteType(provider))

      Return list
    End Function

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Lets list controls display the name. The result is Nothing while Name is unset.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Me.Name
    End Function

#End Region

  End Class
End Namespace
