' Holds one note attached to a record, identified by a table id and a record id, with creation and
' edit audit fields kept in UTC and local-time wrappers around them. The shared factory, load,
' save and delete methods reject a null provider and then hand the work to provider.Note, so
' persistence always goes through the provider the caller passes in. ToXml and FromXml round-trip
' the fields as attributes, and FromXml reads the later fields only when their attributes are
' present. The note type is loaded lazily from NoteTypeId and cached until NoteTypeId changes. The
' edit-window rules compare ModifyUntil with the current UTC time.
Imports System.Xml
Imports System.Data.SqlTypes


Namespace Model
  Public Class Note
    Inherits GartaNiaObject

#Region "Constructor"

    ''' <summary>
    ''' Friend, so outside callers must go through Create, which checks the provider for null. This
    ''' constructor and FromXml pass the provider to the base class without that check.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)

    End Sub

#End Region

#Region "Methods"

#Region "Factory"

    ''' <summary>
    ''' Returns an unsaved note whose Id is still the Integer default 0. GetNoteModificationMessage
    ''' treats any Id of 0 or below as a new note.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As Note
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New Note(provider)
    End Function

#End Region

    ''' <summary>
    ''' Delegates to provider.Note.LoadList for the notes attached to the record given by tableId
    ''' and recordId, passing skipLogging through unchanged.
    ''' </summary>
    Public Shared Function LoadList(provider As Provider, tableId As Enums.TableId, recordId As Integer, Optional skipLogging As Boolean = False) As GartaNiaObjectList(Of Note)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.Note.LoadList(tableId, recordId, skipLogging)
    End Function

    Public Shared Function LoadById(provider As Provider, Id As Integer) As Note
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.Note.LoadById(Id)
    End Function

