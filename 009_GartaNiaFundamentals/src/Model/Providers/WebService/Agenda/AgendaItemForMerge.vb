' Fetches agenda items and agenda attachments prepared for merging by calling a remote service
' through the provider given to the constructor. Each loader follows the same path: build a
' Request, add named parameters, call Execute with its own operation number, then either return a
' new empty list or turn the response XML into a typed GartaNiaObjectList. The item loaders are
' keyed by meeting and agenda type. The attachment loaders are keyed by agenda item, except the
' last, which is keyed by meeting and agenda type. The loaders share no state beyond the provider,
' and no call depends on an earlier one.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers


Namespace Model.Providers.Webservice.Agenda

    ''' <summary>
    ''' Merge loaders. Every method here returns an empty list, never Nothing, when the server
    ''' returns null.
    ''' </summary>
    Public Class AgendaItemForMerge : Inherits Model.Providers.Agenda.AgendaItemForMerge

        Sub New(ByVal provider As WebService.Provider)
            ' Hands the provider to the base class. WebServiceProvider later reads it back through
            ' the inherited Provider property.
            MyBase.new(provider)
        End Sub

        ''' <summary>
        ''' Holds because the constructor only accepts a WebService.Provider.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                ' CType throws InvalidCastException if the stored provider is of another type, so
                ' a loader would fail before sending any request rather than return an empty list.
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Only this loader sends loadForExternalPublish. The sorted variants below carry no such
        ''' flag.
        ''' </summary>
        Public Overrides Function Load(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType, ByVal loadAttachments As Boolean, ByVal loadForExternalPublish As Boolean) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            ' A new request is built on each call, so parameters from one load do not carry over
            ' to the next.
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' agendaType is sent as its integer value. Changing AgendaItemType numbering changes
            ' the request.
            request.Parameters.Add("agendaType", CInt(agendaType))
            request.Parameters.Add("loadAttachments", loadAttachments)
            ' The booleans are added unchanged, unlike agendaType, which is converted to an
            ' integer first.
            request.Parameters.Add("loadForExternalPublish", loadForExternalPublish)

            ' Each loader in this class passes a different operation number. The number, not the
            ' method name, chooses what the server runs, so a copied loader with an unchanged
            ' number would repeat an existing call.
            Dim response As Provider.Response = WebServiceProvider.Execute(10633001, request)
            ' Tested before ToXmlElement, so the response XML is read only when the server
            ' actually sent a result.
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Else
                ' FromXml turns the response element into the typed list the caller receives.
                Return GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge).FromXml(response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' Same parameters as Load minus loadForExternalPublish, but a different operation number,
        ''' so the server result can differ.
        ''' </summary>
        Public Overrides Function LoadSortedList(ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType, ByVal loadAttachments As Boolean) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' Uses the same integer conversion of agendaType as Load, so both operations receive
            ' identical values for the same enum member.
            request.Parameters.Add("agendaType", CInt(agendaType))
            request.Parameters.Add("loadAttachments", loadAttachments)

            ' 10633002 differs from Load's 10633001. Nothing in this method sorts, so any ordering
            ' in the result comes from the server.
            Dim response As Provider.Response = WebServiceProvider.Execute(10633002, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Else
                Return GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge).FromXml(response.ToXmlElement)
            End If

        End Function

        Public Overrides Function LoadSortedListWithPdfDecisions(ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            request.Parameters.Add("agendaType", CInt(agendaType))
            ' Without a current user, an empty string is sent rather than skipping the parameter.
            ' The request always carries realHomeDirectory.
            Dim realHomeDirectory As String = String.Empty
            ' CurrentUser is read at call time, so the value sent follows whichever user the
            ' provider holds when the method runs.
            If Provider.CurrentUser IsNot Nothing Then realHomeDirectory = Provider.CurrentUser.RealHomeDirectory

            request.Parameters.Add("realHomeDirectory", realHomeDirectory)


            Dim response As Provider.Response = WebServiceProvider.Execute(10633004, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Else
                Return GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge).FromXml(response.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Unlike the PDF variant, no home directory is sent.
        ''' </summary>
        Public Overrides Function LoadSortedListWithDecisions(ByVal meetingId As Integer, ByVal agendaType As Enums.AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            request.Parameters.Add("agendaType", CInt(agendaType))
            ' Only meetingId and agendaType go out. The two decision loaders differ in that
            ' missing parameter and in their operation numbers.
            Dim response As Provider.Response = WebServiceProvider.Execute(10633005, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge)
            Else
                Return GartaNiaObjectList(Of Model.Agenda.AgendaItemForMerge).FromXml(response.ToXmlElement)
            End If

        End Function

        Public Overrides Function LoadAgendaAttachmentsForMerge(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim request As New WebService.Provider.Request()
            ' Keyed by one agenda item, so loading attachments for a whole agenda through this
            ' method takes one call per item.
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10633003, request)
            ' Because null becomes an empty list, a caller cannot tell a null response from an
            ' item that has no attachments.
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Else
                Return GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge).FromXml(response.ToXmlElement)
            End If

        End Function
        ''' <summary>
        ''' Same single parameter as LoadAgendaAttachmentsForMerge. Only the operation number
        ''' distinguishes the internal set.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsForMerge_Internal(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10633006, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Else
                ' Returns the same element type as the general attachment loader, so callers can
                ' handle the internal and external sets the same way.
                Return GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge).FromXml(response.ToXmlElement)
            End If

        End Function
        ''' <summary>
        ''' Counterpart to the internal loader; again only the operation number differs.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsForMerge_External(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10633007, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Else
                Return GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge).FromXml(response.ToXmlElement)
            End If

        End Function

        ''' <summary>
        ''' Loads attachments for a whole meeting and agenda type instead of one item.
        ''' </summary>
        Public Overrides Function LoadAgendaAttachmentsByMeetingId_External(ByVal meetingId As Integer, ByVal agendaType As AgendaItemType) As GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Dim request As New WebService.Provider.Request()
            request.Parameters.Add("meetingId", meetingId)
            ' This is the only attachment loader that takes agendaType, and it sends the value as
            ' an integer like the item loaders do.
            request.Parameters.Add("agendaType", CInt(agendaType))

            Dim response As Provider.Response = WebServiceProvider.Execute(10633008, request)
            If response.ServerReturnedNull Then
                Return New GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge)
            Else
                ' The result has the same list type as the per-item external loader, so the two
                ' results can be combined.
                Return GartaNiaObjectList(Of Model.Agenda.AgendaAttachmentForMerge).FromXml(response.ToXmlElement)
            End If
        End Function

    End Class
End Namespace
