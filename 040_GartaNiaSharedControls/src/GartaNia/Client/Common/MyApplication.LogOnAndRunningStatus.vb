' The members of the client application's shared services that the workflow studio (007) and the
' client (008) call at start and log-on. Written from those callers, only the members they use.
Namespace Global.GartaNia.Client.Common
    Partial Public Class MyApplication

        ''' <summary>The last login (account) offered again in the login form; Nothing until one is known.</summary>
        Public Shared Property LastUsedLoginInfo As Global.GartaNia.Fundamentals.Model.LoginInfo

        ''' <summary>The user logged on in this program (set by FixLoggedUser).</summary>
        Public Shared Property LoggedUser As Global.GartaNia.Fundamentals.Model.Users.User

        ''' <summary>The user of the current Windows account (account and domain), or Nothing.</summary>
        Public Shared Function LoadCurrentUser(provider As Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider) As Global.GartaNia.Fundamentals.Model.Users.User
            Return Global.GartaNia.Fundamentals.Model.Users.User.LoadByAccountAndDomain(provider, Environment.UserName, Environment.UserDomainName)
        End Function

        ''' <summary>Keeps user as the logged user and its account as the last used login.</summary>
        Public Shared Sub FixLoggedUser(user As Global.GartaNia.Fundamentals.Model.Users.User, userName As String, password As String)
            LoggedUser = user
            If LastUsedLoginInfo Is Nothing Then
                LastUsedLoginInfo = Global.GartaNia.Fundamentals.Model.LoginInfo.Create()
            End If
            LastUsedLoginInfo.LastUsedLogin = If(String.IsNullOrEmpty(userName) AndAlso user IsNot Nothing, user.Account, userName)
        End Sub

        Private Shared _ClientConfiguration As Global.GartaNia.Fundamentals.Model.Configuration.ClientConfiguration

        ''' <summary>The server's client configuration (offline root folder etc.), read once; Nothing without one or when it cannot be read.</summary>
        Public Shared ReadOnly Property ClientConfiguration As Global.GartaNia.Fundamentals.Model.Configuration.ClientConfiguration
            Get
                If _ClientConfiguration Is Nothing AndAlso Provider IsNot Nothing Then
                    Try
                        _ClientConfiguration = TryCast(Global.GartaNia.Fundamentals.Model.Configuration.Configuration.LoadByType(Provider, Global.GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum.ClientConfiguration), Global.GartaNia.Fundamentals.Model.Configuration.ClientConfiguration)
                    Catch ex As Exception
                        Trace.WriteLine("ClientConfiguration: " & ex.Message)
                    End Try
                End If
                Return _ClientConfiguration
            End Get
        End Property

        ''' <summary>The online licence once a check has it: read from the server at the first call, or accepted before.</summary>
        Private Shared _License As Global.GartaNia.Fundamentals.Model.License.License

        ''' <summary>The licence classes of the model (License.GetLicense) find the licence kept here.</summary>
        Shared Sub New()
            Global.GartaNia.Fundamentals.Model.License.License.AcceptedLicense = Function() _License
        End Sub

        ''' <summary>
        ''' The licence read once from the server's licence key setting and kept; Nothing where there
        ''' is no key or it cannot be read (the callers then refuse to run).
        ''' </summary>
        Public Shared ReadOnly Property License As Global.GartaNia.Fundamentals.Model.License.License
            Get
                If _License IsNot Nothing OrElse Provider Is Nothing Then Return _License
                Try
                    Dim key As Global.GartaNia.Fundamentals.Model.Setting.Value = Global.GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(Provider, Global.GartaNia.Fundamentals.Model.Setting.SettingEnum.LicenseService_LicenseKey)
                    If key Is Nothing OrElse String.IsNullOrEmpty(key(Global.GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting, False)) Then Return Nothing
                    _License = Global.GartaNia.Fundamentals.Model.Setting.Values.GetLicenseFromLicenseKey(Provider, key(Global.GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting, False), Provider.LoggedUserUsed, False)
                Catch ex As Exception
                    Trace.WriteLine("License: " & ex.Message)
                End Try
                Return _License
            End Get
        End Property

        ' The running status of this program for the logged user: a file in the temp folder named after
        ' the process, holding the user and the time of the last update.
        Private Shared ReadOnly Property RunningStatusPath As String
            Get
                Return IO.Path.Combine(IO.Path.GetTempPath(), "GartaNia.Running." & Process.GetCurrentProcess().Id & ".txt")
            End Get
        End Property

        Public Shared Sub RegisterRunningStatus()
            UpdateRunningStatus()
        End Sub

        Public Shared Sub UpdateRunningStatus()
            Try
                IO.File.WriteAllText(RunningStatusPath, If(LoggedUser IsNot Nothing, LoggedUser.Account, Environment.UserName) & vbTab & Date.Now.ToString("o"))
            Catch ex As Exception
                Trace.WriteLine("UpdateRunningStatus: " & ex.Message)
            End Try
        End Sub

        ''' <summary>Removes the running status; isShutdown tells that the program ends (the callers pass it).</summary>
        Public Shared Sub UnregisterRunningStatus(isShutdown As Boolean)
            Try
                If IO.File.Exists(RunningStatusPath) Then IO.File.Delete(RunningStatusPath)
            Catch ex As Exception
                Trace.WriteLine("UnregisterRunningStatus: " & ex.Message)
            End Try
        End Sub

    End Class
End Namespace
