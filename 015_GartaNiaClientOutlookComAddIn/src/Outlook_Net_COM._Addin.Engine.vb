' Checks this Office add-in's connection to the GartaNia web service and sets the ribbon to match
' the result. StartCheckProcess hands a ConnectionCheckMode to the add-in module as a message, and
' ConnectionCheck_DoWork_Wrapper runs the check itself. The check first decides whether this host
' application uses the add-in and whether auto-login is allowed. It then probes the server in a
' retrying loop and either initializes the shared Provider or records an error through
' SetErrorLoadState, and the completion step sets ConnectionEstablished and refreshes the ribbon.
' ConnectionCheckInProgress stops a second check from starting while one runs, and
' HideProviderException is raised around provider calls.
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO
Imports CommonEnums
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports Microsoft.Office.Core
Imports O365 = Microsoft.Office.Interop

Partial Public Class Engine
#Region "Fields"

#End Region
#Region "RegionGartaNia Connection"
    Public Sub StartCheckProcess(connectionCheckMode As Engine.ConnectionCheckMode)
        Track("Engine - StartCheckProcess, async = " & connectionCheckMode.ToString())
        ' The mode is passed by address: it is written as a 32-bit integer into a newly allocated
        ' unmanaged block, and the pointer goes out as the message parameter.
        ConnectionCheckAsyncIntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Integer)))
        Marshal.WriteInt32(ConnectionCheckAsyncIntPtr, connectionCheckMode)
        _AddinModule.SendMessage(_AddinModule.CONNECTION_CHECK_MESSAGE, ConnectionCheckAsyncIntPtr, IntPtr.Zero)
    End Sub
    Private Function AutoLoginAllowed(SSOUsed As Boolean, formLoginUsed As Boolean, path As String) As Boolean
        Dim Result As Boolean = False

        ' SSO alone allows auto-login, whatever the document path is.
        If SSOUsed Then
            Result = True
        ElseIf Not String.IsNullOrEmpty(path) Then
            ' The match ignores case and looks anywhere in the path. formLoginUsed is never read,
            ' and an empty path never allows auto-login. A path with the "/" separator (Mono) is
            ' matched as its "\" form.
            path = path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            ' For example, "C:\Docs\GartaNia\Read Only\a.docx" matches, while
            ' "C:\Docs\GartaNia\Other\a.docx" does not.
            If path.ToLower.Contains("GartaNia\Read Only".ToLower()) OrElse path.ToLower.Contains("GartaNia\Checked Out".ToLower()) Then
                Result = True
            End If
        Else
            Result = False
        End If

        Return Result
    End Function
    Public ReadOnly Property RunningProcess As App.RunningProcess
        Get
            ' Created lazily on first read; later reads return the same instance.
            If _RunningProcess Is Nothing Then
                _RunningProcess = New App.RunningProcess("Connecting to GartaNia...", Nothing, True)
            End If
            Return _RunningProcess
        End Get
    End Property
    Public Sub ConnectionCheck_DoWork_Wrapper(sender As Object, hostType As ADXOfficeHostApp)

        Track("ConnectionCheck_DoWork_Wrapper")

        ' Does nothing once the add-in has begun shutting down, so no connection work starts
        ' during shutdown.
        If Check_AddinModule_InAddinBeginShutdown("ConnectionCheck_DoWork_Wrapper") Then
            Exit Sub
        End If

        ConnectionCheckBackgroundWorker_DoWork(sender, hostType)

    End Sub
    Private Sub ConnectionCheckBackgroundWorker_DoWork(sender As Object, hostType As ADXOfficeHostApp)
        Dim resultError As Boolean = False
        Try
            Dim asyncRun As Engine.ConnectionCheckMode
            Track("ConnectionCheckBackgroundWorker_DoWork")
            ' Re-entrance guard. The flag set below is cleared on the early exits for an unused
            ' add-in and for disallowed auto-login, after completion, and in the outer Catch.
            If ConnectionCheckInProgress Then
                Track("ConnectionCheckBackgroundWorker_DoWork, ConnectionCheckInProgress = TRUE!!!!")
                Exit Sub 'Engine.ConnectionCheck is already in progress!!!
            End If

            ConnectionCheckInProgress = True
            ' A sender that is not a ConnectionCheckMode leaves asyncRun at its default zero
            ' value, which later counts as synchronous.
            If Not sender Is Nothing AndAlso TypeOf sender Is Engine.ConnectionCheckMode Then
                asyncRun = CType(sender, Engine.ConnectionCheckMode)
                Track("ConnectionCheckBackgroundWorker_DoWork,  AsyncRun =  " & asyncRun.ToString)
            Else
                Track("ConnectionCheckBackgroundWorker_DoWork, used default  AsyncRun = FALSE ")
            End If

            Track("ConnectionCheckBackgroundWorker_DoWork. ENTER")

            Track("RemoveHandler My.Computer.Network.NetworkAvailabilityChanged")

            Track("AddHandler My.Computer.Network.NetworkAvailabilityChanged")


            ' The "connecting" state is shown before InitBasicSettings, which loads the settings
            ' (including both server URLs) that the rest of this method reads.
            _AddinModule.SendMessage(_AddinModule.SHOW_CONNECTING_MESSAGE)
            Track("InitBasicSettings before")
            InitBasicSettings()
            Track("InitBasicSettings After")

            Track("_AddinModule.HostApplicationType")
            ' Outlook always uses the add-in. Word, Excel, PowerPoint, Project and host type 256
            ' each take their own Use...AddIn setting, and any other host type keeps True.
            Dim AddInUsageParam As Boolean = True
            If AddInUsageParam Then
                If hostType = ADXOfficeHostApp.ohaOutlook Then
                    AddInUsageParam = True
                ElseIf hostType = ADXOfficeHostApp.ohaWord Then
                    AddInUsageParam = UseWordAddIn
                ElseIf hostType = ADXOfficeHostApp.ohaExcel Then
                    AddInUsageParam = UseExcelAddIn
                ElseIf hostType = ADXOfficeHostApp.ohaPowerPoint Then
                    AddInUsageParam = UsePowerPointAddIn
                ElseIf hostType = 256 Then
                    AddInUsageParam = UseVisioAddIn
                ElseIf hostType = ADXOfficeHostApp.ohaProject Then
                    AddInUsageParam = UseProjectAddIn
                End If
            End If

            Track("AddInUsageParam is : " & AddInUsageParam.ToString())
            Try
                If AddInUsageParam Then
                    ' The per-host flag goes to the module as a pointer to unmanaged memory. When
                    ' the flag is False, the check ends here without contacting the server.
                    UsageIntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Boolean)))
                    Marshal.WriteInt32(UsageIntPtr, AddInUsageParam)
                    _AddinModule.SendMessage(_AddinModule.SHOW_RIBBON_MESSAGE, UsageIntPtr, IntPtr.Zero)
                Else
                    ConnectionCheckInProgress = False
                    Exit Sub
                End If
            Catch ex As Exception
                ' A failure while showing the ribbon is only tracked, so the connection check
                ' still goes on.
                Track(ex.ToString())
            End Try

            Dim CurrentPath As String = CType(_AddinModule.GetSourcePath(), String)
            ' Trim throws if either URL is Nothing, so both must be set by InitBasicSettings
            ' first. A blank GartaNiaUrl means no SSO.
            Dim UseSSO As Boolean = Not String.IsNullOrEmpty(GartaNiaUrl.Trim())
            Dim UseLoginForm As Boolean = Not String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim())
            Track("CurrentPath> " & CurrentPath)
            ' ForceConnection skips the auto-login rule, so an explicit request connects even from
            ' a path that AutoLoginAllowed rejects.
            If Not ForceConnection AndAlso Not AutoLoginAllowed(UseSSO, UseLoginForm, CurrentPath) Then
                ConnectionCheckInProgress = False
                Exit Sub
            End If

            ' Wait in seconds after each failed attempt; the third entry is
            ' TrackWriteCooldownMinutes. On a first start the loop makes eight attempts and then
            ' stops: for instance, with a third entry of 15 it sleeps 5+10+15+30+60+60+60+60 = 300
            ' s in total. Later starts keep retrying every 60 s.
            Dim TimeOuts As Integer() = {5, 10, TrackWriteCooldownMinutes, 30, 60, 60, 60, 60}
            Dim timeOutIndex As Integer = 0
            Dim lastError As String = Nothing
            HideProviderException = True
            Try
                While True 'for retry
                    Dim currentTimeout As Integer = TimeOuts(timeOutIndex)
                    Try

                        ' A throwaway provider on a fresh session, used only to probe the server;
                        ' a new one is built on each attempt.
                        Dim iProvider As Fundamentals.Model.Providers.WebService.Provider = Fundamentals.Model.Providers.WebService.Provider.Create(Fundamentals.Model.Session.WebServiceSession.Create( ), "", "", False, False, False)
                        iProvider.IsOfficeAddin = True
                        Track("Check URl")
                        ' Without an SSO URL the server is not probed at all. Only the login form
                        ' is tried, and only when a custom server URL exists.
                        If String.IsNullOrEmpty(GartaNiaUrl.Trim( )) Then
                            If Not String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim( )) AndAlso CheckLoginMode(False) Then
                                resultError = True
                            End If
                            Exit While
                        End If

                        Track("ConnectionCheckBackgroundWorker_DoWork. Start Provider.CheckWebServer call")
                        CheckResult = iProvider.CheckWebServer(lastError)
                        Track("ConnectionCheckBackgroundWorker_DoWork. Provider.CheckWebServer: CheckResult = " & CheckResult.ToString)
                        Track("ConnectionCheckBackgroundWorker_DoWork. Provider.CheckWebServer: LastError = " & lastError)

                        ' Only Available and a successful login mode set resultError to True.
                        ' NotAuthorized, NonDecodableServerResponse and SSO's
                        ' UserNotFoundException end the loop with it still False.
                        If CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.Available Then

                            ' The shared Provider is created only if none exists yet; an existing
                            ' one is reused as is.
                            If Provider Is Nothing Then
                                Track("ConnectionCheckBackgroundWorker_DoWork. Provider is Nothing. Creating.")
                                Provider = Fundamentals.Model.Providers.WebService.Provider.Create(Fundamentals.Model.Session.WebServiceSession.Create( ), "", "", False, False, False)
                                Provider.IsOfficeAddin = True
                            End If
                            resultError = True
                            Exit While

                        ElseIf CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NotAvailableForCurrentUser Then
                            'Windows auth failed. Try to login by GartaNia login/lassword
                            Track("ConnectionCheckBackgroundWorker_DoWork. NotAvailableForCurrentUser. Trying login mode.")
                            If Not String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim( )) AndAlso CheckLoginMode(True) Then
                                resultError = True
                            End If
                            Exit While
                        ElseIf CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NotAuthorized Then
                            Exit While
                        ElseIf CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NonDecodableServerResponse Then
                            Exit While
                        Else
                            Track("ConnectionCheckBackgroundWorker_DoWork. Something is wrong with server(most likely NotAvailable) then we should sleep before the next retry")
                            ' Seconds are converted to milliseconds, so an entry of 30 blocks this
                            ' thread for 30000 ms.
                            System.Threading.Thread.Sleep(1 * currentTimeout * 1000)

                            ' The index stops at the last entry, so every retry after that waits
                            ' 60 s. Only while FirstStart is True does reaching the end stop the
                            ' retries.
                            If timeOutIndex < TimeOuts.Length - 1 Then
                                timeOutIndex = timeOutIndex + 1
                            ElseIf FirstStart Then
                                Exit While
                            End If
                        End If

                    Catch ex As Exception
                        ' SSO failure is recognized by the exception message text, not by the
                        ' exception type.
                        If ex.Message.Contains("UserNotFoundException") Then
                            'SSO failed
                            Exit While
                        Else
                            System.Threading.Thread.Sleep(1 * currentTimeout * 1000)
                            If timeOutIndex < TimeOuts.Length - 1 Then
                                timeOutIndex = timeOutIndex + 1
                            ElseIf FirstStart Then
                                Exit While
                            End If
                        End If
                    End Try
                End While
            Finally
                HideProviderException = False
            End Try

            ' Checked again because the retry loop may have slept for minutes, and the add-in may
            ' have begun shutting down during that time.
            If Check_AddinModule_InAddinBeginShutdown("ConnectionCheckBackgroundWorker_DoWork. _AddinModule.HostApplicationType") Then
                Exit Sub
            End If

            ' When Provider is Nothing, reading Provider.CurrentUser throws and the empty Catch
            ' swallows it, so no directory work is done.
            AssignPermissions()
            'else Provider.CurrentUser may be NULL

            If Not Provider Is Nothing Then
                Track("ConnectionCheckBackgroundWorker_DoWork. Check user has AccessClient")
                ' A missing user and a user without AccessClient each become an error state with a
                ' localized label. The second label names the user's domain account.
                If Provider.CurrentUser Is Nothing Then
                    'ATTENTION!!! user is login to windows domain but not in GartaNia!!
                    Dim msg As String = Fundamentals.Label.GetLabel("@general_usernotfound")
                    SetErrorLoadState(New Exception(msg))
                ElseIf Not Provider.CurrentUser.AccessClient Then
                    Dim msg As String = Fundamentals.Label.GetLabel("@General_NoClientAccess", Provider.CurrentUser.UserDomainAndAccount)
                    SetErrorLoadState(New Exception(msg))
                Else
                    Track("ConnectionCheckBackgroundWorker_DoWork. AfterInitializeProvider")
                    AfterInitializeProvider(hostType) 'directly after initialize
                    ' Once a check succeeds, FirstStart becomes False, so later checks retry
                    ' without limit instead of stopping after the last timeout.
                    FirstStart = False
                    Track("ConnectionCheckBackgroundWorker_DoWork. Initialization(False, AsyncRun)")
                    ' Any non-zero ConnectionCheckMode counts as asynchronous.
                    Dim isAsync As Boolean = CUInt(asyncRun) <> 0
                    Initialization(False, isAsync) 'but after "AfterInitializeProvider"
                End If
            ElseIf Not IsLoginModeConfigured Then
                Dim error_msg As String
                If Not String.IsNullOrEmpty(GartaNiaUrl.Trim()) Then
                    ' Every branch takes its message from GetMessageByCheckResult for the last
                    ' CheckResult of the retry loop.
                    If CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NonDecodableServerResponse Then
                        'SSO failed. Real error is here
                        error_msg = GetMessageByCheckResult(CheckResult)
                    ElseIf CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NotAuthorized OrElse (String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim()) AndAlso CheckResult = Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.NotAvailableForCurrentUser) Then
                        'SSO is OK but LoginFormOrUser nopt entered or Login form is turned off
                        error_msg = GetMessageByCheckResult(CheckResult)
                    Else
                        error_msg = GetMessageByCheckResult(CheckResult)
                    End If

                    ' Messages that start with "@" are label keys and are resolved to their text.
                    If Not String.IsNullOrEmpty(error_msg) AndAlso error_msg.StartsWith("@") Then
                        error_msg = Fundamentals.Label.GetLabelIfIsLabel(error_msg)
                    End If

                    If Not String.IsNullOrEmpty(lastError) Then
                        If lastError.StartsWith("@") Then
                            lastError = Fundamentals.Label.GetLabelIfIsLabel(lastError)
                        End If
                        ' The server's own error follows on a new line, giving "message:" followed
                        ' by the lastError text on the next line.
                        error_msg &= ":" & vbNewLine & lastError
                    End If
                ElseIf Not String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim()) Then
                    ' Without an SSO URL, having a custom server URL means the login-form path
                    ' failed; having neither URL means nothing is configured.
                    error_msg = "Unable to connect to the GartaNia server"
                Else
                    error_msg = "Path to GartaNia server is not set"
                End If

                SetErrorLoadState(New Exception(error_msg))
            Else
                ' No Provider, but login mode is configured: the save button is enabled, and its
                ' caption is set only if a Provider has appeared in the meantime.
                ShowSaveButtonDependingOnConfigSetting()
                _AddinModule.SaveToDNButton.Enabled = True
                If Not Provider Is Nothing Then
                    _AddinModule.SaveToDNButton.Caption = Fundamentals.Label.GetLabel("@outlookwizard_saveingartania")
                End If
                _AddinModule.ErrorLoadingDNButton.Visible = False
                'if state then buttons may still be disabled (SaveToDN ...) in design!
            End If

            ' resultError travels as the event Result, with no error and not cancelled, to the
            ' same completion handler a BackgroundWorker would use.
            Dim e As New System.ComponentModel.RunWorkerCompletedEventArgs(resultError, Nothing, False)
            ConnectionCheckBackgroundWorker_RunWorkerCompleted(Nothing, e)
            ConnectionCheckInProgress = False
            ForceConnection = False

        Catch ex As Exception
            Track("ConnectionCheckBackgroundWorker_DoWork. Exception " & ex.ToString)
            ConnectionCheckInProgress = False
            ' After an unexpected exception, the completion step receives False, so
            ' ConnectionEstablished ends up False and the ribbon still refreshes.
            Dim failedArgs As New System.ComponentModel.RunWorkerCompletedEventArgs(False, Nothing, False)
            ConnectionCheckBackgroundWorker_RunWorkerCompleted(Nothing, failedArgs)
        End Try

    End Sub

    Public Sub Logout()
        Track("Engine - Logout")
        If Not Provider Is Nothing Then
            ' HideProviderException is raised only for the unregister call and is always reset in
            ' Finally. Failures are logged through the Provider and not rethrown.
            Provider.IsOfficeAddin = True
            HideProviderException = True
            Try
                MyApplication.UnregisterRunningStatus(False)
            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
            Finally
                HideProviderException = False
            End Try


            'do not dispose provider because it may be used in other COM Add-ins
        End If
    End Sub

    ''' <summary>
    ''' The end of a connection check (DoWork hands it its result: True when the check found an
    ''' error). The connection counts as established when the check found no error and a provider
    ''' is set (commands waiting for it go on). Unless the add-in is shutting down, the ribbon is
    ''' refreshed so that its buttons leave the "Connecting..." state for the state the check set.
    ''' </summary>
    Private Sub ConnectionCheckBackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        ' DoWork hands on True (its resultError) when the server was reached or the login succeeded.
        Dim resultError As Boolean = e.Error Is Nothing AndAlso TypeOf e.Result Is Boolean AndAlso CBool(e.Result)
        Track("ConnectionCheckBackgroundWorker_RunWorkerCompleted. ResultError = " & resultError.ToString())
        ' Computed before the shutdown check, so the flag is up to date even when the ribbon
        ' refresh is skipped.
        ConnectionEstablished = resultError AndAlso Provider IsNot Nothing
        If Check_AddinModule_InAddinBeginShutdown("ConnectionCheckBackgroundWorker_RunWorkerCompleted") Then
            Return
        End If
        _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)
    End Sub

    ''' <summary>
    ''' Passing Nothing restores the normal state: the save button is shown and the error button
    ''' hidden. Any exception switches the two and picks the error icon by host.
    ''' </summary>
    Private Sub SetErrorLoadState(ex As Exception)
        If Not ex Is Nothing Then
            Track("Engine - SetErrorLoadState: " & ex.ToString)
        Else
            Track("Engine - SetErrorLoadState")
        End If

        [Error] = ex
        Dim NormalState As Boolean = [Error] Is Nothing
        ShowSaveButtonDependingOnConfigSetting()
        _AddinModule.SaveToDNButton.Visible = NormalState
        _AddinModule.ErrorLoadingDNButton.Visible = Not NormalState
        If Not NormalState Then
            If _AddinModule.HostApplicationType <> ADXOfficeHostApp.ohaOutlook Then
                _AddinModule.ErrorLoadingDNButton.Image = 15 'MSO_LOGOFF
            Else
                _AddinModule.ErrorLoadingDNButton.Image = 14 'MSO_FILELOCK
            End If
        End If

        If Not NormalState Then
            ' Other ribbons are hidden only in the error state; clearing the error does not send a
            ' matching show message here.
            _AddinModule.SendMessage(_AddinModule.HIDE_OUTLOOK_RIBBONS_MESSAGE)
        End If
    End Sub

    Public ReadOnly Property OutlookApp() As O365.Outlook._Application
        Get
            Return _AddinModule.OutlookApp
        End Get
    End Property

    ''' <summary>
    ''' Returns defaultValue when the node is Nothing or has no such attribute; an attribute that is
    ''' present but empty returns its empty value.
    ''' </summary>
    Private Function GetAttribValue(ByVal name As String, ByVal xmlNode As System.Xml.XmlNode, Optional ByVal defaultValue As String = "") As String
        If xmlNode Is Nothing OrElse xmlNode.Attributes.GetNamedItem(name) Is Nothing Then
            Return defaultValue
        Else
            Return xmlNode.Attributes.GetNamedItem(name).Value
        End If
    End Function
