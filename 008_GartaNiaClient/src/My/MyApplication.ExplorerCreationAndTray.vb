Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic.ApplicationServices

Imports System.Windows.Forms
Imports System.Xml

Imports GartaNia
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers.Offline


Namespace My

    Partial Friend Class MyApplication

        Public Sub CreateNewInstanceOfGartaNiaExplorer(Optional ByVal commandLine As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing, Optional ByVal xmlDocument As XmlDocument = Nothing)
            Try
                If GartaNiaExplorer Is Nothing Then
                    MyApplication_PrepareStart()
                End If
                If GartaNiaExplorer IsNot Nothing Then
                    GartaNiaExplorer.SaveApplicationUserPreferences()
                    GartaNiaExplorer.SendToBack()
                End If
                Dim NewInstance As GartaNiaExplorer
                If commandLine IsNot Nothing Then
                    NewInstance = New GartaNiaExplorer(commandLine, xmlDocument)
                Else
                    NewInstance = New GartaNiaExplorer()
                    NewInstance.CommandLines = Nothing

                End If
                NewInstance.IsFirstInstance = False
                If (NewInstance.DoNotActivateExplorer = False) Then
                    NewInstance.BringToFront()
                    NewInstance.Show()
                    NewInstance.Activate()
                Else
                    NewInstance.Show()
                    NewInstance.SendToBack()
                End If
                If ActivateTemplateExplorer Then
                    If TemplateExplorer IsNot Nothing Then
                        ActivateTemplateExplorer = False
                        TemplateExplorer.BringToFront()
                        TemplateExplorer.Focus()
                    End If
                End If
                MainForm = NewInstance
            Catch ex As Exception
                LogException.LogFromClient(Provider, Label.GetLabel("@Application_CannotLoadNextInstance") + " " + ex.Message + vbNewLine + ex.StackTrace, False)
                Common.MyApplication.MsgBox(Label.GetLabel("@Application_CannotLoadNextInstance") + " " + ex.Message, MsgBoxStyle.Critical, Label.GetLabel("@General_GartaNia"), Nothing, "")
            End Try
        End Sub

        Public Sub CreateGartaNiaExplorerAfterRelogin()
            IsLogMode = False
            If IsHiddenMode = False AndAlso IsNoSplashMode = False Then
                Global.GartaNia.Client.SplashScreen.CreateSplashScreen(Me)
            End If

            If Common.MyApplication.ClientConfiguration IsNot Nothing Then
                OfflineStorage.OfflineRootPathSettingString = Common.MyApplication.ClientConfiguration.OfflineRootFolder
            End If
            CreateOfflineProvider()
            Global.GartaNia.Fundamentals.Model.Setting.Value.LoadNew(Provider, Common.MyApplication.ApplicationUserPreferences)
            GartaNiaExplorer.SettingStart()
            PermissionStart()

            CheckCreateDirectory(Fundamentals.Functions.IO.Path.GetGartaniaFolder())
            CheckCreateDirectory(Fundamentals.Functions.IO.Path.GartaNiaTemp())
            CheckCreateDirectory(OfflinePath)
            CheckCreateDirectory(Common.MyApplication.CachePath)

            CheckLicense()
            SaveSuccessfulStartupPreferences()
            CheckLanguage()
            LoadLabels()
            CheckIcons()
            CheckCache()
            Try
                ClearDirectories()
            Catch ex As Exception
                LogException.LogFromClient(Provider, ex, False)
            End Try

            StoreGartaNiaVersionBackGroundWorker = New System.ComponentModel.BackgroundWorker
            StoreGartaNiaVersionBackGroundWorker.RunWorkerAsync(Common.MyApplication.Provider)

            SendExceptions()

            SendEnvironmentalStatisticsBackGroundWorker = New System.ComponentModel.BackgroundWorker
            SendEnvironmentalStatisticsBackGroundWorker.RunWorkerAsync(Common.MyApplication.Provider)
            Dim CheckApplication = New StartUpCheck.CheckApplication
            CheckApplication.CheckClient()

            'ask if user wants to continue
            If CheckApplication.ResultStartCheck <> StartUpCheck.ResultStartCheck.[Nothing] Then
                Dim ckf = New StartUpCheck.CheckForm()

                ckf.CheckResulstList = CheckApplication.CheckResultsList

                If ckf.ShowDialog() = DialogResult.Abort Then
                    End
                End If
            End If

            ' Set the Aspose Word License
            Dim WordLicense As New Aspose.Words.License
            WordLicense.SetLicense("Aspose.Total.lic")
            Dim PdfLicense As New Aspose.Pdf.License
            PdfLicense.SetLicense("Aspose.Total.lic")

            [Function].License = License

            InitializeCaches()

            CreateNewInstanceOfGartaNiaExplorer()

            Global.GartaNia.Client.SplashScreen.DoHideSplashScreen()
        End Sub


        Public Property SecurityLoginNeeded() As Boolean
            Get
                Return _SecurityLoginNeeded
            End Get
            Set(ByVal value As Boolean)
                _SecurityLoginNeeded = value
            End Set
        End Property


        Public Property SecurityLoginPerformed() As Boolean
            Get
                Return _SecurityLoginPerformed
            End Get
            Set(ByVal value As Boolean)
                _SecurityLoginPerformed = value
            End Set
        End Property

