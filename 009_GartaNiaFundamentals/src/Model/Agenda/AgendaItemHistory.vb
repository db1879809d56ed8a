' Records one event in an agenda item's history: who took which action, when, and in which
' committee folder and meeting. MeetingStart and ActionDateTime are treated as UTC, and paired
' local-time properties convert on every read and write. Display properties are built from these
' values for showing in lists. Objects are made through Create or FromXml and bound to a provider
' at construction; Save writes through that provider, and LoadByAgendaItemId fetches an item's
' history. ToXml and FromXml write and read the same attribute names.
Imports System.Data.SqlTypes
Imports System.Xml
Imports Gartania.CommonEnums.Enums
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions.DateTime
Imports System.Globalization
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.Agenda
    Public Class AgendaItemHistory : Inherits GartaNiaObject

        ''' <summary>
        ''' The fixed pattern used by ActionDateTimeString puts day, month and year first with
        ''' dashes and a dot between minutes and seconds. For example, 14:07 plus 9 seconds renders
        ''' as 14:07.09 where the culture's time separator is a colon.
        ''' </summary>
        Private Const DATE_TIME_STRING_FORMAT As String = "dd-MM-yyyy HH:mm.ss"
        Private Const DATE_STRING_FORMAT As String = "dd-MM-yyyy"
        Private Const TIME_STRING_FORMAT As String = "HH:mm.ss"

        Private _AgendaItemHistoryId As Integer
        Private _AgendaItemId As Integer
        Private _CommitteeId As Integer
        Private _CommitteeName As String
        Private _FolderType As AgendaCommitteeChild
        Private _MeetingId As Integer
        Private _MeetingTitle As String
        Private _MeetingStart As Date
        Private _Status As AgendaMeetingStatus = AgendaMeetingStatus.NotDefined
        Private _UserId As Integer
        Private _UserName As String
        Private _ActionDateTime As Date

        ''' <summary>
        ''' Holds the enum's zero value until set.
        ''' </summary>
        Private _Action As AgendaItemHistoryAction = 0

        ''' <summary>
        ''' Friend, so code outside the assembly must use Create, which rejects a Nothing provider.
        ''' FromXml calls this constructor directly without that check.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(provider As Provider) As AgendaItemHistory
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return New AgendaItemHistory(provider)
        End Function

        Public Property AgendaItemHistoryId As Integer
            Get
                Return _AgendaItemHistoryId
            End Get
            Set(value As Integer)
                _AgendaItemHistoryId = value
            End Set
        End Property

        Public Property AgendaItemId As Integer
            Get
                Return _AgendaItemId
            End Get
            Set(value As Integer)
                _AgendaItemId = value
            End Set
        End Property

        Public Property CommitteeId As Integer
            Get
                Return _CommitteeId
            End Get
            Set(value As Integer)
                _CommitteeId = value
            End Set
        End Property

        Public Property CommitteeName As String
            Get
                Return _CommitteeName
            End Get
            Set(value As String)
                _CommitteeName = value
            End Set
        End Property

        Public Property FolderType As AgendaCommitteeChild
            Get
                Return _FolderType
            End Get
            Set(value As AgendaCommitteeChild)
                _FolderType = value
            End Set
        End Property

        ''' <summary>
        ''' Computed on each read from FolderType through AgendaCommitteeChildNode. It is not
        ''' serialized.
        ''' </summary>
        Public ReadOnly Property FolderName As String
            Get
                Return Nodes.AgendaCommitteeChildNode.GetAgendaCommitteeChildName(_FolderType)
            End Get
        End Property

        Public Property MeetingId As Integer
            Get
                Return _MeetingId
            End Get
            Set(value As Integer)
                _MeetingId = value
            End Set
        End Property

        Public Property MeetingTitle As String
            Get
                ' Never returns Nothing, so MeetingDisplayText and ToXml always get a string.
                If (_MeetingTitle Is Nothing) Then : _MeetingTitle = String.Empty : End If
                Return _MeetingTitle
            End Get
            Set(value As String)
                _MeetingTitle = value
            End Set
        End Property

        ''' <summary>
        ''' Gives the title alone, or the title, a line break and the local short date and time when
        ''' IsMeetingStartTimeFilled is True.
        ''' </summary>
        Public ReadOnly Property MeetingDisplayText As String
            Get
                Dim displayText As String
                If (Me.IsMeetingStartTimeFilled) Then
                    displayText = Me.MeetingTitle & vbCrLf & Me.MeetingStart_AsShortDateTimeString
                Else
                    displayText = Me.MeetingTitle
                End If
                Return displayText
            End Get
        End Property

        Public Property MeetingStart As Date
            Get
                Return _MeetingStart
            End Get
            Set(value As Date)
                _MeetingStart = value
            End Set
        End Property

        ''' <summary>
        ''' False for values at or below General.MIN_DATE, values IsEmptyDate reports as empty, or
        ''' values earlier than SqlDateTime.MinValue. An unset MeetingStart holds Date's default,
        ''' which is earlier than SqlDateTime.MinValue, so it never counts as filled.
        ''' </summary>
        Public ReadOnly Property IsMeetingStartTimeFilled As Boolean
            Get
                If (GartaNia.Fundamentals.General.MIN_DATE >= Me.MeetingStart) Then
                    Return False
                End If
                If (IsEmptyDate(Me.MeetingStart)) Then
                    Return False
                End If
                If (Me.MeetingStart < System.Data.SqlTypes.SqlDateTime.MinValue.Value) Then
                    Return False
                End If

                Return True
            End Get
        End Property

        ''' <summary>
        ''' Reads convert the stored UTC value to local time, and writes convert local time back to
        ''' UTC, so MeetingStart stays in UTC whichever property a caller uses.
        ''' </summary>
        Public Property MeetingStartLocalTime As Date
            Get
                ' System.DateTime.ToLocalTime treats an Unspecified kind as UTC and returns a Local kind
                ' unchanged.
                Return Me.MeetingStart.ToLocalTime
            End Get
            Set(value As Date)
                ' System.DateTime.ToUniversalTime treats an Unspecified kind as local time and passes a
                ' Utc kind through unchanged.
                Dim value_in_UTC = value.ToUniversalTime
                Me.MeetingStart = value_in_UTC
            End Set
        End Property

        Public ReadOnly Property MeetingStart_AsShortDateTimeString As String
            Get
                ' Joins the current culture's short date pattern and short time pattern with a
                ' space, so the text follows the user's regional settings, unlike
                ' ActionDateTimeString.
                Return Me.MeetingStartLocalTime.ToString(CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern)
            End Get
        End Property

        Public Property Status As AgendaMeetingStatus
            Get
                Return _Status
            End Get
            Set(value As AgendaMeetingStatus)
                _Status = value
            End Set
        End Property

        Public ReadOnly Property StatusName As String
            Get
                ' MeetingId 0 means no meeting is linked, so no status text is shown even when
                ' Status holds a value.
                If (Me.MeetingId = 0) Then
                    Return String.Empty
                End If

                Return AgendaMeetingConverter.StatusToString(Me.Status)
            End Get
        End Property

        Public Property UserId As Integer
            Get
                Return _UserId
            End Get
            Set(value As Integer)
                _UserId = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return _UserName
            End Get
            Set(value As String)
                _UserName = value
            End Set
        End Property

        Public Property ActionDateTime As Date
            Get
                Return _ActionDateTime
            End Get
            Set(value As Date)
                _ActionDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' Same UTC and local pairing as MeetingStartLocalTime, applied to ActionDateTime.
        ''' </summary>
        Public Property ActionDateTime_Local As Date
            Get
                Return ActionDateTime.ToLocalTime
            End Get
            Set(value As Date)
                Dim value_UTC = value.ToUniversalTime
                ActionDateTime = value_UTC
            End Set
        End Property

        Public ReadOnly Property ActionDateTimeString As String
            Get
                ' Always shown in local time with the fixed DATE_TIME_STRING_FORMAT pattern,
                ' whatever the culture's usual date order.
                Return ActionDateTime_Local.ToString(DATE_TIME_STRING_FORMAT)
            End Get
        End Property

        Public Property Action As AgendaItemHistoryAction
            Get
                Return _Action
            End Get
            Set(value As AgendaItemHistoryAction)
                _Action = value
            End Set
        End Property

        Public ReadOnly Property ActionString As String
            Get
                Return EnumValueToLabel.EnumValueToString(Me.Action)
            End Get
        End Property

        ''' <summary>
        ''' Writes the stored fields, with enums as their Integer values and dates as held. Derived
        ''' display properties such as FolderName, StatusName, ActionString and the local-time forms
        ''' are not written.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "agendaItemHistoryId", Me.AgendaItemHistoryId)
            SetAttribute(currentElement, "agendaItemId", Me.AgendaItemId)
            SetAttribute(currentElement, "committeeId", Me.CommitteeId)
            SetAttribute(currentElement, "committeeName", Me.CommitteeName)
            SetAttribute(currentElement, "folderType", CInt(Me.FolderType))
            SetAttribute(currentElement, "meetingId", Me.MeetingId)
            SetAttribute(currentElement, "status", CInt(Me.Status))
            SetAttribute(currentElement, "userId", Me.UserId)
            SetAttribute(currentElement, "userName", Me.UserName)
            SetAttribute(currentElement, "actionDateTime", Me.ActionDateTime)
            SetAttribute(currentElement, "meetingTitle", Me.MeetingTitle)
            SetAttribute(currentElement, "meetingStart", Me.MeetingStart)
            SetAttribute(currentElement, "action", CInt(Me.Action))

            Return currentElement
        End Function

        ''' <summary>
        ''' Throws ArgumentException when the element's name is not the class name, reporting the
        ''' expected and actual names. Otherwise it reads every attribute ToXml writes, converting
        ''' Integer values implicitly to the enum types without checking that they match a named
        ''' member.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As AgendaItemHistory
            If (currentElement.Name <> GetType(AgendaItemHistory).Name) Then
                Throw New ArgumentException(
                    String.Format(
                        "The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                        GetType(AgendaItemHistory).Name, currentElement.Name))
            End If

            Dim agendaItemHistory As New AgendaItemHistory(provider)

            With agendaItemHistory
                .AgendaItemHistoryId = GetInteger(currentElement, "agendaItemHistoryId")
                .AgendaItemId = GetInteger(currentElement, "agendaItemId")
                .CommitteeId = GetInteger(currentElement, "committeeId")
                .CommitteeName = GetString(currentElement, "committeeName")
                .FolderType = GetInteger(currentElement, "folderType")
                .MeetingId = GetInteger(currentElement, "meetingId")
                .Status = GetInteger(currentElement, "status")
                .UserId = GetInteger(currentElement, "userId")
                .UserName = GetString(currentElement, "userName")
                .ActionDateTime = GetDate(currentElement, "actionDateTime")
                .MeetingTitle = GetString(currentElement, "meetingTitle")
                .MeetingStart = GetDate(currentElement, "meetingStart")
                .Action = GetInteger(currentElement, "action")
            End With

            Return agendaItemHistory
        End Function

        ''' <summary>
        ''' Shadows the base Clone to return the typed object. DirectCast throws if the base returns
        ''' an object of another type.
        ''' </summary>
        Public Shadows Function Clone() As AgendaItemHistory
            Return DirectCast(MyBase.Clone, AgendaItemHistory)
        End Function

        ''' <summary>
        ''' Saves through the provider given at construction and writes the returned id back into
        ''' AgendaItemHistoryId, so the object carries that id after saving.
        ''' </summary>
        Public Function Save() As Integer
            Me.AgendaItemHistoryId = Me.Provider.AgendaItemHistory.Save(Me)

            Return Me.AgendaItemHistoryId
        End Function

        ''' <summary>
        ''' Unlike the instance Save, this returns the id without storing it on agendaItemHistory.
        ''' The caller must assign it if it is needed.
        ''' </summary>
        Public Shared Function Save(provider As Provider, agendaItemHistory As AgendaItemHistory) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemHistory.Save(agendaItemHistory)
        End Function

        ''' <summary>
        ''' Throws ArgumentNullException for a Nothing provider. Otherwise it returns the provider's
        ''' list of history entries for the given agenda item.
        ''' </summary>
        Public Shared Function LoadByAgendaItemId(provider As Provider, agendaItemId As Integer) As GartaNiaObjectList(Of AgendaItemHistory)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.AgendaItemHistory.LoadByAgendaItemId(agendaItemId)
        End Function

        ''' <summary>
        ''' Overrides the base Reload with an empty body, so calling it leaves the object as it is.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub
    End Class
End Namespace
