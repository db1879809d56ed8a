' Hosts an Add-in Express COM add-in inside Office and routes the add-in's lifecycle events and
' ribbon clicks to a lazily created Engine through InteropInstance. The host COM object is exposed
' through one typed view per Office application, and HostApplicationType decides which view and
' which button variant apply. Lifecycle runs from the constructor, through AddinInitialize (Engine
' set-up, then an optional phrase-library show and a delayed pool warm-up), to AddinBeginShutdown
' and Outlook Quit. Ribbon handlers share module state: they set NeedRefreshMruCashe, set the
' window DPI context and toggle SecurityManager.DisableOOMWarnings around the Engine call. Track
' writes diagnostics only when its file already exists.
Imports System.Threading
Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO
Imports AddinExpress.OL
Imports AddinExpress.XL
Imports AddinExpress.WD
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.ClientViews.ClientForms
Imports GartaNia.Client.ClientControls.CommonClientControls
Imports GartaNia.Client.ClientViews.ClientTaskPanes
Imports GartaNia.Client.ClientControls.ClientGridControls
Imports System.Security.Principal
Imports DevComponents.DotNetBar
Imports CommonEnums
Imports GartaNia.Client.Common.EventArguments
Imports GartaNia.SigningHelperFunctions
Imports SigningEnums
Imports System.ServiceModel
Imports GartaNia.Client.Common.CleanCacheTask
Imports Functions
Imports GartaNia.Client.Common.Tasks.SigningTaskMechanisms
Imports GartaNia
Imports GartaNia.Fundamentals
Imports GartaNia.Client.CommandHandler
Imports GartaNia.Client.CommandHandler.CommandDispatcher

