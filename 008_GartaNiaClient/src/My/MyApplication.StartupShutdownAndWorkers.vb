Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.Editors.DateTimeAdv
Imports GartaNia
Imports GartaNia.Client.Common
Imports GartaNia.Client.Import
Imports GartaNia.Client.Models.Controls
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals.Enums
Imports Gartania.CacheHelperFunctions.Models
Imports GartaNia.Fundamentals.Model

Namespace My
    Partial Friend Class MyApplication

        Private CounterSleepOnShutdown As Integer
        Private CounterSleepSuicideBW As Integer
        Private WebServiceCreated As Boolean
        Private Shared Timer As GartaNia.Fundamentals.Model.Timer
        Private CommandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Private Shared IsBackGroundJobRunning As Boolean
        Private Shared LastPerformanceCounter As Long

#Region "Network availability change"

        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, _
                                                             ByVal e As Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged

            If My.Application.GartaNiaExplorer Is Nothing Then
                Return
            End If
            If My.Application.GartaNiaExplorer.OUTreeExplorer Is Nothing Then
                Return
            End If

            If e.IsNetworkAvailable Then
                My.Application.GartaNiaExplorer.OUTreeExplorer.NetworkAvailabilityLabeltem.Visible = False
                My.Application.GartaNiaExplorer.OUTreeExplorer.NetworkAvailabilityLabeltem.Text = ""
            Else
                My.Application.GartaNiaExplorer.OUTreeExplorer.NetworkAvailabilityLabeltem.Visible = True
                My.Application.GartaNiaExplorer.OUTreeExplorer.NetworkAvailabilityLabeltem.Text = Label.GetLabel("@General_NetworkUnvailable")
            End If
        End Sub

#End Region