#Region "Properties"

    ''' <summary>
    ''' Gets or sets the Id of the note.
    ''' </summary>
    Private _Id As Integer
    Public Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal value As Integer)
        _Id = value
      End Set
    End Property

    Private _TableId As Enums.TableId
    Public Property TableId() As Enums.TableId
      Get
        Return _TableId
      End Get
      Set(value As Enums.TableId)
        _TableId = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Id of the record this note attached to.
    ''' </summary>
    Private _RecordId As Integer
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets the type of the note.
    ''' </summary>
    Private _Type As Enums.NoteType
    Public Property Type() As Enums.NoteType
      Get
        Return _Type
      End Get
      Set(ByVal value As Enums.NoteType)
        _Type = value
      End Set
    End Property


    ''' <summary>
    ''' Gets or sets the date when the note was created.
    ''' Universal time.
    ''' </summary>
    Private _Created As Date
    ''' <summary>
    ''' The Created_LocalTime wrapper converts this value, so callers that work in local time should
    ''' set that wrapper rather than this property.
    ''' </summary>
    Public Property Created() As Date
      Get
        Return _Created
      End Get
      Set(ByVal value As Date)
        _Created = value
      End Set
    End Property

    ''' <summary>
    ''' The getter uses ToLocalTime, which treats a Date of Kind Unspecified as UTC. The setter uses
    ''' ToUniversalTime, which treats Unspecified as local time. Setting and then reading back in
    ''' local time therefore round-trips the value.
    ''' </summary>
    Public Property Created_LocalTime() As Date
      Get
        Return Me.Created.ToLocalTime
      End Get
      Set(value As Date)
        Me.Created = value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Id of the user who created the note.
    ''' </summary>
    Private _CreatedBy As Integer
    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Private _CreatedByLoginName As String
    Public Property CreatedByLoginName() As String
      Get
        Return _CreatedByLoginName
      End Get
      Set(value As String)
        _CreatedByLoginName = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the date when the note was modified.
    ''' Universal time.
    ''' </summary>
    Private _Edited As Date
    Public Property Edited() As Date
      Get
        Return _Edited
      End Get
      Set(ByVal value As Date)
        _Edited = value
      End Set
    End Property

    ''' <summary>
    ''' Same conversion pair as Created_LocalTime, applied to the UTC Edited value.
    ''' </summary>
    Public Property Edited_LocalTime() As Date
      Get
        Return Me.Edited.ToLocalTime
      End Get
      Set(value As Date)
        Me.Edited = value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Id of the user who modified the note.
    ''' </summary>
    Private _EditedBy As Integer
    Public Property EditedBy() As Integer
      Get
        Return _EditedBy
      End Get
      Set(ByVal value As Integer)
        _EditedBy = value
      End Set
    End Property

    Private _EditedByLoginName As String
    Public Property EditedByLoginName() As String
      Get
        Return _EditedByLoginName
      End Get
      Set(value As String)
        _EditedByLoginName = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the subject of the note.
    ''' </summary>
    Public Const SubjectMaxLength As Integer = 500
    Private _Subject As String
    Public Property Subject() As String
      Get
        Return _Subject
      End Get
      Set(ByVal value As String)
        _Subject = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the body of the note.
    ''' </summary>
    Private _Body As String
    Public Property Body() As String
      Get
        Return _Body
      End Get
      Set(ByVal value As String)
        _Body = value
      End Set
    End Property


    ''' <summary>
    ''' Gets the string representation of the type of the note.
    ''' </summary>
    ReadOnly Property TypeLabel() As String
      Get
        ' The result is a label key, not translated text. For any _Type other than Private, Public
        ' or ReadOnly, no case assigns labelName and the getter returns Nothing.
        Dim labelName As String

        Select Case _Type
          Case Enums.NoteType.Private
            labelName = "@Note_Personal"
          Case Enums.NoteType.Public
            labelName = "@Note_Public"
          Case Enums.NoteType.ReadOnly
            labelName = "@Note_ReadOnly"
        End Select

        Return labelName

      End Get
    End Property

    ''' <summary>
    ''' Gets or sets the id of the note profile of the note.
    ''' </summary>
    Private _NoteProfileId As Integer
    Public Property NoteProfileId() As Integer
      Get
        Return _NoteProfileId
      End Get
      Set(ByVal value As Integer)
        _NoteProfileId = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the name of the note profile of the note.
    ''' </summary>
    Private _NoteProfileName As String
    Public Property NoteProfileName() As String
      Get
        Return _NoteProfileName
      End Get
      Set(ByVal value As String)
        _NoteProfileName = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that specifies 
    ''' who have public access to the note.
    ''' </summary>
    Private _PublicAccess As Enums.PublicAccess = Enums.PublicAccess.None
    ''' <summary>
    ''' Starts at None, whereas NoteType.PublicAccess starts at AllUsers.
    ''' </summary>
    Public Property PublicAccess() As Enums.PublicAccess
      Get
        Return _PublicAccess
      End Get
      Set(value As Enums.PublicAccess)
        _PublicAccess = value
      End Set
    End Property

    ''' <summary>
    ''' Gets or sets the status of public access.
    ''' Contains the number of groups and
    ''' users who have public access to the note.
    ''' </summary>
    Private _PublicAccessStatus As Integer
    Public Property PublicAccessStatus() As Integer
      Get
        Return _PublicAccessStatus
      End Get
      Set(ByVal value As Integer)
        _PublicAccessStatus = value
      End Set
    End Property

    Private _Tag As Object
    Public Property Tag As Object
      Get
        Return _Tag
      End Get
      Set
        _Tag = Value
      End Set
    End Property

    Private _NoteTypeId As Integer

    ''' <summary>
    ''' Clearing the cached _NoteType makes the next NoteType read reload the type for the new id,
    ''' rather than returning the previous type.
    ''' </summary>
    Public Property NoteTypeId() As Integer
      Get
        Return _NoteTypeId
      End Get
      Set
        _NoteTypeId = Value
        _NoteType = Nothing
      End Set
    End Property

    Private _NoteType As NoteType

    ''' <summary>
    ''' Loads through the provider only when nothing is cached and NoteTypeId is positive. An id of
    ''' 0 or less yields Nothing. If LoadById returns Nothing, the cache stays empty and every later
    ''' read tries the load again.
    ''' </summary>
    Public ReadOnly Property NoteType() As NoteType
      Get
        If _NoteType Is Nothing AndAlso Me.NoteTypeId > 0 Then
          _NoteType = Global.GartaNia.Fundamentals.Model.NoteType.LoadById(Provider, Me.NoteTypeId)
        End If
        Return _NoteType
      End Get
    End Property

    ''' <summary>
    ''' Reading NoteType here may trigger a provider load. The result is True only when the type,
    ''' its Icon and its 16x16 image are all present. The image is boxed with CObj so that IsNot can
    ''' compare it with Nothing.
    ''' </summary>
    Public ReadOnly Property HasOwnImage As Boolean
      Get
        Return (Me.NoteType IsNot Nothing AndAlso Me.NoteType.Icon IsNot Nothing AndAlso CObj(Me.NoteType.Icon.Image16x16) IsNot Nothing)
      End Get
    End Property

    ''' <summary>
    ''' Defaults to today's local midnight, which has Kind Local, so Occurrence_Local returns it
    ''' unchanged until a value is assigned.
    ''' </summary>
    Private _Occurrence As DateTime = DateTime.Today
    Public Property Occurrence As DateTime
      Get
        Return _Occurrence
      End Get
      Set
        _Occurrence = Value
      End Set
    End Property

    ''' <summary>
    ''' The setter writes the field directly instead of going through the Occurrence setter, with
    ''' the same result.
    ''' </summary>
    Public Property Occurrence_Local As DateTime
      Get
        Return Me.Occurrence.ToLocalTime
      End Get
      Set
        _Occurrence = Value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Treated as UTC. CanModify and GetNoteModificationMessage compare it with Date.UtcNow, and
    ''' count it as a limit only when it is later than SqlDateTime.MinValue.
    ''' </summary>
    Public Property ModifyUntil As Date

    ''' <summary>
    ''' Within this class it is only copied to and from XML. No rule here reads it.
    ''' </summary>
    Public Property ModifyUntil_ServerLocal As DateTime

    Public Property ModifyUntil_Local As Date
      Get
        Return Me.ModifyUntil.ToLocalTime
      End Get
      Set
        Me.ModifyUntil = Value.ToUniversalTime
      End Set
    End Property

    ''' <summary>
    ''' Determines the number of hours the modification should be allowed.
    ''' </summary>
    Public Property Modifications As Enums.NoteTypeModifications

