' Stores and reads agenda item history entries through the web service provider. Save sends the
' entry as XML and parses the reply text as an integer. LoadByAgendaItemId returns Nothing when
' the server replies null, unlike the list loads in AgendaItem, which return empty lists.
Imports System.ServiceModel
Imports System.ServiceModel.Description

Namespace Model.Providers.Webservice.Agenda

    Public Class AgendaItemHistory : Inherits Model.Providers.Agenda.AgendaItemHistory

        Sub New(ByVal provider As Provider)
            MyBase.new(provider)
        End Sub

        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides Function Save(ByVal agendaItemHistory As Model.Agenda.AgendaItemHistory) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemHistory", agendaItemHistory.ToXmlString)
            ' CInt on the reply text throws if it is not numeric, e.g. "12" gives 12.
            Return CInt(WebServiceProvider.Execute(10621001, request).ToString)
        End Function

        Public Overrides Function LoadByAgendaItemId(ByVal agendaItemId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaItemHistory)
            Dim request As New Provider.Request()
            request.Parameters.Add("agendaItemId", agendaItemId)
            Dim response As Provider.Response = WebServiceProvider.Execute(10621002, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNiaObjectList(Of Model.Agenda.AgendaItemHistory).FromXmlString(Provider.AgendaItemHistory, response.ToString)
        End Function

    End Class

End Namespace
