' Runs the Workflow Studio's startup and shutdown through the Visual Basic application framework
' events. Startup reads the standard and custom server URLs from a '/server=' argument or from
' GartaNia.exe.config beside the executable. It then either logs in at once against the custom
' server or builds an anonymous provider for the standard one, and runs licence, concurrent-user,
' language, label, icon, cache and version checks. The online provider lives in a shared field and
' is copied, with a lazily built offline provider, into several library-wide static slots so other
' assemblies use the same instances. Handlers on the provider type's shared error events show
' dialogs, four of them end the process unconditionally, and many startup failures also leave
' through End.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.PropertyBag
Imports GartaNia.Client
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.ClientServices
Imports GartaNia.Client.Common
Imports GartaNia.Client.Forms
Imports GartaNia.Client.UserInterface.Forms.StartUpCheck
Imports GartaNia.Client.UserInterface.Controls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Model.General
Imports GartaNia.Fundamentals.Model.LinkedPicture
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Model
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Session
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.FormState
Imports GartaNia.Functions
Imports GartaNia.Workflow.ActivitiesV1.WebService
Imports GartaNia.Workflow.Studio.UserInterface.SystemForms
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Windows.Forms.Application
Imports System.Xml
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Exceptions.User
Imports GartaNia.Fundamentals.WebServiceClient
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Functions.File
Imports GartaNia.Fundamentals.Enums.App