Public Partial Class AddinModule
    Inherits ADXAddinModule

    ''' <summary>
    ''' Public flag; the edit-mode click handler clears it each time it runs.
    ''' </summary>
    Public IsSwitchToEditModeAdxRibbonButtonDefined As Boolean = False

    'Cache Clean properties
    Private CleanCacheBackgroundWorker As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker()

    Public FORM_ADDED_AND_STARTED As Boolean = False
    Public FORM_ADDED As Boolean = False
    Public IsPhraseLibraryLoaded As Boolean = False
    Private ExtensionsImageListDictionary As ImageList = New System.Windows.Forms.ImageList()

    Private SwitchToEditModeButtonStates As New List(Of String)

    Private Timer As New Model.Timer

    Private Timer2 As New Model.Timer

    ''' <summary>
    ''' Measures the time since the last accepted edit-mode click, so the click handler can drop a
    ''' repeat that arrives within the system double-click time.
    ''' </summary>
    Private SwitchToEditTimer As New Model.Timer

    ''' <summary>
    ''' Backing field for InteropInstance, filled on first access; WithEvents lets this module
    ''' handle events raised by the Engine.
    ''' </summary>
    Private WithEvents _InteropInstance As Engine
    Public FinishEditingMode As Integer = 0

    Public IsAppliedStyleForDialogs As Boolean = False

    Public IsOutlookPhrasesButtonHidden As Boolean = False

    ''' <summary>
    ''' Each of these getters returns the same HostApplication object as a different host interface,
    ''' so only the view that matches the running host can be used; check HostApplicationType before
    ''' choosing one.
    ''' </summary>
    <CLSCompliant(False)>
    Public ReadOnly Property OutlookApp() As Microsoft.Office.Interop.Outlook._Application
        Get
            Return HostApplication
        End Get
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property ExcelApp() As Excel._Application
        Get
            Return HostApplication
        End Get
    End Property
    <CLSCompliant(False)>
    Public ReadOnly Property WordApp() As Word.Application
        Get
            Return HostApplication
        End Get
    End Property
    <CLSCompliant(False)>
    Public ReadOnly Property PowerPointApp() As PowerPoint._Application
        Get
            Return HostApplication
        End Get
    End Property
    <CLSCompliant(False)>
    Public ReadOnly Property VisioApp() As Visio.Application
        Get
            Return HostApplication
        End Get
    End Property
    <CLSCompliant(False)>
    Public ReadOnly Property MSProjectApp() As MSProject.Application
        Get
            Return HostApplication
        End Get
    End Property
    ''' <summary>
    ''' Recomputed on every read by testing the host object's interfaces in a fixed order: Excel,
    ''' Word, PowerPoint, Visio, Project, Outlook. An object that matches none of them yields
    ''' ohaNone.
    ''' </summary>
    <CLSCompliant(False)>
    Public ReadOnly Property HostApplicationType() As AddinExpress.MSO.ADXOfficeHostApp
        Get
            If TypeOf HostApplication Is Excel._Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaExcel
            ElseIf TypeOf HostApplication Is Word.Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaWord
            ElseIf TypeOf HostApplication Is PowerPoint._Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaPowerPoint
            ElseIf TypeOf HostApplication Is Visio.Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaVisio
            ElseIf TypeOf HostApplication Is MSProject.Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaProject
            ElseIf TypeOf HostApplication Is Microsoft.Office.Interop.Outlook._Application Then
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook
            Else
                Return Global.AddinExpress.MSO.ADXOfficeHostApp.ohaNone
            End If
        End Get
    End Property
    ''' <summary>
    ''' Loaded from SignigFunctions on the first read and cached; if that call returns Nothing, the
    ''' next read tries again.
    ''' </summary>
    Private ReadOnly Property AllowedSigningTypes As Model.GartaNiaObjectList(Of SigningEnums.SigningType)
        Get
            If _AllowedSigningTypes Is Nothing Then
                _AllowedSigningTypes = SignigFunctions.GetAllowedSigningTypes
            End If
            Return _AllowedSigningTypes
        End Get
    End Property


    ''' <summary>
    ''' Set True in the AddinBeginShutdown handler and never cleared in this module, so once
    ''' shutdown starts InAddinBeginShutdown stays True.
    ''' </summary>
    Private _InAddinBeginShutdown As Boolean = False
    Public ReadOnly Property InAddinBeginShutdown As Boolean
        Get
            Return _InAddinBeginShutdown
        End Get
    End Property


    Public IsSigningLoaded As Boolean = False
    Private _IsSigningShown As Boolean = False

    Private _OpenedFiles As New List(Of String)

    ''' <summary>
    ''' Most ribbon handlers here set this True before they delegate to the Engine; the
    ''' email-information handler sets it False.
    ''' </summary>
    Public NeedRefreshMruCashe As Boolean = False

    Private _TemplateIsOnEdit As Boolean = True

    Private _IsPhraseLibraryShown As Boolean = False

    Private CustomRibbonMenuItemsDataList As New List(Of CustomRibbonMenuItemsData)

    Private _DebugGuidAndTimeCreate As String = String.Empty

    ''' <summary>
    ''' Creates the components container on the first request and returns that same instance
    ''' afterwards, so designer components always have a container to join.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If Me.components Is Nothing Then
            Me.components = New System.ComponentModel.Container
        End If

        Dim container = Me.components
        Return (container)

    End Function

    ''' <summary>
    ''' COM registration hook: when the assembly is registered for COM, the runtime calls this
    ''' method and Add-in Express writes the registration for type t.
    ''' </summary>
    <ComRegisterFunctionAttribute()>
    Public Shared Sub AddinRegister(ByVal t As Type)
        ADXAddinModule.ADXRegister(t)
    End Sub

    ''' <summary>
    ''' Mirror of AddinRegister, called when the assembly is unregistered from COM.
    ''' </summary>
    <ComUnregisterFunctionAttribute()>
    Public Shared Sub AddinUnregister(ByVal t As Type)
        ADXAddinModule.ADXUnregister(t)
    End Sub

    Public Overrides Sub UninstallControls()
        MyBase.UninstallControls()
    End Sub

    ''' <summary>
    ''' In Outlook, prefers the window of the active explorer or inspector. In other hosts, or when
    ''' Outlook yields no handle, it falls back to the Win32 active window of the calling thread.
    ''' Ribbon handlers pass the result to SetThreadDPIContext.
    ''' </summary>
    Private Function GetActiveWindow() As IntPtr
        Dim activeWindowHandle As IntPtr = IntPtr.Zero
        If HostType = ADXOfficeHostApp.ohaOutlook Then
            activeWindowHandle = GetActiveWindowFromOutlook()
        End If

        If activeWindowHandle = IntPtr.Zero Then
            Track("AddIn Module -> GetActiveWindow() -> ActiveWindowHandle = 0 -> call WinAPI.GetActiveWindow()")
            activeWindowHandle = WinAPI.GetActiveWindow()
        End If

        Return activeWindowHandle
    End Function

    ''' <summary>
    ''' Asks the active explorer for its HWND through IOleWindow, or the active inspector when no
    ''' explorer is active. Returns IntPtr.Zero when the window object is not an IOleWindow or when
    ''' any call throws, and also when OutlookApp is Nothing, because windowHandle is then never
    ''' set.
    ''' </summary>
    Private Function GetActiveWindowFromOutlook() As IntPtr
        Dim windowHandle As IntPtr
        Dim activeExplorer As Microsoft.Office.Interop.Outlook.Explorer = Nothing
        Dim activeInspector As Microsoft.Office.Interop.Outlook.Inspector = Nothing
        Try
            If OutlookApp IsNot Nothing Then
                activeExplorer = OutlookApp.ActiveExplorer()
                Dim oleWindow As IOLEWindow
                If activeExplorer IsNot Nothing Then
                    oleWindow = TryCast(activeExplorer, IOLEWindow)
                Else
                    activeInspector = OutlookApp.ActiveInspector()
                    oleWindow = TryCast(activeInspector, IOLEWindow)
                End If

                If oleWindow Is Nothing Then
                    Track("AddIn Module -> GetActiveWindowFromOutlook() -> IOleWindow is Nothing")
                    Return IntPtr.Zero
                End If

                ' GetWindow writes the handle into windowHandle through its ByRef parameter.
                oleWindow.GetWindow(windowHandle)
            End If
        Catch ex As Exception
            Track("AddIn Module -> GetActiveWindowFromOutlook() -> Exception:" & ex.ToString())
            Return IntPtr.Zero
        Finally
            ' The Finally block runs on every path, including the early returns, so both COM
            ' wrappers obtained above are released exactly once.
            If activeInspector IsNot Nothing Then
                Marshal.ReleaseComObject(activeInspector)
            End If
            If activeExplorer IsNot Nothing Then
                Marshal.ReleaseComObject(activeExplorer)
            End If
        End Try

        Return windowHandle
    End Function

    ''' <summary>
    ''' Appends a timestamped line to addin_track.txt next to the add-in assembly, but only if that
    ''' file already exists, so tracing is switched on by creating the file. Every exception is
    ''' swallowed, so a logging failure never reaches the caller.
    ''' </summary>
    Public Shared Sub Track(message As String)
        Try
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "addin_track.txt")
            If System.IO.File.Exists(TrackPath) Then
                System.IO.File.AppendAllText(TrackPath, DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToLongTimeString() & " : " & message & vbCrLf)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub StartOperationLog()
    End Sub

    Public Sub WriteOperationLog(operation As String)
    End Sub

    Public Sub StartOperationLog2()
    End Sub

    Public Sub WriteOperationLog2(operation As String)
    End Sub

    Public Sub WriteLog(operation As String)
    End Sub

    ''' <summary>
    ''' Returns the Outlook explorer save button in Outlook and the read-mode save button in every
    ''' other host; EnableSaveToDNButton enables whichever button this returns.
    ''' </summary>
    Public ReadOnly Property SaveToDNButton As ADXRibbonButton
        Get
            If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
                Return SaveToGartaniaExplorerRibbonButton
            Else
                Return SaveReadAdxRibbonButton
            End If
        End Get
    End Property

    Public ReadOnly Property SaveToDNReadButton As ADXRibbonButton
        Get
            Return SaveReadAdxRibbonButton
        End Get
    End Property

    ''' <summary>
    ''' Returns the first task pane instance, or Nothing when Word has not created one yet, so
    ''' callers must handle Nothing; the distribution and signing pane properties follow the same
    ''' pattern.
    ''' </summary>
    Public ReadOnly Property PhraseLibraryADXWordTaskPane As Object
        Get
            If PhraseLibraryAdxWordTaskPanesCollectionItem.TaskPaneInstances.Count > 0 Then
                Return PhraseLibraryAdxWordTaskPanesCollectionItem.TaskPaneInstances(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property PhraseLibraryOutlookForm As AddinExpress.OL.ADXOlForm
        Get
            ' Also guards against the collection item itself being Nothing before it asks for the
            ' current form.
            If OutlookPhraseMergeCollectionItem IsNot Nothing AndAlso OutlookPhraseMergeCollectionItem.FormInstanceCount > 0 Then
                Return OutlookPhraseMergeCollectionItem.GetCurrentForm()
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property DistributionMergeADXWordTaskPane As Object
        Get
            If DistributionMergeAdxWordTaskPanesCollectionItem.TaskPaneInstances.Count > 0 Then
                Return DistributionMergeAdxWordTaskPanesCollectionItem.TaskPaneInstances(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property GartaNiaRibbon As Object
        Get
            Return GartaNiaReadAdxRibbonGroup
        End Get
    End Property

    ''' <summary>
    ''' Picks the error button for the host in the same way that SaveToDNButton picks the save
    ''' button.
    ''' </summary>
    Public ReadOnly Property ErrorLoadingDNButton As ADXRibbonButton
        Get
            If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
                Return ErrorInLoadingAddinRibbonButton
            Else
                Return MSOErrorAdxRibbonButton
            End If
        End Get
    End Property

    ''' <summary>
    ''' Creates the Engine on first access and passes it this module. Every lifecycle and ribbon
    ''' handler here reaches the Engine through this property, so whichever handler runs first
    ''' creates it.
    ''' </summary>
    Public ReadOnly Property InteropInstance As Engine
        Get
            If _InteropInstance Is Nothing Then
                _InteropInstance = New Engine(Me)
            End If
            Return _InteropInstance
        End Get
    End Property

#Region "AddInModuleConstructor"

    ''' <summary>
    ''' Visual styles are enabled before InitializeComponent, so the forms created later use themed
    ''' controls. The signing button starts hidden. Any failure is traced and shown in a message box
    ''' with the inner exception message and stack trace, instead of being thrown back to the host.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Try
            System.Windows.Forms.Application.EnableVisualStyles()
            InitializeComponent()

            Track("AddInModue - NEW")

            SigningAdxRibbonButton.Visible = False

        Catch ex As Exception
            Track("AddInModue - NEW - exception: " & ex.ToString())
            Dim message As String = ""
            If ex.InnerException IsNot Nothing Then
                message = "Inner exception: " & ex.InnerException.Message
            End If

            MyApplication.MsgBox_OldStyle("Exception " & ex.Message & Environment.NewLine & message & Environment.NewLine & "StackTrace " & ex.StackTrace, MsgBoxStyle.OkOnly, Nothing)
        End Try
    End Sub

#Region "PhraseLibraryWarmup"

    ''' <summary>
    ''' A WinForms timer, so its Tick runs on the thread that created it; it is created on the first
    ''' schedule and then reused.
    ''' </summary>
    Private WithEvents _phrasePoolWarmupTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Stop followed by Start restarts the countdown, so repeated calls push the warm-up back
    ''' instead of queuing several. For example, calls at 0 ms and 1000 ms lead to a single tick at
    ''' about 2500 ms.
    ''' </summary>
    Private Sub ScheduleWarmup()
        Try
            If _phrasePoolWarmupTimer Is Nothing Then
                _phrasePoolWarmupTimer = New System.Windows.Forms.Timer()
                _phrasePoolWarmupTimer.Interval = 1500
            End If
            _phrasePoolWarmupTimer.Stop()
            _phrasePoolWarmupTimer.Start()
            Track("Phrase warm-up: scheduled (interval " & CStr(_phrasePoolWarmupTimer.Interval) & " ms)")
        Catch ex As Exception
            Track("Phrase warm-up: scheduling error: " & ex.ToString())
        End Try
    End Sub

    Private Sub PhrasePoolWarmupTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _phrasePoolWarmupTimer.Tick
        ' Stopped first so that each schedule produces only one tick; Warmup then runs
        ' synchronously on the timer's thread, and its errors are traced, not thrown.
        _phrasePoolWarmupTimer.Stop()
        Track("Phrase warm-up: timer tick fired")
        Try
            PhraseWordAppPool.Warmup()
        Catch ex As Exception
            Track("Phrase warm-up: error: " & ex.ToString())
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The flag is set before the phrase Word pool shuts down, so anything that checks
    ''' InAddinBeginShutdown during that shutdown already sees True. A pool error is traced so that
    ''' shutdown goes on.
    ''' </summary>
    Private Sub AddinModule_AddinBeginShutdown(sender As Object, e As System.EventArgs) Handles Me.AddinBeginShutdown
        _InAddinBeginShutdown = True
        Try
            PhraseWordAppPool.Shutdown()
        Catch ex As Exception
            Track("PhraseWordAppPool.Shutdown error: " & ex.ToString())
        End Try
    End Sub

    ' Removes any components added to the <c>Components</c>
    ' collection at design time (such as ADX* components).
    Private Sub RemoveComponents()
        ' Removing from the last index down keeps the indexes still to be visited stable.
        For i As Integer = components.Components.Count - 1 To 0 Step -1
            components.Remove(components.Components(i))
        Next
    End Sub

    Private Sub AddinModule_AddinInitialize(sender As System.Object, e As System.EventArgs) Handles Me.AddinInitialize
        Track("AddinModule_AddinInitialize")
        ' Exceptions from the Engine's set-up are traced and swallowed, so the phrase-library step
        ' below still runs after a failed set-up.
        Try
            InteropInstance.AddinModule_AddinInitialize(True)

        Catch ex As Exception
            Track("AddinModule_AddinInitialize. General error: " & ex.ToString())
        End Try

        ' Phrase library: show task pane if enabled, then warm up the pool
        ' in the background (with a delay) so the first phrase insert is fast.
        Track("Phrase warm-up: AddinInitialize, IsPhraseLibraryEnabled=" & CStr(IsPhraseLibraryEnabled))
        If IsPhraseLibraryEnabled Then
            SendMessage(SHOW_PHRASE_LIBRARY)
            ScheduleWarmup()
        End If
    End Sub

    ''' <summary>
    ''' Traces the error, or a bare marker when e is Nothing, and then always forwards e to the
    ''' Engine, even when e is Nothing.
    ''' </summary>
    Private Sub AddinModule_OnError(ByVal e As ADXErrorEventArgs) Handles Me.OnError
        If e IsNot Nothing Then
            Track("AddinModule_OnError: " & e.ToString())
        Else
            Track("AddinModule_OnError")
        End If

        InteropInstance.AddinModule_OnError(e)
    End Sub

#End Region

#Region "adxOutlookEvents"

    Private Sub adxOutlookEvents_ExplorerActivate(sender As Object, explorer As Object) Handles adxOutlookEvents.ExplorerActivate
    End Sub

    Private Sub adxOutlookEvents_ExplorerFolderSwitch(sender As Object, explorer As Object) Handles adxOutlookEvents.ExplorerFolderSwitch

    End Sub

    Private Sub adxOutlookEvents_ExplorerViewSwitch(sender As Object, explorer As Object) Handles adxOutlookEvents.ExplorerViewSwitch
    End Sub

    Private Sub adxOutlookEvents_InspectorActivate(sender As Object, inspector As Object, folderName As String) Handles adxOutlookEvents.InspectorActivate
    End Sub

#End Region

#Region "Ribbon Handlers"

    ''' <summary>
    ''' Reads the current document id before delegating, so the Engine works on the document that
    ''' was current at the time of the click.
    ''' </summary>
    Private Sub SaveAsPDFRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SaveAsPDFAdxRibbonButton.OnClick
        Dim documentId As Integer = GetCurrentDocumentId()

        NeedRefreshMruCashe = True
        InteropInstance.SaveAsPDFRibbonButton_OnClick(documentId, sender, control, pressed)
    End Sub

    ''' <summary>
    ''' Handles both the read-mode and normal save buttons. The DPI context is set from the active
    ''' window first, so Engine dialogs scale for that window. In Outlook, object-model security
    ''' prompts are suppressed only around the Engine call.
    ''' </summary>
    Private Sub SaveAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SaveReadAdxRibbonButton.OnClick, SaveAdxRibbonButton.OnClick
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())

        NeedRefreshMruCashe = True
        If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
            SecurityManager.DisableOOMWarnings = True
        End If

        InteropInstance.SaveAdxRibbonButton_OnClick(sender, control, pressed)

        If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
            SecurityManager.DisableOOMWarnings = False
        End If
    End Sub

    Private Sub SwitchToEditModeAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SwitchToEditModeAdxRibbonButton.OnClick

        Try
            IsSwitchToEditModeAdxRibbonButtonDefined = False

            ' A click that arrives while the timer runs and within the double-click time is
            ' dropped, and the timer restarts. For example, if GetDoubleClickTime returns 500 and
            ' 300 ms have passed, the click is ignored; a steady burst of fast clicks therefore
            ' keeps being ignored until a gap longer than the double-click time.
            If SwitchToEditTimer.Started Then
                SwitchToEditTimer.Stop()
                If SwitchToEditTimer.MilliSeconds <= GetDoubleClickTime() Then
                    'IF THE EVENT IS INVOKED TWICE PER THE TIME OF THE DOUBLE CLICK TIME IT WILL BE SKIPPED BECAUSE IT WILL CAUSE BUG.
                    SwitchToEditTimer.Reset()
                    SwitchToEditTimer.Start()
                    Exit Sub
                End If
            End If

            NeedRefreshMruCashe = True

            ' Work is forwarded only when an Engine provider exists; without one, the click just
            ' restarts the timer.
            If Engine.Provider IsNot Nothing Then

                InteropInstance.SwitchToEditModeAdxRibbonButton_OnClick(sender, control, pressed, HostType)

            End If

            ' Restarting here makes this accepted click the reference point for the next
            ' double-click check.
            SwitchToEditTimer.Reset()
            SwitchToEditTimer.Start()

        Catch ex As Exception
            ' Because AndAlso binds tighter than OrElse, each of the two message-text checks
            ' succeeds on its own, even when there is no inner exception. Connection failures show
            ' the localized server-unresponsive text; anything else shows the raw message as
            ' critical.
            If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") OrElse ex.ToString.Contains("GartaNiaWcfService.ServiceSoap") Then
                Track("SwitchToEditModeAdxRibbonButton_OnClick: " & ex.ToString())
                MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
            Else
                MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets the DPI context and suppresses object-model security prompts in every host, not only in
    ''' Outlook, before delegating.
    ''' </summary>
    Private Sub SaveAndSendAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SaveAndSendReadAdxRibbonButton.OnClick, SaveAndSendAdxRibbonButton.OnClick
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())

        SecurityManager.DisableOOMWarnings = True
        NeedRefreshMruCashe = True

        InteropInstance.SaveAndSendAdxRibbonButton_OnClick(sender, control, pressed)

    End Sub

    ''' <summary>
    ''' The document, link and URL handlers, each covering a mail and an appointment button, all
    ''' call AttachGartaNiaItem_OnClick and differ only in the AttachmentType they pass; security
    ''' prompts are suppressed around the call.
    ''' </summary>
    Private Sub DocumentAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles DocumentAdxRibbonButton.OnClick, DocumentAppointmentAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.AttachGartaNiaItem_OnClick(sender, control, pressed, AttachmentType.Document)

        SecurityManager.DisableOOMWarnings = False
    End Sub
    Private Sub DnoLinkAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles DnoLinkAppointmentAdxRibbonButton.OnClick, DnoLinkAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.AttachGartaNiaItem_OnClick(sender, control, pressed, AttachmentType.Link)

        SecurityManager.DisableOOMWarnings = False
    End Sub
    Private Sub UrlToDocumentAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles UrlToDocumentAppointmentAdxRibbonButton.OnClick, UrlToDocumentAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.AttachGartaNiaItem_OnClick(sender, control, pressed, AttachmentType.Url)

        SecurityManager.DisableOOMWarnings = False
    End Sub

    ''' <summary>
    ''' Forwards Outlook's ItemSend arguments to the Engine unchanged.
    ''' </summary>
    Private Sub adxOutlookEvents_ItemSend(sender As Object, e As AddinExpress.MSO.ADXOlItemSendEventArgs) Handles adxOutlookEvents.ItemSend
        InteropInstance.ItemSend(e)
    End Sub

    ''' <summary>
    ''' The Engine handles Quit first, and only then does the module dispose itself.
    ''' </summary>
    Private Sub adxOutlookEvents_Quit(sender As Object, e As System.EventArgs) Handles adxOutlookEvents.Quit
        InteropInstance.adxOutlookEvents_Quit(sender, e)
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The Outlook explorer save path uses the same DPI and security-prompt set-up as the other
    ''' save handlers, but calls SaveInGartaNiaButton_Click without the click arguments.
    ''' </summary>
    Private Sub SaveToGartaniaExplorerRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SaveToGartaniaExplorerRibbonButton.OnClick
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.SaveInGartaNiaButton_Click()

        SecurityManager.DisableOOMWarnings = False
    End Sub

    ''' <summary>
    ''' The Boolean tells the Engine whether the click came from EmailInformationAdxRibbonButton
    ''' rather than from EmailInformationRibbonButton.
    ''' </summary>
    Private Sub EmailInformationRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles EmailInformationRibbonButton.OnClick, EmailInformationAdxRibbonButton.OnClick
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())

        NeedRefreshMruCashe = False
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.EmailInformationButton_Click(sender Is EmailInformationAdxRibbonButton)

        SecurityManager.DisableOOMWarnings = False
    End Sub
    ''' <summary>
    ''' Shows the email-information dialog modally, owned by the active Outlook explorer window
    ''' through WindowWrapper. If the form stored an exception while it was being built, that
    ''' exception is rethrown before any dialog appears. Using disposes the form on both paths. It
    ''' reads OutlookApp, so it applies only when Outlook is the host.
    ''' </summary>
    Public Sub ShowEmailInformation(emailKey As Model.GartaNiaObjectList(Of String))
        Dim activeExplorer As Microsoft.Office.Interop.Outlook.Explorer = OutlookApp.ActiveExplorer
        Dim outlookWindowHandle As IntPtr = ADXAddinModule.CurrentInstance.GetOutlookWindowHandle(activeExplorer)

        Dim explorerEx = New WindowWrapper(outlookWindowHandle)
        Using emailInformationForm = New EmailInformationForm(emailKey, Me)
            If emailInformationForm.Exception IsNot Nothing Then
                Throw emailInformationForm.Exception
            Else
                emailInformationForm.ShowDialog(explorerEx)
            End If
        End Using
    End Sub
    ''' <summary>
    ''' The Outlook and non-Outlook error buttons both come here; the sender tells the Engine which
    ''' one was clicked, and prompts are suppressed only in Outlook.
    ''' </summary>
    Private Sub ErrorInLoadingAddinRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles ErrorInLoadingAddinRibbonButton.OnClick, MSOErrorAdxRibbonButton.OnClick
        NeedRefreshMruCashe = True

        If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
            SecurityManager.DisableOOMWarnings = True
        End If

        InteropInstance.ErrorAdxCommandBarButton_Click(sender)

        If HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
            SecurityManager.DisableOOMWarnings = False
        End If
    End Sub
    Public Sub EnableSaveToDNButton()
        SaveToDNButton.Enabled = True
    End Sub
    ''' <summary>
    ''' Requests the enable through ENABLE_SAVETODNBUTTON_MESSAGE instead of setting the button
    ''' directly. The value -1, which is VB's integer form of True, is written into unmanaged memory
    ''' that is allocated here and not freed in this method.
    ''' </summary>
    Public Sub EnableSaveToDNButtonIfNotLoading()
        EnableSaveToDNButtonIntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Boolean)))
        Marshal.WriteInt32(EnableSaveToDNButtonIntPtr, -1)
        SendMessage(ENABLE_SAVETODNBUTTON_MESSAGE, EnableSaveToDNButtonIntPtr)
    End Sub
