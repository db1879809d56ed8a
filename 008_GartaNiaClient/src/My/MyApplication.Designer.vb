Option Strict On
Option Explicit On

Imports GartaNia
Imports GartaNia.Fundamentals

Namespace My

    Partial Friend Class MyApplication

        Public SplashScreen As Global.GartaNia.Client.SplashScreen

#Region "Parameter IsLogMode"
        Public Shared IsLogMode As Boolean
#End Region

#Region "Parameter IsIgnoreUpdate"
        Public Shared IsIgnoreUpdate As Boolean
#End Region

        Private LicenseKey As String
        Private ResetAdminMode As Boolean
        Private _Session As Fundamentals.Model.Session.WebServiceSession
        Private WebService As GartaNia.Fundamentals.WebServiceClient.GartaNiaServiceClient

        Public Shared IsUpdateRequired As Boolean

#Region "Initialize Fundamentals Providers"

        ''' <summary>
        ''' Initializes providers needed by the Fundamentals library.
        ''' </summary>
        Private Sub InitializeFundamentalsProviders()
            If Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider Is Nothing Then
                Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New ClientServices.MsmqDebugMessageProvider()
            End If

            If Fundamentals.Model.FormState.ScreenBoundsProvider Is Nothing Then
                Fundamentals.Model.FormState.ScreenBoundsProvider = New ClientServices.WinFormsScreenBoundsProvider()
            End If
        End Sub

        ''' <summary>
        ''' Create the offline provider and the ApplicationContext providers.
        ''' </summary>
        Private Sub CreateOfflineProvider()
            Fundamentals.Model.Provider.SharedOfflineProvider = My.Application.OfflineProvider
            Fundamentals.Model.LinkedPicture.OfflineProvider = My.Application.OfflineProvider

            Fundamentals.Model.Settings.SharedProvider = Client.Common.MyApplication.ActualProvider
        End Sub

#End Region

