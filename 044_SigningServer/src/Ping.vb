''' <summary>
''' Sends health checks to the signing API. Ping uses the "signing"/"Ping" route, and GartaniaPing
''' reports an optional version through the "dnversion" and "pingfromdn" routes. The ExceptionSafe
''' variants turn any exception into False and a normal return into True; the Gartania one always
''' sends an empty version.
''' </summary>
Public Class Ping
    Const SIGNING_ENTITY_NAME = "signing"
    Const PING_ENTITY_NAME = "Ping"
    Const GARTANIA_VERSION_ENTITY_NAME = "dnversion"
    Const GARTANIA_PING_ENTITY_NAME = "pingfromdn"

    Public Shared Sub Ping()
        CommonMethods.ExecuteApiRequest_Ping(SIGNING_ENTITY_NAME, PING_ENTITY_NAME)
    End Sub

    Public Shared Sub GartaniaPing(Optional ByVal version As String = "")
        CommonMethods.ExecuteApiRequest_Gartania_Ping(SIGNING_ENTITY_NAME, GARTANIA_VERSION_ENTITY_NAME, GARTANIA_PING_ENTITY_NAME, version)
    End Sub

    Public Shared Function ExceptionSafePing() As Boolean
        Try
            Ping()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function ExceptionSafeGartaniaPing() As Boolean
        Try
            GartaniaPing()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Class
