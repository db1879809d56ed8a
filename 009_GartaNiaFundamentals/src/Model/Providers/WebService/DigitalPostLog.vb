' Saves a digital post log entry through the web service by sending it as XML and returning the
' number the server replies with.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.WebService
Public Class DigitalPostLog
    Inherits Providers.DigitalPostLog

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As WebService.Provider
        Get
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    Public Overrides Function Save(ByVal log As Model.DigitalPost.Log) As Integer

        Dim request As Provider.Request = New Provider.Request
        request.Parameters.Add("log", log.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Save_DigitalPostLog_10713001, request)
        ' A null reply makes this Integer function return 0. Otherwise CInt converts the reply
        ' text and throws if that text is not numeric.
        If response.ServerReturnedNull = True Then
            Return Nothing
        Else
            Return CInt(response.ToString())
        End If

    End Function

End Class
End Namespace
