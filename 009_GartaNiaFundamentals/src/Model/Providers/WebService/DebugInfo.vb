' Supplies debugging details. The settings text comes from the server through a web-service job,
' while the IP address is read on the local machine.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Namespace Model.Providers.WebService
Public Class DebugInfo
    Inherits Model.Providers.DebugInfo

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider() As WebService.Provider
        Get
            Return DirectCast(Me.Provider, WebService.Provider)
        End Get
    End Property

    Public Overrides Function GetSettingsInfo() As String

        Dim request As WebService.Provider.Request = New WebService.Provider.Request
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.GetSettingsInfo_10319002, request)

        ' A null reply is reported as an empty string, not Nothing.
        If response.ServerReturnedNull = True Then
            Return String.Empty
        Else
            Return response.ToString()
        End If

    End Function

    Public Overrides Function GetWebServerIPAddress() As String

        'Load IpAddress of server/machine running the application
        Dim serverIpValue As String = EnvironmentStatisticsHelper.GetIPv4Address()
        ' No web-service job runs here. The local IPv4 address from EnvironmentStatisticsHelper is
        ' wrapped in a Response, and that Response's text form is returned.
        Dim response As Provider.Response = New Provider.Response(serverIpValue)
        Return response.ToString
    End Function

End Class
End Namespace
