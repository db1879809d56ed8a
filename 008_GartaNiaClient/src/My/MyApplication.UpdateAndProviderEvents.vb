Imports System.Threading
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports GartaNia.Client.App
Imports GartaNia.Client.Forms
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting

Namespace My

    Partial Friend Class MyApplication

        'the current splash screen, if any, for this application

        Public DisplayErrorsSilently As Boolean
        'if this flag is set to true, error messages will not be displayed to the user

        'flags indicating that the option to exit the application has already been choosen
        'the first time web service goes down and no updates of web handlers are allowed

        ' represents the last created GartaNia Service instance

        ' Arguments passed by command line

        Private Shared _ServerVersion As Version

        Private _IsNoSplashMode As Boolean
        Private _IsHiddenMode As Boolean
        Private _LicenseLic As Model.License.License

        Private _MSSqlServerEditionId As Enums.MSSqlServerEditionId

        Private Function IsDnoShortcutUsed(e As ApplicationServices.StartupNextInstanceEventArgs) As Boolean
            Return Not String.IsNullOrEmpty(PathToDnoFileFromCommandLine(e.CommandLine)) _
                AndAlso Not ExistsInCommandLineKey(CommandLineKeys.SendTo, e.CommandLine) _
                AndAlso Not ExistsInCommandLineKey(CommandLineKeys.ScanNote, e.CommandLine)
        End Function

        Public Function OpenDnoInSameClient() As Boolean
            Return Settings.OpenDnoInSameClient.Value.Value = DropDownValueNew.SameClient
        End Function


