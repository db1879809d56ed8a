' Keeps one hidden Word application shared by all callers, created on first need and recreated
' when it stops responding. Every entry point locks the same sync object, so creation, warm-up and
' shutdown never interleave. Warm-up saves a blank document to the temp folder and reopens it
' read-only, timing the round trip and tracking the result. Success marks the pool warm so later
' warm-ups return at once. Shutdown quits Word and clears both the instance and the warm flag.
Imports Microsoft.Office.Interop

Module PhraseWordAppPool

    ''' <summary>
    ''' Nothing until GetApplication or Warmup creates it, and Nothing again after
    ''' ReleaseApplication.
    ''' </summary>
    Private _wordApp As Word.ApplicationClass
    ''' <summary>
    ''' True only after a successful warm-up of the current instance; cleared whenever that instance
    ''' is released.
    ''' </summary>
    Private _warmed As Boolean
    Private ReadOnly _sync As Object = New Object()

    ''' <summary>
    ''' Returns the same instance on every call while it answers. A dead instance is quit and
    ''' released first, then a new invisible one takes its place.
    ''' </summary>
    Friend Function GetApplication() As Word.ApplicationClass
        SyncLock _sync
            If _wordApp IsNot Nothing AndAlso Not IsAlive(_wordApp) Then
                ReleaseApplication()
            End If
            If _wordApp Is Nothing Then
                _wordApp = New Word.ApplicationClass()
                _wordApp.Visible = False
            End If
            Return _wordApp
        End SyncLock
    End Function

    Friend Sub Warmup()
        SyncLock _sync
            ' Returning early needs both the flag and a live instance, so a dead instance is
            ' rebuilt and warmed again.
            If _warmed AndAlso _wordApp IsNot Nothing AndAlso IsAlive(_wordApp) Then
                Return
            End If
            Dim watch As Stopwatch = Stopwatch.StartNew()
            Dim tempPath As String = Nothing
            Try
                AddinModule.Track("Phrase warm-up: starting (app exists=" & CStr(_wordApp IsNot Nothing) & ")")
                If _wordApp Is Nothing OrElse Not IsAlive(_wordApp) Then
                    ReleaseApplication()
                    _wordApp = New Word.ApplicationClass()
                    _wordApp.Visible = False
                End If
                Dim missing As Object = System.Reflection.Missing.Value
                Dim tempFolder As String = System.IO.Path.GetTempPath()
                tempPath = System.IO.Path.Combine(tempFolder, Guid.NewGuid().ToString() & ".docx")
                Dim documents As Word.Documents = _wordApp.Documents
                Dim document As Word.Document = documents.Add()
                document.SaveAs(CObj(tempPath), 16)
                document.Close(False)
                Marshal.ReleaseComObject(document)
                ' The reopen is read-only and invisible, the twelfth argument being Visible set to
                ' False.
                Dim reopened As Word.Document = _wordApp.Documents.Open(CObj(tempPath), missing, True, missing, missing, missing, missing, missing, missing, missing, missing, False)
                reopened.Close(False)
                Marshal.ReleaseComObject(reopened)
                _warmed = True
                watch.Stop()
                AddinModule.Track("Phrase Word pool warm-up completed in " & CStr(watch.ElapsedMilliseconds) & " ms")
            Catch ex As Exception
                watch.Stop()
                AddinModule.Track("Phrase Word pool warm-up failed after " & CStr(watch.ElapsedMilliseconds) & " ms: " & ex.ToString())
            Finally
                ' The temp file is deleted whether or not warm-up succeeded, and delete errors are
                ' ignored.
                Try
                    If tempPath IsNot Nothing AndAlso System.IO.File.Exists(tempPath) Then
                        System.IO.File.Delete(tempPath)
                    End If
                Catch ex As Exception
                End Try
            End Try
        End SyncLock
    End Sub

    Friend Sub Shutdown()
        SyncLock _sync
            ReleaseApplication()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Callers hold _sync. Quit and release are each guarded, so a Word process that has already
    ''' gone away still lets the fields be cleared.
    ''' </summary>
    Private Sub ReleaseApplication()
        If _wordApp IsNot Nothing Then
            Try
                _wordApp.Quit(False)
            Catch ex As Exception
            End Try
            Try
                Marshal.ReleaseComObject(_wordApp)
            Catch ex As Exception
            End Try
            _wordApp = Nothing
            _warmed = False
        End If
    End Sub

    ''' <summary>
    ''' Probes the instance by reading Documents.Count; any exception, such as from a disconnected
    ''' COM server, counts as dead.
    ''' </summary>
    Private Function IsAlive(ByVal app As Word.ApplicationClass) As Boolean
        Try
            Dim count As Integer = app.Documents.Count
            IsAlive = True
        Catch ex As Exception
            IsAlive = False
        End Try
    End Function

End Module
