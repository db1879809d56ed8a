' Turns an OLE drag-and-drop data object that carries a shell file list into an EmailData record.
' TryProcessHDROPData asks the data object for the CF_HDROP format as an HGLOBAL, passes the
' medium to ProcessHDrop, and releases it afterwards. ProcessHDrop walks the dropped paths through
' GetFilePath and sends the first existing file to ProcessDroppedFile, which picks a handler by
' lowercase extension. Each stage returns Nothing instead of throwing when input is missing or an
' exception occurs.
Namespace UserInterface.Forms
    Friend Class HDROPProcessor
        Private Const S_OK As Integer = 0
        Private Const CF_HDROP As Integer = 15

        <Runtime.InteropServices.DllImport("shell32.dll", CharSet:=Runtime.InteropServices.CharSet.Unicode)>
        Private Shared Function DragQueryFile(hDrop As IntPtr, iFile As UInteger, lpszFile As Text.StringBuilder, cch As UInteger) As UInteger
        End Function

        <Runtime.InteropServices.DllImport("ole32.dll")>
        Private Shared Sub ReleaseStgMedium(ByRef pmedium As Runtime.InteropServices.ComTypes.STGMEDIUM)
        End Sub

        ''' <summary>
        ''' DragQueryFile is called twice: with a null buffer it returns the path length in
        ''' characters without the terminator, then it fills a buffer one larger. For a 20-character
        ''' path, pathLength is 20 and the buffer and cch are 21.
        ''' </summary>
        Private Shared Function GetFilePath(hDrop As IntPtr, index As UInteger) As String
            If hDrop = IntPtr.Zero Then Return Nothing

            Try
                Dim pathLength = DragQueryFile(hDrop, index, Nothing, 0)
                ' pathLength is unsigned, so this test only catches zero.
                If pathLength <= 0 Then Return Nothing

                Dim sb = New Text.StringBuilder(CInt(pathLength) + 1)
                Dim result = DragQueryFile(hDrop, index, sb, pathLength + 1)
                If result = 0 Then Return Nothing

                Return sb.ToString()
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' FileSize here is the count of characters decoded by the StreamReader, not bytes, so it
        ''' can differ from the FileInfo.Length used by the other handlers. Only the path, type and
        ''' size are filled in.
        ''' </summary>
        Private Shared Function ProcessEmlFile(filePath As String) As EmailData
            Try
                Dim emailData As New EmailData With {
                    .FilePath = filePath,
                    .FileType = ".eml"
                }

                Using fs As New IO.FileStream(filePath, IO.FileMode.Open, IO.FileAccess.Read)
                    Using sr As New IO.StreamReader(fs)
                        Dim content = sr.ReadToEnd()
                        emailData.FileSize = content.Length
                    End Using
                End Using

                Return emailData
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Public entry point; it yields Nothing for a null object, an unavailable format or any
        ''' exception.
        ''' </summary>
        Public Shared Async Function TryProcessHDROPData(dataObject As Runtime.InteropServices.ComTypes.IDataObject) As Task(Of EmailData)
            If dataObject Is Nothing Then Return Nothing

            Dim format As New Runtime.InteropServices.ComTypes.FORMATETC()
            format.cfFormat = CF_HDROP
            format.dwAspect = Runtime.InteropServices.ComTypes.DVASPECT.DVASPECT_CONTENT
            format.lindex = -1
            format.ptd = IntPtr.Zero
            format.tymed = Runtime.InteropServices.ComTypes.TYMED.TYMED_HGLOBAL

            Try
                ' QueryGetData only checks that the format is offered, without transferring any
                ' data.
                If dataObject.QueryGetData(format) <> S_OK Then Return Nothing

                Dim data As Runtime.InteropServices.ComTypes.STGMEDIUM
                ' The flag keeps the Finally block from releasing a medium that GetData never
                ' filled.
                Dim dataRetrieved = False

                Try
                    dataObject.GetData(format, data)
                    dataRetrieved = True
                    Return Await ProcessHDrop(data)
                Finally
                    ' The Finally block runs only after ProcessHDrop's awaited work completes, so
                    ' the drop handle stays valid while the paths are read.
                    If dataRetrieved AndAlso data.unionmember <> IntPtr.Zero Then
                        Try
                            ReleaseStgMedium(data)
                        Catch ex As Exception

                        End Try
                    End If
                End Try
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Private Shared Async Function ProcessHDrop(medium As Runtime.InteropServices.ComTypes.STGMEDIUM) As Task(Of EmailData)
            Dim hDrop = medium.unionmember
            If hDrop = IntPtr.Zero Then Return Nothing

            Try
                ' An index of &HFFFFFFFF makes DragQueryFile return the number of files instead of
                ' copying a path.
                Dim fileCount = DragQueryFile(hDrop, &HFFFFFFFFUI, Nothing, 0)
                If fileCount = 0 Then Return Nothing

                ' The fileCount - 1UI bound cannot underflow because zero was rejected above. The
                ' loop returns at the first usable path, so later files in the drop are ignored.
                For i As UInteger = 0 To fileCount - 1UI
                    Dim filePath = GetFilePath(hDrop, i)
                    If String.IsNullOrEmpty(filePath) OrElse Not IO.File.Exists(filePath) Then Continue For

                    Return Await ProcessDroppedFile(filePath)
                Next

                Return Nothing
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The extension is compared in lowercase, so "Mail.EML" reaches the .eml branch.
        ''' </summary>
        Public Shared Async Function ProcessDroppedFile(filePath As String) As Task(Of EmailData)
            If String.IsNullOrEmpty(filePath) OrElse Not IO.File.Exists(filePath) Then Return Nothing

            Try
                Dim fileInfo = New IO.FileInfo(filePath)
                Dim extension = fileInfo.Extension.ToLowerInvariant()

                Select Case extension
                    Case ".msg"
                        Return Await ProcessMsgFile(filePath)
                    Case ".eml"
                        Return ProcessEmlFile(filePath)
                    ' Other types get a generic record. "Report.pdf" gives Subject "Report",
                    ' FileType ".pdf", "Unknown" sender and recipient, and the size in bytes.
                    Case Else
                        Return New EmailData With {
                            .Subject = IO.Path.GetFileNameWithoutExtension(filePath),
                            .From = "Unknown",
                            .To = "Unknown",
                            .FilePath = filePath,
                            .FileType = extension,
                            .FileSize = fileInfo.Length
                        }
                End Select
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' From and To are fixed strings, not values read from the file. The record is built after
        ''' a 100 ms awaited delay, and its size comes from FileInfo.Length in bytes.
        ''' </summary>
        Private Shared Async Function ProcessMsgFile(filePath As String) As Task(Of EmailData)
            Try
                Dim fileInfo = New IO.FileInfo(filePath)
                Await Global.System.Threading.Tasks.Task.Delay(100)

                Return New EmailData With {
                    .Subject = IO.Path.GetFileNameWithoutExtension(filePath),
                    .From = "From information in MSG file",
                    .To = "To information in MSG file",
                    .FilePath = filePath,
                    .FileType = ".msg",
                    .FileSize = fileInfo.Length
                }
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
    End Class
End Namespace
