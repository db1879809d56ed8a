' Stand-in for ADXAddinModule of AddinExpress.MSO (the Office add-in framework): the component the
' add-in's AddinModule derives from. It holds the host application and raises the add-in's events.
' There is no Office here, so the host stand-in connects it (Connect), loads its ribbon (LoadRibbon),
' hands on the messages the add-in posts to itself (DispatchMessages) and shuts it down (Disconnect).
Namespace AddinExpress.MSO

    ''' <summary>The Office applications an add-in module can be loaded by (flags).</summary>
    <Flags>
    Public Enum ADXOfficeHostApp
        ohaNone = 0
        ohaExcel = 1
        ohaWord = 2
        ohaOutlook = 4
        ohaPowerPoint = 8
        ohaProject = 16
        ohaVisio = 32
        ohaOneNote = 64
        ' Other names the add-in uses for the same hosts.
        ohaMSProject = ohaProject
        ExcelApp = ohaExcel
        WordApp = ohaWord
        PowerPointApp = ohaPowerPoint
        VisioApp = ohaVisio
        MSProjectApp = ohaProject
    End Enum

    ''' <summary>An exception thrown by one of the add-in's event handlers.</summary>
    Public Class ADXErrorEventArgs
        Inherits EventArgs

        Public Sub New(ByVal errorException As Exception)
            ADXError = errorException
        End Sub

        Public ReadOnly Property ADXError As Exception

        ''' <summary>Set by the handler when it dealt with the error; else the error goes on to the host.</summary>
        Public Property Handled As Boolean

        Public Overrides Function ToString() As String
            Return If(ADXError Is Nothing, "", ADXError.ToString())
        End Function
    End Class

    ''' <summary>The ribbon XML the module built, which the handler may change before the host loads it.</summary>
    Public Class ADXRibbonBeforeLoadEventArgs
        Inherits EventArgs

        Public Sub New(ByVal ribbonId As String, ByVal xml As String)
            Me.RibbonId = ribbonId
            Me.Xml = xml
        End Sub

        Public ReadOnly Property RibbonId As String
        Public Property Xml As String
    End Class

    ''' <summary>A message the add-in posted to itself with SendMessage.</summary>
    Public Class ADXSendMessageEventArgs
        Inherits EventArgs

        Public Sub New(ByVal message As Integer)
            Me.Message = message
        End Sub

        Public ReadOnly Property Message As Integer
    End Class

    ''' <summary>The window interface of Outlook's explorers and inspectors: gives the window handle.</summary>
    Public Interface IOLEWindow
        Sub GetWindow(ByRef phwnd As IntPtr)
    End Interface

    Public Delegate Sub ADXErrorEventHandler(ByVal e As ADXErrorEventArgs)
    Public Delegate Sub ADXRibbonBeforeCreateEventHandler(ByVal sender As Object, ByVal ribbonId As String)
    Public Delegate Sub ADXRibbonLoadedEventHandler(ByVal sender As Object, ByVal ribbon As IRibbonUI)

    ''' <summary>
    ''' The add-in module: a component that the Office host loads. The designer of the derived class
    ''' puts the ribbon controls, event components and task pane managers in its container.
    ''' </summary>
    Public Class ADXAddinModule
        Inherits Component

        Private Shared _currentInstance As ADXAddinModule
        Private _container As IContainer
        Private _hostApplication As Object
        Private _hostType As ADXOfficeHostApp = ADXOfficeHostApp.ohaNone
        Private ReadOnly _messages As New Queue(Of Integer)

        Public Event AddinInitialize As EventHandler
        Public Event AddinBeginShutdown As EventHandler
        Public Event OnError As ADXErrorEventHandler
        Public Event OnRegister As EventHandler
        Public Event OnRibbonBeforeCreate As ADXRibbonBeforeCreateEventHandler
        Public Event OnRibbonBeforeLoad As EventHandler(Of ADXRibbonBeforeLoadEventArgs)
        Public Event OnRibbonLoaded As ADXRibbonLoadedEventHandler
        Public Event OnSendMessage As EventHandler(Of ADXSendMessageEventArgs)

        Public Sub New()
        End Sub

        ''' <summary>The module the host has connected (Nothing before Connect and after Disconnect).</summary>
        Public Shared ReadOnly Property CurrentInstance As ADXAddinModule
            Get
                Return _currentInstance
            End Get
        End Property

        Public Property AddinName As String
        Public Property Description As String
        Public Property PageTitle As String
        Public Property RegisterForAllUsers As Boolean
        Public Property SupportedApps As ADXOfficeHostApp

        ''' <summary>The host's Application object, as handed over by Connect.</summary>
        Public ReadOnly Property HostApplication As Object
            Get
                Return _hostApplication
            End Get
        End Property

        Public ReadOnly Property HostType As ADXOfficeHostApp
            Get
                Return _hostType
            End Get
        End Property

        ''' <summary>The container of the designer's components; a derived module gives its own.</summary>
        Public Overridable Function GetContainer() As IContainer
            If _container Is Nothing Then
                _container = New Container()
            End If
            Return _container
        End Function

        ''' <summary>Removes the command bar controls the module put in the host; this stand-in puts none.</summary>
        Public Overridable Sub UninstallControls()
        End Sub

        ''' <summary>Registers the add-in: makes the module and lets it handle OnRegister.</summary>
        Public Shared Sub ADXRegister(ByVal t As Type)
            Using addinModule As ADXAddinModule = CType(Activator.CreateInstance(t), ADXAddinModule)
                addinModule.RaiseRegister()
            End Using
        End Sub

        ''' <summary>Unregisters the add-in: makes the module and lets it remove its controls.</summary>
        Public Shared Sub ADXUnregister(ByVal t As Type)
            Using addinModule As ADXAddinModule = CType(Activator.CreateInstance(t), ADXAddinModule)
                addinModule.UninstallControls()
            End Using
        End Sub

        ''' <summary>The window handle of an Outlook explorer or inspector, or IntPtr.Zero.</summary>
        Public Function GetOutlookWindowHandle(ByVal window As Object) As IntPtr
            Dim oleWindow As IOLEWindow = TryCast(window, IOLEWindow)
            Dim handle As IntPtr = IntPtr.Zero
            If oleWindow IsNot Nothing Then
                oleWindow.GetWindow(handle)
            End If
            Return handle
        End Function

        ''' <summary>
        ''' Posts a message to the module: OnSendMessage is raised later, when the host hands on its
        ''' messages (DispatchMessages), not inside this call. The add-in keeps the message's data in its
        ''' own fields; the two parameters are taken as given and not passed on.
        ''' </summary>
        Public Sub SendMessage(ByVal message As Integer, Optional ByVal wParam As IntPtr = Nothing, Optional ByVal lParam As IntPtr = Nothing)
            SyncLock _messages
                _messages.Enqueue(message)
            End SyncLock
        End Sub

