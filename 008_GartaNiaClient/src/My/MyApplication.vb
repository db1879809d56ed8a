' Handles application-level startup and runtime events for the Windows Forms client.
' MyApplication_Startup_AfterSecurityLogin calls MyApplication_PrepareStart to load settings,
' check directories, the licence and the current user, load labels and caches, and then sets up
' permissions and the user's home directory. MyApplication_StartupNextInstance takes the command
' line of a later launch and routes it to the running explorer: opening .dno shortcuts, running
' import wizards, switching to hidden mode, or locating cases and documents. Workflow start
' requests are delayed by a one-shot timer, and version and unused-index reports go to the licence
' service away from the UI thread.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users
Imports JSON_functions

Namespace My

    Partial Friend Class MyApplication

        Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

        ''' <summary>
        ''' Main window used by hidden-mode handling; it is filled with GartaNiaExplorer only when
        ''' it is still Nothing as hidden mode is entered.
        ''' </summary>
        Public Shared _MainForm As Form

        ''' <summary>
        ''' The list of workflows rides on the timer's Tag, so WorkflowTimer_Tick gets it back
        ''' without a shared field. Interval 1000 gives a delay of one second.
        ''' </summary>
        Private Shared Sub Provider_WorkflowNeedStarting(workflowsToStartAtClient As GartaNia.Workflow.WorkflowStartItemList) Handles _Provider.WorkflowNeedStarting
            ' Start the workflows as timer, so that the FormRecordChange trigger has some time to end before a user-defined form is shown.

            Dim workflowTimer As New System.Windows.Forms.Timer() With {.Tag = workflowsToStartAtClient, .Interval = 1000}
            ' Starting before the handler is attached is harmless: a Windows Forms timer raises
            ' Tick through the message loop, which cannot run until this handler returns.
            workflowTimer.Start()

            AddHandler workflowTimer.Tick, AddressOf WorkflowTimer_Tick
        End Sub

        ''' <summary>
        ''' Runs once per timer, on the UI thread, and starts each queued workflow in list order.
        ''' </summary>
        Private Shared Sub WorkflowTimer_Tick(sender As Object, e As EventArgs)

            Dim workflowTimer As System.Windows.Forms.Timer = TryCast(sender, System.Windows.Forms.Timer)

            If workflowTimer IsNot Nothing Then
                ' Stopping first makes this a one-shot timer, so a slow StartWorkflow cannot cause
                ' a second tick to start the same workflows again.
                workflowTimer.Stop()

                ' TryCast returns Nothing for a Tag of another type, and that case is skipped
                ' together with an empty list.
                Dim workflowsToStartAtClient As GartaNia.Workflow.WorkflowStartItemList = TryCast(workflowTimer.Tag, GartaNia.Workflow.WorkflowStartItemList)

                If workflowsToStartAtClient IsNot Nothing AndAlso workflowsToStartAtClient.Count > 0 Then

                    For Each startItem In workflowsToStartAtClient
                        ActionModel.WorkFlowAction.StartWorkflow(startItem.WorkflowId, startItem.StartUpFormId, startItem.RecordId, startItem.NodeType, startItem.StartedBy)
                    Next

                End If

            End If

        End Sub

#Region "Public Functions: Events"

        ''' <summary>
        ''' Order matters here: settings and permissions are loaded before the provider is handed to
        ''' the web service and settings layers, and the licence service client must exist before
        ''' CheckLicense runs. The user check comes before the start-up preferences are saved, so a
        ''' failed start is never recorded as successful.
        ''' </summary>
        Private Sub MyApplication_PrepareStart()

            If IsLogMode Then
                LogStartUpInfo("loading settings...")
            End If
            UserInterface.Forms.GartaNiaExplorer.SettingStart()
            PermissionStart()

            If IsLogMode Then
                LogStartUpInfo("checking needed directories...")
            End If

            ' Creates the GartaNia folder, the temp folder, the offline folder and the cache
            ' folder before any later step writes to them.
            CheckCreateDirectory(GartaNia.Fundamentals.Functions.IO.Path.GetGartaniaFolder())
            CheckCreateDirectory(GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp())
            CheckCreateDirectory(OfflinePath)
            CheckCreateDirectory(CachePath)

            ' The web service layer and the shared settings read the same Provider instance, so
            ' requests and settings lookups run under the same user and connection.
            GartaNia.Client.WebService.WSRequest.Provider = Provider

            Model.Settings.SharedProvider = Provider

            ' The licence service: at the administrator's address of the server connections
            ' setting, where 009 reads it.
            Common.MyApplication.LicenseServiceUrl = CType(Model.Settings.AllSettings(Setting.SettingEnum.ServerConnections).Value, Setting.StringValue)(Setting.TypeSetting.AdminSetting)
            ' This client is used later by the version and unused-index reporting, which checks it
            ' for Nothing before use.
            Common.MyApplication.LicenseServiceClient = New Fundamentals.WebServiceClient.LicenseServiceClient(Common.MyApplication.LicenseServiceUrl)

            If ResetAdminMode Then
                Fundamentals.Model.General.ResetAdminMode(Provider)
            End If

            If IsLogMode Then
                LogStartUpInfo("checking license...")
            End If

            CheckLicense()

            If IsLogMode Then
                LogStartUpInfo("saveing successful prefs...")
            End If

            ' With no current user the rest of start-up cannot run, so the process ends right away
            ' with End after the message box. No later event or cleanup code runs.
            If Provider.CurrentUser Is Nothing Then
                Common.MyApplication.MsgBox("Current user cannot be initialized. Please contact system administartor!", MsgBoxStyle.Critical, "GartaNia", Nothing, "")
                End
            End If

            SaveSuccessfulStartupPreferences()

            If IsLogMode Then
                LogStartUpInfo("checking user language...")
            End If

            If IsLogMode Then
                LogStartUpInfo("loading labels...")
            End If
            LoadLabels()

            If IsLogMode Then
                LogStartUpInfo("checking icons...")
            End If
            CheckIcons()

            If IsLogMode Then
                LogStartUpInfo("checking cache...")
            End If

            CheckCache()

            ' Failing to clear the temp directories is logged without showing a message and does
            ' not stop start-up.
            Try
                If IsLogMode Then
                    LogStartUpInfo("clear temp directoreies...")
                End If
                ClearDirectories()
            Catch ex As Exception
                LogException.LogFromClient(Provider, ex, False)
            End Try

        End Sub

        ''' <summary>
        ''' Full start-up sequence after the security login. When IsLoginMode is set the update
        ''' check is skipped and everything else still runs.
        ''' </summary>
        Private Sub MyApplication_Startup_AfterSecurityLogin()

            MyApplication_PrepareStart()

            If IsLoginMode = False Then
                If IsLogMode Then
                    LogStartUpInfo("check for updates...")
                End If


                UpdateGartaNia()
            End If

            ' Both workers receive the provider as their argument, and RunWorkerAsync returns at
            ' once, so start-up does not wait for the version or statistics reports.
            StoreGartaNiaVersionBackGroundWorker = New BackgroundWorker()
            StoreGartaNiaVersionBackGroundWorker.RunWorkerAsync(Common.MyApplication.Provider)

            SendEnvironmentalStatisticsBackGroundWorker = New BackgroundWorker()
            SendEnvironmentalStatisticsBackGroundWorker.RunWorkerAsync(Common.MyApplication.Provider)

            If IsLogMode Then
                LogStartUpInfo("checking client\user configuration...")
            End If

            GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText(Label.GetLabel("@Application_OpeningGartaNia"))

            If IsLogMode Then
                LogStartUpInfo("startUp check ...")
            End If

            If IsLogMode Then
                LogStartUpInfo("loading licenses...")
            End If

            If IsLogMode Then
                LogStartUpInfo("starting gartaniaexplorer...")
            End If

            If IsLogMode Then
                FinishLog()
            End If

            ' The licence is handed to the permission functions before the caches and
            ' home-directory permissions are set up.
            Permission.[Function].License = License

            InitializeCaches()

            AssignPermissions()
        End Sub

        ''' <summary>
        ''' Creates the current user's real home directory only when it is missing, and grants the
        ''' logged-in domain\account full control, inherited by subfolders and files. A directory
        ''' that already exists keeps its current access rules.
        ''' </summary>
        Private Sub AssignPermissions()

            Try
                Dim userObj As User = Gartania.CacheHelperFunctions.UserCache.UserCache_LoadById(Model.Settings.SharedProvider, Model.Settings.SharedProvider.UserId)

                If Not Directory.Exists(userObj.RealHomeDirectory) Then

                    Directory.CreateDirectory(userObj.RealHomeDirectory)

                    ' The account name is built as Domain\Account from the provider's current
                    ' user; ContainerInherit Or ObjectInherit makes the rule apply to everything
                    ' created inside the directory later.
                    Dim rule As New FileSystemAccessRule(Common.MyApplication.Provider.CurrentUser.Domain & "\" & Common.MyApplication.Provider.CurrentUser.Account, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

                    Dim directoryInfo As New DirectoryInfo(userObj.RealHomeDirectory)
                    ' The existing ACL is read, the new rule is appended and the whole ACL is
                    ' written back, so rules already on the directory are kept.
                    Dim directorySecurity As DirectorySecurity = directoryInfo.GetAccessControl()

                    directorySecurity.AddAccessRule(rule)

                    directoryInfo.SetAccessControl(directorySecurity)
                End If

            Catch ex As Exception

            End Try

        End Sub




        ''' <summary>
        ''' Every path through this handler sets ExitApplication to False, so an unhandled exception
        ''' never closes the client from here; the cases only decide whether the exception is
        ''' ignored silently, shown as a short message, logged, or shown in the exception dialog.
        ''' </summary>
        Private Sub MyApplication_UnhandledException(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException

            If HandleUnhandledExceptionWithNoMessage Then
                e.ExitApplication = False
                Return
            End If

            ' Before the security login in hidden mode no window should appear, so the exception
            ' is dropped without any message.
            If SecurityLoginPerformed = False AndAlso IsHiddenMode Then
                e.ExitApplication = False
                Return
            End If

            ' A NullReferenceException raised from the DevComponents validator during
            ' OnHandleCreated is matched on its stack trace and ignored without a message.
            If TypeOf e.Exception Is System.NullReferenceException AndAlso DirectCast(e.Exception, NullReferenceException).StackTrace.Contains("DevComponents.DotNetBar.Validator.") AndAlso DirectCast(e.Exception, NullReferenceException).StackTrace.Contains(".OnHandleCreated(EventArgs e)") Then
                e.ExitApplication = False
                Return
            End If

            If TypeOf e.Exception Is System.ComponentModel.Win32Exception Then

                ' The message is compared both in English and in a lowercased localized wording,
                ' so the check holds on both system languages.
                If e.Exception.Message = "The system cannot find the file specified" OrElse e.Exception.Message.ToLower() = "den angivne fil blev ikke fundet" Then
                    ' Only a missing-file error from a shell-executed Process.Start called from
                    ' the window message callback gets the short "cannot find file" message; other
                    ' missing-file errors go on to the general handling below.
                    If e.Exception.StackTrace.Contains("System.Diagnostics.Process.StartWithShellExecuteEx(ProcessStartInfo startInfo)") AndAlso e.Exception.StackTrace.Contains("System.Windows.Forms.NativeWindow.Callback(IntPtr hWnd, Int32 msg, IntPtr wparam, IntPtr lparam)") Then
                        e.ExitApplication = False
                        Common.MyApplication.MsgBox(Label.GetLabel("@General_CannotFindFile"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing, "") 'cannot find the file specified(2) when open email attachment
                        Return
                    End If
                End If

            End If

            ' ArgumentOutOfRangeException is only logged, with the flag set to True, and no dialog
            ' is shown to the user.
            If TypeOf e.Exception Is ArgumentOutOfRangeException Then
                LogException.LogFromClient(Provider, e.Exception, True)
            Else

                ' Catch Exceptions
                Dim Msg As New Forms.ExceptionMessage(e.Exception)

                ' Reading the current user can itself fail when the exception happened early, so
                ' the dialog is still shown without it.
                Try
                    Msg.CurrentUser = Common.MyApplication.Provider.CurrentUser
                Catch ex As Exception
                End Try

                Msg.ShowDialog()
                Msg.Dispose()

            End If

            e.ExitApplication = False

        End Sub

        ''' <summary>
        ''' Runs in the first instance when the client is launched again. The new command line is
        ''' processed against the running explorer, and nothing happens while the login form is
        ''' open.
        ''' </summary>
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            If Not IsLoginFormShown Then
                IsFirstClientStart = True
                CommandLines = e.CommandLine

                ' Caches are filled again on each later launch, so they reflect the state at that
                ' launch.
                InitializeCaches()

                NewGartaNiaForShortcutOpened = False

                ' In hidden mode the main window is shown first; when it was not visible, only a
                ' .dno shortcut, SendTo, ScanNote or automation file creation launch goes on past
                ' this point, and any other launch just brings up the window.
                Try
                    'dont open the gartania form or dno file in hidden mode
                    If IsHiddenMode Then
                        If (_MainForm IsNot Nothing AndAlso _MainForm.Visible) Then
                            ShowMainWindow()
                        Else
                            ShowMainWindow()

                            If Not IsDnoShortcutUsed(e) Then
                                If e.CommandLine.Count > 0 Then
                                    If Not (ExistsInCommandLineKey(CommandLineKeys.SendTo, e.CommandLine) OrElse ExistsInCommandLineKey(CommandLineKeys.ScanNote, e.CommandLine) OrElse ExistsInCommandLineKey(CommandLineKeys.AutomationFileCreation, e.CommandLine)) Then
                                        Exit Sub
                                    End If
                                Else
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    Try
                        ' Failures while loading the document named by the .dno shortcut go to
                        ' ThrowDebugException and do not stop the rest of the command-line
                        ' handling.
                        DocumentByDNO_LoadByCommandLine(e.CommandLine)
                    Catch ex As Exception
                        ThrowDebugException(ex, True, True)
                    End Try

                    If GartaNiaExplorer IsNot Nothing AndAlso IsDnoShortcutUsed(e) Then
                        If Not ExistsOpenModalForm() Then
                            ' With OpenDnoInSameClient the running explorer handles the shortcut
                            ' itself and the method ends here. Otherwise, a document that was
                            ' loaded, is not deleted and has FileId -1 is passed to the explorer,
                            ' which is then sent to the back.
                            If OpenDnoInSameClient() Then

                                GartaNiaExplorer.CommandLines = e.CommandLine
                                GartaNiaExplorer.CheckCommandLine()

                                If GartaNiaExplorer.DoNotActivateExplorer Then
                                    GartaNiaExplorer.SendToBack()
                                End If

                                If ActivateTemplateExplorer AndAlso TemplateExplorer IsNot Nothing Then
                                    ActivateTemplateExplorer = False
                                    TemplateExplorer.BringToFront()
                                    TemplateExplorer.Focus()
                                End If

                                Exit Sub
                            Else
                                If DocumentByDNO IsNot Nothing AndAlso Not DocumentByDNO.Deleted AndAlso DocumentByDNO.FileId = -1 Then
                                    GartaNiaExplorer.CommandLines = e.CommandLine
                                    GartaNiaExplorer.CheckCommandLine()
                                    GartaNiaExplorer.SendToBack()
                                    If ActivateTemplateExplorer AndAlso TemplateExplorer IsNot Nothing Then
                                        ActivateTemplateExplorer = False
                                        TemplateExplorer.BringToFront()
                                        TemplateExplorer.Focus()
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Else
                            ' A modal dialog blocks the shortcut: the explorer is brought forward,
                            ' the user is told, and .dno entries are removed from the stored
                            ' CommandLines so they are not run later.
                            Dim labelDisabled As String = Label.GetLabel("@General_DialogOpenShortcutDisabled")

                            GartaNiaExplorer.Activate()
                            GartaNiaExplorer.BringToFront()
                            Common.MyApplication.MsgBox(labelDisabled, MsgBoxStyle.Information, Label.GetLabel("@General_DialogBoxIsOpen"), GetOpenModalForm(), "")

                            If CommandLines.Count > 0 Then
                                ' Example: stored arguments {"a.dno", "/hidden"} become
                                ' {"/hidden"}; the check is a case-sensitive StartsWith on the
                                ' file extension.
                                CommandLines = New ReadOnlyCollection(Of String)(CommandLines.Where(Function(f) Path.GetExtension(f).StartsWith(".dno") = False).ToList)
                            End If

                            Exit Sub
                        End If
                    End If

                    ' Other actions are refused while any modal form is open. Shortcuts were
                    ' already handled above.
                    If ExistsOpenModalForm() And Not IsDnoShortcutUsed(e) Then
                        MsgBox_Old(Label.GetLabelWithDefaultText("@General_CannotPerformAction_ModalForm", "GartaNia cannot execute the requested action because of an open dialog box. Close the dialog box and try again."), MsgBoxStyle.Information, Label.GetLabel("@General_DialogBoxIsOpen"))
                        Exit Sub
                    End If

                    If e.CommandLine.Count > 0 Then
                        Dim xmlPath As String = My.Application.PathToDnoFileFromCommandLine(e.CommandLine)

                        'Handel a Drag and Drop in the Explorer
                        If ExistsInCommandLineKey(CommandLineKeys.SendTo, e.CommandLine) Then
                            If GartaNiaExplorer IsNot Nothing AndAlso GartaNiaExplorer.WindowState = FormWindowState.Minimized Then
                                GartaNiaExplorer.RestoreForm()
                            End If

                            Dim commandLineItems As New ReadOnlyCollection(Of String)(e.CommandLine)
                            Dim importScanWizard As UserInterface.Import.ImportWizard = Nothing
                            ' SendTo and ScanNote share this path; the third TryCreate argument is
                            ' False for SendTo and True for ScanNote. The wizard is shown topmost
                            ' and given the ribbon tab selected in the explorer, if any.
                            If UserInterface.Import.ImportWizard.TryCreate(importScanWizard, commandLineItems, False, Nothing, Nothing) Then
                                importScanWizard.TopMost = True
                                UserInterface.Import.ImportWizard.ExplorerOrganisationTab = If(MainRibbon IsNot Nothing AndAlso MainRibbon.SelectedRibbonTabItem IsNot Nothing, MainRibbon.SelectedRibbonTabItem, Nothing)
                                importScanWizard.Show(Nothing, False, Nothing, False, False)
                            End If
                        ElseIf ExistsInCommandLineKey(CommandLineKeys.ScanNote, e.CommandLine) Then
                            If GartaNiaExplorer IsNot Nothing AndAlso GartaNiaExplorer.WindowState = FormWindowState.Minimized Then
                                GartaNiaExplorer.RestoreForm()
                            End If

                            Dim commandLineItems As New ReadOnlyCollection(Of String)(e.CommandLine)
                            Dim importScanWizard As UserInterface.Import.ImportWizard = Nothing
                            If UserInterface.Import.ImportWizard.TryCreate(importScanWizard, commandLineItems, True, Nothing, Nothing) Then
                                importScanWizard.TopMost = True
                                UserInterface.Import.ImportWizard.ExplorerOrganisationTab = If(MainRibbon IsNot Nothing AndAlso MainRibbon.SelectedRibbonTabItem IsNot Nothing,
                                                                                               MainRibbon.SelectedRibbonTabItem, Nothing)
                                importScanWizard.Show(Nothing, False, Nothing, False, False)
                            End If
                        End If


                        'Open Dno-File of shortCaut
                        If IsDnoShortcutUsed(e) Then
                            ' Setting XmlResolver to Nothing keeps Load from resolving external
                            ' DTDs or entities named in the shortcut file.
                            Dim doc As New XmlDocument()
                            doc.XmlResolver = Nothing
                            doc.Load(xmlPath)

                            If doc IsNot Nothing Then

                                CommandLine = e.CommandLine

                                NewGartaNiaForShortcutOpened = True

                                ' A .dno shortcut opens a new explorer instance built from the
                                ' parsed document and the new command line.
                                ' NewGartaNiaForShortcutOpened records that this happened.
                                CreateNewInstanceOfGartaNiaExplorer(e.CommandLine, doc)

                            Else
                                Common.MyApplication.MsgBox(Label.GetLabel("@General_FileCannotBeOpened", xmlPath), MsgBoxStyle.Critical, Nothing, Nothing, "")
                                Exit Sub
                            End If

                        ElseIf ExistsInCommandLineKey(CommandLineKeys.Hidden, e.CommandLine) AndAlso IsHiddenMode = False Then
                            'Open second instance of GartaNiaExplorer, but hidden
                            IsHiddenMode = True

                            ' Switches a visible client into hidden mode once: the notify icon is
                            ' created, the explorer becomes the main form if none is set, and the
                            ' icon's context menu is checked.
                            InitializeNotifyIcon()

                            If _MainForm Is Nothing Then
                                _MainForm = GartaNiaExplorer
                            End If

                            CheckNotifyIconContextMenu()
                        End If

                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.AutomationFileCreation, e.CommandLine) Then
                            My.Application.GartaNiaExplorer.AutomaticFileCreation_CreateFile(e.CommandLine)
                        End If

                        ' Handle email-folder-mode and search-by-case-identifier-mode
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.CaseNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.ProcessCaseNumber(CaseNumber)
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.LocateCaseNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateCaseNumber(CaseNumber, "locate")
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.LocateFolderId, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateFolderId(CaseNumber)

                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.LocateDocumentNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateDocumentNumber(DocumentNumber, "locate")
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.ShowPropertiesDocumentNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateDocumentNumber(DocumentNumber, "properties")
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.OpenDocumentNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateDocumentNumber(DocumentNumber, "view")

                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.ShowPropertiesCaseNumber, e.CommandLine) Then My.Application.GartaNiaExplorer.LocateCaseNumber(CaseNumber, "properties")

                        ' Search-by-case-identifier-mode
                        If My.Application.ExistsInCommandLineKey(CommandLineKeys.SearchCaseIdentifier, e.CommandLine) Then
                            My.Application.GartaNiaExplorer.PerformSearchByIdentityForCase(CaseNumber)
                        End If
                    Else
                        'if a command line is not there and some other form like import form or email form is in use then create a new instance of gartaNiaExplorer (Shortcut Click) and the command line is empty
                        If InstancesCount > 0 Then
                            CreateNewInstanceOfGartaNiaExplorer(Nothing, Nothing)
                        End If
                    End If

                Catch ex As Exception
                    ' The log entry gets the message and stack trace, and the user sees only the
                    ' message.
                    LogException.LogFromClient(Provider, Label.GetLabel("@Application_CannotLoadNextInstance") & " " & ex.Message & vbCrLf & ex.StackTrace, True)
                    Common.MyApplication.MsgBox(Label.GetLabel("@Application_CannotLoadNextInstance") & " " & ex.Message, MsgBoxStyle.Critical, Nothing, Nothing, "")
                End Try


            End If

        End Sub