#End Region

    ''' <summary>
    ''' This only determines for client-side validation whether the current user can change the note or not - meant to prevent the server from confirming it anyway  when it cannot be saved.
    ''' </summary>
    Public Shared Function CanModify(note As Note) As Boolean
      ' Modification is refused only when ModifyUntil is later than SqlDateTime.MinValue and not
      ' after the current UTC time. For example, a limit one minute in the past gives False and
      ' one a minute ahead gives True. A note argument of Nothing fails when its ModifyUntil is
      ' read.
      Dim canModifier As Boolean = True

      If note.ModifyUntil > SqlDateTime.MinValue AndAlso note.ModifyUntil <= Date.UtcNow Then
        canModifier = False
      End If

      Return canModifier
    End Function

    ''' <summary>
    ''' Gets message for UI notice.
    ''' </summary>
    Public Shared Function GetNoteModificationMessage(note As Note) As String
      ' Returns an empty string when the note or its NoteType is Nothing. Reading note.NoteType
      ' may load it through the provider.
      Dim message As String = String.Empty

      If note IsNot Nothing AndAlso note.NoteType IsNot Nothing Then
        ' A saved note (Id > 0) is judged by its own ModifyUntil and Modifications. A new note is
        ' judged by the policy on its NoteType.
        If note.Id > 0 Then
          ' A saved note without a limit later than SqlDateTime.MinValue gets no message.
          If note.ModifyUntil > SqlDateTime.MinValue Then
            'check new first, so that if the limit is suddenly exceeded due to system setting change, it would least affect the existing users
            If note.ModifyUntil > Date.UtcNow Then
              ' For the Today policy no end time is shown. For any other policy, the local end
              ' time is formatted with "g", which gives the short date plus the short time.
              If note.Modifications = Enums.NoteTypeModifications.Today Then
                message = Label.GetLabel("@Note_CanModifyToday")
              Else
                message = Label.GetLabel("@Note_CanModifyTillX", note.ModifyUntil_Local.ToString("g"))
              End If
            Else
              message = Label.GetLabel("@Note_CannotModify")
            End If
          End If

        Else
          ' Uses NoteType.Modifications, not note.Modifications, because a new note has no limit
          ' of its own yet. None and any value not listed leave the message empty.
          Select Case note.NoteType.Modifications

            Case Enums.NoteTypeModifications.None
              message = String.Empty

            Case Enums.NoteTypeModifications.NoModify
              message = Label.GetLabel("@Note_WillNotAbleModify")

            Case Enums.NoteTypeModifications.OneHour
              message = Label.GetLabel("@Note_CanModifyWithinOneHour")

            Case Enums.NoteTypeModifications.TwoHours
              message = Label.GetLabel("@Note_CanModifyWihinTwoHours")

            Case Enums.NoteTypeModifications.FourHours
              message = Label.GetLabel("@Note_CanModifyWithinFourHours")

            Case Enums.NoteTypeModifications.Today
              message = Label.GetLabel("@Note_CanModifyToday")

            Case Enums.NoteTypeModifications.TwentyFourHours
              message = Label.GetLabel("@Note_CanModifyWithin24Hours")

            Case Enums.NoteTypeModifications.FourtyEightHours
              message = Label.GetLabel("@Note_CanModifyWithin48Hours")

            Case Enums.NoteTypeModifications.SeventyTwoHours
              message = Label.GetLabel("@Note_CanModifyWithin72Hours")

          End Select
        End If

      End If

      Return message
    End Function

