Imports System.Diagnostics
Imports GartaNia.Functions

''' <summary>
''' Writes every entry through EventViewerLog under the RESSOURCE_NAME source.
''' </summary>
Public Class EventLog
  Private Const LOG_NAME As String = "GartaNia.Net"
  Private Const RESSOURCE_NAME As String = "Gartania AddIn"
  Private Const CATEGORY_LOG As Short = 15000

  'Write successful started event to eventlog
  Private Const OUTLOOK_SUCCESSFUL_STARTED_EVENTID As Integer = 15000
  'Write a try to connect message
  Private Const OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID As Integer = 15001
  'Write a exception that was not recognized
  Private Const UNRECOGNIZED_EXCEPTION_EVENTID As Integer = 15002

  'Write a start to load label event
  Private Const OUTLOOK_START_LOAD_LABELS_EVENTID As Integer = 15003
  'Write a finished to load label event
  Private Const OUTLOOK_FINISH_LOAD_LABELS_EVENTID As Integer = 15004
  'Write an exception while loading labels event
  Private Const OUTLOOK_EXCEPTION_LOAD_LABELS_EVENTID As Integer = 15005

  ''' <summary>
  ''' The message is followed by two line breaks before it is written. Event ID and category
  ''' default to 0 when they are not given.
  ''' </summary>
  Public Shared Sub WriteToLog(ByVal message As String, ByVal entryType As System.Diagnostics.EventLogEntryType, Optional ByVal eventID As Integer = 0, Optional ByVal category As Short = 0)
    Call EventViewerLog.WriteEventViewerLog(RESSOURCE_NAME, _
                     message & vbCrLf & vbCrLf & _
                     String.Empty, _
                     entryType, _
                     eventID, _
                     category)
  End Sub

End Class
