' Carries system-event delete, save and load-all calls to a remote service. Each call wraps its
' arguments in a Provider.Request, runs the matching Job through WebServiceProvider, and converts
' the reply. A server null becomes Nothing, which the Integer-returning save sees as 0.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.Webservice

    Public Class SystemEvent
        Inherits Providers.SystemEvent

        Public Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                ' DirectCast narrows the inherited Provider to WebService.Provider; if it held any
                ' other provider type, this would raise InvalidCastException.
                Return DirectCast(Provider, WebService.Provider)
            End Get
        End Property

        Public Overrides Sub Delete(id As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            WebServiceProvider.Execute(Job.SystemEventDelete, request)
        End Sub

        Public Overrides Function Save(systemEvent As Model.Workflow.SystemEvent) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("systemEvent", systemEvent.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SystemEventSave, request)
            If response.ServerReturnedNull Then
                ' Save returns Integer, so this Nothing reaches the caller as 0 rather than as
                ' null.
                Return Nothing
            Else
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.SystemEvent)
            Dim request As New Provider.Request
            ' The request carries no parameters; the Job alone selects the operation.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SystemEventLoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The raw reply text is parsed into the list by FromXmlString, which is given the
                ' provider's SystemEvent member.
                Return GartaNiaObjectList(Of Model.Workflow.SystemEvent).FromXmlString(Provider.SystemEvent, response.ToString)
            End If
        End Function

    End Class

End Namespace
