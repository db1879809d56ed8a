' Records and reads authenticator sessions through the web service. Track sends the user id,
' session key, IP address and user agent, and returns the reply converted to Integer.
' GetLatestSession sends the user id and session key and rebuilds a session object from the
' reply's XML element. It returns Nothing when the server returned null.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web
Public Class AuthenticatorSession
    Inherits Fundamentals.Model.Providers.Web.AuthenticatorSession
    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub
    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property
    Public Overrides Function Track(userId As Integer, sessionKey As String, ipAddress As String, userAgent As String) As Integer
        Dim request = New Provider.Request
        request.Parameters.Add("userId", userId)
        request.Parameters.Add("sessionKey", sessionKey)
        request.Parameters.Add("ipAddress", ipAddress)
        request.Parameters.Add("userAgent", userAgent)
        Dim Response = WebServiceProvider.Execute(Enums.Job.AuthenticatorSessionTrack, request)
        ' The reply string is converted implicitly to the Integer return type, so text such as
        ' "12" yields 12 and non-numeric text throws InvalidCastException.
        Return Response.ToString
    End Function
    Public Overrides Function GetLatestSession(userId As Integer, sessionKey As String) As Fundamentals.Model.Web.AuthenticatorSession
        Dim request = New Provider.Request
        request.Parameters.Add("userId", userId)
        request.Parameters.Add("sessionKey", sessionKey)
        Dim Response = WebServiceProvider.Execute(Enums.Job.AuthenticatorSessionGetLatestSession, request)
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return Fundamentals.Model.Web.AuthenticatorSession.FromXml(Provider, Response.ToXmlElement)
        End If
    End Function
End Class
End Namespace
