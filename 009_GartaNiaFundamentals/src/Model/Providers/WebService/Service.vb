' Loads one service description by its name through the web service, returning Nothing when the
' server replies with null.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Diagnostics
Namespace Model.Providers.WebService
Public Class Service
    Inherits Model.Providers.Service
    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadByName(ByVal serviceName As String) As Model.Diagnostics.Service
        Dim request As Provider.Request = New Provider.Request()
        ' The name is sent unchanged under the key "serviceName"; this method does no trimming or
        ' checking before the call.
        request.Parameters.Add("serviceName", serviceName)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_Service_10697001, request)
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            ' The reply is read as an XML element and passed, together with the provider, to
            ' Service.FromXml.
            Return GartaNia.Fundamentals.Model.Diagnostics.Service.FromXml(Provider, response.ToXmlElement())
        End If
    End Function

End Class
End Namespace
