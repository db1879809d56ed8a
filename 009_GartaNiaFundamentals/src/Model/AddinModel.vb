' Members of the model that the Office add-in (014/015) calls and no file holds. Written from
' their callers, only the members they use.
Namespace Model.Users
    Partial Public Class User
        ''' <summary>The read-only folder of the user's home directory (where documents opened for reading go).</summary>
        Public ReadOnly Property HomeDirectoryReadOnly As String
            Get
                Return Functions.IO.Path.GartaNiaReadOnly(Me)
            End Get
        End Property

        ''' <summary>The account with its domain ("corp\svc"); the account alone without a domain.</summary>
        Public ReadOnly Property UserDomainAndAccount As String
            Get
                If String.IsNullOrEmpty(Domain) Then Return Account
                Return Domain & "\" & Account
            End Get
        End Property
    End Class
End Namespace

Namespace Model
    Partial Public Class Document
        ''' <summary>
        ''' The function a user needs to edit this document as an agenda item (its folder, owner,
        ''' ad-hoc type and meeting status decide, see GetAgendaFunctionToCheckUserCanEditItem);
        ''' NotDefined when the document is no agenda item.
        ''' </summary>
        Public ReadOnly Property Agenda_FunctionToCheckUserCanEditItem As Enums.Function
            Get
                Dim item As Agenda.AgendaItem = AgendaItem(True)
                If item Is Nothing Then Return Enums.Function.NotDefined
                Dim meeting As Agenda.AgendaMeeting = item.Meeting(True)
                Dim meetingStatus As Agenda.AgendaMeetingStatus = If(meeting Is Nothing, Agenda.AgendaMeetingStatus.MeetingCreated, meeting.Status)
                Return GetAgendaFunctionToCheckUserCanEditItem(IsDocumentOwnAgendaItem(item, CreatedBy, Provider), item.FolderType,
                                                               item.AgendaItemType = Enums.AgendaItemType.AdHoc, meetingStatus, item.AgendaItemType)
            End Get
        End Property
    End Class
End Namespace

Namespace Model.Providers.WebService
    Partial Public NotInheritable Class Provider
        ''' <summary>This provider itself (read inside a With block on the provider).</summary>
        Public Function Self() As Provider
            Return Me
        End Function
    End Class
End Namespace
