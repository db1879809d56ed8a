' Holds one participant of an agenda meeting: a record identified by TableId and RecordId, with
' its function, attendance status and the meeting it belongs to. New members come from Create or
' FromXml, and storage goes through shared methods that check the provider and then forward to
' provider.AgendaMeetingMember. ToXml and FromXml write and read the same nine attributes, so a
' member can round-trip through XML without its images or Tag. MemberThumbnail builds an image
' from the provider on first read and keeps it in the object.
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports System.Drawing
Imports System.Xml

Namespace Model.Agenda

  Public Class AgendaMeetingMember
    Inherits GartaNiaObject

    Public Const AGENDA_MEMBER_GUEST_FUNCTION_ID As Integer = 3

#Region " Properties "

    Private _Id As Integer
    Public Property Id() As Integer
      Get
        Return _Id
      End Get
      Set(ByVal value As Integer)
        _Id = value
      End Set
    End Property

    Private _RecordId As Integer
    Public Property RecordId() As Integer
      Get
        Return _RecordId
      End Get
      Set(ByVal value As Integer)
        _RecordId = value
      End Set
    End Property

    Private _TableId As GartaNia.Fundamentals.Enums.TableId
    Public Property TableId() As GartaNia.Fundamentals.Enums.TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Enums.TableId)
        _TableId = value
      End Set
    End Property

    Private _FunctionId As Integer
    Public Property FunctionId() As Integer
      Get
        Return _FunctionId
      End Get
      Set(ByVal value As Integer)
        _FunctionId = value
      End Set
    End Property

    Private _Status As AgendaMeetingMemberStatus
    Public Property Status() As AgendaMeetingMemberStatus
      Get
        Return _Status
      End Get
      Set(ByVal value As AgendaMeetingMemberStatus)
        _Status = value
      End Set
    End Property

    ''' <summary>
    ''' Gives an integer view of the same backing field as Status. The setter casts without
    ''' checking, so an integer that matches no enum member is stored as it is.
    ''' </summary>
    Public Property StatusAsInt() As Integer
      Get
        Return CInt(Status)
      End Get
      Set(ByVal value As Integer)
        _Status = CType(value, AgendaMeetingMemberStatus)
      End Set
    End Property

    Private _MeetingId As Integer
    Public Property MeetingId() As Integer
      Get
        Return _MeetingId
      End Get
      Set(ByVal value As Integer)
        _MeetingId = value
      End Set
    End Property

    Private _MemberName As String
    Public Property MemberName() As String
      Get
        Return _MemberName
      End Get
      Set(ByVal value As String)
        _MemberName = value
      End Set
    End Property

    Private _ContactIconId As Integer
    Public Property ContactIconId() As Integer
      Get
        Return _ContactIconId
      End Get
      Set(ByVal value As Integer)
        _ContactIconId = value
      End Set
    End Property

    ''' <summary>
    ''' Caches whichever image MemberThumbnail built first.
    ''' </summary>
    Private _LinkedImage As Image
    ''' <summary>
    ''' Chooses the image source by TableId: the linked picture thumbnail for a user, the 32x32 icon
    ''' for a contact, and Nothing for any other table. Once an image is cached it is returned as
    ''' is, so changing TableId, RecordId or ContactIconId afterwards does not refresh it.
    ''' </summary>
    Public ReadOnly Property MemberThumbnail() As Image
      Get
        If (TableId = Enums.TableId.User) Then
          If (_LinkedImage Is Nothing) Then
            ' If the provider returns no thumbnail, the cache stays Nothing, and the next read
            ' queries the provider again.
            _LinkedImage = LinkedPicture.GetThumbImage(Provider, Enums.TableId.User, RecordId)
            Return _LinkedImage
          Else
            Return _LinkedImage
          End If
        ElseIf (TableId = 7) Then ' Contact
          If (_LinkedImage Is Nothing) Then

            Dim iconData As Icon.Icon = Nothing
            ' Looks up an icon only for a positive ContactIconId, passing the provider cast to the
            ' database Provider type. A zero or negative id, or a lookup that returns Nothing,
            ' falls through to the icon created below.
            If (iconData Is Nothing AndAlso ContactIconId > 0) Then
              iconData = Icon.Icon.LoadById(TryCast(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider), ContactIconId, True)
            End If

            If (iconData Is Nothing) Then
              ' Creates a fallback icon from the provider, so a contact without a usable
              ' ContactIconId still gets an image.
              iconData = Icon.Icon.Create(Provider)
            End If

            _LinkedImage = iconData.Image32x32
            Return _LinkedImage
          Else
            Return _LinkedImage
          End If
        End If

        Return Nothing
      End Get
    End Property

    Private _ThumbnailSmall As Image
    Public Property ThumbnailSmall() As Image
      Get
        Return _ThumbnailSmall
      End Get
      Set(ByVal value As Image)
        _ThumbnailSmall = value
      End Set
    End Property

    ''' <summary>
    ''' IsPresent, IsAbsent and IsAplogies all read Status. Their setters act only on True, so
    ''' setting IsPresent to False leaves Status unchanged, and among them the last True assignment
    ''' wins.
    ''' </summary>
    Public Property IsPresent() As Boolean
      Get
        Return Status = AgendaMeetingMemberStatus.Present
      End Get
      Set(ByVal value As Boolean)
        If (value = True) Then
          Status = AgendaMeetingMemberStatus.Present
        End If
      End Set
    End Property

    Public Property IsAbsent() As Boolean
      Get
        Return Status = AgendaMeetingMemberStatus.Absent
      End Get
      Set(ByVal value As Boolean)
        If (value = True) Then
          Status = AgendaMeetingMemberStatus.Absent
        End If
      End Set
    End Property

    Public Property IsAplogies() As Boolean
      Get
        Return Status = AgendaMeetingMemberStatus.Apologies
      End Get
      Set(ByVal value As Boolean)
        If (value = True) Then
          Status = AgendaMeetingMemberStatus.Apologies
        End If
      End Set
    End Property

    Private _Tag As Boolean
    Public Property Tag() As Boolean
      Get
        Return _Tag
      End Get
      Set(ByVal value As Boolean)
        _Tag = value
      End Set
    End Property

    Private _IsEdited As Boolean
    Public Property IsEdited() As Boolean
      Get
        Return _IsEdited
      End Get
      Set(ByVal value As Boolean)
        _IsEdited = value
      End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Declared Friend, so code outside the assembly obtains members through Create, which rejects
    ''' a null provider, or through FromXml.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Methods "

    Public Overloads Function Clone() As AgendaMeetingMember
      Return CType(MyBase.Clone(), AgendaMeetingMember)
    End Function

    Public Shared Function Create(ByVal provider As Provider) As AgendaMeetingMember
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New AgendaMeetingMember(provider)
    End Function


    ''' <summary>
    ''' Adds this member's fields as attributes to the element returned by the base ToXml. TableId
    ''' and Status are written as integers; MemberThumbnail, ThumbnailSmall and Tag are not written.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim element As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(element, "id", Id)
      SetAttribute(element, "recordId", RecordId)
      SetAttribute(element, "tableId", CInt(TableId))
      SetAttribute(element, "functionId", FunctionId)
      SetAttribute(element, "status", CInt(Status))
      SetAttribute(element, "meetingId", MeetingId)
      SetAttribute(element, "memberName", MemberName)
      SetAttribute(element, "contactIconId", ContactIconId)
      SetAttribute(element, "isEdited", IsEdited)

      Return element
    End Function

    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As AgendaMeetingMember
      ' The element name must equal the class name AgendaMeetingMember; otherwise an
      ' ArgumentException names both the expected and the actual tag.
      If (currentElement.Name <> GetType(AgendaMeetingMember).Name) Then
        Throw New ArgumentException( _
            String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", _
            GetType(AgendaMeetingMember).Name, currentElement.Name))
      End If

      Dim member As New AgendaMeetingMember(provider)

      member.Id = GetInteger(currentElement, "id")
      member.RecordId = GetInteger(currentElement, "recordId")
      ' Casts the stored integers back to the enums without checking, mirroring the integer form
      ' that ToXml writes.
      member.TableId = CType(GetInteger(currentElement, "tableId"), GartaNia.Fundamentals.Enums.TableId)
      member.FunctionId = GetInteger(currentElement, "functionId")
      member.Status = CType(GetInteger(currentElement, "status"), AgendaMeetingMemberStatus)
      member.MeetingId = GetInteger(currentElement, "meetingId")
      member.MemberName = GetString(currentElement, "memberName")
      member.ContactIconId = GetInteger(currentElement, "contactIconId")
      member.IsEdited = GetBoolean(currentElement, "isEdited")

      Return member
    End Function

    ''' <summary>
    ''' Returns whatever integer the provider's save returns. A missing provider raises
    ''' ArgumentException here, whereas Create raises ArgumentNullException.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal member As AgendaMeetingMember) As Integer
      If provider Is Nothing Then
        Throw New ArgumentException("provider is nothing")
      End If
      Return provider.AgendaMeetingMember.Save(member)
    End Function

    ''' <summary>
    ''' A Nothing list is ignored before the provider is checked, so a call with no list does
    ''' nothing even when the provider is Nothing. Otherwise the whole list is passed to the
    ''' provider together with meetingId.
    ''' </summary>
    Public Shared Sub SaveList(ByVal provider As Provider, ByVal meetingId As Integer, ByVal membersList As GartaNiaObjectList(Of AgendaMeetingMember))
      If membersList IsNot Nothing Then
        If provider Is Nothing Then
          Throw New ArgumentException("provider is nothing")
        End If
        provider.AgendaMeetingMember.SaveList(meetingId, membersList)
      End If
    End Sub

    Public Shared Function LoadByMeetingId(ByVal provider As Provider, ByVal meetingId As Integer) As GartaNiaObjectList(Of AgendaMeetingMember)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is nothing")
      End If
      Return provider.AgendaMeetingMember.LoadByMeetingId(meetingId)
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal memberId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentException("provider is nothing")
      End If
      provider.AgendaMeetingMember.Delete(memberId)
    End Sub

#End Region

  End Class

End Namespace
