' Provides process-wide diagnostic tracing, feature switches read from text files, host and
' version lookups, and thin wrappers over a provider's general and signing operations. Tracing is
' switched on by the presence of files in the executing assembly's folder: each writer writes only
' when its target file already exists, and rewrites the file from scratch once it passes a size
' cap. Debug_CheckExistsDebugFile caches, per file name and for the life of the process, whether
' such a file exists. The work-item helpers, the time-keeping helper and the first-line readers
' all consult that cache before touching disk. preview.log has its own cached folder, lock and
' nesting counter, separate from the other track files.
Imports System.IO
Imports System.Net
Imports System.Reflection

Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Log

Namespace Model
    ''' <summary>
    ''' Every member is Shared, so callers use the class without creating an instance and all cached
    ''' state is shared by the whole process.
    ''' </summary>
    Public Class General

        ''' <summary>
        ''' Komma ihåg att ändra både variabel och värde
        ''' sist (2021.6.1, 6/15/2021 3:50:03 PM)
        ''' </summary>
        Public Const DEBUG_DEBUGGUIDANDTIMECREATE_IF_ERROR As String = "DEBUG_DEBUGGUIDANDTIMECREATE_IF_ERROR"

        ''' <summary>
        ''' Preview client log file name
        ''' </summary>
        Public Const PREVIEW_LOG_FILE_NAME As String = "preview.log"

        ''' <summary>
        ''' Maximum size for preview.log (truncated when exceeded)
        ''' </summary>
        Public Const PREVIEW_LOG_MAX_SIZE_MB As Integer = 5

        ''' <summary>
        ''' Resolved folder for preview log. Set on first resolve by PreviewTrackFilePath.
        ''' </summary>
        Private Shared PreviewLogFolder As String = String.Empty

        ''' <summary>
        ''' Lock for write to preview.log (thread-safe)
        ''' </summary>
        Private Shared ReadOnly PreviewLogLock As New Object()

        ''' <summary>
        ''' Depth counter for PreviewTrackEnterScope/ExitScope. Positive inside a scope, otherwise non-positive.
        ''' </summary>
        Private Shared PreviewTrackScopeCount As Integer = 0

        ''' <summary>
        ''' Max size file for track (default 3 MB)
        ''' </summary>
        Public Const MAX_SIZE_FILE_FOR_TRACK_MEGABITES As Integer = 3

        ''' <summary>
        ''' Max size file for Memo (default 110 MB)
        ''' </summary>
        Public Const MAX_SIZE_FILE_FOR_MEMO_MEGABYTES As Integer = 110

        ''' <summary>
        ''' Newline token for memo and track in SQL database (in Preview client)
        ''' </summary>
        Private Const NewLineToken As String = "[NL]"

        Public Const DEBUG_INFO_TAB_COUNT As Integer = 4

        ''' <summary>
        ''' Writes to general_track.txt only when that file already exists, so creating the file
        ''' turns this trace on and deleting it turns it off. The write takes no lock, so concurrent
        ''' callers can interleave lines. Every exception is swallowed, so tracing can never fail
        ''' the caller.
        ''' </summary>
        Public Shared Sub Track(message As String)
            Try
                Dim trackFilePath As String = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "general_track.txt")
                If System.IO.File.Exists(trackFilePath) Then
                    Dim fileInfo As New FileInfo(trackFilePath)
                    ' 3 * 1024 * 1024 is 3,145,728 bytes. Past that size the file is replaced by
                    ' just the new line instead of growing further.
                    If fileInfo IsNot Nothing AndAlso fileInfo.Length > 3 * 1024 * 1024 Then
                        System.IO.File.WriteAllText(trackFilePath, DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToLongTimeString() & " : " & message & vbCrLf)
                    Else
                        System.IO.File.AppendAllText(trackFilePath, DateTime.Now.ToShortDateString() & " " & DateTime.Now.ToLongTimeString() & " : " & message & vbCrLf)
                    End If
                End If
            Catch ex As Exception
                'nothing
            End Try
        End Sub

        ''' <summary>
        ''' Full path of preview.log (next to the executing assembly)
        ''' </summary>
        Public Shared ReadOnly Property PreviewTrackFilePath As String
            Get
                Try
                    ' Resolves the folder once and keeps it in PreviewLogFolder. If resolution
                    ' yields an empty string, the field stays empty and the next access retries.
                    ' Empty is returned on failure so callers can test with IsNullOrEmpty instead
                    ' of catching exceptions.
                    If String.IsNullOrEmpty(PreviewLogFolder) Then
                        PreviewLogFolder = Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/"))
                    End If
                    If String.IsNullOrEmpty(PreviewLogFolder) Then
                        Return String.Empty
                    End If
                    Return Path.Combine(PreviewLogFolder, PREVIEW_LOG_FILE_NAME)
                Catch ex As Exception
                    Return String.Empty
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Checks the disk on every call without caching, so creating or deleting preview.log takes
        ''' effect immediately.
        ''' </summary>
        Public Shared Function PreviewTrackEnabled() As Boolean
            Try
                Dim logFilePath As String = PreviewTrackFilePath
                Return Not String.IsNullOrEmpty(logFilePath) AndAlso System.IO.File.Exists(logFilePath)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Appends one timestamped line tagged with the managed thread id. Like Track, it writes
        ''' nothing unless preview.log already exists.
        ''' </summary>
        Public Shared Sub PreviewTrack(message As String)
            Try
                Dim logFilePath As String = PreviewTrackFilePath
                If String.IsNullOrEmpty(logFilePath) Then
                    Return
                End If
                ' The existence check, size check and write all happen under PreviewLogLock. This
                ' keeps the truncate-then-append pair from interleaving with another thread's
                ' append.
                SyncLock PreviewLogLock
                    If Not System.IO.File.Exists(logFilePath) Then
                        Return
                    End If
                    Dim fileInfo As New FileInfo(logFilePath)
                    ' 5 * 1024 * 1024 is 5,242,880 bytes. Once the file passes that size, it is
                    ' rewritten with a single truncation notice and the current message is still
                    ' appended after it, leaving two lines.
                    If fileInfo IsNot Nothing AndAlso fileInfo.Length > PREVIEW_LOG_MAX_SIZE_MB * 1024 * 1024 Then
                        System.IO.File.WriteAllText(logFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : log truncated, size limit " & PREVIEW_LOG_MAX_SIZE_MB.ToString() & " MB reached" & vbCrLf)
                    End If
                    System.IO.File.AppendAllText(logFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " [T" & Threading.Thread.CurrentThread.ManagedThreadId.ToString() & "] " & message & vbCrLf)
                End SyncLock
            Catch ex As Exception
                'nothing
            End Try
        End Sub

        ''' <summary>
        ''' Enter and exit are expected in pairs and may nest. Two enters followed by one exit leave
        ''' the count at 1, so the code is still in scope. Interlocked keeps the count correct when
        ''' several threads change it.
        ''' </summary>
        Public Shared Sub PreviewTrackEnterScope()
            Threading.Interlocked.Increment(PreviewTrackScopeCount)
        End Sub

        Public Shared Sub PreviewTrackExitScope()
            ' An exit without a matching enter drives the count below zero, so later enters must
            ' first climb back above zero before PreviewTrackInScope reports True.
            Threading.Interlocked.Decrement(PreviewTrackScopeCount)
        End Sub

        Public Shared ReadOnly Property PreviewTrackInScope As Boolean
            Get
                ' A plain read of the shared counter, with no Interlocked, so it reflects the
                ' latest value another thread has published.
                Return PreviewTrackScopeCount > 0
            End Get
        End Property

        ''' <summary>
        ''' Fast flip on logic DEBUG_<wiNumber> (in Preview client)
        ''' </summary>
        Private Shared _DEBUG_74439 As Boolean? = Nothing
        ''' <summary>
        ''' Evaluated once per process. The first read probes for DEBUG_74439.txt through the file
        ''' cache and stores the answer in _DEBUG_74439. Afterwards, adding or removing the file has
        ''' no effect until restart. Any exception pins the switch to False.
        ''' </summary>
        Public Shared ReadOnly Property DEBUG_74439 As Boolean
            Get
                Try
                    If _DEBUG_74439.HasValue Then
                        Return _DEBUG_74439.Value
                    End If
                    If Debug_CheckExistsDebugFile("DEBUG_74439.txt") Then
                        _DEBUG_74439 = True
                    End If
                    If Not _DEBUG_74439.HasValue Then
                        _DEBUG_74439 = False
                    End If
                    Return _DEBUG_74439.Value
                Catch ex As Exception
                    _DEBUG_74439 = False
                    'Nothing
                End Try
                ' Reached only after the catch block, which has already set the value to False.
                If Not _DEBUG_74439.HasValue Then
                    _DEBUG_74439 = False
                End If
                Return _DEBUG_74439.Value
            End Get
        End Property

        ''' <summary>
        ''' Determine whether there exists a file in the application directory for current transaction.
        ''' If true, we should write some extra debug info to this file!
        ''' </summary>
        Private Shared _Debug_CasheExistsDebugFiles As Dictionary(Of String, Boolean)
        ''' <summary>
        ''' Every read and write of the cache dictionary in this class happens inside SyncLock on
        ''' this object. That is also why the lazy getter below needs no lock of its own.
        ''' </summary>
        Private Shared ReadOnly Debug_CasheExistsDebugFilesLock As New Object()
        Private Shared ReadOnly Property Debug_CasheExistsDebugFiles As Dictionary(Of String, Boolean)
            Get
                If _Debug_CasheExistsDebugFiles Is Nothing Then
                    ' Created lazily on first access. Thread safety comes from callers holding
                    ' Debug_CasheExistsDebugFilesLock.
                    _Debug_CasheExistsDebugFiles = New Dictionary(Of String, Boolean)
                End If
                Return _Debug_CasheExistsDebugFiles
            End Get
        End Property
        ''' <summary>
        ''' The first value stored for a name wins. A later call with the same name is ignored, even
        ''' if it carries a different value. Empty names are never cached.
        ''' </summary>
        Private Shared Sub Debug_CasheExistsDebugFilesAddValue(debugFileName As String, value As Boolean)
            If Not String.IsNullOrEmpty(debugFileName) Then
                Try
                    SyncLock Debug_CasheExistsDebugFilesLock
                        If Debug_CasheExistsDebugFiles IsNot Nothing Then
                            If Not Debug_CasheExistsDebugFiles.ContainsKey(debugFileName) Then
                                Debug_CasheExistsDebugFiles.Add(debugFileName, value)
                            End If
                        End If
                    End SyncLock
                Catch ex As Exception
                    'nothing
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Answers from the per-name cache when possible, otherwise probes the assembly folder once
        ''' and remembers the result, including False on any error. The name must end in ".txt".
        ''' That check is case-sensitive, so "x.TXT" returns False and is not cached.
        ''' </summary>
        Public Shared Function Debug_CheckExistsDebugFile(debugFileName As String) As Boolean
            If String.IsNullOrEmpty(debugFileName) Then Return False
            If Not debugFileName.EndsWith(".txt") Then Return False
            Try
                SyncLock Debug_CasheExistsDebugFilesLock
                    If Debug_CasheExistsDebugFiles IsNot Nothing Then
                        If Debug_CasheExistsDebugFiles.ContainsKey(debugFileName) Then
                            Return Debug_CasheExistsDebugFiles.Item(debugFileName)
                        End If
                    End If
                End SyncLock

                ' The disk probe runs outside the lock, so two threads may both probe the same
                ' name. Debug_CasheExistsDebugFilesAddValue keeps whichever result arrives first.
                Dim trackFilePath As String = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), debugFileName)
                If System.IO.File.Exists(trackFilePath) Then
                    Debug_CasheExistsDebugFilesAddValue(debugFileName, True)
                    Return True
                Else
                    Debug_CasheExistsDebugFilesAddValue(debugFileName, False)
                    Return False
                End If
            Catch ex As Exception
                Debug_CasheExistsDebugFilesAddValue(debugFileName, False)
                Return False
            End Try

            Return False
        End Function
        ''' <summary>
        ''' Returns the full path written to, or an empty string when input is empty, the name lacks
        ''' ".txt", the file is not known to exist, or writing fails. Because the existence answer
        ''' comes from the cache, a file deleted after the first probe still passes here. Track then
        ''' finds it missing and returns empty.
        ''' </summary>
        Public Shared Function Debug_CheckExistsDebugFileAndTrackToIt(message As String, debugFileName As String) As String
            Try
                If String.IsNullOrEmpty(message) Or String.IsNullOrEmpty(debugFileName) Then
                    Return String.Empty
                End If
                If Not debugFileName.EndsWith(".txt") Then
                    Return String.Empty
                End If
                If Not Debug_CheckExistsDebugFile(debugFileName) Then
                    Return String.Empty
                End If

                Return Track(message, debugFileName)
            Catch ex As Exception
                'nothing
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Same gate as Debug_CheckExistsDebugFileAndTrackToIt. The database fallback in
        ''' TryTrackIfUnsuccessTrackToDB applies only when writing the existing file throws.
        ''' </summary>
        Public Shared Function Debug_CheckExistsDebugFileAndTrackToItOrDB(provider As Provider, message As String, debugFileName As String) As String
            Try
                If String.IsNullOrEmpty(message) Or String.IsNullOrEmpty(debugFileName) Then
                    Return String.Empty
                End If
                If Not debugFileName.EndsWith(".txt") Then
                    Return String.Empty
                End If
                If Not Debug_CheckExistsDebugFile(debugFileName) Then
                    Return String.Empty
                End If

                Return TryTrackIfUnsuccessTrackToDB(provider, message, debugFileName)
            Catch ex As Exception
                'nothing
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Builds the file name from the work item number, so 74439 becomes DEBUG_74439.txt.
        ''' Numbers of zero or below, and empty messages, return an empty string without touching
        ''' disk.
        ''' </summary>
        Public Shared Function Debug_CheckExistsDebugFileAndTrackToIt(workItemId As Integer, message As String, Optional infoChar As Char = "?"c) As String
            Try
                'input
                If String.IsNullOrEmpty(message) Or workItemId <= 0 Then
                    Return String.Empty
                End If

                Dim debugFileName As String = "DEBUG_" & workItemId.ToString() & ".txt"
                If Not Debug_CheckExistsDebugFile(debugFileName) Then
                    Return String.Empty
                End If
                ' Any infoChar other than a space or '?' adds a banner of ten copies of that
                ' character. For example, '#' with message "x" gives "##########:  ", a line
                ' break, "x" and a trailing line break. The default '?' only adds a trailing line
                ' break. Track then adds one more.
                If Not infoChar = " "c And Not infoChar = "?"c Then
                    message = New String(infoChar, 10) & ":  " & vbCrLf & message & vbCrLf
                Else
                    message += vbCrLf
                End If

                Return Track(message, debugFileName)
            Catch ex As Exception
                'nothing
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Returns the first line of DEBUG_&lt;wiNumber&gt;.txt when the cache says the file exists
        ''' and it is still present on disk. An empty file or a read error yields Nothing rather
        ''' than an empty string, so callers should test with IsNullOrEmpty.
        ''' </summary>
        Public Shared Function DebugGetFirstLineFromDebugFile(wiNumber As Integer) As String
            Try
                'input
                If wiNumber <= 0 Then
                    Return String.Empty
                End If

                'Base Path
                Dim debugFileName As String = "DEBUG_" & wiNumber.ToString() & ".txt"
                If Not Debug_CheckExistsDebugFile(debugFileName) Then
                    Return String.Empty
                End If
                Dim debugFilePath As String = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), debugFileName)
                If Not System.IO.File.Exists(debugFilePath) Then
                    Return String.Empty
                End If

                'read
                Dim res As String = Nothing
                Try
                    Using sr As StreamReader = New StreamReader(debugFilePath)
                        res = sr.ReadLine()
                    End Using
                Catch ex As Exception
                    'nothing
                End Try

                Return res
            Catch ex As Exception
                'nothing
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Maps the first line to a tri-state flag. Any integer counts as a number, so "0" gives
        ''' False and "2" or "-1" gives True. The words true/yes/ja and false/no/nej are matched
        ''' case-insensitively. Anything else, a missing file or an exception gives Nothing.
        ''' </summary>
        Public Shared Function DebugGetFirstLineFromDebugFileBool(wiNumber As Integer) As Boolean?
            Dim res As Boolean? = Nothing

            Try
                'input
                If wiNumber <= 0 Then
                    Return Nothing
                End If

                'read
                Dim firstLine As String = DebugGetFirstLineFromDebugFile(wiNumber)
                If Not String.IsNullOrEmpty(firstLine) Then
                    Dim i As Integer
                    If Integer.TryParse(firstLine, i) Then
                        If i = 0 Then
                            res = False
                        Else
                            res = True
                        End If
                    Else
                        Select Case firstLine.ToLower()
                            Case "true", "yes", "ja"
                                res = True
                            Case "false", "no", "nej"
                                res = False
                        End Select
                    End If
                End If

            Catch ex As Exception
                Return res
            End Try
            Return res
        End Function
        ''' <summary>
        ''' Returns the first line parsed as an Integer, or Nothing when the file is absent, the
        ''' line is empty, or it is not an integer, such as "12a".
        ''' </summary>
        Public Shared Function DebugGetFirstLineFromDebugFileInteger(wiNumber As Integer) As Integer?
            Dim res As Integer? = Nothing

            Try
                'input
                If wiNumber <= 0 Then
                    Return Nothing
                End If

                'read
                Dim firstLine As String = DebugGetFirstLineFromDebugFile(wiNumber)
                If Not String.IsNullOrEmpty(firstLine) Then
                    Dim i As Integer
                    If Integer.TryParse(firstLine, i) Then
                        res = i
                    End If
                End If

            Catch ex As Exception
                Return res
            End Try
            Return res
        End Function

        ''' <param name="dtStart">Keep you a variable here and don't chance it please! - Var tyst her i metoden!</param>
        ''' <param name="nameOfMethod">e.g. Reflection.MethodInfo.GetCurrentMethod().Name</param>
        Public Shared Function Debug_TrackTimeKeeping(debugFileName As String, dtStart As DateTime, nameOfMethod As String, Optional additionalInfo As String = "") As Long
            Try
                If String.IsNullOrEmpty(debugFileName) Then
                    Return -1
                End If
                If Not debugFileName.EndsWith(".txt") Then
                    Return -1
                End If
                If Not Debug_CheckExistsDebugFile(debugFileName) Then
                    Return -1
                End If
                If dtStart < Global.GartaNia.Fundamentals.General.MIN_DATE Then
                    Return -1
                End If

                Dim ts As New TimeSpan
                ts = DateTime.Now.Subtract(dtStart)
                If String.IsNullOrEmpty(nameOfMethod) Then nameOfMethod = String.Empty

                Dim milliseconds As Long = 0
                Dim sb As New System.Text.StringBuilder
                ' Up to five days, the return value is milliseconds: a start 1,234.6 ms ago yields
                ' 1235. Beyond five days the same variable holds whole days instead, so 7.6 days
                ' yields 8. The written line is labelled "(ms)" or "(days)" to match.
                If ts.TotalDays <= 5 Then
                    milliseconds = CLng(Math.Round(ts.TotalMilliseconds))
                    sb.AppendLine(vbCrLf & nameOfMethod & String.Format(" : {0} (ms)", milliseconds.ToString()))
                Else
                    milliseconds = CLng(Math.Round(ts.TotalDays))
                    sb.AppendLine(vbCrLf & nameOfMethod & String.Format(" : {0} (days)", milliseconds.ToString()))
                End If
                If Not String.IsNullOrEmpty(additionalInfo) Then
                    sb.AppendLine(additionalInfo)
                End If

                ' The path returned by Track is ignored, so the elapsed value is returned even if
                ' the file vanished after being cached as present.
                Track(sb.ToString(), debugFileName)
                Return milliseconds
            Catch ex As Exception
                Return -1
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Method for DEBUGGING! Never remove this method (if debug file found no problem to leave this Track)!
        ''' </summary>
        ''' <param name="trackFileName">It's up to you give the name you prefer to track to</param>
        Public Shared Function Track(message As String, trackFileName As String) As String
            Try
                If String.IsNullOrEmpty(message) Or String.IsNullOrEmpty(trackFileName) Then
                    Return String.Empty
                End If
                If Not trackFileName.EndsWith(".txt") Then
                    Return String.Empty
                End If

                Dim trackFilePath As String = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), trackFileName)
                If System.IO.File.Exists(trackFilePath) Then
                    Dim fileInfo As New FileInfo(trackFilePath)
                    If fileInfo IsNot Nothing AndAlso fileInfo.Length > 3 * 1024 * 1024 Then
                        ' Timestamps use a 12-hour clock with milliseconds and AM/PM, for example
                        ' 06/15/2021 03:50:03.125 PM. This differs from the parameterless Track,
                        ' which uses the short date and long time of the current culture.
                        System.IO.File.WriteAllText(trackFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
                    Else
                        System.IO.File.AppendAllText(trackFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
                    End If
                    Return trackFilePath
                End If
            Catch ex As Exception
                Return String.Empty
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Mirrors Track(message, trackFileName) but, when the file write throws, sends the message
        ''' to LogException.LogFromClient instead. A missing file does not throw, so it returns
        ''' empty without any database write.
        ''' </summary>
        Private Shared Function TryTrackIfUnsuccessTrackToDB(provider As Provider, message As String, trackFileName As String) As String
            Try
                If String.IsNullOrEmpty(message) Or String.IsNullOrEmpty(trackFileName) Then
                    Return String.Empty
                End If
                If Not trackFileName.EndsWith(".txt") Then
                    Return String.Empty
                End If

                Dim trackFilePath As String = Path.Combine(Path.GetDirectoryName([Assembly].GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), trackFileName)
                If System.IO.File.Exists(trackFilePath) Then
                    Dim fileInfo As New FileInfo(trackFilePath)
                    If fileInfo IsNot Nothing AndAlso fileInfo.Length > 3 * 1024 * 1024 Then
                        System.IO.File.WriteAllText(trackFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
                    Else
                        System.IO.File.AppendAllText(trackFilePath, DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss.fff tt") & " : " & message & vbCrLf)
                    End If
                    Return trackFilePath
                End If
            Catch ex As Exception
                'nothing
                Try
                    ' Line breaks are turned into the database newline token before logging. The
                    ' returned "LogException.LogFromClient: " prefix lets callers tell a database
                    ' write apart from a file path.
                    Dim message_encoded As String = General.EncodeForDb(message)
                    LogException.LogFromClient(provider, message_encoded, False)
                    Return "LogException.LogFromClient: " & trackFileName
                Catch
                    'nothing
                End Try
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Replaces only CRLF pairs with NewLineToken. For example, "a" CRLF "b" becomes "a[NL]b",
        ''' while a lone LF or CR passes through unchanged. Null and empty input are returned as
        ''' given.
        ''' </summary>
        Public Shared Function EncodeForDb(text As String) As String
            'memo in right format for db since it will be later on written to db (e.g. memo in activity in Preview client)
            If String.IsNullOrEmpty(text) Then Return text
            Return text.Replace(vbCrLf, NewLineToken)
        End Function

        ''' <summary>
        ''' DEBUG for parameters
        ''' </summary>
        Public Shared Sub SQLCommand_TrackParameters(sQLCommand As SqlCommand)
            Try
                'input
                If sQLCommand Is Nothing Then
                    Return
                End If
                'compose
                Dim sb As New System.Text.StringBuilder
                If Not String.IsNullOrEmpty(sQLCommand.CommandText) Then
                    sb.AppendLine(String.Format("sQLCommand.CommandText: {0}", sQLCommand.CommandText))
                End If
                For Each sqlpar As SqlParameter In sQLCommand.Parameters
                    If sqlpar IsNot Nothing AndAlso sqlpar.Direction = ParameterDirection.Input Then
                        Dim parName As String = String.Empty
                        Dim parValue As String = String.Empty
                        If Not String.IsNullOrEmpty(sqlpar.ParameterName) Then
                            parName = sqlpar.ParameterName
                        End If
                        If sqlpar.Value IsNot Nothing Then
                            ' A database null held as DBNull.Value formats as an empty string, so
                            ' it shows up as name = '' or name = with nothing after it.
                            parValue = sqlpar.Value.ToString()
                        End If
                        ' Only DbType.String values are shown in quotes, as @name = 'abc'. Every
                        ' other type, including AnsiString, is shown bare, as @id = 5.
                        Select Case sqlpar.DbType
                            Case DbType.[String]
                                sb.AppendLine(String.Format("{0} = '{1}'", parName, parValue))
                            Case Else
                                sb.AppendLine(String.Format("{0} = {1}", parName, parValue))
                        End Select
                    End If
                Next
                'track
                Track(sb.ToString())
            Catch ex As Exception
                Return
            End Try
        End Sub

        ''' <summary>
        ''' Fills both ByRef arguments and returns True only when both end up non-empty. A failed
        ''' lookup blanks the failing argument and returns False. If the host name comes back empty,
        ''' iPAddress is left as the caller passed it and the result is False.
        ''' </summary>
        Public Shared Function Debug_GetHostNameAndIPAddress(ByRef hostName As String, ByRef iPAddress As String) As Boolean
            Try
                'Nu Hämta vem som kör! - (2016.1.4, 1/28/2016 5:25:32 PM)
                Try
                    hostName = Dns.GetHostName()
                Catch ex As Exception
                    hostName = String.Empty
                    Return False
                End Try
                If Not String.IsNullOrEmpty(hostName) Then
                    Try
                        ' Takes the first address the resolver returns, which can be IPv4 or IPv6
                        ' depending on the machine's address order.
                        iPAddress = Dns.GetHostAddresses(hostName).GetValue(0).ToString()
                    Catch ex As Exception
                        iPAddress = String.Empty
                        Return False
                    End Try
                End If
                If Not String.IsNullOrEmpty(hostName) AndAlso Not String.IsNullOrEmpty(iPAddress) Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                Return False
            End Try
            Return False
        End Function

        ''' <summary>
        ''' 2023-08: We use informational attribute to get the version. To produce cleaner versions.
        ''' This is the same as Control Panel in Windows, but in cshtml pages we use version like:
        ''' 2023.8.0
        ''' </summary>
        Public Shared Function GetApplicationVersion() As String
            ' GetEntryAssembly can return Nothing when managed code is started from an unmanaged
            ' host, so the executing assembly is used instead.
            Dim entryAssembly As Assembly = [Assembly].GetEntryAssembly()
            If entryAssembly Is Nothing Then
                entryAssembly = [Assembly].GetExecutingAssembly()
            End If

            Dim infoVersion As AssemblyInformationalVersionAttribute = entryAssembly.GetCustomAttribute(Of AssemblyInformationalVersionAttribute)()
            If infoVersion IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(infoVersion.InformationalVersion) Then
                Return infoVersion.InformationalVersion
            End If

            Return entryAssembly.GetName().Version.ToString()
        End Function

#Region "Signing API"
        ''' <summary>
        ''' Each method in this region throws ArgumentNullException for a null provider and
        ''' otherwise forwards straight to provider.General, returning its result unchanged.
        ''' </summary>
        Public Shared Sub ShutdownAdminMode(provider As Provider)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            provider.General.ShutdownAdminMode()
        End Sub

        Public Shared Sub ResetAdminMode(provider As Provider)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            provider.General.ResetAdminMode()
        End Sub

        Public Shared Function Check_ServerFileVersion(provider As Provider) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.General.Check_ServerFileVersion()
        End Function

        Public Shared Function Check_ServerVersion(provider As Provider) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.General.Check_ServerVersion()
        End Function

        ''' <summary>
        ''' Forwards to provider.General.GetCountOtherActiveUsers and returns the count as the
        ''' string that method produces.
        ''' </summary>
        Public Shared Function GetCountOtherActiveUsers1(provider As Provider) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.General.GetCountOtherActiveUsers()
        End Function

        ''' <summary>
        ''' logLogOut is passed through unchanged to provider.General.Security_Logout.
        ''' </summary>
        Public Shared Sub Security_Logout(provider As Provider, logLogOut As Boolean)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            provider.General.Security_Logout(logLogOut)
        End Sub

        Public Shared Sub Security_Login(provider As Provider)
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            provider.General.Security_Login()
        End Sub

        Public Shared Function Check_SigningApiStutus(provider As Provider) As Boolean
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.General.Check_SigningApiStutus()
        End Function

        ''' <summary>
        ''' Returns the PortalStatus value produced by provider.General without interpreting it.
        ''' </summary>
        Public Shared Function Check_SigningPortalStutus(provider As Provider) As PortalStatus
            If provider Is Nothing Then
                Throw New ArgumentNullException(NameOf(provider))
            End If

            Return provider.General.Check_SigningPortalStutus()
        End Function

#End Region

    End Class

End Namespace
