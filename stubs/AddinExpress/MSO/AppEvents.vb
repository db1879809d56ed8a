' Stand-in for the host application event components of AddinExpress.MSO (the Office add-in
' framework): ADXOutlookAppEvents, ADXWordAppEvents, ADXExcelAppEvents, ADXPowerPointAppEvents,
' ADXProjectAppEvents and ADXVisioAppEvents, with the events the add-in handles. There is no Office
' here: the host stand-in raises each event through the Raise... method beside it. An exception from a
' handler goes to the connected module's OnError.
Namespace AddinExpress.MSO

    ''' <summary>A document, workbook or project is about to close.</summary>
    Public Class ADXHostBeforeActionEventArgs
        Inherits EventArgs

        Public Sub New(ByVal hostObject As Object)
            Me.HostObject = hostObject
        End Sub

        Public ReadOnly Property HostObject As Object
    End Class

    Public Class ADXPowerPointPresentationBeforeCloseEventArgs
        Inherits EventArgs

        Public Sub New(ByVal presentation As Object)
            Me.Presentation = presentation
        End Sub

        Public ReadOnly Property Presentation As Object
    End Class

    ''' <summary>An Outlook item is being sent.</summary>
    Public Class ADXOlItemSendEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As Object)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As Object
    End Class

    Public Delegate Sub ADXHostObjectEventHandler(ByVal sender As Object, ByVal hostObj As Object)
    Public Delegate Sub ADXHostWindowEventHandler(ByVal sender As Object, ByVal hostObj As Object, ByVal window As Object)
    Public Delegate Sub ADXOlInspectorActivateEventHandler(ByVal sender As Object, ByVal inspector As Object, ByVal folderName As String)

    ''' <summary>What the event components share: a component in the module's container.</summary>
    Public MustInherit Class HostAppEventsBase
        Inherits Component

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>Runs a handler call; an exception goes to OnError and on only when not handled.</summary>
        Protected Shared Sub Run(ByVal raise As Action)
            Try
                raise()
            Catch ex As Exception When ADXAddinModule.ReportError(ex)
            End Try
        End Sub
    End Class

    Public Class ADXOutlookAppEvents
        Inherits HostAppEventsBase

        ''' <summary>
        ''' Which groups of Outlook events the component listens to, as the designer sets them. The
        ''' stand-in passes on every event the host raises, so the flags change nothing.
        ''' </summary>
        Public Class HandledOutlookEvents
            Public Sub New(ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal flag3 As Boolean)
            End Sub
        End Class

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Property HandleEvents As HandledOutlookEvents

        Public Event ExplorerActivate As ADXHostObjectEventHandler
        Public Event ExplorerFolderSwitch As ADXHostObjectEventHandler
        Public Event ExplorerViewSwitch As ADXHostObjectEventHandler
        Public Event ExplorerSelectionChange As ADXHostObjectEventHandler
        Public Event InspectorActivate As ADXOlInspectorActivateEventHandler
        Public Event ItemSend As EventHandler(Of ADXOlItemSendEventArgs)
        Public Event Quit As EventHandler

        Public Sub RaiseExplorerActivate(ByVal explorer As Object)
            Run(Sub() RaiseEvent ExplorerActivate(Me, explorer))
        End Sub

        Public Sub RaiseExplorerFolderSwitch(ByVal explorer As Object)
            Run(Sub() RaiseEvent ExplorerFolderSwitch(Me, explorer))
        End Sub

        Public Sub RaiseExplorerViewSwitch(ByVal explorer As Object)
            Run(Sub() RaiseEvent ExplorerViewSwitch(Me, explorer))
        End Sub

        Public Sub RaiseExplorerSelectionChange(ByVal explorer As Object)
            Run(Sub() RaiseEvent ExplorerSelectionChange(Me, explorer))
        End Sub

        Public Sub RaiseInspectorActivate(ByVal inspector As Object, ByVal folderName As String)
            Run(Sub() RaiseEvent InspectorActivate(Me, inspector, folderName))
        End Sub

        Public Sub RaiseItemSend(ByVal item As Object)
            Run(Sub() RaiseEvent ItemSend(Me, New ADXOlItemSendEventArgs(item)))
        End Sub

        Public Sub RaiseQuit()
            Run(Sub() RaiseEvent Quit(Me, EventArgs.Empty))
        End Sub
    End Class

    Public Class ADXWordAppEvents
        Inherits HostAppEventsBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Event DocumentBeforeClose As EventHandler(Of ADXHostBeforeActionEventArgs)
        Public Event WindowActivate As ADXHostWindowEventHandler

        Public Sub RaiseDocumentBeforeClose(ByVal document As Object)
            Run(Sub() RaiseEvent DocumentBeforeClose(Me, New ADXHostBeforeActionEventArgs(document)))
        End Sub

        Public Sub RaiseWindowActivate(ByVal document As Object, ByVal window As Object)
            Run(Sub() RaiseEvent WindowActivate(Me, document, window))
        End Sub
    End Class

    Public Class ADXExcelAppEvents
        Inherits HostAppEventsBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Event WorkbookActivate As ADXHostObjectEventHandler
        Public Event WorkbookBeforeClose As EventHandler(Of ADXHostBeforeActionEventArgs)

        Public Sub RaiseWorkbookActivate(ByVal workbook As Object)
            Run(Sub() RaiseEvent WorkbookActivate(Me, workbook))
        End Sub

        Public Sub RaiseWorkbookBeforeClose(ByVal workbook As Object)
            Run(Sub() RaiseEvent WorkbookBeforeClose(Me, New ADXHostBeforeActionEventArgs(workbook)))
        End Sub
    End Class

    Public Class ADXPowerPointAppEvents
        Inherits HostAppEventsBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Event PresentationBeforeClose As EventHandler(Of ADXPowerPointPresentationBeforeCloseEventArgs)
        Public Event WindowActivate As ADXHostWindowEventHandler

        Public Sub RaisePresentationBeforeClose(ByVal presentation As Object)
            Run(Sub() RaiseEvent PresentationBeforeClose(Me, New ADXPowerPointPresentationBeforeCloseEventArgs(presentation)))
        End Sub

        Public Sub RaiseWindowActivate(ByVal presentation As Object, ByVal window As Object)
            Run(Sub() RaiseEvent WindowActivate(Me, presentation, window))
        End Sub
    End Class

    Public Class ADXProjectAppEvents
        Inherits HostAppEventsBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Event ProjectBeforeClose As EventHandler(Of ADXHostBeforeActionEventArgs)
        Public Event WindowActivate As ADXHostObjectEventHandler

        Public Sub RaiseProjectBeforeClose(ByVal project As Object)
            Run(Sub() RaiseEvent ProjectBeforeClose(Me, New ADXHostBeforeActionEventArgs(project)))
        End Sub

        Public Sub RaiseWindowActivate(ByVal window As Object)
            Run(Sub() RaiseEvent WindowActivate(Me, window))
        End Sub
    End Class

    Public Class ADXVisioAppEvents
        Inherits HostAppEventsBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Event WindowActivated As ADXHostObjectEventHandler

        Public Sub RaiseWindowActivated(ByVal window As Object)
            Run(Sub() RaiseEvent WindowActivated(Me, window))
        End Sub
    End Class

End Namespace