#Region "Clone"

    ''' <summary>
    ''' Narrows the base-class clone to Note with DirectCast.
    ''' </summary>
    Public Overloads Function Clone() As Note
      Return DirectCast(MyBase.Clone(), Note)
    End Function

#End Region

#Region "Serializable"

    ''' <summary>
    ''' Attribute names here must match those read in FromXml exactly, including case, as in
    ''' "noteProfileId". TypeLabel, NoteType, HasOwnImage, Tag and the local-time wrappers are not
    ''' written.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim noteElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(noteElement, "id", Me.Id)
      SetAttribute(noteElement, "tableid", Me.TableId)
      SetAttribute(noteElement, "recordid", Me.RecordId)
      SetAttribute(noteElement, "type", Me.Type)
      SetAttribute(noteElement, "created", Me.Created)
      SetAttribute(noteElement, "edited", Me.Edited)
      SetAttribute(noteElement, "createdby", Me.CreatedBy)
      SetAttribute(noteElement, "editedby", Me.EditedBy)
      SetAttribute(noteElement, "createdbyloginname", Me.CreatedByLoginName)
      SetAttribute(noteElement, "editedbyloginname", Me.EditedByLoginName)
      SetAttribute(noteElement, "subject", Me.Subject)
      SetAttribute(noteElement, "body", Me.Body)
      SetAttribute(noteElement, "noteProfileId", Me.NoteProfileId)
      SetAttribute(noteElement, "noteProfileName", Me.NoteProfileName)
      SetAttribute(noteElement, "publicAccess", Me.PublicAccess)
      SetAttribute(noteElement, "publicAccessStatus", Me.PublicAccessStatus)
      SetAttribute(noteElement, "noteTypeId", Me.NoteTypeId)
      SetAttribute(noteElement, "occurrence", Me.Occurrence)
      SetAttribute(noteElement, "modifyUntil", Me.ModifyUntil)
      SetAttribute(noteElement, "modifyUntil_ServerLocal", Me.ModifyUntil_ServerLocal)
      SetAttribute(noteElement, "modifications", Me.Modifications)

      Return noteElement
    End Function

    ''' <summary>
    ''' The element name must equal the class name "Note", otherwise an ArgumentException is thrown.
    ''' The attributes from id to noteProfileName are read unconditionally. The rest are read only
    ''' when present, so a missing attribute leaves the constructor default, such as PublicAccess
    ''' None or Occurrence set to today.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Note
      If currentElement.Name <> GetType(Note).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Note).Name, currentElement.Name))

      Dim newNote As New Note(provider)

      newNote.Id = GetInteger(currentElement, "id")
      newNote.TableId = CType(GetInteger(currentElement, "tableid"), Enums.TableId)
      newNote.RecordId = GetInteger(currentElement, "recordid")
      newNote.Type = CType(GetInteger(currentElement, "type"), Enums.NoteType)
      newNote.Created = GetDate(currentElement, "created")
      newNote.Edited = GetDate(currentElement, "edited")
      newNote.CreatedBy = GetInteger(currentElement, "createdby")
      newNote.EditedBy = GetInteger(currentElement, "editedby")
      newNote.CreatedByLoginName = GetString(currentElement, "createdbyloginname")
      newNote.EditedByLoginName = GetString(currentElement, "editedbyloginname")
      newNote.Subject = GetString(currentElement, "subject")
      newNote.Body = GetString(currentElement, "body")
      newNote.NoteProfileId = GetInteger(currentElement, "noteProfileId")
      newNote.NoteProfileName = GetString(currentElement, "noteProfileName")
      If currentElement.HasAttribute("publicAccess") Then newNote.PublicAccess = CType(GetInteger(currentElement, "publicAccess"), Enums.PublicAccess)
      If currentElement.HasAttribute("publicAccessStatus") Then newNote.PublicAccessStatus = GetInteger(currentElement, "publicAccessStatus")
      If currentElement.HasAttribute("noteTypeId") Then newNote.NoteTypeId = GetInteger(currentElement, "noteTypeId")
      If currentElement.HasAttribute("occurrence") Then newNote.Occurrence = GetDate(currentElement, "occurrence")
      If currentElement.HasAttribute("modifyUntil") Then newNote.ModifyUntil = GetDate(currentElement, "modifyUntil")
      If currentElement.HasAttribute("modifyUntil_ServerLocal") Then newNote.ModifyUntil_ServerLocal = GetDate(currentElement, "modifyUntil_ServerLocal")
      If currentElement.HasAttribute("modifications") Then newNote.Modifications = CType(GetInteger(currentElement, "modifications"), Enums.NoteTypeModifications)

      Return newNote
    End Function