#End Region

#Region "Signing"
    ''' <summary>
    ''' Same first-instance-or-Nothing pattern as the phrase library pane, for Word and then Excel.
    ''' </summary>
    Public ReadOnly Property SigningADXWordTaskPane As Object
        Get
            If SigningAdxWordTaskPanesCollectionItem.TaskPaneInstances.Count > 0 Then
                Return SigningAdxWordTaskPanesCollectionItem.TaskPaneInstances(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property SigningADXExcelTaskPane As Object
        Get
            If SigningAdxExcelTaskPanesCollectionItem.TaskPaneInstances.Count > 0 Then
                Return SigningAdxExcelTaskPanesCollectionItem.TaskPaneInstances(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region
    Public Property IsSigningShown As Boolean
        Get
            Return _IsSigningShown
        End Get
        Set(ByVal Value As Boolean)
            _IsSigningShown = Value
        End Set
    End Property

    ''' <summary>
    ''' Each get reloads the hidden client preferences for the current instance and takes their
    ''' flag. If the preferences come back as Nothing, the last cached value is kept. With no Engine
    ''' provider, the result is always False.
    ''' </summary>
    Public Property IsSigningEnabled As Boolean
        Get
            If Engine.Provider IsNot Nothing Then
                Dim LocalClientPreferences = Preferences.HiddenClientPreferences.LoadSettingsFromFile(Engine.Provider, GartaNiaEnvironments.GetInstance.InstanceName)

                If LocalClientPreferences IsNot Nothing Then
                    _IsSigningEnabled = LocalClientPreferences.IsSigningEnabled
                End If

            Else
                _IsSigningEnabled = False
            End If

            Return _IsSigningEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' The setter writes the value into the hidden preferences and then into offline
            ' storage, and caches it. Without a provider it stores False whatever Value is.
            If Engine.Provider IsNot Nothing Then
                Dim LocalClientPreferences = Preferences.HiddenClientPreferences.LoadSettingsFromFile(Engine.Provider, GartaNiaEnvironments.GetInstance.InstanceName)
                If LocalClientPreferences IsNot Nothing Then
                    LocalClientPreferences.IsSigningEnabled = Value
                    Providers.Offline.OfflineStorage.UpdateOfflineHiddenClientSettingList(Engine.Provider, LocalClientPreferences, GartaNiaEnvironments.GetInstance.InstanceName)
                End If
                _IsSigningEnabled = Value
            Else
                _IsSigningEnabled = False
            End If


        End Set
    End Property

    ''' <summary>
    ''' Does nothing unless the Engine's server-version check passes. It then shows the signing
    ''' pane, saves IsSigningEnabled as True, opens the task pane for Word or Excel only, and hides
    ''' the button. Error handling matches edit mode, without the service-name text check.
    ''' </summary>
    Private Sub SigningAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean) Handles SigningAdxRibbonButton.OnClick
        If InteropInstance.CheckServerVersion() Then

            NeedRefreshMruCashe = True
            Try
                ShowPane(SigningAdxRibbonButton)

                Me.IsSigningEnabled = True

                If HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord Then
                    Me.SigningAdxWordTaskPanesCollectionItem.ShowTaskPane()
                ElseIf HostApplicationType = AddinExpress.MSO.ADXOfficeHostApp.ohaExcel Then
                    Me.SigningAdxExcelTaskPanesCollectionItem.ShowTaskPane()
                End If

                SigningAdxRibbonButton.Visible = False
            Catch ex As Exception
                If ex.InnerException IsNot Nothing AndAlso TypeOf ex.InnerException Is System.ServiceModel.EndpointNotFoundException OrElse ex.ToString.Contains("The web service call encountered a Communication exception") Then
                    MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Information, "GartaNia")
                Else
                    MyApplication.MsgBox_OldStyle(ex.Message, MsgBoxStyle.Critical, Nothing)
                End If
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Takes the same document-attach path as DocumentAdxRibbonButton_OnClick, with security
    ''' prompts suppressed around the Engine call.
    ''' </summary>
    Private Sub AttachGartaNiaItemAdxRibbonButton_OnClick(sender As Object, control As AddinExpress.MSO.IRibbonControl, pressed As Boolean)
        NeedRefreshMruCashe = True
        SecurityManager.DisableOOMWarnings = True

        InteropInstance.AttachGartaNiaItem_OnClick(sender, control, pressed, AttachmentType.Document)

        SecurityManager.DisableOOMWarnings = False
    End Sub

End Class