#Region "Host side"

        ''' <summary>The host loads the add-in: keeps the host application and raises AddinInitialize.</summary>
        Public Sub Connect(ByVal hostApplication As Object, ByVal hostType As ADXOfficeHostApp)
            _hostApplication = hostApplication
            _hostType = hostType
            _currentInstance = Me
            Try
                RaiseEvent AddinInitialize(Me, EventArgs.Empty)
            Catch ex As Exception When ReportError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The host asks for the add-in's ribbon: raises OnRibbonBeforeCreate, builds the ribbon XML
        ''' from the tabs in the container, lets OnRibbonBeforeLoad change it, raises OnRibbonLoaded and
        ''' returns the XML.
        ''' </summary>
        Public Function LoadRibbon(ByVal ribbonId As String) As String
            Dim xml As String = Nothing
            Try
                RaiseEvent OnRibbonBeforeCreate(Me, ribbonId)
                Dim e As New ADXRibbonBeforeLoadEventArgs(ribbonId, BuildRibbonXml())
                RaiseEvent OnRibbonBeforeLoad(Me, e)
                xml = e.Xml
                RaiseEvent OnRibbonLoaded(Me, New RibbonUI(ribbonId))
            Catch ex As Exception When ReportError(ex)
            End Try
            Return xml
        End Function

        ''' <summary>Raises OnSendMessage for each message posted so far; returns how many.</summary>
        Public Function DispatchMessages() As Integer
            Dim count As Integer = 0
            Do
                Dim message As Integer
                SyncLock _messages
                    If _messages.Count = 0 Then Exit Do
                    message = _messages.Dequeue()
                End SyncLock
                count += 1
                Try
                    RaiseEvent OnSendMessage(Me, New ADXSendMessageEventArgs(message))
                Catch ex As Exception When ReportError(ex)
                End Try
            Loop
            Return count
        End Function

        ''' <summary>The host unloads the add-in: raises AddinBeginShutdown and lets go of the host.</summary>
        Public Sub Disconnect()
            Try
                RaiseEvent AddinBeginShutdown(Me, EventArgs.Empty)
            Catch ex As Exception When ReportError(ex)
            End Try
            _hostApplication = Nothing
            If _currentInstance Is Me Then
                _currentInstance = Nothing
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Hands an exception from an event handler to the connected module's OnError; True when the
        ''' handler marked it handled (else the caller lets it go on).
        ''' </summary>
        Friend Shared Function ReportError(ByVal ex As Exception) As Boolean
            Dim addinModule As ADXAddinModule = _currentInstance
            If addinModule Is Nothing Then Return False
            Return addinModule.RaiseError(ex)
        End Function

        Private Sub RaiseRegister()
            RaiseEvent OnRegister(Me, EventArgs.Empty)
        End Sub

        Private Function RaiseError(ByVal ex As Exception) As Boolean
            Dim e As New ADXErrorEventArgs(ex)
            RaiseEvent OnError(e)
            Return e.Handled
        End Function

        Private Function BuildRibbonXml() As String
            Dim ns As XNamespace = "http://schemas.microsoft.com/office/2009/07/customui"
            Dim tabs As New XElement(ns + "tabs")
            Dim container As IContainer = GetContainer()
            If container IsNot Nothing Then
                For Each component As IComponent In container.Components
                    Dim tab As ADXRibbonTab = TryCast(component, ADXRibbonTab)
                    If tab IsNot Nothing Then
                        tabs.Add(tab.ToXml(ns))
                    End If
                Next
            End If
            Return New XElement(ns + "customUI", New XElement(ns + "ribbon", tabs)).ToString()
        End Function

        ''' <summary>The ribbon handed to OnRibbonLoaded.</summary>
        Private Class RibbonUI
            Implements IRibbonUI

            Public Sub New(ByVal ribbonId As String)
                Me.RibbonId = ribbonId
            End Sub

            Public ReadOnly Property RibbonId As String
        End Class

    End Class

End Namespace
