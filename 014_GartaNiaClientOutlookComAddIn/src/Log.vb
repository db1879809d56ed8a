' Appends tab-separated operation records to a text file next to the add-in assembly, through one
' shared Log instance. Every write first calls CheckOperationLogFile, which writes the column
' header when the file is absent. Once the file grows past MaxLogFileSize kilobytes, the same
' check deletes it and starts it again. The file path is worked out once from the assembly
' location and cached in a shared field. Initialize must run before the first Instance read for a
' custom size to apply, and write errors are caught so they do not reach the caller.
Imports GartaNia.Functions

Public Class Log

#Region "Attributes"

  Private Shared _Instance As Log
  Private Const OPERATION_LOG As String = "AlriRex log.txt"
  Private Shared _OperationLogPath As String

  ''' <summary>
  ''' The set maximum size of the log file in KB.
  ''' </summary>
  ''' <remarks></remarks>
  Private _MaxLogFileSize As Integer = 1024   'in KB

#End Region

#Region "Constructor"

  Public Sub New()
  End Sub

  Private Sub New(ByVal maxLogFileSize As Integer)
    _MaxLogFileSize = maxLogFileSize
  End Sub

#End Region

#Region "Properties"

  Public Property MaxLogFileSize() As Integer
    Get
      Return _MaxLogFileSize
    End Get
    Set(ByVal value As Integer)
      _MaxLogFileSize = value
    End Set
  End Property

  ''' <summary>
  ''' On first read this creates a default instance with the 1024 KB limit when none exists, after
  ''' which Initialize no longer has any effect.
  ''' </summary>
  Public Shared Property Instance() As Log
    Get
      If _Instance Is Nothing Then
        _Instance = New Log
      End If
      Return _Instance
    End Get
    Set(ByVal value As Log)
      _Instance = value
    End Set
  End Property

  ''' <summary>
  ''' This only acts when no instance exists yet; otherwise the size is ignored and MaxLogFileSize
  ''' has to be set instead.
  ''' </summary>
  Public Shared Sub Initialize(ByVal maxLogFileSize As Integer)
    If _Instance Is Nothing Then
      _Instance = New Log(maxLogFileSize)
    End If
  End Sub

  Private Shared ReadOnly Property OperationLogPath() As String
    Get
      If String.IsNullOrEmpty(_OperationLogPath) = True Then
        Dim localPath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
        localPath = localPath.Replace("file:///", "")

        _OperationLogPath = System.IO.Path.Combine(localPath.Substring(0, localPath.LastIndexOf("/")), OPERATION_LOG)
      End If
      Return _OperationLogPath
    End Get
  End Property

#End Region

#Region "Methods"

  Private Sub InitializeOperationLog()
    Try
      ' The header is written only for a new file, so existing records are never preceded by a
      ' second header.
      If File.FileExists(OperationLogPath) = False Then
        IO.File.AppendAllText(OperationLogPath, "Date" & vbTab & vbTab & "Time" & vbTab & vbTab & vbTab & "Operation" & vbTab & vbTab & "Result" & vbTab & vbTab & vbTab & vbCrLf)
        IO.File.AppendAllText(OperationLogPath, "---------------------------------------------------------------------------------------------------------------------------------------------------" & vbCrLf)
      End If
    Catch ex As Exception
    End Try
  End Sub

  Public Sub WriteOperationLog(ByVal operation As String, ByVal result As String)
    Try
      CheckOperationLogFile()

      Dim line As String = String.Empty
      ' Each record holds date, time with milliseconds, operation and result, separated by tabs to
      ' line up with the header columns.
      line &= System.DateTime.Today.ToShortDateString & vbTab
      line &= System.DateTime.Now.ToLongTimeString & " " & System.DateTime.Now.Millisecond & vbTab
      line &= operation & vbTab
      line &= result & vbCrLf

      IO.File.AppendAllText(OperationLogPath, line)
    Catch ex As Exception
    End Try
  End Sub

  Public Sub WriteOperationLog(ByVal operation As String)
    Try
      CheckOperationLogFile()

      Dim line As String = String.Empty
      line &= System.DateTime.Today.ToShortDateString & vbTab
      line &= System.DateTime.Now.ToLongTimeString & " " & System.DateTime.Now.Millisecond & vbTab
      line &= operation & vbCrLf

      IO.File.AppendAllText(OperationLogPath, line)
    Catch ex As Exception
    End Try
  End Sub

  Public Sub WriteLineBreak()
    Try
      CheckOperationLogFile()

      IO.File.AppendAllText(OperationLogPath, vbCrLf)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub CheckOperationLogFile()
    If File.FileExists(OperationLogPath) = False Then
      InitializeOperationLog()
    End If

    Try
      Dim logFile As New IO.FileInfo(OperationLogPath)

      ' Length is in bytes and / is floating division, so a 1,536,000-byte file gives 1500 KB.
      ' That exceeds the default 1024, so the file is deleted and restarted with only the header,
      ' and earlier records are lost.
      If logFile IsNot Nothing AndAlso logFile.Length / 1024 > MaxLogFileSize Then
        Try
          logFile.Delete()
          InitializeOperationLog()
        Catch ex As Exception
          ' Unlike the other failures in this class, a failed delete or restart is shown to the
          ' user rather than silently ignored.
          MsgBox("Unable to initialize operation log: " & vbCrLf & ex.ToString)
        End Try
      End If
    Catch ex As Exception
    End Try
  End Sub

  Public Sub ClearLog()
    ' If the file is gone, the next write recreates it with its header through
    ' CheckOperationLogFile.
    File.DeleteFile(OperationLogPath, "")
  End Sub

  Public Function GetAllLogRecords() As String
    Try
      ' Any read failure, including a missing file, yields an empty string instead of an
      ' exception.
      Return IO.File.ReadAllText(OperationLogPath)
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

#End Region

End Class