#End Region

    Private Shared Sub ResetConfigMechanism()
        Track("Engine - ResetConfigMechanism")
        Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Static
        ' These are private ConfigurationManager fields, reached by reflection. Clearing them
        ' makes the next configuration access read the config files again. A runtime whose
        ' ConfigurationManager lacks a field or type (Mono) skips that one.
        GetType(System.Configuration.ConfigurationManager).GetField("s_initState", flags)?.SetValue(Nothing, 0)
        ' Dropping the cached configuration system forces it to be built again on the next read.
        GetType(System.Configuration.ConfigurationManager).GetField("s_configSystem", flags)?.SetValue(Nothing, Nothing)
        Dim types As Type() = GetType(System.Configuration.ConfigurationManager).Assembly.GetTypes()
        ' Searches all types in the configuration assembly by full name; if none matches,
        ' FirstOrDefault gives Nothing and the null-conditional skips the field.
        types.Where(Function(x) x.FullName = "System.Configuration.ClientConfigPaths").FirstOrDefault()?.GetField("s_current", flags)?.SetValue(Nothing, Nothing)
    End Sub

    Public Function TakeInstanceName(serverURL As String) As String
        'https://servername:8092/vdrtask/WebService.asmx
        Dim tmp As String() = serverURL.Split("/")
        Dim result As String = ""
        For Each item As String In tmp
            If item.ToLower( ) <> "" AndAlso item.ToLower( ) <> "http:" AndAlso item.ToLower( ) <> "https:" AndAlso
                item.ToLower( ) <> "service.asmx" AndAlso item.ToLower( ) <> "webservice.asmx" AndAlso item.ToLower( ) <> "documentstore.asmx" Then

                'http
                'servername:8092
                'vdrtask

                'servername??8092 servername___8092

                result = result & item.Replace("_", "").Replace("-", "").Replace(":", "").Replace(".", "").Replace(" ", "").Trim( )
            End If
        Next
        Return result
    End Function
    Private Sub AssignPermissions()
        Try
            Dim MyUser As Fundamentals.Model.Users.User = Provider.CurrentUser

            ' Only a missing home directory is handled. It is created and the current user gets
            ' full control, inherited by subfolders and files; an existing directory's permissions
            ' are left unchanged.
            If Not IO.Directory.Exists(MyUser.RealHomeDirectory) Then

                IO.Directory.CreateDirectory(MyUser.RealHomeDirectory)
                Dim AccessRule As New Security.AccessControl.FileSystemAccessRule(MyApplication.Provider.CurrentUser.Domain & "\" & MyApplication.Provider.CurrentUser.Account, Security.AccessControl.FileSystemRights.FullControl, Security.AccessControl.InheritanceFlags.ContainerInherit Or Security.AccessControl.InheritanceFlags.ObjectInherit, Security.AccessControl.PropagationFlags.None, Security.AccessControl.AccessControlType.Allow)
                ' Create a new DirectoryInfo object.
                Dim dInfo As New IO.DirectoryInfo(MyUser.RealHomeDirectory)
                Dim dSecurity As Security.AccessControl.DirectorySecurity = dInfo.GetAccessControl()
                dSecurity.AddAccessRule(AccessRule)
                dInfo.SetAccessControl(dSecurity)
            End If


        Catch ex As Exception
        End Try
    End Sub
End Class
