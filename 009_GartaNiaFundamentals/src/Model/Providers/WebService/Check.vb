' Wraps two yes/no health probes sent through the web-service provider; each sends an empty
' request and reads the reply text with CBool. A reply flagged ServerReturnedNull counts as False,
' so callers cannot tell a null reply from a negative answer.
Namespace Model.Providers.WebService
    Public Class Check
        Inherits Providers.Check.Check

        Public Sub New(ByVal ownerProvider As Provider)
            MyBase.New(ownerProvider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' CType throws InvalidCastException when the owner is not the web-service
                ' Provider.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function CheckSpeedIndexIsStarted() As Boolean
            Dim request As New Provider.Request()
            Dim response = WebServiceProvider.Execute(Enums.Job.WebService_Check_CheckSpeedIndexIsStarted, request)
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CBool(response.ToString())
        End Function

        Public Overrides Function CheckWebService() As Boolean
            Dim request As New Provider.Request()
            Dim response = WebServiceProvider.Execute(Enums.Job.WebService_Check_CheckWebService, request)
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CBool(response.ToString())
        End Function
    End Class
End Namespace
