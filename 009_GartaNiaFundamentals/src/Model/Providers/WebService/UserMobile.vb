' Sends mobile-device operations for users to the web service: expiring a device, listing all
' devices, counting current connections, storing a player id and purging old devices. Each call
' packs its arguments into a new Provider.Request under fixed parameter names. It then runs the
' matching Job through the Provider held by the base class. Load, LogIn and UpdateLastRequest
' raise NotImplementedException here, so this provider cannot look up a device by guid or log one
' in.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService
Public Class UserMobile
    Inherits Fundamentals.Model.Providers.Users.UserMobile

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function Load(guid As Guid, deviceId As String) As Fundamentals.Model.Users.UserMobile
        Throw New NotImplementedException("LoadByGuid is not supported")
    End Function

    Public Overrides Function LogIn(userId As Integer, deviceType As Integer, deviceId As String, userMobileLicenseCount As Integer) As Guid
        Throw New NotImplementedException("LogIn is not supported")
    End Function

    Public Overrides Sub UpdateLastRequest(guid As Guid, deviceId As String)
        Throw New NotImplementedException("UpdateLastRequest is not supported")
    End Sub

    ''' <summary>
    ''' The reply from Execute is not read, so this Sub gives the caller no result to check.
    ''' </summary>
    Public Overrides Sub Expire(userMobileId As Integer)
        Dim Request = New Provider.Request
        Request.Parameters.Add("userMobileId", userMobileId)
        WebServiceProvider.Execute(Enums.Job.UserMobileExpire, Request)
    End Sub

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Users.UserMobile)
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.UserMobileLoadAll, Request)

        ' A null reply gives Nothing, not an empty list, so callers must check for Nothing before
        ' they iterate.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return GartaNiaObjectList(Of Fundamentals.Model.Users.UserMobile).FromXmlString(Provider.UserMobile, Response.ToString)
        End If
    End Function

    Public Overrides Function GetCurrentConnectionCount() As Integer
        Dim Request = New Provider.Request
        Dim Response = WebServiceProvider.Execute(Enums.Job.UserMobileGetCurrentConnectionCount, Request)

        ' A null reply returns Nothing, which is 0 for Integer. CInt on non-numeric text throws
        ' InvalidCastException instead of returning 0.
        If (Response.ServerReturnedNull) Then
            Return Nothing
        Else
            Return CInt(Response.ToString)
        End If
    End Function

    ''' <summary>
    ''' userMobileId and playerId are sent under those exact keys, and the reply is ignored.
    ''' </summary>
    Public Overrides Sub SavePlayerId(userMobileId As Integer, playerId As String)
        Dim Request = New Provider.Request
        Request.Parameters.Add("userMobileId", userMobileId)
        Request.Parameters.Add("playerId", playerId)
        WebServiceProvider.Execute(Enums.Job.UserMobileSavePlayerId, Request)
    End Sub

    Public Overrides Sub DeleteOldMobileDevices()
        Dim Request = New Provider.Request
        WebServiceProvider.Execute(Enums.Job.DeleteOldMobileDevices, Request)
    End Sub

End Class
End Namespace
