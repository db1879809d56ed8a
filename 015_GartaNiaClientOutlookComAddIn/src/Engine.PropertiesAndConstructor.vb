' Holds the engine's shared state and start-up path: providers, document caches, invoice component
' locations and the flags that gate the save buttons. The setters for the web-service Provider and
' the OfflineProvider push each new provider into the shared model and application slots. The
' web-service setter also subscribes the server-exception dialog. The constructor stores the host
' module, then InitBasicSettings and Initialization prepare the Windows user and provider, read
' the user id, load labels and icons, and signal the ribbon through SendMessage with small
' unmanaged flag buffers. When the network returns, NetworkAvailabilityChanged re-runs provider
' start-up and an asynchronous connection check.
Imports GartaNia.Fundamentals.Extensions
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports GartaNia.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.WebService
Imports GartaNia.Client.Forms
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.VisualBasic.Devices
Imports GartaNia.Fundamentals.Model.Log

Imports AddinExpress.MSO


Partial Public Class Engine

#Region "Properties & Fields"

    Private ConnectionEstablished As Boolean = False

    Private ForceConnection As Boolean = False

    Private FirstStart As Boolean = True
    Private ArchiveEmailLimitationNumber As Integer = 100

    Private NeedDelete As Boolean = False

    Dim ServerCheckOK As Boolean = True

    Private HasOutlookLicense As Boolean = True

    Private LdapException As Boolean = False

    Private WithEvents _OfflineProvider As Providers.Offline.Provider

    ''' <summary>
    ''' Created lazily on first read from OfflinePath and CachePath, and the created instance is
    ''' also published as the shared offline provider so model code sees the same object.
    ''' </summary>
    Public Property OfflineProvider As Providers.Offline.Provider
        Get
            If _OfflineProvider Is Nothing Then
                _OfflineProvider = Providers.Offline.Provider.Create(New DirectoryInfo(OfflinePath), New DirectoryInfo(CachePath))
                Fundamentals.Model.Provider.SharedOfflineProvider = _OfflineProvider
            End If
            Return _OfflineProvider
        End Get
        Set(ByVal value As Providers.Offline.Provider)
            ' Assigning through the setter keeps the engine field, the shared model slot and
            ' LinkedPicture pointing at one provider instance.
            _OfflineProvider = value
            Fundamentals.Model.Provider.SharedOfflineProvider = _OfflineProvider
            LinkedPicture.OfflineProvider = _OfflineProvider
        End Set
    End Property


    Public Sub RecreateOfflineProvider()
        ' The new provider is built by the application from the engine's OfflinePath and the
        ' application's CachePath, and is assigned through the property so every shared slot is
        ' refreshed before the application rebuilds its own.
        OfflineProvider = Common.MyApplication.CreateOfflineProvider(New DirectoryInfo(OfflinePath), New DirectoryInfo(Common.MyApplication.CachePath))

        Common.MyApplication.RecreateOfflineProvider()

    End Sub

    ''' <summary>
    ''' used to check read mode search and active of already opened documents in read mode
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property OpenedDocuments() As Dictionary(Of String, GartaNia.Fundamentals.Model.Document)
        Get
            ' The dictionary is created on first access, so callers never get Nothing here unless
            ' Nothing was assigned through the setter and read before another access.
            If _OpenedDocuments Is Nothing Then _OpenedDocuments = New Dictionary(Of String, GartaNia.Fundamentals.Model.Document)
            Return _OpenedDocuments
        End Get
        Set(ByVal value As Dictionary(Of String, GartaNia.Fundamentals.Model.Document))
            _OpenedDocuments = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by integer and lazily created like OpenedDocuments; reading it never returns Nothing
    ''' unless the setter has just stored Nothing.
    ''' </summary>
    Public Property GartaniaReadModeDocuments() As Dictionary(Of Integer, DocumentVersionByPath)
        Get
            If _GartaniaReadModeDocuments Is Nothing Then _GartaniaReadModeDocuments = New Dictionary(Of Integer, DocumentVersionByPath)
            Return _GartaniaReadModeDocuments
        End Get
        Set(ByVal value As Dictionary(Of Integer, DocumentVersionByPath))
            _GartaniaReadModeDocuments = value
        End Set
    End Property

    Public Shared ReadOnly Property DemoLicense() As Boolean
        Get
            If License IsNot Nothing Then
                ' The customer name and installation description are traced before the test, which
                ' aids diagnosing why a licence was or was not treated as demo.
                Track(License.CustomerName)
                Track(License.InstallationDescription)
                ' Both checks are case-insensitive substring matches, and both must hold, so a
                ' demo description under any other customer name returns False.
                If License.CustomerName.ToLower.Contains("tellera") AndAlso License.InstallationDescription.ToLower.Contains("demo") Then
                    Return True
                End If
            End If

            Track("Ups - license is nothing")

            Return False
        End Get
    End Property

