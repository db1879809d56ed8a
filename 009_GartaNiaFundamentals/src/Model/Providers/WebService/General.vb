Imports GartaNia.Fundamentals.Enums
Imports GartaNiaFundamentals = GartaNia.Fundamentals

Namespace Model.Providers.Webservice

    ''' <summary>
    ''' logica verbonden met de general tabel
    ''' </summary>
    ''' <remarks></remarks>
    Public Class General
        Inherits GartaNia.Fundamentals.Model.Providers.General

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider on every access, so it throws InvalidCastException if this
        ''' object was built over another provider type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' zet 'n bit dat er geen logins meer mogen zijn
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ShutdownAdminMode()
            ' The request is empty. The job id alone tells the service to block further logins,
            ' and any reply is ignored.
            Dim request As New Provider.Request
            WebServiceProvider.Execute(Job.WebServiceProviderGeneral_ShutdownAdminMode, request)
        End Sub

        ''' <summary>
        ''' reset het shutdown admin bit
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ResetAdminMode()
            Dim request As New Provider.Request
            WebServiceProvider.Execute(Job.WebServiceProviderGeneral_ResetAdminMode, request)
        End Sub

        ''' <summary>
        ''' retourneerd de huidige VERSION_FILE uit de general_data column.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Check_ServerFileVersion() As String
            Dim request As New Provider.Request
            ' A null reply becomes String.Empty here, not Nothing. Callers can use
            ' String.IsNullOrEmpty but cannot tell a missing value from an empty one.
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Invariant_Check_ServerFileVersion, request)
            If resp.ServerReturnedNull Then
                Return String.Empty
            End If
            Return resp.ToString
        End Function

        ''' <summary>
        ''' retourneerd de huidige version uit de general_data column.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function Check_ServerVersion() As String
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Invariant_Check_ServerVersion, request)
            If resp.ServerReturnedNull Then
                Return String.Empty
            End If
            Return resp.ToString
        End Function

        Public Overrides Function GetCountOtherActiveUsers() As String
            Dim request As New Provider.Request
            ' The session guid goes with the request so the service knows which session asks. The
            ' count comes back as text, or String.Empty on a null reply.
            request.Parameters.Add("guid", WebServiceProvider.Session.Guid.ToString)
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.Invariant_GetCountOtherActiveUsers, request)
            If resp.ServerReturnedNull Then
                Return String.Empty
            End If
            Return resp.ToString
        End Function

        Public Overrides Sub Security_Logout(ByVal logLogOut As Boolean)
            Dim request As New Provider.Request
            request.Parameters.Add("guid", WebServiceProvider.Session.Guid.ToString)
            ' logLogOut is sent as a Boolean, while DocumentIndexing sends its flag as a string.
            request.Parameters.Add("logLogOut", logLogOut)
            WebServiceProvider.Execute(Job.Invariant_Security_Logout, request)
        End Sub

        Public Overrides Sub Security_Login()
            Dim request As New Provider.Request
            request.Parameters.Add("guid", WebServiceProvider.Session.Guid.ToString)
            WebServiceProvider.Execute(Job.Invariant_Security_Login, request)
        End Sub

        ''' <summary>
        ''' Gets the signing status.
        ''' </summary>
        ''' <returns>status</returns>
        ''' <remarks></remarks>
        Public Overrides Function Check_SigningApiStutus() As Boolean
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.ClientCheck_SigningApiStatus, request)
            If resp.ServerReturnedNull Then
                Return False
            Else
                ' CBool accepts "True"/"False" or numeric text. Any other reply throws
                ' InvalidCastException instead of returning False.
                Return CBool(resp.ToString())
            End If
        End Function

        ''' <summary>
        ''' Gets the status of the signing portal.
        ''' </summary>
        ''' <returns>null if the portal is down or an error occured, otherwise the getstatus response from the portal</returns>
        ''' <remarks></remarks>
        Public Overrides Function Check_SigningPortalStutus() As GartaNiaFundamentals.Model.Signing.PortalStatus
            Dim request As New Provider.Request
            Dim resp As Provider.Response = WebServiceProvider.Execute(Job.ClientCheck_SigningPortalStatus, request)
            ' Nothing here only means the service sent no value. Any other reply goes straight to
            ' FromXmlString.
            If resp.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Signing.PortalStatus.FromXmlString(resp.ToString)
            End If
        End Function
    End Class

End Namespace