#Region "Shutdown"

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            ShutDownGartaNia(False)

        End Sub

        Public Function GetPreviewCacheClearOrder() As Fundamentals.Model.Setting.SettingDropDownItemNew
            Return CType(Fundamentals.Model.Settings.AllSettings(1012).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting)
        End Function

        Private Sub ClearPreviewCache()
            Try
                'Limited caching for preview
                Dim dirInfo As New DirectoryInfo(Path.Combine(GartaNia.Client.Common.MyApplication.OfflineProvider.GetOfflineStoragePath, "Previews\"))
                If Directory.Exists(dirInfo.FullName) Then
                    Dim mDirInfo As DirectoryInfo = New DirectoryInfo(dirInfo.FullName)
                    Dim fileList As FileInfo() = mDirInfo.GetFiles("*.*", SearchOption.AllDirectories)
                    Dim CachingOption As Fundamentals.Model.Setting.SettingDropDownItemNew = GetPreviewCacheClearOrder()
                    For Each fileItem As FileInfo In fileList
                        Select Case CachingOption
                            Case Fundamentals.Model.Setting.SettingDropDownItemNew.Cache_Clear_Always
                            Case Fundamentals.Model.Setting.SettingDropDownItemNew.Cache_Clear_Week
                                If fileItem.CreationTime >= Today.AddDays(-7) Then
                                    Continue For
                                End If
                            Case Fundamentals.Model.Setting.SettingDropDownItemNew.Cache_Clear_Month
                                If fileItem.CreationTime >= Today.AddDays(-30) Then
                                    Continue For
                                End If
                            Case Else
                                Continue For
                        End Select

                        Try
                            System.IO.File.SetAttributes(fileItem.FullName, System.IO.FileAttributes.Normal)
                        Catch
                        End Try
                        Try
                            fileItem.Delete()
                        Catch ex As Exception
                        End Try
                    Next

                    If Functions.File.FolderExists(dirInfo.FullName) Then
                        Dim mDirExplorerInfo = New DirectoryInfo(dirInfo.FullName)
                        For Each mDirToDel In mDirExplorerInfo.GetDirectories
                            Functions.File.DeleteEmptyFolders(mDirToDel.FullName)
                        Next
                    End If
                End If
            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex, True)
            End Try
        End Sub

        Private WithEvents SuicideBackgroundWorker As BackgroundWorker

        Private Sub SuicideBackgroundWorker_DoWork(ByVal sender As Object, args As System.ComponentModel.DoWorkEventArgs) Handles SuicideBackgroundWorker.DoWork
            Dim stopWatch As New Stopwatch()
            stopWatch.Start()
            Do
                Thread.Sleep(1000)
                CounterSleepSuicideBW += 1
            Loop While (stopWatch.ElapsedMilliseconds < 60000) OrElse (IsBackGroundJobRunning AndAlso stopWatch.ElapsedMilliseconds < 180000)
            stopWatch.Stop()
        End Sub

        Private Sub SuicideBackgroundWorker_WorkerCompleted(ByVal sender As Object, args As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SuicideBackgroundWorker.RunWorkerCompleted
            Dim currentProcess As System.Diagnostics.Process = Process.GetCurrentProcess()
            If currentProcess IsNot Nothing Then
                Track($"Killed: CounterSleepOnShutdown - {CounterSleepOnShutdown}; CounterSleepSuicideBW - {CounterSleepSuicideBW}; IsBackGroundJobRunning - {IsBackGroundJobRunning}")
                currentProcess.Kill()
            End If
        End Sub

        Private Sub ShutDownGartaNia(Optional ByVal closingAfterUpdate As Boolean = False)
            If Provider Is Nothing Then Exit Sub 'if the provider is null it means the application was closed because there were no right to logon
            SuicideBackgroundWorker = New BackgroundWorker
            SuicideBackgroundWorker.RunWorkerAsync()
            If My.Application.ApplicationTypeWork = Fundamentals.Enums.ApplicationTypeWork.WebAddin Then
                Exit Sub
            End If
            If Not closingAfterUpdate Then
                SendExceptions()
                Try
                    ClearHomeDirectory()
                    ClearPreviewCache()
                    ClearAppDataAddinReadOnly()
                Catch ex As Exception
                    Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex, False)
                End Try
                Gartania.CacheHelperFunctions.UserCache.UserCache_LoadById(Provider, Provider.UserId) 'reload changed user cached
                If Provider.IsAdmin Then 'Administrators can have disabled all the issuers while being Admin at least one Issuer must be enabled in each account
                    Fundamentals.Model.General.ShutdownAdminMode(Provider)
                End If
                'Wait for all other background jobs to end execution
                While IsBackGroundJobRunning
                    Thread.Sleep(1000)
                    CounterSleepOnShutdown += 1
                End While
                UnregisterRunningStatus(True)
            End If
            Process.GetCurrentProcess.Kill()
        End Sub

#End Region

#Region "Custom translation"

        Private Sub LocalizeStringAddHandler(sender As Object, _
                                             e As LocalizeEventArgs)

            If Label.LabelsAreLoaded = False Then
                e.Handled = False
            Else
                If e.Key = LocalizationKeys.MessageBoxCancelButton Then
                    e.LocalizedValue = Label.GetLabel("@General_Cancel")
                    e.Handled = True

                ElseIf e.Key = LocalizationKeys.MessageBoxCloseButton Then
                    e.LocalizedValue = Label.GetLabel("@General_Close")
                    e.Handled = True

                ElseIf e.Key = LocalizationKeys.MessageBoxHelpButton Then
                    e.LocalizedValue = Label.GetLabel("@General_Help")
                    e.Handled = True

                ElseIf e.Key = LocalizationKeys.MessageBoxNoButton Then
                    e.LocalizedValue = Label.GetLabel("@General_No")
                    e.Handled = True

                ElseIf e.Key = LocalizationKeys.MessageBoxOkButton Then
                    e.LocalizedValue = Label.GetLabel("@General_OK")
                    e.Handled = True

                ElseIf e.Key = LocalizationKeys.MessageBoxYesButton Then
                    e.LocalizedValue = Label.GetLabel("@General_Yes")
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.OverlfowDisplayMoreTooltip Then
                    e.LocalizedValue = Label.GetLabel("@DNB_MoreButtons")
                    e.Handled = True
                Else
                    e.Handled = False
                End If
            End If
        End Sub

#End Region

#Region "Aspose license"

#Region "BackgroundWorker RegisterAsposeLicenseWorker"

        Private WithEvents RegisterAsposeLicenseWorker As BackgroundWorker

        Public Sub RegisterAsposeLicenseWorkerStart()
            If RegisterAsposeLicenseWorker Is Nothing OrElse Not RegisterAsposeLicenseWorker.IsBusy Then
                RegisterAsposeLicenseWorker = New BackgroundWorker()
                RegisterAsposeLicenseWorker.WorkerReportsProgress = False
                RegisterAsposeLicenseWorker.RunWorkerAsync()
            End If
        End Sub

#End Region

        Private Sub InProgressDistributionWorker_DoWork(ByVal sender As Object, _
                                                        ByVal e As System.ComponentModel.DoWorkEventArgs) _
                                                        Handles RegisterAsposeLicenseWorker.DoWork
            Dim wordLic As Aspose.Words.License = New Aspose.Words.License
            wordLic.SetLicense("Aspose.Total.lic")
            Dim xsLLic As Aspose.Cells.License = New Aspose.Cells.License
            xsLLic.SetLicense("Aspose.Total.lic")
            Dim pdfLic As Aspose.Pdf.License = New Aspose.Pdf.License
            pdfLic.SetLicense("Aspose.Total.lic")
            Dim pptLic As Aspose.Slides.License = New Aspose.Slides.License
            pptLic.SetLicense("Aspose.Total.lic")
        End Sub

#End Region

#Region "BackgroundWorker GetWebServiceWorker"

        Private WithEvents CreateWebServiceWorker As BackgroundWorker

        Public Sub CreateWebServiceAsync()
            If CreateWebServiceWorker Is Nothing OrElse Not CreateWebServiceWorker.IsBusy Then
                CreateWebServiceWorker = New BackgroundWorker()
                CreateWebServiceWorker.WorkerReportsProgress = False
                CreateWebServiceWorker.RunWorkerAsync()
            End If
        End Sub

        Private Sub GetWebServiceWorker_DoWork(ByVal sender As Object, _
                                               ByVal e As System.ComponentModel.DoWorkEventArgs) _
                                               Handles CreateWebServiceWorker.DoWork
            WebService = New Fundamentals.WebServiceClient.GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentWebServer.Url)
        End Sub

        Private Sub GetWebServiceWorker_RunWorkerCompleted(ByVal sender As Object, _
                                                           ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                                                           Handles CreateWebServiceWorker.RunWorkerCompleted
            WebServiceCreated = True
        End Sub

#End Region

#Region "TakeInstanceName"

        Public Function TakeInstanceName(serverURL As String) As String
            Dim serverInstance As String = ""

            Dim URLParts As String() = serverURL.Split("/"c)
            For Each part As String In URLParts
                If part.ToLower = "" OrElse _
                    part.ToLower = "http:" OrElse _
                    part.ToLower = "https:" OrElse _
                    part.ToLower = "service.asmx" OrElse _
                    part.ToLower = "webservice.asmx" OrElse _
                    part.ToLower = "documentstore.asmx" Then
                    Continue For
                End If
                serverInstance += part.Replace("_", "").Replace("-", "").Replace(":", "").Replace(".", "").Replace(" ", "").Trim
            Next
            Return serverInstance
        End Function

#End Region

        Private Sub MyApplication_Startup(ByVal sender As Object,
                                          ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Timer = New GartaNia.Fundamentals.Model.Timer()
            Timer.Start()
            GartaNiaInstanceFromSettings = ""
            If My.Settings.GartaNiaServer <> "" Then
                GartaNiaInstanceFromSettings = TakeInstanceName(My.Settings.GartaNiaServer)
            ElseIf My.Settings.GartaNiaCustomServer <> "" Then
                GartaNiaInstanceFromSettings = TakeInstanceName(My.Settings.GartaNiaCustomServer)
            End If
            Fundamentals.Model.Providers.Offline.OfflineStorage.GartaNiaInstanceFromSettings = GartaNiaInstanceFromSettings
            CustomWebServerUrlFromSettings = My.Settings.GartaNiaCustomServer

            Fundamentals.Model.Providers.Offline.OfflineStorage.ClientConfigurationOfflineFolder = CachePath


            GartaNia.ApplicationContext.CreateWebServerApplicationContext(GetCurrentWebServer(), GetCurrentCustomWebServer())
            CreateWebServiceAsync()

            AddHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeStringAddHandler

            GartaNia.Client.Common.MyApplication.CommandLines = e.CommandLine
            IsHiddenMode = ExistsInCommandLineKey(MyApplication.CommandLineKeys.Hidden, My.Application.CommandLineArgs) 'No username no password and no splash
            IsNoSplashMode = ExistsInCommandLineKey(MyApplication.CommandLineKeys.NoSplash, My.Application.CommandLineArgs)

            IsLoginMode = ExistsInCommandLineKey(MyApplication.CommandLineKeys.Login, My.Application.CommandLineArgs) OrElse _
                          String.IsNullOrEmpty(My.Settings.GartaNiaServer)
            WasLoginKeyUsed = ExistsInCommandLineKey(MyApplication.CommandLineKeys.Login, My.Application.CommandLineArgs)
            IsConversionMode = ExistsInCommandLineKey(MyApplication.CommandLineKeys.Conversion, My.Application.CommandLineArgs)
            IsLogMode = ExistsInCommandLineKey(MyApplication.CommandLineKeys.LogMode, My.Application.CommandLineArgs)
            IsIgnoreUpdate = ExistsInCommandLineKey(MyApplication.CommandLineKeys.IgnoreUpdate, My.Application.CommandLineArgs)

            QueryPerformanceCounter(LastPerformanceCounter)

            If IsLogMode Then
                LogStartUpInfo("start...")
            End If
            DateTimeInput.CurrentCulture = Globalization.CultureInfo.CurrentCulture

            If (Not IsHiddenMode AndAlso Not IsNoSplashMode) Then
                If IsLogMode Then
                    LogStartUpInfo("loading splashscreen....")
                End If
                GartaNia.Client.SplashScreen.CreateSplashScreen(Me)
            End If

            If IsLogMode Then
                LogStartUpInfo("register Aspose license....")
            End If
            ' Register Aspose License 
            RegisterAsposeLicenseWorkerStart()

            If IsLogMode Then
                LogStartUpInfo("creating provider...")
            End If

            If IsLogMode Then
                LogStartUpInfo("check login mode....")
            End If
            ' Create Provider 
            My.Application.ApplicationTypeWork = ApplicationTypeWork.DesktopClient
            InitializeFundamentalsProviders()
            If Not IsLoginMode Then
                If IsLogMode Then
                    LogStartUpInfo("CheckWebServer....")
                End If
                If Not CheckWebServer() Then
                    IsLoginMode = True
                    CheckLoginMode(True, True)
                End If
            Else
                If IsLogMode Then
                    LogStartUpInfo("CheckLoginMode....")
                End If
                CheckLoginMode(False, True)
            End If
            If IsLogMode Then
                LogStartUpInfo("CreateOnlineProvider....")
            End If
            If _Provider Is Nothing Then
                CreateOnlineProvider()
            End If

            If IsLogMode Then
                LogStartUpInfo("ExplorerManager....")
            End If
            ExplorerManager = New GartaNia.Client.ClientServices.ExplorerManager()

            If IsLogMode Then
                LogStartUpInfo("DocumentProcessManager....")
            End If
            DocumentProcessManager = New GartaNia.Client.ClientServices.DocumentProcessManager()

            If IsLogMode Then
                LogStartUpInfo("GeneralActions....")
            End If

            GeneralActions = New GartaNia.Client.ClientServices.GeneralActions()

            If My.Application.ApplicationTypeWork = Fundamentals.Enums.ApplicationTypeWork.DesktopClient Then
                If IsLogMode Then
                    LogStartUpInfo("ClientConfiguration....")
                End If
                If ClientConfiguration IsNot Nothing Then
                    If IsLogMode Then
                        LogStartUpInfo("ClientConfiguration.OfflineRootFolder....")
                    End If
                    Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPathSettingString = ClientConfiguration.OfflineRootFolder
                End If
            Else
                Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPathSettingString = Fundamentals.Model.Configuration.ClientConfiguration.LoadOfflineRootFolder
            End If

            If IsLogMode Then
                LogStartUpInfo("CreateOfflineProvider....")
            End If

            CreateOfflineProvider()
            If IsLogMode Then
                LogStartUpInfo("checking administrator mode...")
            End If
            CheckAdminMode()
            If IsLogMode Then
                LogStartUpInfo("CheckExtendedInfo...")
            End If
            CheckExtendedInfo()
            If Not Provider.IsAdmin Then
                If IsLogMode Then
                    LogStartUpInfo("checking that user has client access...")
                End If
                Dim AccessClientModified As Boolean = GartaNia.Client.Common.MyApplication.Provider.CurrentUser Is Nothing OrElse _
                                                      (GartaNia.Client.Common.MyApplication.Provider.CurrentUser IsNot Nothing AndAlso _
                                                      Not GartaNia.Client.Common.MyApplication.Provider.CurrentUser.AccessClient)
                If AccessClientModified AndAlso Not IsLoginMode AndAlso GartaNia.Client.Common.MyApplication.Provider.CurrentUser IsNot Nothing Then
                    'Update if the user has no access client
                    UpdateGartaNia()
                End If
                If AccessClientModified Then
                    If IsLogMode Then
                        LogStartUpInfo("user does not have client access")
                    End If
                    Dim MBText As String
                    If Label.LabelsAreLoaded Then
                        If GartaNia.Client.Common.MyApplication.Provider.CurrentUser Is Nothing Then
                            MBText = Label.GetLabel("@General_CurrentUserNoClientAccess")
                        Else
                            MBText = Label.GetLabel("@General_UnableStartGartaNiaClient", GartaNia.Client.Common.MyApplication.Provider.CurrentUser.UserDomainAndAccount)
                        End If
                    Else
                        If GartaNia.Client.Common.MyApplication.Provider.CurrentUser Is Nothing Then
                            MBText = "Unable to start GartaNia client. The current user does not have client access. Please contact your system administrator for details."
                        Else
                            MBText = String.Format("Unable to start GartaNia client. The user '{0}' does not have client access. Please contact your system administrator for details.", _
                                         GartaNia.Client.Common.MyApplication.Provider.CurrentUser.UserDomainAndAccount)
                        End If
                    End If
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()
                    GartaNia.Client.Common.MyApplication.MsgBox(MBText, MsgBoxStyle.Exclamation, "GartaNia", Nothing, "")
                    If Not IsLoginMode Then
                        End
                    Else
                        ResetLastUsedLoginInfo()
                        CheckLoginMode(True, False)
                    End If
                End If
            End If
            If IsLogMode Then
                LogStartUpInfo("security login...")
            End If
            SecurityLogin()
            If SecurityLoginNeeded Then
                If IsLogMode Then
                    LogStartUpInfo("security login failed")
                End If
            Else
                MyApplication_Startup_AfterSecurityLogin()
                Fundamentals.Model.FileType.LoadAll(Provider)
                CheckForUnusedIndexesAndLog()
                ClearHomeDirectoryCheckOutFolderAsync()
                ClearPreviewCache()
                GartaNia.Client.Designer.BuildInControls.UserMentionControl.UsersListForm.RunUsersLoadThread()
                RegistryManager.DeployRegistryForGartaNiaAddinResiliencyAsync()
            End If
        End Sub

        Public Sub CheckForUnusedIndexesAndLog()
            UnusedIndexesBackgroundWorkerStart()
        End Sub

#Region "BackgroundWorker UnusedIndexesBackgroundWorker"

        Private WithEvents UnusedIndexesBackgroundWorker As BackgroundWorker

        Public Sub UnusedIndexesBackgroundWorkerStart()
            If UnusedIndexesBackgroundWorker Is Nothing OrElse Not UnusedIndexesBackgroundWorker.IsBusy Then
                If GartaNia.Client.Common.MyApplication.LicenseServiceClient Is Nothing Then
                    Exit Sub
                End If
                UnusedIndexesBackgroundWorker = New BackgroundWorker()
                UnusedIndexesBackgroundWorker.WorkerReportsProgress = False
                UnusedIndexesBackgroundWorker.RunWorkerAsync()
            End If
        End Sub

#End Region

    End Class

End Namespace
