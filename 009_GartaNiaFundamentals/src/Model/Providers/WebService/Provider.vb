' Web-service provider, a sealed partial class deriving from the base model provider, that holds
' shared size limits, result codes, message templates and a file-based trace routine. The Create
' overloads and Clone wrap the constructors, and the user-taking overload also links the user back
' to the new provider. Track is shared and writes only to an existing text file beside the
' executing assembly. A network availability change is traced and then triggers
' DisposeServiceClients.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.WebServiceClient
Imports System.IO
Imports System.Reflection


Namespace Model.Providers.WebService
    Partial Public NotInheritable Class Provider
        Inherits GartaNia.Fundamentals.Model.Provider


        Public Const UNSUCCESSFULL_SAVE_ID As Integer = 0
        Public Const UNSUCCESSFULL_RETURN_RESULT = -1
        ''' <summary>
        ''' 100 * 1024 * 1024 = 104,857,600 bytes.
        ''' </summary>
        Public Const MAX_REQUEST_SIZE As Integer = 100 * 1024 * 1024 '100MB'
        ''' <summary>
        ''' {0} is a composite-format slot, and the paired start and end tags wrap the message text.
        ''' </summary>
        Public Const MAXIMUM_ATTEMPTS_EXCEED_EXCEPTION_MESSAGE As String = "<IP_Block_Start>Maximum login attempts exceeded for IP address '{0}'. Please contact system administrator.<IP_Block_End>"
        Public Const THIS_ACCOUNT_HAS_BEEN_BLOCKED_EXCEPTION_MESSAGE As String = "<Account_Block_Start>Account '{0}' has been blocked. Please contact system administrator.<Account_Block_End>"
        Public Const SOAP_EXCEPTION_MESSAGE = "GartaNiaWcfService.ServiceSoap"
        Public Shared DebugMode As Boolean = False
        Public Shared DebugExtendedMode As Boolean = False
        Private Shared TrackPath As String = ""
        Private Shared FailedToCreateLog As Boolean = False
        Public Const PREFIX_FOR_CHECKREQUESTANDRESPONSEJOBS As String = " 104462 13 "

        Public Shared Sub Track(ByVal message As String)
            ' Any failure in building the path or writing the file is swallowed, so tracing never
            ' throws to callers.
            Try
                TrackPath = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName.CodeBase.Replace("file:///", "").Replace("\", "/")), "provider_track.txt")
                ' Tracing is opt-in: nothing is written unless provider_track.txt already exists.
                If IO.File.Exists(TrackPath) Then
                    Dim trackFle As FileInfo = New FileInfo(TrackPath)
                    ' Past 3 * 1024 * 1024 = 3,145,728 bytes the file is overwritten with just the
                    ' new line, so the log restarts instead of growing without bound.
                    If trackFle IsNot Nothing AndAlso trackFle.Length > 3 * 1024 * 1024 Then
                        IO.File.WriteAllText(TrackPath, System.DateTime.Now.ToShortDateString + " " + System.DateTime.Now.ToLongTimeString() + " : " + message + vbCrLf)
                    Else
                        IO.File.AppendAllText(TrackPath, System.DateTime.Now.ToShortDateString + " " + System.DateTime.Now.ToLongTimeString() + " : " + message + vbCrLf)
                    End If
                End If
            Catch ex As Exception

            End Try

        End Sub
        Public Sub NetworkChange_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As System.Net.NetworkInformation.NetworkAvailabilityEventArgs)
            ' The event is traced before the clients are disposed.
            Track("NetworkChange_NetworkAvailabilityChanged")
            DisposeServiceClients()
        End Sub
        Public Event WorkflowNeedStarting As WorkflowNeedStartingEventHandler

        Public Shared Function Create(ByVal session As GartaNia.Fundamentals.Model.Session.WebServiceSession,
                                      Optional ByVal oldAdminPwd As String = "",
                                      Optional ByVal adminPwd As String = "",
                                      Optional ByVal firstTimeLogon As Boolean = False,
                                      Optional ByVal tryAdminMode As Boolean = False,
                                       Optional ByVal isClone As Boolean = False) As Provider

            Return New Provider(session, oldAdminPwd, adminPwd, firstTimeLogon, tryAdminMode, isClone)
        End Function

        Public Shared Function Create(ByVal session As GartaNia.Fundamentals.Model.Session.WebServiceSession, ByVal user As GartaNia.Fundamentals.Model.Users.User, ByVal userName As String, ByVal password As String) As Provider
            ' Only a non-null user is given the provider, and only after construction, so
            ' SetProvider receives a fully built instance.
            Dim provider As Provider = New Provider(session, user, userName, password)
            If (Not user Is Nothing) Then
                user.SetProvider(provider)
            End If
            Return provider
        End Function

        Private Property IsClone As Boolean
        Public Function Clone() As Provider
            ' The clone gets its own fresh session rather than sharing this one.
            Dim session As GartaNia.Fundamentals.Model.Session.WebServiceSession = GartaNia.Fundamentals.Model.Session.WebServiceSession.Create()
            Dim clonedProvider As Provider = Create(session, isClone:=True)
            ' CopyValues runs on the new instance with this provider as the source, after
            ' construction with isClone set.
            clonedProvider.CopyValues(Me)
            Return clonedProvider
        End Function
    End Class
End Namespace