#Region "Public Properties"

        ''' <summary>
        ''' Check the application Version with Sql database value.
        ''' </summary>
        Public Shared ReadOnly Property ServerVersion As Version
            Get
                If _ServerVersion Is Nothing Then
                    Dim sVersion As String = Fundamentals.Model.General.Check_ServerFileVersion(GartaNia.Client.Common.MyApplication.Provider)
                    _ServerVersion = New Version(sVersion)
                End If
                Return _ServerVersion

            End Get
        End Property

        ''' <summary>
        ''' Office dctument sleep property. Returns the value defined in project setting 'OfficeDocumentSleep'
        ''' </summary>
        ''' <value>An integer holding the sleeping time for refreshing the office document.</value>
        Public ReadOnly Property OfficeDocumentSleep() As Integer
            Get
                If Settings.OfficeDocumentSleep Is Nothing _
                    OrElse String.IsNullOrEmpty(Settings.OfficeDocumentSleep) Then Return 10

                Return CType(Settings.OfficeDocumentSleep, Integer)
            End Get
        End Property

        Public Property IsNoSplashMode As Boolean
            Set(val As Boolean)
                _IsNoSplashMode = val
            End Set
            Get
                Return _IsNoSplashMode
            End Get
        End Property


        Public Property IsHiddenMode As Boolean
            Set(val As Boolean)
                _IsHiddenMode = val
            End Set
            Get
                Return _IsHiddenMode
            End Get
        End Property


        Public Property LicenseLic As Model.License.License
            Set(value As Model.License.License)
                _LicenseLic = value
            End Set
            Get
                Return _LicenseLic
            End Get
        End Property

        Public Property MSSqlServerEditionId As MSSqlServerEditionId
            Set(value As MSSqlServerEditionId)
                _MSSqlServerEditionId = value
            End Set
            Get
                Return _MSSqlServerEditionId
            End Get
        End Property


#End Region

#Region "Public Functions/Methods"

        Public Function ShowConfirmationMessageOnGartaniaExit() As Boolean
            Return Settings.ShowConfirmationMessageOnGartaniaExit.Value.Value = DropDownValueNew.EnabledDropDown
        End Function

        Public Shared Function ExistsOpenModalForm() As Boolean
            For Each oform As Form In My.Application.OpenForms
                If oform.Modal Then
                    If Not TypeOf oform Is IModalShow Then
                        Return True
                    ElseIf Not CType(oform, IModalShow).IgnoreModalFormWithStartUpNextInstance Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function


        Public Shared Function GetOpenModalForm() As Form
            For Each oform As Form In My.Application.OpenForms
                If oform.Modal Then
                    If Not TypeOf oform Is IModalShow Then
                        If Not TypeOf oform Is SurveyForm Then
                            Return oform
                        End If
                    ElseIf Not CType(oform, IModalShow).IgnoreModalFormWithStartUpNextInstance Then
                        If Not TypeOf oform Is SurveyForm Then
                            Return oform
                        End If
                    End If
                End If
            Next
            Return Nothing
        End Function

        Public Shared Function ExistsOpenedSurveyForm() As Boolean
            For Each oform As Form In My.Application.OpenForms
                If TypeOf oform Is SurveyForm Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Sub SurveyFormCloseAtLogout()
            Try
                For Each oform As Form In My.Application.OpenForms
                    If TypeOf oform Is SurveyForm Then
                        CType(oform, SurveyForm).LaterButtonX.PerformClick()
                        Exit For
                    End If
                Next
            Catch ex As Exception
                LogException.LogFromClient(Provider, ex, False)
            End Try
        End Sub


        Private Function UpdateExists(provider As Provider, ByRef serverVersion As String) As Boolean

            Dim updateAvailable As Boolean = False
            Dim executableInfo As FileVersionInfo =
                FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Dim ClientVersion As New Version(executableInfo.FileVersion)
            Dim ClientVersionStr As String = ClientVersion.ToString

            Dim ServerVer As Version
            Dim serverVersionStr As String
            Try
                ServerVer = MyApplication.ServerVersion
                updateAvailable = (ServerVer.Major <> ClientVersion.Major) _
                    OrElse (ServerVer.Minor <> ClientVersion.Minor) _
                    OrElse (ServerVer.Build <> ClientVersion.Build)
                serverVersionStr = ServerVer.ToString
            Catch ex As ArgumentException
                updateAvailable = True
                serverVersionStr = "'Version number cannot be retrieved'"
            End Try

            If updateAvailable Then
                serverVersion = serverVersionStr
                Return True
            End If

            Dim hotfixAvailable As Boolean = CheckForClientHotfix(provider, serverVersionStr)
            serverVersion = serverVersionStr
            Return hotfixAvailable

        End Function

        Private Sub UpdateGartaNiaClient(clientVersionStr As String, serverVersionStr As String)

            If Not IsIgnoreUpdate Then

                GartaNia.Client.SplashScreen.DoHideSplashScreen()

                Dim clientLocationFound As Boolean = True
                Dim errorMessage As String

                While Not WebServiceCreated
                    Thread.Sleep(10)
                End While

                Dim clientDirectory As String = WebService.ClientLocation()
                If clientDirectory Is Nothing OrElse clientDirectory.Length = 0 Then
                    clientLocationFound = False
                    errorMessage = "The location of the updated version of the GartaNia client has not been specified " &
                         "in the configuration file."
                Else
                    Try
                        If Not IO.Directory.Exists(clientDirectory) Then
                            clientLocationFound = False
                            errorMessage = "The location of the updated version of the GartaNia client could not be found " &
                                "(The directory was not found or the permission to read from the folder was missing)"
                        Else
                            Dim dirInfo As New IO.DirectoryInfo(clientDirectory)
                            Dim exeFound As Boolean = False
                            For Each fInfo As IO.FileInfo In dirInfo.GetFiles
                                If fInfo.Name = "GartaNia.exe" Then
                                    exeFound = True
                                End If
                            Next
                            If Not exeFound Then
                                clientLocationFound = False
                                errorMessage = "The program file GartaNia.exe was not found in the suggested client directory."
                            End If
                        End If
                    Catch ex As Exception
                        clientLocationFound = False
                        errorMessage = ex.ToString
                        LogException.LogFromClient(Provider, ex, True)
                    End Try
                End If

                If clientLocationFound Then

                    If GartaNia.Client.Common.MyApplication.MsgBoxCustom(String.Format("This GartaNia client (ver {0}) is not compatible with the server (ver {1})",
                                                  clientVersionStr, serverVersionStr) &
                           " and must be upgraded to continue.",
                        "GartaNia", "Upgrade", String.Empty, "Cancel",
                        TaskDialogStandardIcon.Information, Nothing) = DialogResult.Yes Then

                        Try
                            Dim ui As New IO.FileInfo(IO.Path.Combine(clientDirectory, "ClientUpdate.exe"))
                            Dim di As New IO.DirectoryInfo(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath))
                            ui.CopyTo(IO.Path.Combine(di.FullName, ui.Name), True)
                        Catch ex As Exception
                            LogException.LogFromClient(Provider, ex, False)
                        End Try

                        Try
                            System.Diagnostics.Process.Start(
                                IO.Path.Combine(
                                    IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "ClientUpdate.exe"),
                                String.Format("/source=""{0}""", clientDirectory))
                        Catch ex As ComponentModel.Win32Exception
                            GartaNia.Client.Common.MyApplication.MsgBox(Label.GetLabel("@ApplicationEvents_CancelledOperation"), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
                        Catch ex As Exception
                            LogException.LogFromClient(Provider, ex, False)
                        End Try
                    End If

                Else
                    GartaNia.Client.Common.MyApplication.MsgBox("This GartaNia client is not compatible with the GartaNia server." & vbNewLine & vbNewLine &
                        errorMessage, MsgBoxStyle.Critical, Nothing, Nothing, "")
                    System.Windows.Forms.Application.Exit()
                    End

                End If

                End

            End If

        End Sub


        Private Sub UpdateGartaNiaClientHotfix(clientVersionStr As String,
                                               serverVersionStr As String)
            If Not IsIgnoreUpdate Then

                GartaNia.Client.SplashScreen.DoHideSplashScreen()

                While Not WebServiceCreated
                    Thread.Sleep(10)
                End While

                Dim clientDirectory As String = WebService.ClientLocation()

                Try
                    Dim ui As New IO.FileInfo(IO.Path.Combine(clientDirectory, "ClientUpdate.exe"))
                    Dim di As New IO.DirectoryInfo(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath))
                    ui.CopyTo(IO.Path.Combine(di.FullName, ui.Name), True)
                Catch ex As Exception
                    LogException.LogFromClient(Provider, ex, False)
                End Try
                Dim upgradeDlg As New UpgradeDialog()
                If upgradeDlg.ShowDialog = DialogResult.OK Then
                    StoreGartaNiaVersionIgnoreChecks(serverVersionStr)
                    Try
                        System.Diagnostics.Process.Start(
                        IO.Path.Combine(
                            IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "ClientUpdate.exe"),
                        String.Format("/source=""{0}""", clientDirectory))
                    Catch ex As ComponentModel.Win32Exception
                        GartaNia.Client.Common.MyApplication.MsgBox(Label.GetLabel("@ApplicationEvents_CancelledOperation"), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
                    Catch ex As Exception
                        LogException.LogFromClient(Provider, ex, True)
                    End Try
                Else
                    End
                End If
            End If

        End Sub


        Private Function CheckForClientHotfix(provider As Provider, ByRef serverVersionStr As String) As Boolean

            Dim clientDir As String = String.Empty
            Dim clientCloudVersion As String = String.Empty

            Try
                If Not GartaNia.Client.Common.MyApplication.IsLoginMode Then
                    'classic client, not cloud
                    While Not WebServiceCreated
                        Thread.Sleep(10)
                        My.Application.DoEvents()
                    End While
                    clientDir = WebService.ClientLocation()
                Else
                    Dim updateInfo As LicenseManager.UpdateInfo =
                    GetCloudUpdatePathFTPHTTPS(provider, serverVersionStr)

                    If updateInfo IsNot Nothing Then
                        Dim updateCloudGartaNia As New UpdateCloudGartaNia(updateInfo)
                        clientCloudVersion = updateCloudGartaNia.CheckHotFixVersion()
                    End If
                End If
            Catch ex As Exception
                LogException.LogFromClient(provider, ex, False)
                clientDir = String.Empty
            End Try

            If Not GartaNia.Client.Common.MyApplication.IsLoginMode Then

                If clientDir Is Nothing OrElse clientDir.Length = 0 Then
                    Return False
                Else
                    Try
                        If Not IO.Directory.Exists(clientDir) Then
                            Return False
                        Else
                            Dim dirInfo As New IO.DirectoryInfo(clientDir)
                            Dim exeFound As Boolean = False
                            For Each fInfo As IO.FileInfo In dirInfo.GetFiles
                                If fInfo.Name = "GartaNia.exe" Then
                                    exeFound = True
                                    Dim executableInfo As FileVersionInfo =
                                        FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
                                    Dim clientExecutableInfo As FileVersionInfo =
                                        FileVersionInfo.GetVersionInfo(fInfo.FullName)
                                    Dim ClientCloudVer As New Version(clientExecutableInfo.FileVersion)
                                    Dim ClientVer As New Version(executableInfo.FileVersion)
                                    If ClientCloudVer.Major <> ClientVer.Major OrElse
                                        ClientCloudVer.Minor <> ClientVer.Minor OrElse
                                        ClientCloudVer.Build <> ClientVer.Build OrElse
                                        ClientCloudVer.Revision <> ClientVer.Revision Then
                                        serverVersionStr = ClientCloudVer.ToString
                                        Return True
                                    End If
                                End If
                            Next
                            If Not exeFound Then
                                Return False
                            End If
                        End If
                    Catch ex As Exception
                        LogException.LogFromClient(provider, ex, True)
                        Return False
                    End Try
                End If

            Else

                Try
                    'GartaNia.Client Version, not cloud
                    Dim executableInfo As FileVersionInfo =
                        FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
                    Dim ClientVersion As New Version(executableInfo.FileVersion)

                    'cloud
                    If String.IsNullOrEmpty(clientCloudVersion) Then Return False
                    Dim ClientCloudVer As New Version(clientCloudVersion)
                    If ClientCloudVer.Major <> ClientVersion.Major OrElse
                                                        ClientCloudVer.Minor <> ClientVersion.Minor OrElse
                                                        ClientCloudVer.Build <> ClientVersion.Build OrElse
                                                        ClientCloudVer.Revision <> ClientVersion.Revision Then
                        Return True
                    End If

                Catch ex As Exception

                    LogException.LogFromClient(provider, ex, True)
                    Return False
                End Try

            End If

            Return False

        End Function


        Private Function GetCloudUpdatePathFTPHTTPS(provider As Provider, version As String) As LicenseManager.UpdateInfo

            Dim customerCloudPath As String = Settings.FTP_HTTPS_CloudPath.Value.Value
            Dim customerCloudLogin As String = Settings.FTP_HTTPS_CloudLogin.Value.Value
            Dim customerCloudPassword As String = Settings.FTP_HTTPS_CloudPassword.Value.Value

            If String.IsNullOrEmpty(customerCloudPath) Then
                Dim cloudLogin = Security.Cryptography.SHA1.Create.ComputeHash(System.Text.Encoding.ASCII.GetBytes(My.Application.License.DataBaseName.ToCharArray))
                Return LicenseManager.UpdateInfo.FromXmlString(provider,
                                                               GartaNia.Client.Common.MyApplication.LicenseServiceClient.GetUpdatePath(My.Application.License.CustomerName, cloudLogin, version))
            End If

            Dim updateInfo = LicenseManager.UpdateInfo.Create(provider)
            updateInfo.Path = customerCloudPath
            updateInfo.Login = customerCloudLogin
            updateInfo.Password = customerCloudPassword

            Return updateInfo

        End Function

        Private Sub PerformUpdate_CloudVersion(provider As Provider, serverVersion As String)

            Dim updateInfo As LicenseManager.UpdateInfo =
            GetCloudUpdatePathFTPHTTPS(provider, serverVersion)

            If updateInfo IsNot Nothing Then
                Dim updateCloudGartaNia As New UpdateCloudGartaNia(updateInfo)
                updateCloudGartaNia.PerformUpdate()
            Else
                GartaNia.Client.Common.MyApplication.MsgBox("The current client is not compatible with the server. Please contact system administrator!",
                                     MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing, "")
            End If

            ExitApplication(False, True)

        End Sub

        Public Sub OnWebServerOffline(sender As Object, e As Providers.WebService.Provider.WebServerOfflineEventArgs, ex As SystemException)

            Track("OnWebServerOffline. Enter")

            If Not Me.IsMainFormInTray Then
                For Each f As Form In GartaNia.Client.Common.MyApplication.GartaNiaOpenForms
                    If TypeOf f Is PerfomanceTest.PerformanceEvaluation Then
                        CType(f, PerfomanceTest.PerformanceEvaluation).OnServerExceptionOccured(sender, Nothing)
                        Exit Sub
                    End If
                Next

                Dim lcf As New SystemForms.LocateServer(ex)

                If My.Application.GartaNiaExplorer Is Nothing Then
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()
                    lcf.StartPosition = FormStartPosition.CenterScreen
                    lcf.ShowInTaskbar = True
                End If

                e.Handled = True

                Dim dr As DialogResult = DialogResult.None

                If ex IsNot Nothing Then

                    ' check authentication failed and the problem is with the user ( not found )
                    If ex.ToString.Contains("WebService.PerformAuthentication") AndAlso
                        ex.ToString.Contains("UserNotFoundException") Then
                        Dim login As New LoginForm(False, GartaNia.Client.Common.MyApplication.LastUsedLoginInfo)
                        If login.ShowDialog() <> DialogResult.OK Then
                            End
                        Else
                            My.Application.RecreateProvidersForUser(login.User, login.User.Account, login.PasswordText, login.EntraIDProvider)
                            e.Retry = True
                        End If
                    Else
                        dr = ShowRetryDialog(lcf)
                        e.Retry = dr = DialogResult.Retry
                        e.WorkOffLine = dr = DialogResult.Ignore
                    End If
                Else

                    dr = ShowRetryDialog(lcf)
                    e.Retry = dr = DialogResult.Retry
                    e.WorkOffLine = dr = DialogResult.Ignore
                End If

                If e.Retry Then
                    Track("Action = Retry. Exiting Sub")
                    Return
                End If

                If e.WorkOffLine Then
                    My.Application.ApplicationTypeWork = ApplicationTypeWork.WorkOffline
                Else
                    End
                End If
            End If

        End Sub

        Public Sub OnSoapExceptionOccured(sender As Object, e As Providers.WebService.Provider.SoapExceptionOccuredEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.Warning)
            emf.ShowDialog()
            e.Handled = True
            End

        End Sub

        Public Sub OnUserLicenseExceeded(sender As Object, e As Providers.WebService.Provider.UserLicenseExceededEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.Waring_All)
            emf.ShowDialog()
            e.Handled = True
            End

        End Sub

        Public Sub OnUserExceptionOccured(sender As Object, e As Providers.WebService.Provider.UserExceptionOccuredEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            If Not IsHiddenMode Then
                Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.Waring_All)
                emf.ShowDialog()
            End If
            e.Handled = True
            End

        End Sub

        Public Sub OnSecurityExceptionOccured(sender As Object, e As Providers.WebService.Provider.SecurityExceptionOccuredEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.Error)
            emf.ShowDialog()
            e.Handled = True
            End

        End Sub

        Public Sub OnServerUnableToStart(sender As Object, e As Providers.WebService.Provider.ServerUnableToStartEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.FatalError)
            emf.ShowDialog()
            e.Handled = True
            End

        End Sub

        Public Sub OnDocumentStoreExceptionOccured(sender As Object, e As Providers.WebService.Provider.DocumentStoreExceptionOccuredEventArgs)

            If Not Me.DisplayErrorsSilently Then
                GartaNia.Client.SplashScreen.DoHideSplashScreen()
                Dim emf As New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.Warning)
                emf.ShowDialog()
                e.Handled = GartaNia.Client.Common.MyApplication.HandleDSExceptions
            Else
                e.Handled = False
            End If

        End Sub


#End Region


    End Class

End Namespace