#End Region

#Region "Public Functions: Startup procedure"

        ''' <summary>
        ''' Get the current webserver from command line or from client settings file.
        ''' </summary>
        ''' <value>string</value>
        ''' <returns>string</returns>
        ''' <remarks></remarks>
        Private Function GetCurrentWebServer() As String

            ' Only the first argument is checked, case-insensitively. Example: "/Server=Host1"
            ' returns "host1". The result is the whole first argument, lowercased, with "/server="
            ' removed, and with no such argument the value from the saved client settings is used.
            If My.Application.CommandLineArgs.Count = 0 OrElse My.Application.CommandLineArgs(0).ToLower().IndexOf("/server=") < 0 Then
                Return My.Settings.GartaNiaServer
            Else
                Return Replace(My.Application.CommandLineArgs(0).ToString().ToLower(), "/server=", "")
            End If
        End Function

        ''' <summary>
        ''' initialize all 
        ''' </summary>
        Private Sub InitializeCaches()
            ' These three caches are filled from the current provider, both after login and on
            ' each later launch.
            GartaNia.Functions.PreferencesCache.Initialize(Provider)
            GartaNia.Functions.MailListTypeCashe.Initialize(Provider)
            GartaNia.Functions.CustomSendToCache.Initialize(Provider)
        End Sub

        ''' <summary>
        ''' Perform all the actions to store a version in the gartania license Server
        ''' </summary>
        ''' <param name="hotfixVersion">the hotfix version</param>
        ''' <remarks></remarks>
        Private Sub StoreGartaNiaVersionIgnoreChecks(hotfixVersion As String)

            ' Any failure, including a missing licence or an unreachable licence service, is only
            ' logged, so version reporting never stops the client.
            Try
                Dim licenseInfo As GartaNia.Fundamentals.Model.License.License
                Dim keyType As GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey
                Dim mstream As Byte()
                Dim DnoKey As String

                keyType = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Missing

                licenseInfo = GartaNia.Fundamentals.Model.License.License.GetLicense(Provider, keyType, DnoKey)

                ' Only a SHA-1 hash of the database name is sent, never the name itself.
                ' Encoding.ASCII replaces non-ASCII characters with '?' before hashing.
                mstream = SHA1.Create().ComputeHash(Encoding.ASCII.GetBytes(licenseInfo.DataBaseName.ToCharArray()))

                Dim customerName As String = licenseInfo.CustomerName

                LicenseServiceClient.StoreGartaNiaVersionNew(customerName, mstream, hotfixVersion)
            Catch ex As Exception
                LogException.LogFromClient(Common.MyApplication.Provider, "Error storing GartaNia version: " & ex.ToString(), True)
            End Try

        End Sub

