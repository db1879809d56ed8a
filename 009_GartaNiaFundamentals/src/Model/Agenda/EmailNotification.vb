' Describes a mail notice to one user about a document of one type published for a meeting,
' written in the given Language. The meeting and user are fetched lazily through parameterized
' properties and cached. SubjectMessage builds the subject from AgendaDocumentTypeString, the
' meeting title and MeetingStart_AsShortDateTimeString, and all of them read the same cached
' meeting. Only the ids, document type and language round-trip through XML.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Namespace Model.Agenda

    Public Class EmailNotification
        Inherits GartaNiaObject

#Region "Constructor"

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"


        Public Property Id() As Integer
        Public Property MeetingId() As Integer
        Public Property UserId() As Integer

        Public Property PublishedDocumentType() As Enums.NodeType
        Public Property Language() As Integer

#End Region

#Region "Navigation"
        Private _AgendaMeeting As AgendaMeeting
        ''' <summary>
        ''' Default parameterized property. Me(True) loads the meeting by MeetingId on first use and
        ''' caches it, while Me(False) only returns what is cached. The result is Nothing when
        ''' MeetingId is not positive or the lookup found nothing.
        ''' </summary>
        Default Public Property AgendaMeeting(loadIfNotLoaded As Boolean) As AgendaMeeting
            Get
                If _AgendaMeeting Is Nothing AndAlso loadIfNotLoaded AndAlso MeetingId > 0 Then
                    _AgendaMeeting = Global.GartaNia.Fundamentals.Model.Agenda.AgendaMeeting.LoadById(Provider, MeetingId, False)
                End If
                Return _AgendaMeeting
            End Get
            Set(value As AgendaMeeting)
                _AgendaMeeting = value
            End Set
        End Property

        Private _User As Users.UserInformation
        ''' <summary>
        ''' Uses the same lazy pattern as the meeting: it loads by UserId only when loadIfNotLoaded
        ''' is True, UserId is positive and nothing is cached yet.
        ''' </summary>
        Public Property User(loadIfNotLoaded As Boolean) As Users.UserInformation
            Get
                If _User Is Nothing AndAlso loadIfNotLoaded AndAlso UserId > 0 Then
                    _User = Users.UserInformation.LoadById(Provider, UserId)
                End If
                Return _User
            End Get
            Set(value As Users.UserInformation)
                _User = value
            End Set
        End Property
#End Region

#Region "Calculated Property"

        ''' <summary>
        ''' Gives the localized name of the document type in Language. Any type other than agenda,
        ''' appendix or minutes gives an empty string.
        ''' </summary>
        Public ReadOnly Property AgendaDocumentTypeString As String
            Get
                Select Case PublishedDocumentType
                    Case Enums.NodeType.AgendaAgenda
                        Return Label.GetLabel("@Agenda_Label", Language)
                    Case Enums.NodeType.AgendaAppendix
                        Return Label.GetLabel("@Agenda_Appendix", Language)
                    Case Enums.NodeType.AgendaMinutes
                        Return Label.GetLabel("@agenda_minutes", Language)
                    Case Else
                        Return String.Empty
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Chooses among four label templates. Minutes use the ...AreAvailable keys and other types
        ''' the ...IsAvailable keys; the XYZ forms add the start time when one exists. Example: for
        ''' minutes with a filled start, the arguments are the type label, the meeting title and the
        ''' short date string. If no meeting can be loaded, the result stays empty.
        ''' </summary>
        Public ReadOnly Property SubjectMessage As String
            Get
                Dim result As String = String.Empty

                If AgendaMeeting(loadIfNotLoaded:=True) IsNot Nothing Then
                    If PublishedDocumentType = Enums.NodeType.AgendaMinutes Then

                        If String.IsNullOrEmpty(MeetingStart_AsShortDateTimeString) Then
                            result = Label.GetLabel("@Agenda_XYAreAvailable",
                                                    Language,
                                                    AgendaDocumentTypeString,
                                                    AgendaMeeting(loadIfNotLoaded:=True).Title)
                        Else
                            result = Label.GetLabel("@Agenda_XYZAreAvailable",
                                                    Language,
                                                    AgendaDocumentTypeString,
                                                    AgendaMeeting(loadIfNotLoaded:=True).Title,
                                                    MeetingStart_AsShortDateTimeString)
                        End If

                    Else

                        If String.IsNullOrEmpty(MeetingStart_AsShortDateTimeString) Then
                            result = Label.GetLabel("@Agenda_XYIsAvailable",
                                                    Language,
                                                    AgendaDocumentTypeString,
                                                    AgendaMeeting(loadIfNotLoaded:=True).Title)
                        Else
                            result = Label.GetLabel("@Agenda_XYZIsAvailable",
                                                    Language,
                                                    AgendaDocumentTypeString,
                                                    AgendaMeeting(loadIfNotLoaded:=True).Title,
                                                    MeetingStart_AsShortDateTimeString)
                        End If

                    End If
                End If

                Return result
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing when the meeting is missing or its start is not filled. Otherwise it
        ''' returns Start passed through ToLocalTime, which treats a DateTime of Unspecified kind as
        ''' UTC.
        ''' </summary>
        Public ReadOnly Property MeetingStartLocalTime As Date?
            Get
                If AgendaMeeting(loadIfNotLoaded:=True) Is Nothing OrElse Not AgendaMeeting(loadIfNotLoaded:=True).IsStartDateFilled Then
                    Return Nothing
                Else
                    Return AgendaMeeting(loadIfNotLoaded:=True).Start.ToLocalTime()
                End If
            End Get
        End Property
        ''' <summary>
        ''' SubjectMessage checks this string for null or empty to decide between the XY and XYZ
        ''' templates.
        ''' </summary>
        Public ReadOnly Property MeetingStart_AsShortDateTimeString As String
            Get
                Return GetShortDateTimeString(MeetingStartLocalTime)
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Currently Reload of sub-object is not supported.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region "Shared Methods"

        Public Shared Function Create(ByVal provider As Provider) As EmailNotification
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New EmailNotification(provider)
        End Function

#End Region

#Region "XML"

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "id", Me.Id)
            SetAttribute(currentElement, "meetingId", Me.MeetingId)
            SetAttribute(currentElement, "userId", Me.UserId)
            ' The document type is stored as its integer and cast back in FromXml, so NodeType
            ' values must stay stable for stored XML.
            SetAttribute(currentElement, "publishedDocumentType", CInt(Me.PublishedDocumentType))
            SetAttribute(currentElement, "language", Me.Language)

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As EmailNotification

            ' Requires an exact, case-sensitive match of the tag against the class name.
            If Not currentElement.Name = GetType(EmailNotification).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(EmailNotification).Name, currentElement.Name))
            End If

            ' The navigation caches start empty, so a deserialized object loads its meeting and
            ' user on first access with loadIfNotLoaded True.
            Return New EmailNotification(provider) With {
                .Id = SerializableObject.GetInteger(currentElement, "id"),
                .MeetingId = SerializableObject.GetInteger(currentElement, "meetingId"),
                .UserId = SerializableObject.GetInteger(currentElement, "userId"),
                .PublishedDocumentType = CType(SerializableObject.GetInteger(currentElement, "publishedDocumentType"), Enums.NodeType),
                .Language = SerializableObject.GetInteger(currentElement, "language")
            }

        End Function

#End Region

    End Class

End Namespace