#Region " Security Login "

        ''' <summary>
        ''' Gets the license key and asks to insert it if empty. Then checks the key and reads the license.
        ''' </summary>
        ''' <remarks>Security Login for users</remarks>
        Private Sub CheckLicense()

            While LicenseLic Is Nothing

                While String.IsNullOrEmpty(LicenseKey)
                    If IsLogMode Then LogStartUpInfo("security login. Get License key...") ' LOGMODE
                    Dim LicenseKeySetting As Fundamentals.Model.Setting.Value = Fundamentals.Model.Setting.Value.GetValueNew(Provider, Fundamentals.Model.Setting.SettingEnum.Setting45_LicenseKey)
                    LicenseKey = DirectCast(LicenseKeySetting, Fundamentals.Model.Setting.StringValue).ValueString()

                    If String.IsNullOrEmpty(LicenseKey) Then

                        Dim msgText As String = Label.GetLabelIfAliasExists("@ApplicationEvents_LicenseKeyContainsNoData")
                        Dim msgTitle As String = Label.GetLabelIfAliasExists("@ApplicationEvents_LicenseManagent")
                        If String.IsNullOrEmpty(msgText) Then
                            msgText = "The license key doesn´t contain any data. Do you want to insert license information?"
                        End If

                        If String.IsNullOrEmpty(msgTitle) Then
                            msgTitle = "License management"
                        End If
                        Dim ret As MsgBoxResult = Client.Common.MyApplication.MsgBox_Old(msgText, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, msgTitle)

                        If ret = MsgBoxResult.Yes Then
                            LicenseKey = InputLicenseKey()
                            Exit While
                        Else
                            End
                        End If
                    End If
                End While

                If LicenseLic Is Nothing Then
                    Try
                        Dim errMsg As String = String.Empty
                        Dim typeCorrectLicenseKey As Fundamentals.Model.License.License.TypeCorrectLicenseKey = Nothing


                        If IsLogMode Then LogStartUpInfo("security login. Checking key..") ' LOGMODE

                        If LicenseKey <> "License is corrupted" Then
                            typeCorrectLicenseKey = Fundamentals.Model.License.License.IsCorrectLicenseKey(Provider, LicenseKey, errMsg)
                        Else
                            typeCorrectLicenseKey = Fundamentals.Model.License.License.TypeCorrectLicenseKey.InvalidKey
                            errMsg = Label.GetLabelIfAliasExists("@LicenseKey_CorruptOrNotvalid")
                            If String.IsNullOrEmpty(errMsg) Then
                                errMsg = "The license key is corrupted or not valid"
                            End If
                        End If

                        If typeCorrectLicenseKey = Fundamentals.Model.License.License.TypeCorrectLicenseKey.Correct Then


                            If IsLogMode Then LogStartUpInfo("security login...Strange GetLicense") ' LOGMODE
                            Dim aLicense = Fundamentals.Model.License.License.GetLicense(Provider, LicenseKey, typeCorrectLicenseKey, errMsg, True)

                            If Not aLicense Is Nothing AndAlso typeCorrectLicenseKey = Fundamentals.Model.License.License.TypeCorrectLicenseKey.Correct Then

                                ' Sets license when app starts
                                LicenseLic = aLicense

                            End If
                        End If

                        If typeCorrectLicenseKey <> Fundamentals.Model.License.License.TypeCorrectLicenseKey.Correct Then
                            Dim msgText As String = Label.GetLabelIfAliasExists("@LicenseKey_ErrorReadingLicenseKey", {errMsg})
                            Dim msgTitle As String = Label.GetLabelIfAliasExists("@ApplicationEvents_LicenseManagent")
                            If String.IsNullOrEmpty(msgText) Then
                                msgText = String.Format("Error reading license key! {0}. Do you want to insert it again?", errMsg)
                            End If

                            If String.IsNullOrEmpty(msgTitle) Then
                                msgTitle = "License management"
                            End If

                            Dim ret As MsgBoxResult = Client.Common.MyApplication.MsgBox_Old(msgText, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, msgTitle)

                            If ret = MsgBoxResult.Yes Then
                                LicenseKey = InputLicenseKey()
                            Else
                                End
                            End If
                        End If

                    Catch ex As Exception
                        Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
                    End Try
                End If

            End While

        End Sub

        ''' <summary>
        '''                         WARNING:
        '''    DO NOT MODIFY THIS METHOD WITHOUT DISCUSSIONS WITH GARTANIA TEAM!!!
        ''' Check the language in database.
        '''                             END OF WARNING!
        ''' </summary>
        ''' <remarks>Security Login for users</remarks>
        Private Sub CheckLanguage()

            Dim userId As Integer = Provider.UserId

            If userId = -1 Then
                Exit Sub
            End If

            Dim languageFromSettings As Integer = 1

            Dim languageString As String = String.Empty

            If userId > 0 Then

                Dim clonedProvider As Fundamentals.Model.Providers.WebService.Provider = Provider.Clone()
                languageString = Fundamentals.Model.Setting.Setting.CheckUserLanguage(clonedProvider, userId)

                If Not clonedProvider Is Nothing Then
                    clonedProvider.Dispose()
                End If
                clonedProvider = Nothing
            Else
                Dim languageSetting As Fundamentals.Model.Setting.Setting = Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.Setting39_Language)
                If Not languageSetting Is Nothing Then
                    languageFromSettings = DirectCast(languageSetting.Value, Fundamentals.Model.Setting.GartaNiaObjectListValue(Of Fundamentals.Model.Localization.Language)).Value(typeSetting:=Fundamentals.Model.Setting.TypeSetting.Global)
                    languageString = Str(languageFromSettings).Trim
                End If
            End If

            Dim isDefinedBySetting As Boolean = False

            If IsNumeric(languageString) AndAlso Integer.TryParse(languageString, languageFromSettings) AndAlso languageFromSettings = -1 Then

                ' Sets True because if setting's value sends -1 this means that user's language is set by global ond there is nothing in db.
                isDefinedBySetting = True
                languageFromSettings = CInt(LicenseLic.GetDefaultOrFirstLanguage())

                Dim licensedLanguages As List(Of Fundamentals.Enums.Languages) = LicenseLic.GetListOfEnumsLanguage()

                If Not licensedLanguages Is Nothing AndAlso licensedLanguages.Count > 0 Then

                    If licensedLanguages.Count = 1 Then
                        CheckLanguage_UpdateUserLanguage(CInt(licensedLanguages(0)), isDefinedBySetting, True, False)
                        Exit Sub
                    End If
                End If

                ' Calls startup language choose form to ask user which language he prefers
                If CheckLanguage_AskUser(languageFromSettings, languageFromSettings) Then
                    Exit Sub
                End If

            End If

            If Not (IsNumeric(languageString) AndAlso Fundamentals.Enums.LanguagesExtension.IsLanguageInSupportedActiveLanguages(CType(languageString, Integer))) Then

                ' If Language in DB is not valid, gets user language from settings, updates DB with new language and ask him whether to keep this language or change it. If Yes - language is changed and updated in DB
                ' If not Language isn't changed and remained as global language. DB is also updated with old global language - other language - updated language, not like setting-value.
                languageFromSettings = CInt(Fundamentals.Model.Users.User.GetLanguageFromSettings(Provider))
                Dim oldUserLanguages As Integer = languageFromSettings
                CheckLanguage_AskUser(languageFromSettings, oldUserLanguages)
                Exit Sub

            End If

            Dim actualUserLanguage As Fundamentals.Enums.Languages = CType(CInt(languageString), Fundamentals.Enums.Languages)

            If Not Label.LabelClient Is Nothing AndAlso Label.LabelClient.Language <> actualUserLanguage Then

                Dim needUpdateUserOnDB As Boolean = False

                If Not Provider.CurrentUser Is Nothing Then
                    isDefinedBySetting = CType(Provider.CurrentUser, Fundamentals.Model.Users.User).IsDefinedBySetting
                    If Provider.CurrentUser.Language <> CType(actualUserLanguage, Integer) Then
                        needUpdateUserOnDB = True
                    End If
                End If

                CheckLanguage_UpdateUserLanguage(CInt(actualUserLanguage), isDefinedBySetting, needUpdateUserOnDB, True)

            End If

        End Sub

        ''' <summary>
        ''' Calls startup language choose form and updates the database with language user chose
        ''' </summary>
        Private Function CheckLanguage_AskUser(ByVal languageFromSettings As Integer, ByVal oldUserLanguages As Integer) As Boolean
            Dim isDefinedBySetting As Boolean = False

            If languageFromSettings < 1 Then
                languageFromSettings = CInt(LicenseLic.GetDefaultOrFirstLanguage())
                isDefinedBySetting = True
            End If

            Fundamentals.Model.Users.User.UpdateUserLanguage(Provider, Provider.UserId, languageFromSettings, isDefinedBySetting, Enums.UserSaveSourceCaller.CallFromCheckLanguage_AskUser)

            CheckLanguage_UpdateUserLanguage(languageFromSettings, isDefinedBySetting, True, False)

            ' Calls startup language choose form to ask user which language he prefers

            Dim languageForm As New UserInterface.Localize.LanguageSelectForm

            If Not languageForm.ShowDialog() = DialogResult.OK Then

                If oldUserLanguages <> languageFromSettings Then
                    Fundamentals.Model.Users.User.UpdateUserLanguage(Provider, Provider.UserId, oldUserLanguages, isDefinedBySetting, Enums.UserSaveSourceCaller.CallFromCheckLanguage_AskUserRevert)
                End If
                End
            End If

            Return True

        End Function

        ''' <summary>
        ''' Updates the user language.
        ''' </summary>
        '''<param name="newLanguage">The new language.</param>
        '''<param name="isDefinedBySetting">if set to <c>true</c> [is defined by setting].</param>
        ''' <param name="needUpdateUserOnDB">Needs to update user language on DB.</param>
        Private Sub CheckLanguage_UpdateUserLanguage(ByVal newLanguage As Integer, ByVal isDefinedBySetting As Boolean, ByVal needUpdateUserOnDB As Boolean, ByVal needReloadLabels As Boolean)
            Dim labelClient As New Label

            If needUpdateUserOnDB Then
                Fundamentals.Model.Users.User.UpdateUserLanguage(Provider, Provider.UserId, newLanguage, isDefinedBySetting, Enums.UserSaveSourceCaller.CallFromCheckLanguage_UpdateUserLanguage)
            End If

            If needReloadLabels Then
                Label.ReloadLabels()
            Else
                Label.LoadLabels("")

            End If


            CheckLanguage_UpdateUserLanguage(Label.LabelClient)
        End Sub
        ''' <summary>
        ''' Check the client user.
        ''' </summary>
        ''' <param name="labelClient">The client user</param>
        Private Sub CheckLanguage_UpdateUserLanguage(ByVal labelClient As Objects.LabelHashTable)

            'Update the labels
            Fundamentals.Label.Label = labelClient

            ' Update PropertyGridEx Labels
            If My.Application.ApplicationTypeWork <> Enums.ApplicationTypeWork.Offline Then
                PropertyGridExSetClientuser()
            End If

        End Sub
        ''' <summary>
        ''' Checks the license count for the current user and opens the Login DLG if the login fails with username and password. 
        ''' </summary>
        Private Sub SecurityLogin()

            SecurityLoginNeeded = False

            Try

                Client.SplashScreen.SplashScreen_UpdateStatusText("Logging on to GartaNia...")

                DebugCheckNeedExecDebugMethods()

                Try

                    ' Check License first!
                    ' we don't check label status because in hidden mode
                    ' we show settings form so we need labels loaded. We will load them
                    If IsLogMode Then LogStartUpInfo("security login - License check...") ' LOGMODE

                    If LicenseLic Is Nothing Then
                        CheckLicense()
                    End If

                    If LicenseLic Is Nothing Then
                        End
                    End If

                    If IsLogMode Then LogStartUpInfo("security login...Checking license for concurent users") ' LOGMODE
                    If Not CheckLicenseCountConcurentUsers() Then
                        ' 5.11.2014 - No more available licence. Set as inactive because it was incorrectly set before
                        'Login user will not be able to log in because admin did not set him as active and no licence available. 
                        'Even if, in the settings limiting the number of concurrent logins to 1 in the GartaNia, Window Services can log in to the application itself.
                        ' if no more available licence - 
                        'last active user is proclaimed as inactive. You can not log on to the application, but logged users will even when you delete the without logging off work normally. If you log off everyone, the last user can log in and activate it.
                        Client.Common.MyApplication.UnregisterRunningStatus(False)
                        End
                    End If

                    If IsLogMode Then LogStartUpInfo("security login - WS call...") ' LOGMODE

                    Client.Common.MyApplication.RegisterRunningStatus()

                    SecurityLoginPerformed = True

                Catch ex As Exceptions.User.UserLicenseExceeded
                    If TrayOnlyExists Then
                        Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
                        SecurityLoginNeeded = True
                        Return
                    Else
                        Client.SplashScreen.DoHideSplashScreen()
                        Dim emgForm As New Client.Forms.ExceptionMessage(ex, Client.Forms.ExceptionMessageDialogImage.Information)
                        emgForm.ShowDialog()
                        End
                    End If
                Catch ex As InvalidOperationException
                    If TrayOnlyExists Then
                        Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
                        SecurityLoginNeeded = True
                        Return
                    Else
                        Client.SplashScreen.DoHideSplashScreen()
                        Dim emgForm As New Client.Forms.ExceptionMessage("It appears the GartaNia server is not configured correctly, the server is responding but it is unable to process the request", ex.ToString)
                        emgForm.ShowDialog()
                        End
                    End If

                Catch ex As Exception

                    If Not SecurityLoginPerformed AndAlso IsHiddenMode Then
                        SecurityLogin_ExeptionInHiddenMode(ex)
                        Return
                    Else
                        Client.SplashScreen.DoHideSplashScreen()

                        If ex.Message.StartsWith("Current user") And ex.Message.EndsWith("is not set.") Then
                            Client.Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Critical)
                        Else
                            Dim emgForm As New Client.Forms.ExceptionMessage(ex)
                            emgForm.ShowDialog()
                        End If
                        End
                    End If
                End Try

            Catch ex As Exception

                If Not SecurityLoginPerformed AndAlso IsHiddenMode Then
                    SecurityLogin_ExeptionInHiddenMode(ex)
                    Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
                Else
                    Client.SplashScreen.DoHideSplashScreen()
                    Dim emgForm As New Client.Forms.ExceptionMessage(ex)
                    emgForm.ShowDialog()
                    End
                End If
            End Try
        End Sub

        Private Sub SecurityLogin_ExeptionInHiddenMode(ex As Exception)
            If TrayOnlyExists Then
                SecurityLoginNeeded = True
                Return
            Else
                Dim frm As New UserInterface.SystemForms.LocateServer(ex)

                Client.SplashScreen.DoHideSplashScreen()

                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ShowInTaskbar = True

                If frm.ShowDialog = DialogResult.Retry Then
                    SecurityLogin()
                    Return
                End If
            End If
        End Sub
#End Region

#Region " UpdateGartaNia "
        Private Sub GetServerVersionAndUpdateCheckProvider(ByRef serverVersion As Version, ByRef updateCheckProvider As Fundamentals.Model.Providers.WebService.Provider)
            If Not Client.Common.MyApplication.IsLoginMode Then
                serverVersion = MyApplication.ServerVersion
            Else
                Dim checkSession As Fundamentals.Model.Session.WebServiceSession = Fundamentals.Model.Session.WebServiceSession.Create()
                updateCheckProvider = Fundamentals.Model.Providers.WebService.Provider.
                    Create(checkSession, Nothing, "gartania_upgrade", "")

                updateCheckProvider.WebServerOfflineEventAllowed = False

                If Client.Common.MyApplication.ApplicationTypeWork = Enums.ApplicationTypeWork.Online Then
                    Fundamentals.Model.Provider.SharedOnlineProvider = updateCheckProvider
                    Fundamentals.Model.Settings.SharedProvider = updateCheckProvider
                End If

                Dim str As String = Fundamentals.Model.General.Check_ServerFileVersion(updateCheckProvider)
                serverVersion = New Version(str)
            End If
        End Sub

        Private Sub UpdateGartaNia()

            If IsIgnoreUpdate Then
                Return
            End If

            Dim serverVersion As Version
            Dim needUpdate As Boolean = False
            Dim clientFileVersion As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
            Dim clientVersion As New Version(clientFileVersion.FileVersion)
            Dim serverString, clientString As String
            clientString = clientVersion.ToString
            Dim updateCheckProvider As Fundamentals.Model.Providers.WebService.Provider

            Try
                GetServerVersionAndUpdateCheckProvider(serverVersion, updateCheckProvider)

                needUpdate = serverVersion.Major <> clientVersion.Major OrElse serverVersion.Minor <> clientVersion.Minor OrElse serverVersion.Build <> clientVersion.Build

                serverString = serverVersion.ToString
            Catch ex As ArgumentException
                needUpdate = True
                serverString = "'Version number cannot be retrieved'"
            End Try

            If needUpdate Then
                If Not Client.Common.MyApplication.IsLoginMode Then
                    Dim message As String = String.Empty
                    If Not ValidateCreate(System.Windows.Forms.Application.StartupPath, message) Then
                        Client.Common.MyApplication.MsgBox("You don't have permissions to write to your application directory. Please contact system administrator!",
                                MsgBoxStyle.Exclamation)
                        Return 'If you have no rights to the directory DO NOT Update!
                    End If
                    IsUpdateRequired = True
                    UpdateGartaNiaClient(clientString, serverString)
                Else
                    IsUpdateRequired = True
                    PerformUpdate_CloudVersion(updateCheckProvider, serverString)
                End If
            Else
                If CheckForClientHotfix(updateCheckProvider, serverString) Then
                    Dim message As String = String.Empty
                    If Not ValidateCreate(System.Windows.Forms.Application.StartupPath, message) Then
                        Client.Common.MyApplication.MsgBox("You don't have permissions to write to your application directory. Please contact system administrator!",
                                MsgBoxStyle.Exclamation)
                        ExitApplication(False)
                    End If
                    IsUpdateRequired = True
                    If Not Client.Common.MyApplication.IsLoginMode Then
                        UpdateGartaNiaClientHotfix(clientString, serverString)
                    Else
                        PerformUpdate_CloudVersion(updateCheckProvider, serverString)
                    End If
                End If
            End If
        End Sub
#End Region

#Region " Load Labels "

        Private Sub LoadLabels()

            Try

                Client.SplashScreen.SplashScreen_UpdateStatusText("Starting labelsystem...")

                Label.LoadLabels("") 'should be called AFTER the security login.
                Fundamentals.Label.Label = Label.LabelClient

                ' Update PropertyGridEx Labels
                PropertyGridExSetClientuser()

            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
            End Try

        End Sub

        Private Sub PropertyGridExSetClientuser()

            Try
                Dim clientuser As Fundamentals.Model.Users.User = Nothing

                If Not Client.Common.MyApplication.Provider Is Nothing AndAlso _
                        Not Client.Common.MyApplication.Provider.CurrentUser Is Nothing Then

                    If [Enum].IsDefined(GetType(Fundamentals.Enums.Languages), Client.Common.MyApplication.Provider.CurrentUser.Language) Then

                        clientuser = Client.Common.MyApplication.Provider.CurrentUser

                    End If
                End If

                PropertyGridEx.Label.SetClientuser(clientuser)
            Catch ex As Exception

                Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex, True)

            End Try

        End Sub
#End Region

#Region " Check Admin Mode, Check Icons And Check Cache "

        Private Sub CheckAdminMode()

            ' Checks the command line arguments. If the command line argument contains "/ADMIN=1" then the admin dialog will be shown
            If ExistsInCommandLineKey(CommandLineKeys.Admin, My.Application.CommandLineArgs) Then
                If Client.Common.MyApplication.IsLoginMode Then
                    MyBase.HideSplashScreen()

                    If Label.LabelsAreLoaded Then
                        Client.Common.MyApplication.MsgBox(Label.GetLabel("@General_NotAllowedToStartGartaNiaInBothModes"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
                    Else
                        Client.Common.MyApplication.MsgBox("It is not allowed to start GartaNia in login mode and in administrative mode at the same time!", MsgBoxStyle.Information, "GartaNia")
                    End If

                    End
                End If

                Dim mustShowPassswordDialog As Boolean = True

                Dim request As Fundamentals.Model.Providers.WebService.Provider.Request = New Fundamentals.Model.Providers.WebService.Provider.Request()
                Provider = Fundamentals.Model.Providers.WebService.Provider.Create(_Session, "", "", False, True, False)

                Provider.AdminUserId = Provider.RealUserId

                ' if the password is not set (null or empty) - shows the form
                mustShowPassswordDialog = Not Provider.AdministratorLogonResult = Enums.AdministratorLogonResult.AdministratorPasswordNotSet

                ' Free the provider because it will be redefined (yes, protperties are public)
                Provider.Dispose()
                Provider = Nothing

                Dim administrationDialogMode As Client.Forms.AdministrationLogonDlgModes
                If Not mustShowPassswordDialog Then
                    administrationDialogMode = Client.Forms.AdministrationLogonDlgModes.RunAtFirstTime
                Else
                    If mustShowPassswordDialog Then administrationDialogMode = Client.Forms.AdministrationLogonDlgModes.InputPassword
                End If

                Dim dialog As New Client.Forms.AdministratorLogonDlg(administrationDialogMode, String.Empty)
                dialog.StartPosition = FormStartPosition.CenterScreen

                ' loop until the user enters the password or cancel the dialog
                Do
                    If dialog.ShowDialog() = DialogResult.OK Then

                        ' calls the web service for check password
                        ' when dialog mode is set to register the password it sets the password for Admin user
                        Provider = Fundamentals.Model.Providers.WebService.Provider.Create(_Session,
                                                                                           dialog.OldAdministrationPassword, dialog.AdministrationPassword,
                                                                                           dialog.AdministrationDialogMode = Client.Forms.AdministrationLogonDlgModes.RunAtFirstTime,
                                                                                           False, True)

                        Provider.AdminUserId = Provider.RealUserId

                        ' if password is successfully set or the administrator was successfully logged on - Exits
                        If Provider.IsAdmin Then Exit Do

                        If Provider.AdministratorLogonResult = Enums.AdministratorLogonResult.WrongOldPassword Then
                            Client.Common.MyApplication.MsgBox(Label.GetLabel("@General_WrongOldPassword"))
                        ElseIf Provider.AdministratorLogonResult = Enums.AdministratorLogonResult.WrongAdminPassword Then
                            Client.Common.MyApplication.MsgBox(Label.GetLabel("@General_WrongAdmiPassword"))
                        ElseIf Provider.AdministratorLogonResult = Enums.AdministratorLogonResult.AdministratorPasswordSet Then
                            Client.Common.MyApplication.MsgBox(Label.GetLabel("@General_PasswordAlreadyExists.LoginOrChange"))
                            dialog.AdministrationDialogMode = Client.Forms.AdministrationLogonDlgModes.InputPassword
                        ElseIf Provider.AdministratorLogonResult = Enums.AdministratorLogonResult.AdministratorPasswordNotSet Then
                            Client.Common.MyApplication.MsgBox(Label.GetLabel("@General_PasswordNotSetPleaseSetThePassword"))
                            dialog.AdministrationDialogMode = Client.Forms.AdministrationLogonDlgModes.RunAtFirstTime
                        End If
                        Provider.Dispose()
                        Provider = Nothing
                    Else
                        ' If the dialog result is not OK, then this means that the user canceled the login/change password
                        ' In this case the application will be shutdown.
                        End
                    End If
                Loop

            Else
                ' if we doesn't start with /ADMIN=1 resets the admin mode
                ResetAdminMode = True

                If Provider.IsAdmin Then
                    Fundamentals.Model.General.ShutdownAdminMode(Provider)
                End If
            End If

            Client.Common.MyApplication.Provider = Provider

        End Sub

        Private Sub CheckIcons()

            Client.SplashScreen.SplashScreen_UpdateStatusText("Checking icons...")

            Fundamentals.Model.Icon.Icon.OfflineProvider = My.Application.OfflineProvider

            Dim serverLastEditedDate As Double
            serverLastEditedDate = Fundamentals.Model.Icon.Icon.GetLastEditedDate(Provider)
            Dim offlineLastEditedDate As Double
            offlineLastEditedDate = Fundamentals.Model.Icon.Icon.GetLastEditedDate(My.Application.OfflineProvider)

            If System.Math.Abs(serverLastEditedDate - offlineLastEditedDate) > 3.571428571428572E-05 Then
                Fundamentals.Model.Icon.Icon.UpdateOffline(Provider, My.Application.OfflineProvider)
            End If
        End Sub

        Private Sub CheckCache()

            Client.SplashScreen.SplashScreen_UpdateStatusText("Checking cache...")

            Client.Common.MyApplication.GeneralActions.CheckCache()

        End Sub

#End Region

    End Class

End Namespace
