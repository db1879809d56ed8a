' Represents one agenda meeting as a tree node. The provider-only Create returns an empty node,
' while the meeting-based Create copies the meeting's id, title, committee, schedule, status, info
' and creation fields onto a new node and uses the meeting's own provider. StatusInt exposes the
' Status enum as a plain integer in both directions. ToXml appends the meeting fields as
' attributes to the element built by the base class.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Nodes
    Public Class AgendaMeetingNode

        Inherits AgendaNode

        ''' <summary>
        ''' Friend, so outside code must go through Create; NodeType is set after the base
        ''' constructor runs.
        ''' </summary>
        Friend Sub New(provider As Model.Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.AgendaMeeting
        End Sub

        ''' <summary>
        ''' A null provider fails at once with ArgumentNullException.
        ''' </summary>
        Public Overloads Shared Function Create(provider As Model.Provider) As AgendaMeetingNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AgendaMeetingNode(provider)
        End Function

        ''' <summary>
        ''' A null meeting returns Nothing instead of throwing, so callers must check the result. Id
        ''' comes from AgendaMeetingId and Name from Title.
        ''' </summary>
        Public Overloads Shared Function Create(agendaMeeting As Agenda.AgendaMeeting) As AgendaMeetingNode
            If agendaMeeting Is Nothing Then Return Nothing
            Dim newAgendaNode = New AgendaMeetingNode(agendaMeeting.Provider) With {
                .Id = agendaMeeting.AgendaMeetingId,
                .Name = agendaMeeting.Title,
                .AgendaCommitteeId = agendaMeeting.AgendaCommitteeId,
                .Location = agendaMeeting.Location,
                .Start = agendaMeeting.Start,
                .End = agendaMeeting.End,
                .Ended = agendaMeeting.Ended,
                .Status = agendaMeeting.Status,
                .Info = agendaMeeting.Info,
                .Responsible = agendaMeeting.Responsible,
                .Created = agendaMeeting.Created,
                .CreatedBy = agendaMeeting.CreatedBy
                }
            Return newAgendaNode
        End Function

        Public Property AgendaCommitteeId As Integer
        Public Property Location As String
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Ended As Date
        Public Property Info As String

        Public Property Responsible As Integer

        Public Property Status As AgendaMeetingStatus

        ''' <summary>
        ''' CType from Integer to the enum does no range check. For example, setting 99 stores 99 in
        ''' Status even if no member has that value, and reading StatusInt gives 99 back.
        ''' </summary>
        Public Property StatusInt As Integer
            Get
                Return CInt(Status)
            End Get
            Set(value As Integer)
                Status = CType(value, AgendaMeetingStatus)
            End Set
        End Property
        Public Property CreatedBy As Integer
        Public Property Created As Date

        ''' <summary>
        ''' Overrides the Agenda image inherited from AgendaNode, so meeting nodes show as folders.
        ''' </summary>
        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.Folder
            End Get
        End Property

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element = MyBase.ToXml(parentElement)
            SetAttribute(element, "agendaCommitteeId", Me.AgendaCommitteeId)
            SetAttribute(element, "location", Me.Location)
            SetAttribute(element, "start", Me.Start)
            SetAttribute(element, "end", Me.End)
            SetAttribute(element, "ended", Me.Ended)
            SetAttribute(element, "info", Me.Info)
            SetAttribute(element, "responsible", Me.Responsible)
            ' Status is written through CInt, so the attribute holds the same number that
            ' StatusInt returns.
            SetAttribute(element, "status", CInt(Me.Status))
            SetAttribute(element, "created", Me.Created)
            SetAttribute(element, "createdBy", Me.CreatedBy)

            Return element
        End Function

    End Class
End Namespace
