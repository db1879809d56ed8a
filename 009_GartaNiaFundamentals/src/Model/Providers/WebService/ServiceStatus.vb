' Reads and writes service status records through the web service. LoadAll parses the XML reply of
' a parameterless job into a list, and Save sends one record as XML without reading a reply.
' Reload is empty because the class holds no loaded data of its own.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Diagnostics
Namespace Model.Providers.WebService
Public Class ServiceStatus
    Inherits Model.Providers.ServiceStatus

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.ServiceStatus)

        'Load service status data for client application
        Dim request As WebService.Provider.Request = New WebService.Provider.Request()
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_ServiceStatuss_10075002, request)

        ' A null reply gives Nothing, not an empty list.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Model.Diagnostics.ServiceStatus).FromXmlString(Provider.ServiceStatus, response.ToString)
        End If

    End Function

    Public Overrides Sub Reload()
        'Do nothing, just reads database on each call
    End Sub

    Public Overrides Sub Save(ByVal serviceStatus As Model.Diagnostics.ServiceStatus)
        Dim request As Provider.Request = New Provider.Request()
        ' The record is serialised with ToXmlString and sent under the key "serviceStatus".
        request.Parameters.Add("serviceStatus", serviceStatus.ToXmlString())
        WebServiceProvider.Execute(Enums.Job.Save_ServiceStatus_10075001, request)
    End Sub

End Class
End Namespace
