' Members of the Engine that its callers use and the first commit lacks: the start of the connection
' to GartaNia when the host loads the add-in, and the connection made in the background while a
' command waits for it (ConnectionEstablished).
Partial Public Class Engine

    ''' <summary>
    ''' Starts the connection to GartaNia when the host has loaded the add-in: the connection check
    ''' is posted to the add-in module, which runs it on its own thread when asyncRun (as the module
    ''' starts it, so that the host is not held up) and on the calling thread otherwise.
    ''' </summary>
    Public Sub AddinModule_AddinInitialize(ByVal asyncRun As Boolean)
        Track("Engine - AddinModule_AddinInitialize, async = " & asyncRun.ToString())
        If asyncRun Then
            StartCheckProcess(ConnectionCheckMode.Async)
        Else
            StartCheckProcess(ConnectionCheckMode.Sync)
        End If
    End Sub

    ''' <summary>
    ''' Connects to GartaNia on the calling (STA) thread, for a command that waits on another thread
    ''' until ConnectionEstablished or AuthenticationCanceledByUser. The check runs as a manual one,
    ''' so it may ask the user to log in; showSplash is passed on as Initialization takes it.
    ''' </summary>
    Public Sub AuthenticationAsync(ByVal showSplash As Boolean)
        Track("Engine - AuthenticationAsync, showSplash = " & showSplash.ToString())
        ConnectionCheck_DoWork_Wrapper(ConnectionCheckMode.ManualAsync, _AddinModule.HostApplicationType)
    End Sub

End Class
