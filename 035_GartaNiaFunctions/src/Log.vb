Imports System.Reflection
Imports GartaNia.Fundamentals

''' <summary>
''' Temporary, until the WindowsService installer is added
''' </summary>
Public Class Log

    ''' <summary>
    ''' The log file sits next to the running assembly.
    ''' </summary>
    Private Const OPERATION_LOG As String = "OperationLog.txt"
    Protected Const APPLICATION_NAME As String = "GartaNia services setup"

    Private Shared _OperationLogPath As String
    Private _ApplicationDisplayName As String
    ''' <summary>
    ''' The limit is Shared, so it applies to every Log instance.
    ''' </summary>
    Private Shared _ClearLogAtSizeMb As Integer = 5

#Region " PUBLIC: PROPERTIES"

    ''' <summary>
    ''' Path to the operation log
    ''' </summary>
    Public Shared ReadOnly Property OperationLogPath As String
        Get
            ' Computed once and cached for all instances.
            If String.IsNullOrEmpty(_OperationLogPath) Then
                _OperationLogPath = IO.Path.Combine(IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location), OPERATION_LOG)
            End If
            Return _OperationLogPath
        End Get
    End Property

    ''' <summary>
    ''' Sets a size in Mbytes after which a log file must be cleared
    ''' </summary>
    Public Shared Property ClearLogAtSizeMb As Integer
        Get
            Return _ClearLogAtSizeMb
        End Get
        Set(value As Integer)
            _ClearLogAtSizeMb = value
        End Set
    End Property

    ''' <summary>
    ''' Name of the application being installed displayed in logs
    ''' </summary>
    Public Property ApplicationDisplayName As String
        Get
            Return _ApplicationDisplayName
        End Get
        Set(value As String)
            _ApplicationDisplayName = value
        End Set
    End Property

#End Region

#Region " PUBLIC: METHODS"

    ''' <summary>
    ''' Each new Log appends a separator and a timestamp header to the same file.
    ''' </summary>
    Public Sub New()
        _ApplicationDisplayName = APPLICATION_NAME
        InitializeOperationLog()
    End Sub


#End Region

#Region " PRIVATE: METHODS"

    ''' <summary>
    ''' Add date to the log file
    ''' </summary>
    Private Sub InitializeOperationLog()

        ' AppendAllText creates the file if it is missing. Nothing here catches exceptions, so a
        ' failure propagates out of the constructor.
        IO.File.AppendAllText(OperationLogPath, vbCrLf)

        IO.File.AppendAllText(OperationLogPath, "---------------------------------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
        Dim date_Today As String = "Date: "
        date_Today = date_Today & DateTime.Today.ToShortDateString & vbTab
        date_Today = date_Today & DateTime.Now.ToLongTimeString & vbTab

        'Add a date and/or time to the output
        date_Today = date_Today & vbCrLf & vbCrLf
        IO.File.AppendAllText(OperationLogPath, date_Today)

    End Sub

#End Region

#Region " PUBLIC: OPERATION LOG"

    ''' <summary>
    ''' Add operation information to the log
    ''' </summary>
    ''' <param name="message">Message text</param>
    Public Sub WriteOperationLog(message As String)

        'Check file size
        Dim fi As IO.FileInfo = New IO.FileInfo(OperationLogPath)
        ' The division gives a fractional size: 5,300,000 bytes is about 5.05 MB, which exceeds 5,
        ' so the log is cleared.
        If Not (fi Is Nothing) AndAlso fi.Length / 1024 / 1024 > ClearLogAtSizeMb Then
            Try
                fi.Delete()
                ' Delete drops the whole log, and the header is written again before this message.
                InitializeOperationLog()
            Catch ex As Exception
                ' Errors go to the event log instead of being thrown, so a failed write does not
                ' stop the caller.
                WriteEventViewerLog(ex.ToString, EventLogEntryType.Error)
            End Try

        End If

        'Compile info
        Dim logContent As String = String.Empty
        ' A Nothing message logs an empty line.
        If message Is Nothing Then message = String.Empty
        logContent &= message & vbCrLf

        'Write data
        Try
            IO.File.AppendAllText(OperationLogPath, logContent)
        Catch ex As Exception
            WriteEventViewerLog(ex.ToString, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Write error log
    ''' </summary>
    ''' <param name="errorMessage">Error message</param>
    ''' <param name="eventEntryType">Error type</param>
    ''' <param name="eventID">Event ID</param>
    ''' <param name="category">Event category</param>
    Public Sub WriteEventViewerLog(errorMessage As String, eventEntryType As EventLogEntryType, Optional eventID As Integer = 0, Optional category As Short = 0)
        EventViewerLog.WriteEventViewerLog(ApplicationDisplayName, errorMessage, eventEntryType, eventID, category)
    End Sub

#End Region

End Class