#End Region

        ''' <summary>
        ''' Runs on a background thread. It finds unused indexes, sends their names with the
        ''' configured threshold to the licence service, and then marks them as sent. Nothing runs
        ''' when no licence service client was created at start-up.
        ''' </summary>
        Private Sub UnusedIndexesBackgroundWorker_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles UnusedIndexesBackgroundWorker.DoWork
            Try
                If Not Common.MyApplication.LicenseServiceClient Is Nothing Then
                    Dim unusedIndexes As New List(Of String)
                    Dim ix As Model.GartaNiaObjectList(Of Indexing.UnusedIndexes)
                    ' Each database step uses its own clone of the provider, disposed by Using
                    ' once the step ends, rather than the shared instance.
                    Using tempProvider As Model.Provider = Provider.Clone()
                        ix = Indexing.UnusedIndexes.RunAnalyzer(tempProvider, True)
                    End Using
                    For Each index As Indexing.UnusedIndexes In ix
                        unusedIndexes.Add(index.IndexName)
                    Next
                    If unusedIndexes.Count > 0 Then
                        Dim LogThreshold As Integer = 0
                        Dim LogThresholdSettingValue As Model.Setting.Value = Nothing
                        Try
                            ' The threshold is the Service-level value of an integer setting. A
                            ' missing value, another value type or any exception leaves it at 0.
                            LogThresholdSettingValue = Model.Settings.AllSettings(Setting.SettingEnum.PerformanceStatisticsThresholdS).Value
                            If LogThresholdSettingValue IsNot Nothing AndAlso TypeOf LogThresholdSettingValue Is Setting.IntegerValue Then
                                Dim LogThresholdSetting As Setting.IntegerValue = TryCast(LogThresholdSettingValue, Setting.IntegerValue)
                                If LogThresholdSetting IsNot Nothing Then
                                    LogThreshold = LogThresholdSetting.Value(Setting.TypeSetting.Service)
                                End If
                            End If
                        Catch ex As Exception
                            LogThreshold = 0
                        End Try
                        ' A threshold of 0 is logged and the worker stops without sending, so the
                        ' indexes are not marked as sent and are found again on a later run.
                        If LogThreshold = 0 Then
                            Dim errMsg As String = $"89161 Incorrect value of 622 setting: {LogThreshold}"
                            Try
                                Using tempProvider As Model.Provider = Provider.Clone()
                                    LogException.LogFromClient(tempProvider, errMsg.ToString(), True)
                                End Using
                            Catch
                            End Try
                            Exit Sub
                        End If
                        ' Sending to Licensing-service, for statistics, rather than error-handling.
                        Common.MyApplication.LicenseServiceClient.LogUnusedIndexes(unusedIndexes, LogThreshold)
                        Using tempProvider As Model.Provider = Provider.Clone()
                            ' The index names are stored as one JSON array string, for example
                            ' ["IX_A","IX_B"] for two names.
                            Dim setunused As String = JSON_functions.Helper.ToJson(unusedIndexes.ToArray())
                            Indexing.UnusedIndexes.SetUnusedSent(tempProvider, setunused, True)
                        End Using
                    End If
                End If
            Catch ex As Exception
                LogException.LogFromClient(Provider, ex, False)
            End Try

        End Sub
    End Class
End Namespace
