' Fetches the signing portal's status in a user's language, taken either from a Provider's current
' user or from a User directly. Both overloads pass that Language to GetPortalStatusCore. The core
' does not let exceptions escape. A SigningApiException yields NotOperational with its message,
' any other exception yields NotOperational with Message left unchanged, and an empty reply
' returns a fresh PortalStatus with default values.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Exceptions
Imports Newtonsoft


Public Class PortalStatus
    Const SIGNING_ENTITY_NAME = "signing"
    Const STATUS_ENTITY_NAME = "status"

    Public Shared Function GetPortalStatus(provider As Provider) As Signing.PortalStatus
        Return GetPortalStatusCore(provider.CurrentUser.Language)
    End Function

    Public Shared Function GetPortalStatus(currentUser As Users.User) As Signing.PortalStatus
        Return GetPortalStatusCore(currentUser.Language)
    End Function

    Private Shared ReadOnly Property SerializerSettings() As Json.JsonSerializerSettings
        Get
            Return New Json.JsonSerializerSettings With {.MaxDepth = Integer.MaxValue}
        End Get
    End Property

    Private Shared Function GetPortalStatusCore(languageId As Integer) As Signing.PortalStatus
        Dim portalStatus As New Signing.PortalStatus
        Try
            Dim retval As String = CommonMethods.ExecutePortalStatusRequest(SIGNING_ENTITY_NAME, STATUS_ENTITY_NAME, languageId)
            If Not String.IsNullOrEmpty(retval) Then
                ' A non-empty reply replaces the whole object, so nothing set on the fresh
                ' instance survives.
                portalStatus = json.JsonConvert.DeserializeObject(Of Signing.PortalStatus)(retval, SerializerSettings)
            End If
        Catch ex As SigningApiException
            ' The exception's message is kept, so callers can show why the portal is not
            ' operational.
            portalStatus.Code = Signing.SigningPortalStatus.NotOperational
            portalStatus.Message = ex.Message
        Catch ex As Exception
            ' The exception is not kept; only the code changes.
            portalStatus.Code = Signing.SigningPortalStatus.NotOperational
        End Try
        Return portalStatus
    End Function

End Class
