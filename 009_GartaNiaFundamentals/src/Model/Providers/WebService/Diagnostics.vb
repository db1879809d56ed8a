' Loads the diagnostics record for the client by running a single web-service job with no
' parameters and rebuilding the model from the XML reply.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Diagnostics
Namespace Model.Providers.WebService
Public Class Diagnostics
    Inherits Model.Providers.Diagnostics

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function Load() As Model.Diagnostics.Diagnostics

        'Load diagnostics data for client application
        Dim request As WebService.Provider.Request = New WebService.Provider.Request()
        Dim response As WebService.Provider.Response = WebServiceProvider.Execute(Enums.Job.Load_Diagnostics_10076001, request)

        ' A null reply returns Nothing instead of being parsed, so callers receive no object
        ' rather than an empty one.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return Model.Diagnostics.Diagnostics.FromXml(Provider, response.ToXmlElement())
        End If

    End Function

End Class
End Namespace
