''' <summary>
''' The log of the shared controls: each entry goes to the trace listeners (the event viewer
''' where a listener is set up for it) with its type, event id and category.
''' </summary>
Public NotInheritable Class EventLog
    Private Sub New()
    End Sub

    Public Shared Sub WriteToLog(message As String, entryType As System.Diagnostics.EventLogEntryType, Optional eventID As Integer = 0, Optional category As Short = 0)
        Trace.WriteLine(String.Format("{0} [{1}] event {2}, category {3}: {4}", Date.Now.ToString("s"), entryType, eventID, category, message), "GartaNia.SharedControls")
    End Sub
End Class