#Region "Invoice"

    Public ReadOnly Property InvoiceAssembly() As Assembly
        Get
            If _InvoiceAssembly Is Nothing Then
                Dim sPath As String = Assembly.GetExecutingAssembly().GetName().CodeBase.Substring(8)
                sPath = sPath.Replace("\", "/")
                ' The invoice library is loaded from the directory this add-in runs from, and only
                ' once, since later reads reuse the cached assembly.
                _InvoiceAssembly = Assembly.LoadFile(Path.Combine(Path.GetDirectoryName(sPath), "ScanNoteInvoice.dll"))
            End If
            Return _InvoiceAssembly
        End Get
    End Property

    Public ReadOnly Property InvoiceType() As Type
        Get
            If _InvoiceType Is Nothing Then
                ' Assembly.GetType returns Nothing when the named type is absent, so callers must
                ' allow for a missing invoice class.
                _InvoiceType = InvoiceAssembly.GetType("Gartania.Invoice.Invoice")
            End If
            Return _InvoiceType
        End Get
    End Property

    Public ReadOnly Property PathToInvoiceProcessor() As String
        Get
            ' Uses the same CodeBase-to-directory step as InvoiceAssembly, so the processor
            ' executable is expected beside the add-in assembly.
            Return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase.Substring(8).Replace("\", "/")),
                                "GartaniaInvoiceProcessor.exe")
        End Get
    End Property

    Public ReadOnly Property OCREnginePresent() As Boolean
        Get
            ' Only reports whether the OCR executable file exists next to the add-in; nothing is
            ' started or loaded.
            Return IO.File.Exists(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase.Substring(8).Replace("\", "/")), "GlyphReaderEngine.exe"))
        End Get
    End Property

    ''' <summary>
    ''' Typed as Object because the invoice type is only known at run time through InvoiceAssembly.
    ''' </summary>
    Public Property InvoiceProxy() As Object
        Get
            Return _InvoiceProxy
        End Get
        Set(ByVal value As Object)
            _InvoiceProxy = value
        End Set
    End Property

    Public Property Invoice() As Object
        Get
            Return _Invoice
        End Get
        Set(ByVal value As Object)
            _Invoice = value
        End Set
    End Property

#End Region

    <CLSCompliant(False)>
    Public Shared Property Provider() As Providers.WebService.Provider
        Get
            Return _Provider
        End Get
        Set(ByVal value As Providers.WebService.Provider)
            ' The flags are set on the incoming object before it is stored, so every consumer
            ' receives an already marked office add-in provider.
            If value IsNot Nothing Then
                value.IsOfficeAddin = True
                value.SetCurrentUserIdAsRealUserId()
            End If
            _Provider = value
            Common.MyApplication.Provider = _Provider
            Common.MyApplication.IsOfficeAddin = True
            Fundamentals.Model.Provider.SharedOnlineProvider = _Provider
            ' Nothing is also propagated to the application, the shared model slot and the
            ' preferences cache when a null provider is assigned.
            PreferencesCache.Initialize(_Provider)
            If _Provider IsNot Nothing Then
                If TypeOf (_Provider) Is Providers.WebService.Provider Then
                    ' Removing before adding keeps exactly one subscription of the shared handler,
                    ' however often the provider is reassigned.
                    RemoveHandler Providers.WebService.Provider.ServerExceptionOccured, AddressOf OnServerExceptionOccured
                    AddHandler Providers.WebService.Provider.ServerExceptionOccured, AddressOf OnServerExceptionOccured
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 until Initialization reads the provider's user id; -17 marks the user-not-found case
    ''' and blocks the later start-up steps.
    ''' </summary>
    Public UserId As Integer = 0

    ''' <summary>
    ''' Show dot show feature not available message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Property HideProviderException() As Boolean
        Get
            ' When True, OnServerExceptionOccured shows no dialog for any server exception.
            Return _HideProviderException
        End Get
        Set(ByVal value As Boolean)
            _HideProviderException = value
        End Set

    End Property

    Private Shared Property UserHasClientAccess() As Boolean
        Get
            Return _UserHasClientAccess
        End Get
        Set(ByVal value As Boolean)
            _UserHasClientAccess = value
        End Set
    End Property

    Public Shared Sub OnServerExceptionOccured(ByVal sender As Object, ByVal e As Providers.WebService.Provider.ServerExceptionOccuredEventArgs)
        If HideProviderException = False Then
            ' Not-logged-in exceptions are left unhandled here because a login prompt deals with
            ' them.
            If e.ServerExceptionType = ServerExceptionType.UserNotLoggedInException Then
                'not needed, because there is a login prompt
            Else
                Dim s As String
                ' The full exception text is preferred; the event args' own string form is the
                ' fallback when that text is empty.
                If Not String.IsNullOrEmpty(e.FullExceptionText) Then
                    s = e.FullExceptionText
                Else
                    s = e.ToString()
                End If
                Dim msg As New ExceptionMessage(Label.GetLabel("@General_UnknownExceptionOnServer"), s, ExceptionMessageDialogImage.Information)
                msg.ShowDialog()
                ' Handled is set only after the user closes the modal dialog, telling the provider
                ' the exception was reported.
                e.Handled = True
            End If
        End If
    End Sub

    Public ReadOnly Property IsLoginModeConfigured() As Boolean
        Get
            ' A URL made only of spaces counts as not configured because of the Trim before the
            ' emptiness check.
            If GartaNiaCustomServerUrl IsNot Nothing AndAlso Not String.IsNullOrEmpty(GartaNiaCustomServerUrl.Trim()) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As NetworkAvailableEventArgs)
        ' Read outside the Try, so a failure reading the host type is not caught by the handler's
        ' own Catch.
        Dim hostApplication As ADXOfficeHostApp = CInt(_AddinModule.HostApplicationType)

        Try

            Track("Engine - NetworkAvailabilityChanged_ENTER")

            ' When the network drops, the save button stays enabled but GartaNiaConfigurationOk is
            ' cleared.
            If e.IsNetworkAvailable = False Then
                Track("Network is not available")
                _AddinModule.EnableSaveToDNButton()
                GartaNiaConfigurationOk = False
            Else
                Track("NetworkAvailabilityChanged. e.IsNetworkAvailable = TRUE section. Calling InitializeProviderAndHideSplash")
                ' Provider start-up runs for every host before the host-specific branches below.
                InitializeProviderAndHideSplash()

                If hostApplication = ADXOfficeHostApp.ohaOutlook Then

                    Track("Network is available & HOST_TYPE = Outlook")

                    _AddinModule.EnableSaveToDNButton()

                    ' Passing Nothing clears any earlier load error now that the network is back.
                    SetErrorLoadState(Nothing)

                    If Provider Is Nothing Then
                        Track("NetworkAvailabilityChanged. Provide = Nothing. Starting check process")
                        Track("StartCheckProcess called: NetworkAvailabilityChanged 1")
                        ' The check runs asynchronously so the network event handler returns
                        ' without waiting for the server.
                        StartCheckProcess(ConnectionCheckMode.Async)
                    End If

                    ' Outlook is the only host whose configuration flag is set back to True here.
                    GartaNiaConfigurationOk = True

                ElseIf hostApplication <> ADXOfficeHostApp.ohaOutlook Then

                    Track("Network is available & HOST_TYPE <> Outlook")

                    SetErrorLoadState(Nothing)

                    If Provider Is Nothing Then
                        Track("NetworkAvailabilityChanged. Provide = Nothing. Starting check process")
                        Track("StartCheckProcess called: NetworkAvailabilityChanged 2")
                        StartCheckProcess(ConnectionCheckMode.Async)
                    End If

                End If
            End If

        Catch ex As Exception
            Track("Exception from NetworkAvailabilityChanged(for SEC): " & ex.ToString())
        End Try
    End Sub

    Public Sub New(ByVal addinModule As Object)
        Track("Engine - new")

        ' Stored before the debug calls so the module is available even if tracing throws.
        _AddinModule = addinModule

        Try

            ' Failures here are swallowed so that construction still succeeds when debug logging
            ' cannot run.
            DebugGuidAndTimeCreateSet()
            Track("Engine - new (end)" & vbNewLine & DebugGetString())

        Catch ex As Exception
            'do noting, log is not for computers with wrong office version release 
        End Try

    End Sub

    Public Sub InitBasicSettings()
        Track("Engine - InitBasicSettings - BEGIN")

        ' The Windows user must be initialised before provider start-up, which runs next.
        My.User.InitializeWithWindowsUser()

        Track("InitBasicSettings InitializeWithWindowsUser")

        InitializeProviderAndHideSplash()

        Track("Engine - InitBasicSettings - END")

    End Sub

    Private Timer As Fundamentals.Model.Timer = New Fundamentals.Model.Timer

    Private LastMailWasFound As Boolean = False

#End Region

    Private NeedCheckServerState As Boolean = True

    Private ItemAddEventAdded As Boolean = False

    Private AuthenticationCanceledByUser As Boolean = False

#Region "Local Debug functions"

    Private _DebugGuidAndTimeCreate As String = String.Empty

#End Region


#Region "Debug Functions"

    Private _Debug_DocumentNumber As String = String.Empty

#End Region

    Public Sub Initialization(ByVal showSplash As Boolean, ByVal async As Boolean)
        Track("Engine - Initialization")

        Try

            Try
                ' Any exception other than one whose message names UserNotFoundException is
                ' swallowed and leaves UserId at its earlier value, so start-up continues.
                UserId = WSRequest.Provider.UserId
            Catch ex As System.Exception
                If ex.Message.Contains("UserNotFoundException") Then
                    UserId = -17
                End If
            End Try

            ' Labels, icons, the configuration flag and the button messages are skipped entirely
            ' for the -17 case.
            If UserId <> -17 Then
                'only accept if user is found in local domain
                'pass validation to WCF service that execute permissions checks
                WriteToLog(String.Format("GartaNia Outlook Add-In trying to connect to the URL: {0}", GartaNiaUrl), EventLogEntryType.Information, OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)

                LoadLabelsFromGartaNia()

                CheckIcons()

                GartaNiaConfigurationOk = True
                ' Marshal.SizeOf of Boolean is four bytes, matching the Int32 written next; the
                ' pointer is passed to the host module as the message parameter.
                ErrorButtonIntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Boolean)))
                ' Zero is False, asking the module to hide the error-loading button.
                Marshal.WriteInt32(ErrorButtonIntPtr, 0)
                _AddinModule.SendMessage(_AddinModule.ErrorLoadingDNButton_VISIBLE_MESSAGE, ErrorButtonIntPtr, IntPtr.Zero)

                Select Case CInt(_AddinModule.HostApplicationType)
                    Case ADXOfficeHostApp.ohaOutlook
                        ShowEmailInformationButtonIntPrt = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Boolean)))
                        ' Minus one is the Visual Basic value of True, asking the module to show
                        ' the email information button.
                        Marshal.WriteInt32(ShowEmailInformationButtonIntPrt, -1)
                        _AddinModule.SendMessage(_AddinModule.SHOW_EMAIL_INFORMATION_MESSAGE, ShowEmailInformationButtonIntPrt, IntPtr.Zero)
                    Case Else
                        ' Every other host gets its save buttons from its per-application setting
                        ' instead.
                        ShowSaveButtonDependingOnConfigSetting()

                End Select

                WriteToLog(String.Format("GartaNia Outlook Add-In started successfully and is using this URL: {0}", GartaNiaUrl), EventLogEntryType.SuccessAudit, OUTLOOK_SUCCESSFUL_STARTED_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)

            End If
        Catch ex As Exception
            Track("Engine - Initialization - ERROR: " & ex.ToString())
            Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)
            SetErrorLoadState(ex)
            GartaNiaConfigurationOk = False
            WriteToLog(ex.ToString(), EventLogEntryType.Error, UNRECOGNIZED_EXCEPTION_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)

            ' Only failures whose text mentions doconnect or webexception are rewrapped with the
            ' network-problem label and retried by an asynchronous connection check.
            If ex.ToString().ToLower().Contains("doconnect") OrElse ex.ToString().ToLower().Contains("webexception") Then
                ex = New Exception(Label.GetLabel("Outlook_NetworkProblem") & vbNewLine & vbNewLine & ex.ToString())
                SetErrorLoadState(ex)
                Track("StartCheckProcess called: Initialization sub catch")
                StartCheckProcess(ConnectionCheckMode.Async)
            End If
        End Try

        If Provider Is Nothing Then
            ' Whatever happened above, a provider exists from here on; the fallback one has empty
            ' credentials and is marked as an office add-in.
            Provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), String.Empty, String.Empty, False, False, False)
            Provider.IsOfficeAddin = True
        End If

        ' The request helper is pointed at the same provider the engine uses.
        WSRequest.Provider = Provider

        If UserId <> -17 Then
            ' The server check is skipped for the user-not-found case.
            InitializeAddIn.ServerCheckStart(GartaNiaUrl, Provider, Me, async)
        End If

        'Before new Provider.create, we must do logout. 
        Logout()
        'WCF connections should be closed to prevent hangs

    End Sub

    ''' <summary>
    ''' One unmanaged buffer is reused for every host, and each matching host writes its own setting
    ''' before sending the message.
    ''' </summary>
    Private Sub ShowSaveButtonDependingOnConfigSetting()
        'Show*Message
        ShowButtonsDependingOnSettingIntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Boolean)))
        Try
            ' Without a shared settings provider no message is sent, so the buttons keep their
            ' current state.
            If Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then

                If _AddinModule.HostApplicationType = ADXOfficeHostApp.ohaWord Then
                    ' CInt turns the setting into the integer the message buffer carries.
                    Marshal.WriteInt32(ShowButtonsDependingOnSettingIntPtr, CInt(UseWordAddIn))
                    _AddinModule.SendMessage(_AddinModule.SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, ShowButtonsDependingOnSettingIntPtr, IntPtr.Zero)
                End If

                If _AddinModule.HostApplicationType = ADXOfficeHostApp.ohaExcel Then
                    Marshal.WriteInt32(ShowButtonsDependingOnSettingIntPtr, CInt(UseExcelAddIn))
                    _AddinModule.SendMessage(_AddinModule.SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, ShowButtonsDependingOnSettingIntPtr, IntPtr.Zero)
                End If

                If _AddinModule.HostApplicationType = ADXOfficeHostApp.ohaPowerPoint Then
                    Marshal.WriteInt32(ShowButtonsDependingOnSettingIntPtr, CInt(UsePowerPointAddIn))
                    _AddinModule.SendMessage(_AddinModule.SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, ShowButtonsDependingOnSettingIntPtr, IntPtr.Zero)
                End If

                If _AddinModule.HostApplicationType = ADXOfficeHostApp.ohaVisio Then
                    Marshal.WriteInt32(ShowButtonsDependingOnSettingIntPtr, CInt(UseVisioAddIn))
                    _AddinModule.SendMessage(_AddinModule.SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, ShowButtonsDependingOnSettingIntPtr, IntPtr.Zero)
                End If

                If _AddinModule.HostApplicationType = ADXOfficeHostApp.ohaProject Then
                    Marshal.WriteInt32(ShowButtonsDependingOnSettingIntPtr, CInt(UseProjectAddIn))
                    _AddinModule.SendMessage(_AddinModule.SHOW_BUTTONS_DEPENDING_ON_SETTING_MESSAGE, ShowButtonsDependingOnSettingIntPtr, IntPtr.Zero)
                End If

            End If
        Catch ex As Exception
            ' Errors are only traced, so a failure here never stops initialisation.
            Track("ShowSaveButtonDependingOnConfigSetting: " & ex.ToString())
        End Try
    End Sub

    Friend Sub EnableCompleteSave()
        ' Sets the configuration flag before the button update, then refreshes the ribbon so the
        ' new state is shown.
        GartaNiaConfigurationOk = True
        _AddinModule.EnableSaveToDNButtonIfNotLoading()
        _AddinModule.SendMessage(_AddinModule.REFRESH_RIBBON_MESSAGE)
    End Sub

End Class