Namespace My

    ' The following events are available for MyApplication:
    ' 
    ' Startup: Raised when the application starts, before the startup form is created.
    ' Shutdown: Raised after all application forms are closed.  This event is not raised if the application terminates abnormally.
    ' UnhandledException: Raised if the application encounters an unhandled exception.
    ' StartupNextInstance: Raised when launching a single-instance application and the application is already active. 
    ' NetworkAvailabilityChanged: Raised when the network connection is connected or disconnected.
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Web service session handed to Provider.Create; CreateProvider and
        ''' RecreateProvidersForUser each request a fresh session into this field before building a
        ''' new provider.
        ''' </summary>
        Private _Session As GartaNia.Fundamentals.Model.Session.WebServiceSession
        ''' <summary>
        ''' Filled lazily by GartaniaConfigPath; an empty value means the path has not been worked
        ''' out yet, so it is computed on the first read and reused afterwards.
        ''' </summary>
        Private _GartaniaConfigPath As String = String.Empty

        ''' <summary>
        ''' Online provider for the whole process, behind the Provider property. It is Shared so
        ''' that shared members such as ServerVersion, ClearLicenseCash and
        ''' ApplicationUserPreferences can reach it, and the later startup steps assume
        ''' CreateProvider or RecreateProvidersForUser has set it.
        ''' </summary>
        Private Shared WithEvents _Provider As Providers.WebService.Provider

        ''' <summary>
        ''' Licence held by this class; ClearLicenseCash sets it back to Nothing before asking the
        ''' licence model to reload.
        ''' </summary>
        Private Shared _License As GartaNia.Fundamentals.Model.License.License

        ''' <summary>
        ''' Location of GartaNia.exe.config beside the running assembly; every config reader in this
        ''' class loads this same path, so they all see one settings file.
        ''' </summary>
        Private ReadOnly Property GartaniaConfigPath As String
            Get
                If String.IsNullOrEmpty(_GartaniaConfigPath) Then

                    ' CodeBase gives the assembly location as a file URI with forward slashes, so
                    ' cutting at the last '/' leaves the URI of the folder that holds the
                    ' executable.
                    Dim appDirectory As String = Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
                    appDirectory.Replace("\", "/")
                    Dim appPath As String = appDirectory.Substring(0, appDirectory.LastIndexOf("/"))

                    ' The folder part is joined with the config file name, and the result is what
                    ' every XmlDocument.Load call in this class opens.
                    _GartaniaConfigPath = IO.Path.Combine(appPath, "GartaNia.exe.config")
                End If

                Return _GartaniaConfigPath
            End Get
        End Property

        ''' <summary>
        ''' Resolves the standard server URL in this order: a value already stored on the
        ''' environment singleton, then a '/server=' first command-line argument, then the
        ''' GartaNiaServer setting in the config. Reading the config also stores GartaNiaInstance,
        ''' which CachePath uses as the cache subfolder name.
        ''' </summary>
        Private Function GetCurrentWebServer() As String
            If GartaNiaEnvironments.GetInstance().ServerUri Is Nothing Then

                ' Only the first argument is inspected, and a command-line value is returned
                ' without being stored on the environment, so each call looks it up again.
                If My.Application.CommandLineArgs.Count <> 0 Then
                    If My.Application.CommandLineArgs(0).ToLower().IndexOf("/server=") >= 0 Then
                        ' The whole argument is lowercased before the switch is removed, so
                        ' '/SERVER=ABC' yields 'abc' and any upper case in the URL is lost.
                        Return Replace(My.Application.CommandLineArgs(0).ToString().ToLower, "/server=", "")
                    End If
                End If

                Try

                    Dim doc As New XmlDocument
                    doc.Load(GartaniaConfigPath)

                    ' Settings use the layout <setting name=...><value>...</value></setting>, so
                    ' the value is the text of the first child node. A setting element without a
                    ' name attribute makes GetNamedItem return Nothing and the loop lands in the
                    ' Catch below.
                    For Each node As Xml.XmlNode In doc.GetElementsByTagName("setting")
                        If (node.Attributes.GetNamedItem("name").Value = "GartaNiaServer") Then
                            GartaNiaEnvironments.GetInstance().ServerUri = node.ChildNodes(0).InnerText
                        ElseIf (node.Attributes.GetNamedItem("name").Value = "GartaNiaInstance") Then
                            GartaNiaEnvironments.GetInstance().InstanceName = node.ChildNodes(0).InnerText
                        End If
                    Next
                Catch ex As Exception
                    ' A config read failure is logged and shown but does not stop this method; it
                    ' returns whatever ServerUri holds, possibly Nothing, and Startup decides
                    ' whether to cancel.
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(_Provider, ex.ToString, False)
                    MsgBox(ex.ToString, MsgBoxStyle.Critical, "GartaNia")
                End Try
            End If

            Return GartaNiaEnvironments.GetInstance().ServerUri
        End Function

        ''' <summary>
        ''' Reads the GartaNiaCustomServer setting, whose presence switches startup into
        ''' custom-server mode. The file is re-read on every call, and the last matching setting
        ''' wins because the loop does not stop at the first hit. Errors are logged and leave the
        ''' empty string, so callers can Trim the result without a Nothing check.
        ''' </summary>
        Private Function GetCurrentCustomWebServer() As String
            Dim serverUri As String = String.Empty
            Try

                Dim doc As New XmlDocument
                doc.Load(GartaniaConfigPath)

                For Each node As Xml.XmlNode In doc.GetElementsByTagName("setting")
                    If (node.Attributes.GetNamedItem("name").Value = "GartaNiaCustomServer") Then
                        serverUri = node.ChildNodes(0).InnerText
                    End If
                Next
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.Log(_Provider, ex.ToString, ExceptionType.WFStudio, True)
            End Try
            Return serverUri
        End Function

        ''' <summary>
        ''' Public face of _Provider. Setting it only replaces the field; the other static provider
        ''' slots must be updated by the caller, as RecreateProvidersForUser does.
        ''' </summary>
        Public Shared Property Provider As Providers.WebService.Provider
            Get
                Return _Provider
            End Get
            Set(value As Providers.WebService.Provider)
                _Provider = value
            End Set
        End Property


        ''' <summary>
        ''' Saves the last-used Studio preferences, then removes this client's running-status
        ''' registration on the server.
        ''' </summary>
        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            WorkflowStudioPreferences.LastUsed.Save()
            ShutDownGartaNia()
        End Sub

        ''' <summary>
        ''' Startup sequence. It resolves both server URLs, then either logs in straight away
        ''' against a custom server or, after the splash screen appears, creates an anonymous
        ''' provider for the standard server; both paths then run SecurityLogin, CheckCache and the
        ''' post-login checks. Setting e.Cancel stops the application before the main form is
        ''' created.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            ' The environment singleton is initialised first; GetCurrentWebServer and CachePath
            ' read ServerUri and InstanceName from it.
            GartaNiaEnvironments.SetDefaultSystemLog(SystemLogType.WorkflowStudio)
            GartaNiaEnvironments.InitializeEnvironment("GartaNia")

            ' The temp folder is created if absent; a failure is only logged and startup carries
            ' on.
            CheckCreateDirectory(GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp())

            ' Lets DotNetBar message boxes take their button captions from GartaNia labels through
            ' LocalizeStringAddHandler.
            AddHandler DevComponents.DotNetBar.LocalizationKeys.LocalizeString, AddressOf LocalizeStringAddHandler

            ' These static providers are filled only when empty, so an instance installed earlier
            ' in the process is kept.
            If Providers.WebService.Provider.DebugMessageProvider Is Nothing Then
                Providers.WebService.Provider.DebugMessageProvider = New MsmqDebugMessageProvider
            End If

            If ScreenBoundsProvider Is Nothing Then
                ScreenBoundsProvider = New WinFormsScreenBoundsProvider
            End If


            ' A non-empty custom URL selects custom mode for the rest of startup;
            ' CustomWebServerUrlFromSettings is tested again below and in
            ' MyApplication_Startup_AfterSecurityLogin.
            CustomWebServerUrlFromSettings = GetCurrentCustomWebServer()

            [Shared].GartaNiaWebServerUrl = GetCurrentWebServer()

            ' Startup is cancelled only when neither URL is available; an empty GartaNiaServer
            ' together with a filled GartaNiaCustomServer still proceeds in custom mode.
            If String.IsNullOrEmpty([Shared].GartaNiaWebServerUrl) AndAlso String.IsNullOrEmpty(CustomWebServerUrlFromSettings.Trim()) Then
                MsgBox("Failed to find 'GartaNia.exe.config' file or Url for GartaNia web server has not been specified. Please contact system administartor for support.")
                e.Cancel = True
                Return
            End If

            If Not String.IsNullOrEmpty(CustomWebServerUrlFromSettings.Trim()) Then

                ' Custom mode builds the application context with no standard URL and the custom
                ' URL, and logs in before the splash screen exists. Login creates the providers
                ' through RecreateProvidersForUser, which is why CreateProvider is skipped further
                ' down in this mode.
                GartaNia.ApplicationContext.CreateWebServerApplicationContext(String.Empty, GetCurrentCustomWebServer())

                ' After a successful login the custom URL, the WCF binding and the endpoint read
                ' from the config are stored in Shared for later service calls; a cancelled login
                ' terminates the process with End.
                If (CheckLoginMode() = True) Then
                    [Shared].CustomWebServerUrl = GetCurrentCustomWebServer()
                    GartaNiaEnvironments.GetInstance().ServerUri = GetCurrentCustomWebServer()
                    [Shared].CustomServiceBinding = CreateCustomBindingFromXml()
                    [Shared].CustomServiceEndpointAddress = CreateCustomEndpointAddressFromXml()
                Else
                    End
                End If
            End If

            DevComponents.Editors.DateTimeAdv.DateTimeInput.CurrentCulture = Globalization.CultureInfo.CurrentCulture
            ' The splash screen is created here, and every later SplashScreen_UpdateStatusText and
            ' DoHideSplashScreen call relies on it.
            GartaNia.Client.SplashScreen.CreateSplashScreen(Me)
            GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText("Starting GartaNia Workflow Studio...")

            ' In standard mode the provider is created anonymously and its error handlers
            ' attached; in custom mode both already happened during login.
            If String.IsNullOrEmpty(CustomWebServerUrlFromSettings.Trim()) Then
                CreateProvider()
                AddHandlersToProvider()
            End If

            ' SecurityLogin ends the process on most failures; only a WebException after which the
            ' user chose Retry lets it return normally with startup continuing.
            SecurityLogin()
            CheckCache()


            ' SecurityLogin resets SecurityLoginNeeded to False, so the post-login steps run
            ' unless the flag is set again in between. If they fail, startup is cancelled and the
            ' running status registered by SecurityLogin is removed.
            If Not SecurityLoginNeeded Then
                If Not MyApplication_Startup_AfterSecurityLogin() Then
                    e.Cancel = True
                    ShutDownGartaNia()
                    Return
                End If
                StartApplicationBackgroundWorker()
            End If

        End Sub

        ''' <summary>
        ''' Per-instance cache folder: the library cache root combined with the instance name from
        ''' the config, so root 'C:\Cache' and instance 'Prod' give 'C:\Cache\Prod'. CreateProvider
        ''' and the offline provider both use it.
        ''' </summary>
        Public Shared ReadOnly Property CachePath As String
            Get
                Return IO.Path.Combine(GartaNia.Fundamentals.Model.Provider.CacheFolderPath, GartaNiaEnvironments.GetInstance.InstanceName)
            End Get
        End Property

        ''' <summary>
        ''' Runs after login and licence checks have passed and returns False when the Studio must
        ''' not continue. CheckLanguage runs before LoadLabels, and the permission message uses
        ''' labels, so it has to follow LoadLabels.
        ''' </summary>
        Private Function MyApplication_Startup_AfterSecurityLogin() As Boolean


            GartaNia.SharedControls.GlobalSettings.InitializeSettingsFileName("Studio")

            CheckExistsOrCreateFolder(CachePath)

            ' Without a current user the permission and language queries below cannot work, so
            ' startup stops here.
            If Provider.CurrentUser Is Nothing Then
                MessageBox.Show("Current user cannot be initialized. Please contact system administartor!",
                                "GartaNia",
                                MessageBoxButtons.OK)
                Return False
            End If

            CheckLanguage()
            LoadLabels()
            CheckIcons()

            ' Users lacking the manage-workflow function are turned away; the caller then cancels
            ' startup and unregisters the running status.
            If Not GartaNia.Client.CommonFunctions.GeneralPermission.HasPermission(GartaNia.Fundamentals.Enums.Function.General_ManageWorkFlow) Then
                MessageBox.Show(GartaNia.Fundamentals.Label.GetLabel("@General_NoPermissionsToWorkWithWorkflow", Provider),
                                                GartaNia.Fundamentals.Label.GetLabel("@Workflow_GartaniaWorkflowStudio", Provider),
                                                MessageBoxButtons.OK)
                Return False
            End If

            ' Standard mode can update the client itself, while custom mode only compares versions
            ' and asks the user to update through the main client.
            If String.IsNullOrEmpty(CustomWebServerUrlFromSettings.Trim()) Then
                UpdateGartaNia()
            Else
                UpdateGartaNia_CloudVersion()
            End If

            Dim applicationCheck = New CheckApplication()

            Return True
        End Function


        Public ReadOnly Property OfflinePath As String
            Get
                Return GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.OfflineRootPath
            End Get
        End Property

        ''' <summary>
        ''' Backing field of OfflineProvider; Nothing means the next read builds a new instance.
        ''' </summary>
        Private WithEvents _OfflineProvider As Providers.Offline.Provider
        ''' <summary>
        ''' Offline provider built lazily from OfflinePath and CachePath on the first read. Getter
        ''' and setter both copy the instance into Provider.SharedOfflineProvider, so library code
        ''' reading that slot sees the same object as this class.
        ''' </summary>
        Public Property OfflineProvider As Providers.Offline.Provider
            Get
                If _OfflineProvider Is Nothing Then
                    _OfflineProvider = Providers.Offline.Provider.Create(New IO.DirectoryInfo(OfflinePath), New IO.DirectoryInfo(CachePath))
                    GartaNia.Fundamentals.Model.Provider.SharedOfflineProvider = _OfflineProvider

                End If

                Return _OfflineProvider
            End Get
            Set(value As Providers.Offline.Provider)
                _OfflineProvider = value
                GartaNia.Fundamentals.Model.Provider.SharedOfflineProvider = _OfflineProvider
            End Set
        End Property

        ''' <summary>
        ''' Login for custom mode. Autologin with the remembered login info is tried first,
        ''' otherwise the login form is shown. After a form login the providers are rebuilt with the
        ''' entered account and password, and the licence must contain WorkflowEssential or the
        ''' process ends. Returns False only when the form closes without OK.
        ''' </summary>
        Private Function CheckLoginMode() As Boolean

            If TryAutologin() Then
                Return True
            End If

            'show login form
            Dim loginDialog = New LoginForm(False, LastUsedLoginInfo)
            If loginDialog.ShowDialog = DialogResult.OK Then

                RecreateProvidersForUser(loginDialog.User, loginDialog.User.Account, loginDialog.PasswordText)

                ' This is the client library's MyApplication.License, not this class's _License
                ' field.
                If GartaNia.Client.Common.MyApplication.License Is Nothing OrElse Not GartaNia.Client.Common.MyApplication.License.HasModule(LicenseType.WorkflowEssential) Then

                    ' Labels may not be loaded this early, so a fixed English message is the
                    ' fallback.
                    If GartaNia.Client.Label.LabelsAreLoaded() Then
                        MsgBox(GartaNia.Fundamentals.Label.GetLabel("@General_NoOnlineLicenseDetected", Provider), MsgBoxStyle.Information, "GartaNia")
                    Else
                        MsgBox("You do not have GartaNia Online license. Please contact your system administrator for details.", MsgBoxStyle.Information, "GartaNia")
                    End If

                    End
                End If

                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Tries a silent login. It needs remembered login info, loads the current user through a
        ''' throwaway provider with a new session and empty credentials, and on success rebuilds the
        ''' real providers for that user with empty user name and password. Any exception is
        ''' swallowed and reported as False, which makes CheckLoginMode show the login form.
        ''' </summary>
        Private Function TryAutologin() As Boolean
            Try
                If LastUsedLoginInfo Is Nothing Then
                    Return False
                End If

                Dim user As GartaNia.Fundamentals.Model.Users.User = LoadCurrentUser(Providers.WebService.Provider.Create(GartaNia.Fundamentals.Model.Session.WebServiceSession.Create, Nothing, "", ""))

                If (user IsNot Nothing) Then
                    Global.GartaNia.Workflow.Studio.My.Application.RecreateProvidersForUser(user, "", "")
                    Return True
                End If
            Catch
            End Try

            Return False
        End Function

        Private Sub UpdateGartaNia_CloudVersion()

            ' ServerVersion is cached, so the server is asked for its version only once per
            ' process.
            Dim currentServerVersion As System.Version = ServerVersion 'version of web service
            ' The client version comes from the file version resource of the running executable; a
            ' missing or non-numeric FileVersion makes the Version constructor throw.
            Dim clientVersion As System.Version = New System.Version(FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath).FileVersion)

            If Not (currentServerVersion.Major = clientVersion.Major AndAlso
                    currentServerVersion.Minor = clientVersion.Minor) Then
                MsgBox("You are running a version which is not compatible with server version. Please start GartaNia client and perform update.", MsgBoxStyle.Information, "GartaNia")
                ShutDownGartaNia()

                End
            End If

        End Sub

        ''' <summary>
        ''' Builds the BasicHttpBinding for the custom server from the first basicHttpBinding
        ''' section of the config, falling back to the defaults given here for missing sections or
        ''' attributes. On an exception the error is logged and the binding is returned as far as it
        ''' was filled, or Nothing if the failure came before it was created.
        ''' </summary>
        Private Function CreateCustomBindingFromXml() As Binding

            Dim bindings As System.ServiceModel.BasicHttpBinding = Nothing
            Try
                Dim doc As New XmlDocument
                doc.Load(GartaniaConfigPath)

                ' SelectSingleNode with '//' returns the first match anywhere in the document; the
                ' security and transport nodes stay Nothing when their parent is missing, and
                ' GetAttribValue then returns the defaults.
                Dim nodeBindings As XmlNode = doc.SelectSingleNode("//bindings/basicHttpBinding")
                Dim nodeSecurity As XmlNode = If(nodeBindings IsNot Nothing, nodeBindings.SelectSingleNode("binding/security"), Nothing)
                Dim nodeTransport = If(nodeSecurity IsNot Nothing, nodeSecurity.SelectSingleNode("transport"), Nothing)

                bindings = New System.ServiceModel.BasicHttpBinding()

                ' The general attributes are looked up on the basicHttpBinding element itself.
                bindings.Name = GetAttribValue("name", nodeBindings, "WebServiceSoap1")
                ' Timeouts are TimeSpan strings; the default '00:01:00' is one minute.
                bindings.CloseTimeout = TimeSpan.Parse(GetAttribValue("closeTimeout", nodeBindings, "00:01:00"))
                bindings.OpenTimeout = TimeSpan.Parse(GetAttribValue("openTimeout", nodeBindings, "00:01:00"))
                bindings.ReceiveTimeout = TimeSpan.Parse(GetAttribValue("receiveTimeout", nodeBindings, "00:01:00"))
                bindings.SendTimeout = TimeSpan.Parse(GetAttribValue("sendTimeout", nodeBindings, "00:01:00"))
                ' Visual Basic converts the string to Boolean implicitly, so 'true' or 'false' in
                ' any letter case works, and other text throws into the Catch below.
                bindings.AllowCookies = GetAttribValue("allowCookies", nodeBindings, "false")
                bindings.BypassProxyOnLocal = GetAttribValue("bypassProxyOnLocal", nodeBindings, "false")
                ' Enum.Parse accepts either a member name or its numeric value as text, so both
                ' forms work in the config.
                bindings.HostNameComparisonMode = CType([Enum].Parse(GetType(HostNameComparisonMode), GetAttribValue("hostNameComparisonMode", nodeBindings, HostNameComparisonMode.StrongWildcard)), HostNameComparisonMode)
                ' Sizes are in bytes; the default 10524288 is 10,000,000 plus 524,288.
                bindings.MaxBufferSize = GetAttribValue("maxBufferSize", nodeBindings, "10524288")
                ' CInt turns the text into an Integer; a value above Integer.MaxValue throws an
                ' OverflowException into the Catch.
                bindings.MaxBufferPoolSize = CInt(GetAttribValue("maxBufferPoolSize", nodeBindings, "524288"))
                bindings.MaxReceivedMessageSize = CInt(GetAttribValue("maxReceivedMessageSize", nodeBindings, "10524288"))
                bindings.MessageEncoding = CType([Enum].Parse(GetType(HostNameComparisonMode), GetAttribValue("hostNameComparisonMode", nodeBindings, HostNameComparisonMode.StrongWildcard)), WSMessageEncoding)
                ' A fresh quotas object replaces the defaults, and each quota is then read from
                ' the same binding element.
                bindings.ReaderQuotas = New Xml.XmlDictionaryReaderQuotas()
                bindings.ReaderQuotas.MaxDepth = GetAttribValue("maxDepth", nodeBindings, "32")
                bindings.ReaderQuotas.MaxStringContentLength = GetAttribValue("maxStringContentLength", nodeBindings, "10524288")
                bindings.ReaderQuotas.MaxArrayLength = GetAttribValue("maxArrayLength", nodeBindings, "10524288")
                bindings.ReaderQuotas.MaxBytesPerRead = GetAttribValue("maxBytesPerRead", nodeBindings, "10524288")
                bindings.ReaderQuotas.MaxNameTableCharCount = GetAttribValue("maxNameTableCharCount", nodeBindings, "10524288")
                ' Text encoding is set to UTF-8 and is not read from the config.
                bindings.TextEncoding = Text.Encoding.UTF8
                bindings.TransferMode = GetAttribValue("transferMode", nodeBindings, TransferMode.Buffered)
                bindings.UseDefaultWebProxy = GetAttribValue("useDefaultWebProxy", nodeBindings, "true")

                ' Security mode comes from binding/security and defaults to
                ' TransportCredentialOnly; the client credential type comes from its transport
                ' child and defaults to Windows.
                bindings.Security.Mode = CType([Enum].Parse(GetType(BasicHttpSecurityMode), GetAttribValue("mode", nodeSecurity, BasicHttpSecurityMode.TransportCredentialOnly)), BasicHttpSecurityMode)
                bindings.Security.Transport.ClientCredentialType = CType([Enum].Parse(GetType(HttpClientCredentialType), GetAttribValue("clientCredentialType", nodeTransport, HttpClientCredentialType.Windows)), HttpClientCredentialType)

            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.Log(_Provider, ex.ToString, ExceptionType.WFStudio, True)
            End Try
            Return bindings
        End Function

        ''' <summary>
        ''' Reads the custom endpoint address from the first client element, taking its second child
        ''' node; with fewer than two children it returns Nothing. If anything throws, the error is
        ''' logged and the function ends without a Return, which in Visual Basic yields Nothing.
        ''' </summary>
        Private Function CreateCustomEndpointAddressFromXml() As EndpointAddress

            Try
                Dim doc As New XmlDocument
                doc.Load(GartaniaConfigPath)

                Dim nodeService = doc.SelectSingleNode("//client")

                ' ChildNodes also counts comment nodes, so the position refers to nodes of any
                ' kind, not only endpoint elements.
                If nodeService Is Nothing OrElse nodeService.ChildNodes.Count <= 1 Then
                    Return Nothing
                End If

                Dim nodeEndPoint = nodeService.ChildNodes(1)

                Return New EndpointAddress(GetAttribValue("address", nodeEndPoint, "http://localhost/GartaNia/GartaNiaCustomWebServer/WebService.asmx"))


            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.Log(_Provider, ex.ToString, ExceptionType.WFStudio, True)
            End Try
        End Function

        ''' <summary>
        ''' Returns an attribute's text, or the default when the node is Nothing or lacks the
        ''' attribute; an attribute that is present but empty returns its empty text rather than the
        ''' default.
        ''' </summary>
        Private Function GetAttribValue(name As String, xmlNode As Xml.XmlNode, Optional defaultValue As String = "") As String
            If xmlNode Is Nothing OrElse xmlNode.Attributes.GetNamedItem(name) Is Nothing Then
                Return defaultValue
            Else
                Return xmlNode.Attributes.GetNamedItem(name).Value
            End If
        End Function


        ''' <summary>
        ''' Rebuilds the online provider for a logged-in user and republishes it, so the WS request
        ''' helper, the model's shared online provider, Settings and SharedControls hold the same
        ''' instance. Handlers and the client version are applied next, and the offline provider is
        ''' recreated and published. Used after form login, autologin and the re-login in
        ''' OnWebServerOffline.
        ''' </summary>
        Public Sub RecreateProvidersForUser(user As GartaNia.Fundamentals.Model.Users.User, userName As String, password As String)
            FixLoggedUser(user, userName, password)
            Dim credential = New NetworkCredential(userName, password)

            ' A new session is requested for each rebuild rather than reusing the current field.
            _Session = GartaNia.Fundamentals.Model.Session.WebServiceSession.Create

            GartaNia.ApplicationContext.CreateWebServerApplicationContext(String.Empty, GetCurrentCustomWebServer())
            Provider = Providers.WebService.Provider.Create(_Session, user, userName, password)
            GartaNia.Client.WebService.WSRequest.Provider = _Provider

            GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = Provider
            GartaNia.Fundamentals.Model.Settings.SharedProvider = Provider
            GartaNia.SharedControls.My.Application.Provider = _Provider

            ' Handlers attach to events of the Provider type, and ClientVersion is set on the new
            ' _Provider, so this has to follow the assignment above.
            AddHandlersToProvider()

            ' Reading OfflineProvider builds a new instance when the field is Nothing, before it
            ' is published to the offline slots.
            RecreateOfflineProvider()
            GartaNia.Fundamentals.Model.Provider.SharedOfflineProvider = Global.GartaNia.Workflow.Studio.My.Application.OfflineProvider
            GartaNia.Fundamentals.Model.LinkedPicture.OfflineProvider = Global.GartaNia.Workflow.Studio.My.Application.OfflineProvider

        End Sub

        ''' <summary>
        ''' The six events are Shared events of the Provider type, so one set of handlers covers
        ''' every provider instance. ClientVersion is stamped on the current _Provider, which must
        ''' already exist.
        ''' </summary>
        Private Sub AddHandlersToProvider()
            AddHandler Providers.WebService.Provider.SecurityExceptionOccured, AddressOf OnSecurityExceptionOccured
            AddHandler Providers.WebService.Provider.ServerUnableToStart, AddressOf OnServerUnableToStart
            AddHandler Providers.WebService.Provider.SoapExceptionOccured, AddressOf OnSoapExceptionOccured
            AddHandler Providers.WebService.Provider.UserExceptionOccured, AddressOf OnUserExceptionOccured
            AddHandler Providers.WebService.Provider.WebServerOffline, AddressOf OnWebServerOffline
            AddHandler Providers.WebService.Provider.ServerExceptionOccured, AddressOf OnServerExceptionOccured

            _Provider.ClientVersion = Application.Info.Version
        End Sub


        ''' <summary>
        ''' Standard-mode setup: creates an anonymous provider with an empty user and false flags
        ''' against the standard server and publishes it to the same static slots as
        ''' RecreateProvidersForUser. Offline storage folders are set before the OfflineProvider
        ''' getter runs here.
        ''' </summary>
        Private Sub CreateProvider()

            GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText("Initializing connection...")

            _Session = GartaNia.Fundamentals.Model.Session.WebServiceSession.Create

            GartaNia.ApplicationContext.CreateWebServerApplicationContext([Shared].GartaNiaWebServerUrl, String.Empty)

            _Provider = Providers.WebService.Provider.Create(_Session, "", "", False, False, False)

            GartaNia.Fundamentals.Model.Settings.SharedProvider = _Provider
            GartaNia.Fundamentals.Model.Provider.SharedOnlineProvider = _Provider
            GartaNia.SharedControls.My.Application.Provider = _Provider
            GartaNia.Client.WebService.WSRequest.Provider = _Provider

            OfflineStorage.ClientConfigurationOfflineFolder = CachePath

            ' Without a client configuration the offline root setting is left unchanged.
            If Not ClientConfiguration Is Nothing Then
                OfflineStorage.OfflineRootPathSettingString = ClientConfiguration.OfflineRootFolder
            End If

            GartaNia.Fundamentals.Model.Provider.SharedOfflineProvider = Global.GartaNia.Workflow.Studio.My.Application.OfflineProvider
            GartaNia.Fundamentals.Model.LinkedPicture.OfflineProvider = Global.GartaNia.Workflow.Studio.My.Application.OfflineProvider

        End Sub

        ''' <summary>
        ''' Loads the label set and installs the client label source for the model layer. Errors are
        ''' swallowed, so labels can stay unloaded; code that shows labelled messages early checks
        ''' LabelsAreLoaded or calls this first.
        ''' </summary>
        Private Sub LoadLabels()
            Try
                GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText("Starting label system...")
                GartaNia.Client.Label.LoadLabels("")
                GartaNia.Fundamentals.Label.Label = GartaNia.Client.Label.LabelClient
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Refreshes the offline icon store when the online and offline last-edited values differ
        ''' by more than the fixed tolerance: online 100.5 and offline 100.4 differ by 0.1 and
        ''' trigger UpdateOffline, identical values do not. The Icon model receives the offline
        ''' provider first so its reads and updates use the same store.
        ''' </summary>
        Private Sub CheckIcons()
            GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText("Checking icons...")

            GartaNia.Fundamentals.Model.Icon.Icon.OfflineProvider = OfflineProvider

            Dim modificationDateOnlineIcons = GartaNia.Fundamentals.Model.Icon.Icon.GetLastEditedDate(Provider)
            Dim modificationDateOfflineIcons = GartaNia.Fundamentals.Model.Icon.Icon.GetLastEditedDate(OfflineProvider)

            If (Math.Abs(modificationDateOnlineIcons - modificationDateOfflineIcons) > 0.0000357142857142857) Then
                GartaNia.Fundamentals.Model.Icon.Icon.UpdateOffline(Provider, OfflineProvider)
            End If

        End Sub

        ''' <summary>
        ''' Licence and concurrency gate. It loads the licence if not yet held, ends if none is
        ''' available or the concurrent-user limit is reached, and otherwise registers this client
        ''' as running and marks login as performed. Each exception branch hides the splash screen
        ''' first so its dialog is visible.
        ''' </summary>
        Private Sub SecurityLogin()

            SecurityLoginNeeded = False
            Try
                GartaNia.Client.SplashScreen.SplashScreen_UpdateStatusText("Logging on to GartaNia...")


                Try

                    ' If LicenseLic is still Nothing after CheckLicense, the process ends here
                    ' without a message.
                    If (LicenseLic Is Nothing) Then
                        CheckLicense()
                    End If

                    If (LicenseLic Is Nothing) Then
                        End
                    End If

                    If (CheckLicenseCountConcurentUsers()) Then

                        ' Registration happens only in the branch where the user count check
                        ' passed, so a rejected client is not listed as running.
                        RegisterRunningStatus()
                        SecurityLoginPerformed = True
                    Else
                        End
                    End If

                Catch e As UserLicenseExceeded
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()
                    With New ExceptionMessage(e, ExceptionMessageDialogImage.UserExceptionDialogImage)
                        .ShowDialog()
                    End With
                    End
                Catch e As WebException
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()

                    ' OnWebServerOffline sets Handled, ends the process unless Retry was chosen,
                    ' and sets Retry after a successful re-login. So when it returns, Retry is
                    ' True, the dialog below is shown, and SecurityLogin returns without End.
                    Dim myargs As New Providers.WebService.Provider.WebServerOfflineEventArgs
                    OnWebServerOffline(Nothing, myargs, e)

                    If (Not myargs.Handled OrElse myargs.Retry) Then
                        With New ExceptionMessage(e, ExceptionMessageDialogImage.WebServerOfflineDialogImage)
                            .ShowDialog()
                        End With
                    End If
                Catch ex As InvalidOperationException
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()

                    With New ExceptionMessage("It appears the GartaNia server is not configured correctly, the server is responding but it is unable to process the request", ex.ToString)
                        .ShowDialog()
                    End With
                    End

                Catch e As Exception
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()

                    ' Messages like 'Current user X is not set.' get a plain critical box instead
                    ' of the full exception dialog; And evaluates both tests because it does not
                    ' short-circuit.
                    If (e.Message.StartsWith("Current user") And e.Message.EndsWith("is not set.")) Then
                        MsgBox(e.Message, MsgBoxStyle.Critical)
                    Else
                        With New ExceptionMessage(e, ExceptionMessageDialogImage.WebServerOfflineDialogImage)
                            .ShowDialog()
                        End With
                    End If
                    End
                End Try

            Catch e As Exception

                ' Outer handler for failures outside the inner block, such as the splash status
                ' update; it reports and ends.
                GartaNia.Client.SplashScreen.DoHideSplashScreen()
                With New ExceptionMessage(e, ExceptionMessageDialogImage.WebServerOfflineDialogImage)
                    .ShowDialog()
                End With

                End

            End Try
        End Sub


        ''' <summary>
        ''' Drops the held licence and asks the licence model to reload it through the shared
        ''' Provider, which must already be set.
        ''' </summary>
        Public Shared Sub ClearLicenseCash()
            _License = Nothing
            GartaNia.Fundamentals.Model.License.License.ReloadLicense(Provider)
        End Sub


        ''' <summary>
        ''' Licence read during SecurityLogin; CheckLanguage also takes a default language from it,
        ''' so it must be filled before the post-login steps.
        ''' </summary>
        Private LicenseLic As GartaNia.Fundamentals.Model.License.License, LicenseKey As String


        ''' <summary>
        ''' Backing field of SecurityLoginNeeded; SecurityLogin resets it and Startup reads it to
        ''' decide whether the post-login steps run.
        ''' </summary>
        Private _SecurityLoginNeeded As Boolean = False

        ''' <summary>
        ''' Backing field of SecurityLoginPerformed, set True once the licence checks pass and the
        ''' running status is registered.
        ''' </summary>
        Private _SecurityLoginPerformed As Boolean = False


        ''' <summary>
        ''' Check the language settings of the current user and give the opportunity to set the language
        ''' </summary>
        ''' <remarks></remarks>

        Private Sub CheckLanguage()

            ' The language query runs through a clone that is disposed at once, leaving the shared
            ' Provider open for later calls.
            Dim clonedProvider As Providers.WebService.Provider = Provider.Clone()
            Dim UserLanguage = GartaNia.Fundamentals.Model.Setting.Setting.CheckUserLanguage(clonedProvider, Provider.UserId)
            clonedProvider?.Dispose()
            clonedProvider = Nothing

            ' First see if there is a user language setting already
            If Not (IsNumeric(UserLanguage) AndAlso CInt(UserLanguage) >= 1) Then
                ' look for a language specific license if present select the first one and use this as new users language
                Dim FirstlanguageID = CInt(GartaNia.Fundamentals.Model.Users.User.GetLanguageFromSettings(Provider))
                ' Neither the user's own setting nor the settings language is 1 or more, so the
                ' licence's default or first language is written to the user. Example: user '0',
                ' settings 0, licence 3 stores 3; when the settings give 2, nothing is saved here.
                If FirstlanguageID < 1 Then
                    FirstlanguageID = CInt(LicenseLic.GetDefaultOrFirstLanguage)
                    GartaNia.Fundamentals.Model.Users.User.UpdateUserLanguage(Provider, Provider.UserId, FirstlanguageID, True, UserSaveSourceCaller.WorkfrlowStudio)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Server version cached for the life of the process and filled by ServerVersion on first
        ''' use.
        ''' </summary>
        Private Shared _ServerVersion As System.Version

        Public Shared ReadOnly Property ServerVersion As System.Version
            Get

                If _ServerVersion Is Nothing Then
                    Dim versionStr As String = Check_ServerVersion(Provider)
                    _ServerVersion = New System.Version(versionStr)
                End If

                Return _ServerVersion
            End Get
        End Property


        ''' <summary>
        ''' Tests whether files can be written in a folder: creates the folder if needed, creates a
        ''' GUID-named .tmp file there and removes it again. Returns False with the exception
        ''' message in errorMsg on failure; errorMsg stays empty when the test passes.
        ''' </summary>
        Public Shared Function ValidateCreate(ByVal directoryPath As String, ByRef errorMsg As String) As Boolean

            Dim fileName As String = Guid.NewGuid.ToString() & ".tmp"
            Dim filePath As String = String.Empty
            Dim arrFilePaths As New ArrayList
            Dim bRight As Boolean = True
            errorMsg = String.Empty
            Try

                ' Check if the directory already exists, if not try to create it.
                Try
                    If Not IO.Directory.Exists(directoryPath) Then
                        IO.Directory.CreateDirectory(directoryPath)
                    End If

                    filePath = IO.Path.Combine(directoryPath, fileName)
                    arrFilePaths.Add(filePath)

                    Dim tempFile As System.IO.FileStream = Nothing
                    Try
                        tempFile = System.IO.File.Create(filePath)
                    Catch ex As Exception
                        bRight = False
                        errorMsg = ex.Message
                    Finally
                        ' The stream is closed before the Finally below deletes the file, since
                        ' File.Create opens it without sharing and the delete would fail
                        ' otherwise.
                        If tempFile IsNot Nothing Then tempFile.Close()
                    End Try
                Catch ex As Exception
                    bRight = False
                    errorMsg = ex.Message
                End Try

            Catch ex As Exception
                bRight = False
                errorMsg = ex.Message
            Finally
                ' Cleanup runs on success and failure alike; the path is recorded before creation
                ' is tried, and only files that exist are deleted.
                DeleteTemporaryFiles(arrFilePaths)
            End Try

            Return bRight
        End Function

        ''' <summary>
        ''' Deletes each listed path that exists; an empty or Nothing list does nothing.
        ''' </summary>
        Private Shared Sub DeleteTemporaryFiles(arrFilePaths As ArrayList)
            If arrFilePaths IsNot Nothing AndAlso arrFilePaths.Count <> 0 Then
                For Each item As String In arrFilePaths
                    If FileExists(item) Then IO.File.Delete(item)
                Next
            End If

        End Sub


        ''' <summary>
        ''' Standard-mode update check. A different major or minor version starts the full update
        ''' through UpdateGartaNiaClient, which ends the process; equal major and minor lead to the
        ''' four-part hotfix check. Both paths first test write access to the startup folder, where
        ''' ClientUpdate.exe is copied, and without it only warn and let the Studio start.
        ''' </summary>
        Private Sub UpdateGartaNia()

            Dim currentServerVersion As System.Version = ServerVersion
            Dim clientVersion As New System.Version(FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath).FileVersion)

            If Not (currentServerVersion.Major = clientVersion.Major AndAlso
                    currentServerVersion.Minor = clientVersion.Minor) Then

                Dim msgEmpty As String = Nothing
                ' ValidateCreate's error text is not shown; the fixed message below is used
                ' instead.
                If Not ValidateCreate(System.Windows.Forms.Application.StartupPath, msgEmpty) Then

                    MsgBox("You don't have permissions to write to your application directory. Please contect system administrator!", MsgBoxStyle.Exclamation)
                    Return
                End If

                Dim serverVersionString As String = currentServerVersion.ToString
                Dim clientVersionString As String = clientVersion.ToString
                UpdateGartaNiaClient(clientVersionString, serverVersionString)
            Else
                If (CheckForClientHotfix) Then
                    Dim msgEmpty As String = Nothing
                    If Not ValidateCreate(System.Windows.Forms.Application.StartupPath, msgEmpty) Then

                        MsgBox("You don't have permissions to write to your application directory. Please contect system administrator!", MsgBoxStyle.Exclamation)
                        Return
                    End If
                    UpdateGartaNiaClientHotfix()
                End If
            End If

        End Sub

        ''' <summary>
        ''' Full update for a major or minor mismatch. The server reports the update folder, and the
        ''' update is offered only if that folder and the Studio executable in it are found. On Yes,
        ''' ClientUpdate.exe is copied next to the running executable, overwriting an older copy,
        ''' and started; copy and start errors are swallowed. Whatever the answer, the method ends
        ''' the process.
        ''' </summary>
        Private Sub UpdateGartaNiaClient(clientVersionStr As String, serverVersionStr As String)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            Dim updateSupported As Boolean = True
            Dim upgradeMessage As String = Nothing
            Dim originalClientLocation As String

            ' Using disposes the service client right after the client location is read.
            Using doc As New WebServiceClient.GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentWebServer.Url)
                originalClientLocation = doc.ClientLocation()
            End Using

            If originalClientLocation Is Nothing OrElse originalClientLocation.Length = 0 Then
                updateSupported = False
                upgradeMessage = "The location of the updated version of the GartaNia has not been specified in the configuration file."
            Else

                Try
                    ' check to see if the directory exists and if the ClientUpdate program exists
                    If Not IO.Directory.Exists(originalClientLocation) Then
                        updateSupported = False
                        upgradeMessage = "The location of the updated version of the GartaNia could not be found (The directory was not found or the permission to read from the folder was missing)"
                    ElseIf Not IO.File.Exists(IO.Path.Combine(New IO.DirectoryInfo(originalClientLocation).FullName, "GartaNia Workflow Studio.exe")) Then
                        updateSupported = False
                        upgradeMessage = "The program file GartaNia Workflow Studio.exe was not found in the suggested client directory."
                    End If
                Catch ex As Exception
                    updateSupported = False
                    upgradeMessage = ex.ToString
                End Try
            End If

            If updateSupported Then
                Dim yesOrNo = MsgBox(String.Format("This GartaNia Workflow Studio (ver {0}) is not compatible with the GartaNia server (ver {1}).", clientVersionStr, serverVersionStr) & vbCrLf &
                                     "Would you like to get an updated version of the GartaNia? (Choosing 'no' will close the GartaNia Workflow Studio)",
                                     MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                     "GartaNia")

                If yesOrNo = MsgBoxResult.Yes Then

                    ' Copy the ClientUpdate program to the local directory
                    Try
                        Dim sourceFile As New IO.FileInfo(IO.Path.Combine(originalClientLocation, "ClientUpdate.exe"))
                        Dim destDirectory As New IO.DirectoryInfo(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath))

                        sourceFile.CopyTo(IO.Path.Combine(destDirectory.FullName, sourceFile.Name), True)
                    Catch ex As Exception
                    End Try
                    ' Start the program directly from the location
                    Try
                        ' The local copy is started, not the one in the update folder, so a failed
                        ' copy still runs any older local ClientUpdate.exe. The arguments take the
                        ' form /source="folder" /applicationtorun="GartaNia Workflow Studio.exe".
                        Process.Start(IO.Path.Combine(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "ClientUpdate.exe"),
                                      String.Format("/source=""{0}"" /applicationtorun=""{1}""", originalClientLocation, "GartaNia Workflow Studio.exe"))
                    Catch ex As Exception
                    End Try

                End If
            Else
                MsgBox("This GartaNia Workflow Studio is not compatible with the GartaNia server." & vbCrLf & vbCrLf & upgradeMessage)
            End If

            End
        End Sub

        Private Function CheckForClientHotfix() As Boolean

            Dim originalClientLocation As String

            Using doc As New WebServiceClient.GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentWebServer.Url)
                originalClientLocation = doc.ClientLocation()
            End Using

            If originalClientLocation Is Nothing OrElse originalClientLocation.Length = 0 Then
                Return False
            End If

            Try
                ' check to see if the directory exists and if the ClientUpdate program exists
                If Not IO.Directory.Exists(originalClientLocation) Then
                    Return False
                End If

                Dim dirInfo As New IO.DirectoryInfo(originalClientLocation)

                Dim foundGartaNiaExe As Boolean = False

                For Each fi As IO.FileInfo In dirInfo.GetFiles
                    If fi.Name = "GartaNia.exe" Then
                        foundGartaNiaExe = True

                        Dim clientFileVersion = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
                        Dim serverFileVersion = FileVersionInfo.GetVersionInfo(fi.FullName)

                        ' clientVersionNumber holds the version of the file in the update folder
                        ' and serverVersionNumber that of the running executable; the test only
                        ' checks for inequality, so which variable holds which does not change the
                        ' result.
                        Dim clientVersionNumber As New System.Version(serverFileVersion.FileVersion)
                        Dim serverVersionNumber As New System.Version(clientFileVersion.FileVersion)

                        If Not (clientVersionNumber.Major = serverVersionNumber.Major AndAlso
                                 clientVersionNumber.Minor = serverVersionNumber.Minor AndAlso
                                 clientVersionNumber.Build = serverVersionNumber.Build AndAlso
                                 clientVersionNumber.Revision = serverVersionNumber.Revision) Then

                            Return True
                        End If

                    End If
                Next

                If Not foundGartaNiaExe Then
                    ' If the GartaNia.exe cannot be found in the dirInfo (the update location) then we return false
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try

            Return False
        End Function

        ''' <summary>
        ''' Offers the hotfix. ClientUpdate.exe is copied next to the running executable before the
        ''' question, with errors swallowed. On Yes the updater starts with the source folder and
        ''' this method returns, so Studio startup continues; on No the process ends.
        ''' </summary>
        Private Sub UpdateGartaNiaClientHotfix()

            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            Dim originalClientLocation As String

            Using doc As New WebServiceClient.GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentWebServer.Url)
                originalClientLocation = doc.ClientLocation()
            End Using

            Try
                Dim sourceFile As New IO.FileInfo(IO.Path.Combine(originalClientLocation, "ClientUpdate.exe"))
                Dim destDirectory As New IO.DirectoryInfo(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath))

                sourceFile.CopyTo(IO.Path.Combine(destDirectory.FullName, sourceFile.Name), True)
            Catch ex As Exception
            End Try

            If MsgBox("An updated version of the GartaNia client is available, the new version fixes one or more problems in the client." & vbCrLf & vbCrLf &
                      "Do you want to download the latest version?",
                      MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "GartaNia") = MsgBoxResult.Yes Then
                Process.Start(IO.Path.Combine(IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "ClientUpdate.exe"), String.Format("/source=""{0}""", originalClientLocation))
            Else
                End
            End If

        End Sub


        ''' <summary>
        ''' Removes this client's running-status registration; called from Shutdown and from startup
        ''' paths that stop after SecurityLogin registered it.
        ''' </summary>
        Private Sub ShutDownGartaNia()
            UnregisterRunningStatus(False)

        End Sub


        ''' <summary>
        ''' Concurrent-user gate. The licensed count and the count of other active users for this
        ''' session's GUID come from the server; 10 licensed seats and 10 other users fail the
        ''' check, while 9 others pass and this client becomes the tenth. An unreadable count ends
        ''' the process, and an exception returns False, which makes SecurityLogin end it.
        ''' </summary>
        Private Function CheckLicenseCountConcurentUsers() As Boolean

            Try

                Dim countLicensedUsers As Integer = GartaNia.Fundamentals.Model.Settings.SynchronizeCountConcurentUsers(Provider)

                Dim countActiveUsersStr As String = GartaNia.Fundamentals.Model.License.License.GetCountOtherActiveUsers(Provider, Provider.Session.Guid.ToString)
                Dim countActiveUsers As Integer

                If String.IsNullOrEmpty(countActiveUsersStr) OrElse Not Integer.TryParse(countActiveUsersStr, countActiveUsers) Then
                    ' Labels are otherwise loaded only after login, so they are loaded here before
                    ' the message texts are looked up.
                    LoadLabels()
                    With New ExceptionMessage(GartaNia.Fundamentals.Label.GetLabel("@ApplicatinoEvents_Exception", Provider), GartaNia.Fundamentals.Label.GetLabel("@ApplicatinoEvents_Exception", Provider))
                        .ShowDialog()
                    End With
                    End
                End If

                If countLicensedUsers <= countActiveUsers Then

                    LoadLabels()
                    ShowCheckLicneseUsersCountException(GartaNia.Fundamentals.Label.GetLabel("@ApplicationEvents_ConflictMaxUsers", Provider), GartaNia.Fundamentals.Label.GetLabel("@ApplicationEvents_MaxUserLimitHasBeenReached", Provider))

                    Return False
                End If

            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Shows the user-limit dialog with the splash screen hidden; users allowed to view active
        ''' users get an extra button for that list. After the dialog closes the running status is
        ''' unregistered, and the caller's False makes SecurityLogin end the process.
        ''' </summary>
        Private Sub ShowCheckLicneseUsersCountException(description As String, exceptionText As String)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            Dim exceptionForm = New ExceptionMessage(description, exceptionText)

            If GartaNia.Client.CommonFunctions.GeneralPermission.HasPermission(GartaNia.Fundamentals.Enums.Function.General_ViewActiveUsers) Then

                Dim button As DevComponents.DotNetBar.ButtonX = exceptionForm.AddButton(GartaNia.Fundamentals.Label.GetLabel("@General_ViewActiveUsersList", Provider))
                AddHandler button.Click, AddressOf ShowActiveUsersButton_Click
            End If

            exceptionForm.ShowDialog()
            ShutDownGartaNia()
        End Sub

        ''' <summary>
        ''' Closes the form hosting the clicked button by walking up its parent chain to the first
        ''' Form, then opens the active-users list as a centred modal window that leaves out the
        ''' current user.
        ''' </summary>
        Private Sub ShowActiveUsersButton_Click(sender As Object, e As EventArgs)
            Dim btn As System.Windows.Forms.Button = TryCast(sender, System.Windows.Forms.Button)
            If btn IsNot Nothing Then
                Dim crlParent As Control = btn.Parent
                While crlParent IsNot Nothing
                    If (TypeOf crlParent Is Form) Then
                        DirectCast(crlParent, Form).Hide()
                        DirectCast(crlParent, Form).Close()
                        Exit While
                    End If

                    crlParent = crlParent.Parent
                End While
            End If

            Dim activeUsers = New GartaNia.Client.UserInterface.ActiveUsers.ActiveUsersForm()
            activeUsers.ShowCurrentUser = False
            activeUsers.StartPosition = FormStartPosition.CenterScreen
            activeUsers.ShowDialog()

        End Sub

        ''' <summary>
        ''' Keys that ExistsInCommandLineKey tests for; each maps to one of the switch strings
        ''' below.
        ''' </summary>
        Enum CommandLineKeys
            Studio
            Monitor
        End Enum

        Private Const COMMANDLINE_KEY_STUDIO As String = "/studio"
        Private Const COMMANDLINE_KEY_MONITOR As String = "/monitor"

        ''' <summary>
        ''' True when any argument, trimmed and lowercased, equals the switch for the key: ' /STUDIO
        ''' ' matches Studio but '/studio=1' does not. Passing Nothing uses the application's own
        ''' arguments; with no arguments the result is False.
        ''' </summary>
        Public Function ExistsInCommandLineKey(commandLineKey As CommandLineKeys,
                                               commandLines As ObjectModel.ReadOnlyCollection(Of String)) As Boolean

            If commandLines Is Nothing Then
                commandLines = My.Application.CommandLineArgs
            End If

            If commandLines IsNot Nothing AndAlso commandLines.Count > 0 Then

                Dim commandLineKeyValue As String = String.Empty

                Select Case commandLineKey
                    Case CommandLineKeys.Studio
                        commandLineKeyValue = COMMANDLINE_KEY_STUDIO
                    Case CommandLineKeys.Monitor
                        commandLineKeyValue = COMMANDLINE_KEY_MONITOR
                    Case Else
                End Select

                If Not String.IsNullOrEmpty(commandLineKeyValue) Then
                    For Each commandLine In commandLines
                        If (commandLine.Trim.ToLower = commandLineKeyValue) Then

                            Return True
                        End If

                    Next
                End If
            End If

            Return False
        End Function


        ''' <summary>
        ''' Handler for an unreachable server, also called directly by SecurityLogin. It always
        ''' marks the event handled. An authentication failure naming UserNotFoundException brings
        ''' up the login form, where OK rebuilds the providers and sets Retry and cancel ends the
        ''' process. Otherwise LocateServer is shown; Retry returns to the caller and every other
        ''' result, Ignore included, ends the process.
        ''' </summary>
        Public Sub OnWebServerOffline(ByVal sender As System.Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.WebServerOfflineEventArgs, ByVal ex As System.SystemException)

            Dim locateServerForm As LocateServer = New LocateServer(ex)
            e.Handled = True
            Dim result As DialogResult = DialogResult.None

            If ex IsNot Nothing Then

                ' The case is recognised only by finding both the method name and the exception
                ' type name in the exception text.
                If (ex.ToString.Contains("WebService.PerformAuthentication") AndAlso ex.ToString.Contains("UserNotFoundException")) Then

                    Dim loginDialog As New LoginForm(True, LastUsedLoginInfo)
                    If loginDialog.ShowDialog <> DialogResult.OK Then
                        End
                    Else
                        Global.GartaNia.Workflow.Studio.My.Application.RecreateProvidersForUser(loginDialog.User, loginDialog.User.Account, loginDialog.PasswordText)
                        e.Retry = True
                        Return
                    End If


                Else
                    result = locateServerForm.ShowDialog
                    e.Retry = (result = Windows.Forms.DialogResult.Retry)
                    e.WorkOffLine = (result = Windows.Forms.DialogResult.Ignore)
                End If
            Else
                result = locateServerForm.ShowDialog
                e.Retry = (result = Windows.Forms.DialogResult.Retry)
                e.WorkOffLine = (result = Windows.Forms.DialogResult.Ignore)
            End If

            If (Not e.Retry) Then
                End
            End If
        End Sub

        ''' <summary>
        ''' Shows the exception dialog with the splash screen hidden, marks the event handled and
        ''' ends the process; the security, user and SOAP handlers below follow the same pattern
        ''' with their own dialog image.
        ''' </summary>
        Public Sub OnServerUnableToStart(ByVal sender As System.Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.ServerUnableToStartEventArgs)
            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            With New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.WebServerOfflineDialogImage)
                .ShowDialog()
            End With
            e.Handled = True

            End
        End Sub

        Public Sub OnSecurityExceptionOccured(ByVal sender As System.Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.SecurityExceptionOccuredEventArgs)
            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            With New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.SecurityExceptionDialogImage)
                .ShowDialog()
            End With
            e.Handled = True

            End
        End Sub

        Public Sub OnUserExceptionOccured(ByVal sender As System.Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.UserExceptionOccuredEventArgs)
            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            With New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.UserExceptionDialogImage)
                .ShowDialog()
            End With

            e.Handled = True
            End

        End Sub

        Public Sub OnSoapExceptionOccured(ByVal sender As Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.SoapExceptionOccuredEventArgs)
            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            With New ExceptionMessage(e.Exception, ExceptionMessageDialogImage.ProgramExceptionDialogImage)
                .ShowDialog()
            End With
            e.Handled = True

            End
        End Sub

        ''' <summary>
        ''' The text is FullExceptionText when present, else the event's ToString.
        ''' OperationNotSupportedException opens a centred LocateServer shown in the taskbar, where
        ''' only Retry keeps the process running. Other types show an information dialog with
        ''' e.FullExceptionText and return with the event handled, without ending the process.
        ''' </summary>
        Public Sub OnServerExceptionOccured(ByVal sender As System.Object, ByVal e As GartaNia.Fundamentals.Model.Providers.WebService.Provider.ServerExceptionOccuredEventArgs)

            GartaNia.Client.SplashScreen.DoHideSplashScreen()

            Dim exceptionText As String
            If (Not String.IsNullOrEmpty(e.FullExceptionText)) Then
                exceptionText = e.FullExceptionText
            Else
                exceptionText = e.ToString
            End If
            Select Case e.ServerExceptionType
                Case ServerExceptionType.OperationNotSupportedException
                    Dim locateServerForm = New LocateServer(New Exception(exceptionText))
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()
                    locateServerForm.StartPosition = FormStartPosition.CenterScreen
                    locateServerForm.ShowInTaskbar = True

                    e.Handled = True

                    Dim result As DialogResult = DialogResult.None
                    result = locateServerForm.ShowDialog

                    e.Retry = (result = Windows.Forms.DialogResult.Retry)
                    If (Not e.Retry) Then
                        End
                    End If
                Case Else

                    Dim mEx As New ExceptionMessage(GartaNia.Fundamentals.Label.GetLabel("@General_UnknownExceptionOnServer", Provider), e.FullExceptionText, ExceptionMessageDialogImage.InformationDialogImage)
                    mEx.ShowDialog()
                    e.Handled = True


            End Select

        End Sub

        ''' <summary>
        ''' Startup reads this to decide whether the post-login steps and the background worker
        ''' start.
        ''' </summary>
        Public Property SecurityLoginNeeded As Boolean
            Get
                Return _SecurityLoginNeeded
            End Get
            Set(value As Boolean)
                _SecurityLoginNeeded = value
            End Set
        End Property

        Public Property SecurityLoginPerformed As Boolean
            Get
                Return _SecurityLoginPerformed
            End Get
            Set(value As Boolean)
                _SecurityLoginPerformed = value
            End Set
        End Property


        Private Shared _ApplicationUserPreferences As ApplicationUserPreferences

        ''' <summary>
        ''' Loads the user's application preferences once per process; when none exist, they are
        ''' created from the primary monitor size and saved at once so the next load finds them.
        ''' Needs Provider with a current user.
        ''' </summary>
        Public Shared ReadOnly Property ApplicationUserPreferences As ApplicationUserPreferences
            Get
                If (_ApplicationUserPreferences Is Nothing) Then

                    _ApplicationUserPreferences = ApplicationUserPreferences.LoadByUserIdNew(Provider, Provider.UserId)

                    If (_ApplicationUserPreferences Is Nothing) Then
                        _ApplicationUserPreferences = ApplicationUserPreferences.Create(Provider,
                                                                                          SystemInformation.PrimaryMonitorSize.Width,
                                                                                          SystemInformation.PrimaryMonitorSize.Height)
                        _ApplicationUserPreferences.Save()
                    End If

                End If

                Return _ApplicationUserPreferences
            End Get
        End Property

        Private WithEvents ApplicationBackgroundWorker As System.ComponentModel.BackgroundWorker
        Public Sub StartApplicationBackgroundWorker()

        End Sub

        ''' <summary>
        ''' Refreshes the running status on the server every 600000 ms, which is ten minutes. The
        ''' loop has no exit and no cancellation check, so the worker stays busy until the process
        ''' ends.
        ''' </summary>
        Private Sub ApplicationBackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ApplicationBackgroundWorker.DoWork
            Do
                UpdateRunningStatus()
                System.Threading.Thread.Sleep(600000)
            Loop
        End Sub


        ''' <summary>
        ''' Supplies GartaNia captions for DotNetBar's six message box buttons. Until labels are
        ''' loaded the event is left untouched and DotNetBar uses its own text; other keys are
        ''' marked unhandled.
        ''' </summary>
        Private Sub LocalizeStringAddHandler(sender As Object, e As LocalizeEventArgs)

            If GartaNia.Fundamentals.Label.LabelsAreLoaded() Then
                If e.Key = LocalizationKeys.MessageBoxCancelButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_Cancel", Provider)
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.MessageBoxCloseButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_Close", Provider)
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.MessageBoxHelpButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_Help", Provider)
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.MessageBoxNoButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_No", Provider)
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.MessageBoxOkButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_OK", Provider)
                    e.Handled = True
                ElseIf e.Key = LocalizationKeys.MessageBoxYesButton Then
                    e.LocalizedValue = GartaNia.Fundamentals.Label.GetLabel("@General_Yes", Provider)
                    e.Handled = True
                Else
                    e.Handled = False
                End If
            End If

        End Sub

        ''' <summary>
        ''' Compares per-type modification logs of the offline store and the server and clears the
        ''' local cache of each type whose timestamps differ by more than the tolerance CheckIcons
        ''' uses; local 200.0 against server 200.5 differ by 0.5, so that type is cleared. Nothing
        ''' happens when either side has no entries.
        ''' </summary>
        Private Sub CheckCache()

            Dim localIcons As GartaNiaDictionary(Of NodeType, GartaNia.Fundamentals.Model.Log.ModificationLog) = GartaNia.Fundamentals.Model.Log.ModificationLog.LoadAll(OfflineProvider)

            If (localIcons IsNot Nothing AndAlso localIcons.Count <> 0) Then
                Dim serverIcons As GartaNiaDictionary(Of NodeType, GartaNia.Fundamentals.Model.Log.ModificationLog) = GartaNia.Fundamentals.Model.Log.ModificationLog.LoadAll(Provider)
                If (serverIcons IsNot Nothing AndAlso serverIcons.Count <> 0) Then
                    ' The loop runs over local keys, so types present only on the server are not
                    ' visited.
                    For Each iconKey As NodeType In localIcons.Keys

                        If serverIcons.ContainsKey(iconKey) Then

                            Dim serverModificationTime As Double = serverIcons(iconKey).LastModified
                            Dim localModificationTime As Double = localIcons(iconKey).LastModified
                            If (Math.Abs(serverModificationTime - localModificationTime) > 0.0000357142857142857) Then
                                GartaNia.Fundamentals.Model.Provider.ClearCashe(iconKey)
                            End If
                        Else 'icon from offline doesn't exist on server side
                            ' A type known only locally is cleared when its LastModified is not
                            ' zero or above, that is negative or NaN; a non-negative value is
                            ' kept.
                            If Not (localIcons(iconKey).LastModified >= 0) Then
                                GartaNia.Fundamentals.Model.Provider.ClearCashe(iconKey)
                            End If
                        End If
                    Next

                    ' The server's Icons timestamp, or 0 when the server has none, is passed to
                    ' UpdateCache after the per-type pass.
                    Dim iconsDateTime As Double = If(serverIcons.ContainsKey(NodeType.Icons), serverIcons.Item(NodeType.Icons).LastModified, 0)
                    UpdateCache(Provider, iconsDateTime)

                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns True when the folder exists or was created; creation errors are logged through
        ''' Provider and give False.
        ''' </summary>
        Private Function CheckCreateDirectory(directoryPath As String) As Boolean

            If Not IO.Directory.Exists(directoryPath) Then
                Try
                    IO.Directory.CreateDirectory(directoryPath)
                    Return IO.Directory.Exists(directoryPath)
                Catch ex As Exception
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex, False)
                    Return False
                End Try
            Else
                Return True
            End If

        End Function

    End Class

End Namespace
