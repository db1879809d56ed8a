Namespace Global.GartaNia.Functions

    ''' <summary>
    ''' Writes entries to the Windows event log (log "Application"). Written from its callers in 002, 009,
    ''' 010, 014, 015, 020, 035 and 037: a source name (or a SystemLogType whose name is the source), the
    ''' text or exception, the entry type and an optional event id and category. When the event log
    ''' cannot be written (no right to create the source, or no event log on the host), the entry goes
    ''' to the trace listeners instead, so logging never throws into the caller.
    ''' </summary>
    Public Class EventViewerLog

        ''' <summary>Event ids the callers name.</summary>
        Public Enum EventId As Integer
            None = 0
            OpenXml_Integration = 1
        End Enum

        ''' <summary>Categories the callers name.</summary>
        Public Enum CategoryId As Short
            None = 0
        End Enum

        ''' <summary>The source used where the caller names none.</summary>
        Public Const DEFAULT_SOURCE As String = "GartaNia"

        Private Const LOG_NAME As String = "Application"

        ' The event log allows at most 32766 characters in one entry.
        Private Const MAX_MESSAGE_LENGTH As Integer = 32766

        Public Shared Sub WriteEventViewerLog(ByVal source As String, ByVal message As String, ByVal entryType As EventLogEntryType, ByVal eventID As Integer, ByVal category As Short)
            If String.IsNullOrEmpty(source) Then source = DEFAULT_SOURCE
            If message Is Nothing Then message = String.Empty
            If message.Length > MAX_MESSAGE_LENGTH Then message = message.Substring(0, MAX_MESSAGE_LENGTH)
            Try
                If Not EventLog.SourceExists(source) Then
                    EventLog.CreateEventSource(source, LOG_NAME)
                End If
                EventLog.WriteEntry(source, message, entryType, eventID, category)
            Catch ex As Exception
                Trace.WriteLine(String.Format("{0} [{1}] {2}: {3}", Date.Now.ToString("s"), entryType, source, message))
            End Try
        End Sub

        Public Shared Sub WriteEventViewerLog(ByVal message As String, ByVal entryType As EventLogEntryType)
            WriteEventViewerLog(DEFAULT_SOURCE, message, entryType, 0, 0S)
        End Sub

        Public Shared Sub WriteEventViewerLog(ByVal ex As Exception, ByVal entryType As EventLogEntryType)
            WriteEventViewerLog(DEFAULT_SOURCE, If(ex Is Nothing, String.Empty, ex.ToString()), entryType, 0, 0S)
        End Sub

        ''' <summary>Writes the exception as an error under the source named by the log type.</summary>
        Public Shared Sub WriteEventViewerLog(ByVal logType As SystemLogType, ByVal ex As Exception)
            WriteEventViewerLog(logType.ToString(), If(ex Is Nothing, String.Empty, ex.ToString()), EventLogEntryType.Error, 0, 0S)
        End Sub

        Public Shared Sub WriteLog(ByVal message As String, ByVal entryType As EventLogEntryType, ByVal eventID As Integer, ByVal category As Short)
            WriteEventViewerLog(DEFAULT_SOURCE, message, entryType, eventID, category)
        End Sub

        Public Shared Sub WriteLog(ByVal ex As Exception, ByVal entryType As EventLogEntryType)
            WriteEventViewerLog(ex, entryType)
        End Sub

    End Class

End Namespace
