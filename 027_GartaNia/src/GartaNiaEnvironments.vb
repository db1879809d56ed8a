''' <summary>
''' The members of GartaNiaEnvironments the workflow studio (007) and the Outlook add-in (015) call at
''' start: the server address, the program's default system log and the instance set up at start.
''' </summary>
Partial Public NotInheritable Class GartaNiaEnvironments

    ''' <summary>Address of the GartaNia web server this instance talks to; Nothing until read from the settings.</summary>
    Public Property ServerUri As String

    ''' <summary>The system log the running program writes to (set once at start).</summary>
    Public Shared Property DefaultSystemLog As SystemLogType

    Public Shared Sub SetDefaultSystemLog(logType As SystemLogType)
        DefaultSystemLog = logType
    End Sub

    ''' <summary>Sets the instance the process runs as.</summary>
    Public Shared Sub InitializeEnvironment(instanceName As String)
        GetInstance().InstanceName = If(instanceName, "")
    End Sub

End Class