#End Region

#Region "Data support"

    ''' <summary>
    ''' The Id check runs before the provider check, so a note with Id 0 throws
    ''' ArgumentOutOfRangeException even when the provider is null. A note argument of Nothing fails
    ''' at that first check.
    ''' </summary>
    Public Shared Sub Delete(provider As Provider, note As Note)
      If note.Id <= 0 Then Throw New ArgumentOutOfRangeException("NoteId", "NoteId must be greater than 0.")
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      provider.Note.Delete(note)
    End Sub

    ''' <summary>
    ''' Returns whatever provider.Note.Save returns. The instance Save below stores that value as
    ''' the note's Id.
    ''' </summary>
    Public Shared Function Save(provider As Provider, note As Note) As Integer
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

      Return provider.Note.Save(note)
    End Function

    ''' <summary>
    ''' After this call the object carries the id returned by the provider, so a new note stops
    ''' counting as new in GetNoteModificationMessage.
    ''' </summary>
    Public Function Save() As Integer
      Me.Id = Save(Provider, Me)
      Return Me.Id
    End Function

    ''' <summary>
    ''' A web-service provider is cloned into a temporary provider that is disposed in Finally. Any
    ''' other provider is used directly and left open for the caller.
    ''' </summary>
    Public Shared Function HasNotes(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Boolean
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Dim tempProvider As Provider = Nothing

      'if the caller has provided a webservice provider, copy the callers Url property value to a temporary provider
      If TypeOf (provider) Is Providers.WebService.Provider Then
        tempProvider = CType(CType(provider, Providers.WebService.Provider).Clone, Provider)
      Else
        tempProvider = provider
      End If

      Dim noteExists As Boolean = False

      Try
        ' If cloning produced Nothing, the query falls back to the caller's own provider.
        If tempProvider IsNot Nothing Then
          noteExists = tempProvider.Note.HasNotes(recordId, tableId)
        Else
          noteExists = provider.Note.HasNotes(recordId, tableId)
        End If
      Finally
        ' Disposes only a separate clone, never the caller's provider, so the caller can keep
        ' using it after this call.
        If tempProvider IsNot Nothing AndAlso tempProvider IsNot provider Then
          tempProvider.Dispose()
        End If
        tempProvider = Nothing
      End Try

      Return noteExists

    End Function

    ''' <summary>
    ''' Delegates to provider.Note.GetCount, passing userId along with the record and table
    ''' identifiers.
    ''' </summary>
    Public Shared Function GetCount(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal userId As Integer) As Integer
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return provider.Note.GetCount(recordId, tableId, userId)
    End Function

#End Region

#End Region

  End Class

End Namespace