#Region "Tray"




        Private ReadOnly Property TrayOnlyExists() As Boolean
            Get
                Return IsHiddenMode AndAlso MainForm Is Nothing
            End Get
        End Property


        Private ReadOnly Property IsMainFormInTray() As Boolean
            Get
                Return IsHiddenMode AndAlso (MainForm Is Nothing OrElse Not MainForm.Visible)
            End Get
        End Property


        Public Property IsMainFormHidden() As Boolean
            Get
                Return _IsMainFormHidden
            End Get
            Set(ByVal value As Boolean)
                _IsMainFormHidden = value
            End Set
        End Property

        Public Property WasMainFormHidden() As Boolean
            Get
                Return _WasMainFormHidden
            End Get
            Set(ByVal value As Boolean)
                _WasMainFormHidden = value
            End Set
        End Property

        Private Sub InitializeNotifyIcon()
            ' Call ToString to force LogProvider initialization
            My.Application.Log.ToString()

            _Icon = New NotifyIcon()

            ' Set the properties on the notify icon for our application
            _Icon.Icon = System.Drawing.Icon.FromHandle(My.Resources.GartaNia_16x16.GetHicon())
            _Icon.Visible = True


            ' Create the menu items and click event-handlers
            Dim CMenu = New ContextMenu()
            Dim MenuItemOpen As MenuItem
            If Label.LabelsAreLoaded() Then
                MenuItemOpen = New MenuItem(Label.GetLabel("@general_open"))
            Else
                MenuItemOpen = New MenuItem("Open")
            End If
            MenuItemOpen.DefaultItem = True

            AddHandler MenuItemOpen.Click, AddressOf Open_Click
            CMenu.MenuItems.Add(MenuItemOpen)


            Dim MenuItemHide As MenuItem
            If Label.LabelsAreLoaded() Then
                MenuItemHide = New MenuItem(Label.GetLabel("@General_MinimizeToTray"))
            Else
                MenuItemHide = New MenuItem("Minimize to tray")
            End If
            MenuItemHide.Visible = False
            AddHandler MenuItemHide.Click, AddressOf Hide_Click
            CMenu.MenuItems.Add(MenuItemHide)

            CMenu.MenuItems.Add(New MenuItem("-"))
            Dim MenuItemExit As MenuItem
            If Label.LabelsAreLoaded() Then
                MenuItemExit = New MenuItem(Label.GetLabel("@general_exit"))
            Else
                MenuItemExit = New MenuItem("Exit")
            End If
            AddHandler MenuItemExit.Click, AddressOf Exit_Click
            CMenu.MenuItems.Add(MenuItemExit)
            _Icon.ContextMenu = CMenu

            If Label.LabelsAreLoaded() Then
                _Icon.Text = Label.GetLabel("@general_gartania")
            Else
                _Icon.Text = "GartaNia"

            End If
            AddHandler _Icon.DoubleClick, AddressOf Icon_DoubleClick

            CheckNotifyIconContextMenu()


        End Sub

        Public Sub CheckNotifyIconContextMenu()
            'set show/hide-menuitem - depends of MainForm.Show
            If _Icon IsNot Nothing Then
                Dim m As MenuItem = _Icon.ContextMenu.MenuItems(1)
                If m IsNot Nothing Then
                    If (_MainForm IsNot Nothing) Then
                        m.Visible = _MainForm.Visible
                    End If

                End If
            End If
        End Sub

        Public Sub SetMainWindow(ByVal form As Form)
            _MainForm = form
        End Sub


        Public Sub ShowMainWindow()
            If IsLoginFormShown = False Then

                ' FIRST: Login if security mode
                If SecurityLoginNeeded Then
                    If IsLogMode Then LogStartUpInfo("security login...")
                    SecurityLogin()

                    MyApplication_Startup_AfterSecurityLogin()
                    If _MainForm IsNot Nothing AndAlso _MainForm.IsDisposed = False AndAlso TypeOf _MainForm Is GartaNiaExplorer Then
                        DirectCast(_MainForm, GartaNiaExplorer).AfterCreate()
                        DirectCast(_MainForm, GartaNiaExplorer).Reload()

                    End If

                End If

                'Check for updates
                If _MainForm Is Nothing OrElse _MainForm.IsDisposed Then
                Else
                    If TypeOf (_MainForm) Is GartaNiaExplorer Then
                        Dim strVersion As String = String.Empty
                        If UpdateExists(Provider, strVersion) Then
                            If Common.MyApplication.IsLoginMode = True Then
                                PerformUpdate_CloudVersion(Provider, strVersion)
                            Else
                                Common.MyApplication.MsgBox(Label.GetLabel("@General_GartaniaCloseToInstallUpdates"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"), Nothing, "")
                                ExitApplication(performCloseActions:=False, closingAfterUpdate:=False)

                            End If
                        End If
                    End If
                End If


                ' THEN: Show endless main window
                If _MainForm Is Nothing OrElse _MainForm.IsDisposed Then
                ElseIf IsMainFormHidden Then
                    _MainForm.MinimumSize = _MainFormMinSize
                    _MainForm.Size = _MainFormSize
                    _MainForm.Location = _MainFormLocation

                    If TypeOf (_MainForm) Is GartaNiaExplorer Then
                        DirectCast(_MainForm, GartaNiaExplorer).RecalcRibbon(True, False)
                    End If

                End If

                If _MainForm Is Nothing OrElse _MainForm.IsDisposed Then
                Else
                    IsMainFormHidden = False
                    _MainForm.Visible = True
                    _MainForm.ShowInTaskbar = True
                End If


                For Each F As System.Windows.Forms.Form In My.Application.OpenForms
                    F.Show()

                Next

                GartaNiaExplorer.SettingBackgroundWorker_CanWork = True

            End If

        End Sub

        Public Sub HideMainWindow(Optional ByVal performCloseActions As Boolean = True)
            If performCloseActions AndAlso _MainForm IsNot Nothing AndAlso TypeOf _MainForm Is IHiddableForm Then
                With DirectCast(_MainForm, IHiddableForm)
                    If (.CanClose = False) Then
                        Exit Sub
                    End If

                    .PerformCloseActions()

                End With
            End If
            WasMainFormHidden = True
            If _MainForm IsNot Nothing Then
                _MainForm.Hide()
            End If
            For i As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
                My.Application.OpenForms(i).Hide()
            Next

            GartaNiaExplorer.SettingBackgroundWorker_CanWork = False


        End Sub

        Public Sub ExitApplication(Optional performCloseActions As Boolean = True, Optional ByVal closingAfterUpdate As Boolean = False)
            If performCloseActions AndAlso _MainForm IsNot Nothing AndAlso _MainForm.Visible AndAlso TypeOf _MainForm Is IHiddableForm Then
                With DirectCast(_MainForm, IHiddableForm)
                    If .CanClose = False Then
                        Exit Sub
                    End If
                    .PerformCloseActions()
                    .NeedPerformCloseActions = False

                End With
            End If

            HideMainWindow(False)

            If _Icon IsNot Nothing Then
                _Icon.Visible = False
            End If

            If _MainForm IsNot Nothing Then
                _MainForm.Close()
            End If

            If (InstancesCount = 0) Then
                ShutDownGartaNia(closingAfterUpdate)
                End

            End If

        End Sub

        Private Sub Open_Click(ByVal sender As Object, ByVal e As EventArgs)
            ShowMainWindow()
        End Sub

        Private Sub Hide_Click(ByVal sender As Object, ByVal e As EventArgs)
            HideMainWindow()
        End Sub

        Private Sub Exit_Click(ByVal sender As Object, ByVal e As EventArgs)
            ExitApplication()
        End Sub

        Private Sub Icon_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            ShowMainWindow()
        End Sub

#End Region

        Public Sub UpdateMainFrom()
            'set Main
            If Common.MyApplication.GartaNiaOpenForms.Count > 0 Then
                For i As Integer = Common.MyApplication.GartaNiaOpenForms.Count - 1 To 0 Step -1
                    Dim f As Form = Common.MyApplication.GartaNiaOpenForms(i)
                    If TypeOf f Is GartaNiaExplorer Then
                        MainForm = f
                        SetMainWindow(f)
                        CheckNotifyIconContextMenu()
                        Return
                    End If
                Next
            End If

        End Sub

        Public Property ApplicationTypeWork() As Fundamentals.Enums.ApplicationTypeWork
            Get
                Return _ApplicationTypeWork
            End Get
            Set(ByVal value As Fundamentals.Enums.ApplicationTypeWork)
                _ApplicationTypeWork = value
                Common.MyApplication.ApplicationTypeWork = value
            End Set
        End Property

        Public ReadOnly Property OfflinePath As String
            Get
                Return ActionModel.FileAction.OfflineFolderPath
            End Get
        End Property


        Private WithEvents _OfflineProvider As Providers.Offline.Provider

        Public Property OfflineProvider As Providers.Offline.Provider
            Get
                If Me._OfflineProvider Is Nothing Then
                    _OfflineProvider = Common.MyApplication.CreateOfflineProvider(New System.IO.DirectoryInfo(OfflinePath), New System.IO.DirectoryInfo(Common.MyApplication.CachePath))
                    Common.MyApplication.OfflineProvider = _OfflineProvider
                End If

                Return _OfflineProvider
            End Get
            Set(value As Providers.Offline.Provider)
                _OfflineProvider = value
                Common.MyApplication.OfflineProvider = _OfflineProvider
            End Set
        End Property

        Public Sub RecreateOfflineProvider()
            OfflineProvider = Common.MyApplication.CreateOfflineProvider(New System.IO.DirectoryInfo(OfflinePath), New System.IO.DirectoryInfo(Common.MyApplication.CachePath))
        End Sub

        Private Sub CheckCreateOfflinePathStorage()
            OfflineStorage.UpdateOfflineUserList(Provider, OfflinePath)
            OfflineStorage.UpdateOfflineSettingList(Provider, OfflinePath)
            OfflineStorage.UpdateOfflineUserSettingList(Provider, OfflinePath)

            OfflineStorage.UpdateOfflineContarctList(Provider, OfflinePath)
        End Sub


        Public Property CaseNumber As String
            Get
                Return _CaseNumber
            End Get
            Set(value As String)
                _CaseNumber = value
            End Set
        End Property


        Public Property DocumentNumber As String
            Get
                Return _DocumentNumber
            End Get
            Set(value As String)
                _DocumentNumber = value
            End Set
        End Property

        ''' <summary>
        ''' return path to .dno-file from command line or string.empty
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function PathToDnoFileFromCommandLine(ByVal commandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As String
            If commandLines Is Nothing Then
                commandLines = Common.MyApplication.CommandLines
            End If
            If commandLines Is Nothing OrElse commandLines.Count = 0 Then
                Return String.Empty
            End If
            'look for existing file and extension 
            Dim FilePath As String = String.Empty
            For Each C As String In commandLines
                If String.IsNullOrEmpty(C) = False Then
                    Dim Cm As String = C.Trim()
                    If String.IsNullOrEmpty(Cm) = False AndAlso Fundamentals.Functions.File.FileExists(Cm) = True Then
                        FilePath = C.Trim()
                        Exit For
                    End If
                End If
            Next

            If String.IsNullOrEmpty(FilePath) Then
                Return String.Empty
            End If

            Dim Extension As String = System.IO.Path.GetExtension(FilePath)

            If String.IsNullOrEmpty(Extension) OrElse Extension.ToLower() <> ".dno" Then
                Return String.Empty
            End If

            Return FilePath
        End Function

        Public Sub RemoveDnoFromCommandLine(ByRef commandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
            'remove existing dno-file from commandLines
            Dim LNew As New List(Of String)
            If commandLines IsNot Nothing AndAlso commandLines.Count > 0 Then
                For Each C As String In commandLines
                    If Fundamentals.Functions.File.FileExists(C.Trim()) = False Then
                        LNew.Add(C)
                    End If
                Next
            End If
            commandLines = New System.Collections.ObjectModel.ReadOnlyCollection(Of String)(LNew)
        End Sub

        ''' <summary>
        ''' Checks if there is key in command line (use/p<key>)
        ''' </summary>
        Public Function ExistsInCommandLineKey(commandLineKey As CommandLineKeys, ByVal commandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            'check arguments
            If commandLines Is Nothing Then
                commandLines = CommandLineArgs
            End If
            If commandLines Is Nothing OrElse commandLines.Count = 0 Then
                Return False
            End If

            ' remove process: filer out protocol and target informations
            ' recreate the command list
            Dim CommandList As New List(Of String)(commandLines)
            'remove "gartania:"
            If CommandList(0).StartsWith("gartania:") Then
                CommandList(0) = CommandList(0).Replace("gartania:", "")
            End If

            Dim Key As String = String.Empty
            Select Case commandLineKey
                Case CommandLineKeys.SendTo
                    Key = COMMANDLINE_KEY_SENDTO
                Case CommandLineKeys.Server
                    Key = COMMANDLINE_KEY_SERVER
                Case CommandLineKeys.Admin
                    Key = COMMANDLINE_KEY_ADMIN
                Case CommandLineKeys.ScanNote
                    Key = COMMANDLINE_KEY_SCANNOTE
                Case CommandLineKeys.DebugMode
                    Key = COMMANDLINE_KEY_DEBUGMODE
                Case CommandLineKeys.DebugExtendedMode
                    Key = COMMANDLINE_KEY_DEBUGEXTENDEDMODE
                Case CommandLineKeys.LogMode
                    Key = COMMANDLINE_KEY_LOGMODE
                Case CommandLineKeys.NoSplash
                    Key = COMMANDLINE_KEY_NOSPLASH
                Case CommandLineKeys.Hidden
                    Key = COMMANDLINE_KEY_HIDDEN
                Case CommandLineKeys.Show
                    Key = COMMANDLINE_KEY_SHOW
                Case CommandLineKeys.AutomationFileCreation
                    Dim IsConfig As Boolean = False
                    Dim IsAccount As Boolean = False
                    For Each C As String In CommandList
                        If String.IsNullOrEmpty(C) = False Then
                            If (C.Trim().Contains(COMMANDLINE_KEY_CONFIG)) Then
                                IsConfig = True
                            End If
                            If (C.Trim().Contains(COMMANDLINE_KEY_ACCOUNT)) Then
                                IsAccount = True
                            End If
                        End If
                    Next

                    Return IsConfig And IsAccount

                Case CommandLineKeys.Conversion
                    Key = COMMANDLINE_KEY_CONVERSION
                Case CommandLineKeys.Style
                    Key = COMMANDLINE_KEY_STYLE
                Case CommandLineKeys.Login
                    Key = COMMANDLINE_KEY_LOGIN
                Case CommandLineKeys.CaseNumber
                    Key = COMMANDLINE_KEY_CASENUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_CASENUMBER.ToLower()) Then
                        CaseNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_CASENUMBER.ToLower())
                    End If
                Case CommandLineKeys.LocateCaseNumber
                    Key = COMMANDLINE_KEY_LOCATECASENUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_LOCATECASENUMBER.ToLower()) Then
                        CaseNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_LOCATECASENUMBER.ToLower())
                    End If
                Case CommandLineKeys.LocateFolderId
                    Key = COMMANDLINE_KEY_LOCATEFOLDERID
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_LOCATEFOLDERID.ToLower()) Then
                        CaseNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_LOCATEFOLDERID.ToLower())
                    End If
                Case CommandLineKeys.IgnoreUpdate
                    Key = COMMANDLINE_KEY_IGNOREUPDATE
                Case CommandLineKeys.LocateDocumentNumber
                    Key = COMMANDLINE_KEY_LOCATEDOCUMENTNUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_LOCATEDOCUMENTNUMBER.ToLower()) Then
                        DocumentNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_LOCATEDOCUMENTNUMBER.ToLower())
                    End If
                Case CommandLineKeys.ShowPropertiesDocumentNumber
                    Key = COMMANDLINE_KEY_SHOWPROPERTIESDOCUMENTNUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_SHOWPROPERTIESDOCUMENTNUMBER.ToLower()) Then
                        DocumentNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_SHOWPROPERTIESDOCUMENTNUMBER.ToLower())
                    End If
                Case CommandLineKeys.OpenDocumentNumber
                    Key = COMMANDLINE_KEY_OPENDOCUMENTNUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_OPENDOCUMENTNUMBER.ToLower()) Then
                        DocumentNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_OPENDOCUMENTNUMBER.ToLower())
                    End If

                Case CommandLineKeys.ShowPropertiesCaseNumber
                    Key = COMMANDLINE_KEY_SHOWPROPERTIESCASENUMBER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_SHOWPROPERTIESCASENUMBER.ToLower()) Then
                        CaseNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_SHOWPROPERTIESCASENUMBER.ToLower())
                    End If

                Case CommandLineKeys.SearchCaseIdentifier
                    Key = COMMANDLINE_KEY_SEARCHCASEIDENTIFIER
                    Dim C As String = String.Join(" ", CommandList.ToArray())
                    If String.IsNullOrEmpty(C) = False AndAlso C.Trim().ToLower().Contains(COMMANDLINE_KEY_SEARCHCASEIDENTIFIER.ToLower()) Then
                        CaseNumber = ClientObjects.AutomaticFileCreation.CommandLineArgs.ExtractValueByKey(C.ToLower(), COMMANDLINE_KEY_SEARCHCASEIDENTIFIER.ToLower())
                    End If

            End Select
            'return
            If String.IsNullOrEmpty(Key) Then
                Return False
            End If
            For Each C As String In CommandList
                If C.Trim().ToLower().Contains(Key.ToLower()) Then
                    Return True
                End If
            Next

            Return False
        End Function


        Public Property IsHelpMode As Boolean
            Get
                Return _IsHelpMode
            End Get
            Set(value As Boolean)
                _IsHelpMode = value
                If Form.ActiveForm Is Nothing = False Then
                    If _IsHelpMode = True Then
                        Form.ActiveForm.Cursor = Cursors.Help
                    Else
                        Form.ActiveForm.Cursor = Cursors.Default
                    End If
                End If

            End Set
        End Property

#Region "Directory Management"

        Public ReadOnly Property IsDirectoryValidated As Boolean
            Get

                Return Common.MyApplication.IsDirectoryValidated

            End Get
        End Property

        ''' <summary>
        ''' Checks / creates directory
        ''' </summary>
        ''' <param name="directoryPath"></param>
        ''' <returns>True if directory exists; otherwise false</returns>
        ''' <remarks></remarks>
        Friend Function CheckCreateDirectory(ByVal directoryPath As String) As Boolean
            If (Not (System.IO.Directory.Exists(directoryPath))) Then
                Try
                    System.IO.Directory.CreateDirectory(directoryPath)
                    Return System.IO.Directory.Exists(directoryPath)
                Catch ex As Exception
                    LogException.LogFromClient(Provider, ex, False)
                    Return False
                End Try
            Else
                Return True
            End If
        End Function

#End Region


#Region "Application Context: GartaNia Implementation"

        ''' <summary>
        ''' Get or set the provider.
        ''' </summary>
        Private Shared WithEvents _Provider As Fundamentals.Model.Providers.WebService.Provider

        Public Shared Property Provider() As Fundamentals.Model.Providers.WebService.Provider
            Get
                Return _Provider
            End Get
            Set(ByVal value As Fundamentals.Model.Providers.WebService.Provider)
                _Provider = value
                Common.MyApplication.Provider = _Provider
            End Set
        End Property


#End Region




    End Class
End Namespace
