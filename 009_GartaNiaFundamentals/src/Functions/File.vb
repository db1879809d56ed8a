' Static helpers that write, append, compare, delete and read files as byte arrays, plus MD5
' digests of files or buffers. Most methods catch exceptions and report failure through a False,
' 0, empty string or Nothing result instead of throwing, so callers must check return values; the
' GetMD5 and GetMD5ByteArray methods let errors propagate. SaveFile has
' Folder.CheckExistsOrCreateFolder make the target directory first, and DeleteFile and
' CompareFiles call FileExists before touching a file. The FileStream overloads of
' AppendDocumentFromBytes and StreamFile leave opening and closing the stream to the caller, so
' repeated calls can share one handle.
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Cryptography

Namespace Functions
Public Class File
    ''' <summary>
    ''' Creates or replaces the file so it holds exactly documentBytes, returning False on any
    ''' exception, including a null array.
    ''' </summary>
    Public Shared Function CreateDocumentFromBytes(destinationPath As String, documentBytes As Byte()) As Boolean
        Try
            Dim fl As FileInfo = New FileInfo(destinationPath)

            If (fl.Exists) Then
                Try
                    ' Resetting the attributes clears read-only, which FileMode.Create would
                    ' otherwise fail on; a failure here is ignored and the write below decides the
                    ' result.
                    fl.Attributes = FileAttributes.Normal
                Catch ex As Exception
                End Try

                Dim fSecurity As FileSecurity = fl.GetAccessControl()
                fl = Nothing
            End If
            ' FileMode.Create truncates an existing file, so no tail of older, longer content
            ' remains.
            Using fs As New FileStream(destinationPath, FileMode.Create)
                fs.Write(documentBytes, 0, documentBytes.Length)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FileMode.Append creates the file when it is missing and always writes after its current end.
    ''' </summary>
    Public Shared Function AppendDocumentFromBytes(destinationPath As String, documentBytes As Byte()) As Boolean
        Try
            Using fs As New FileStream(destinationPath, FileMode.Append)
                fs.Write(documentBytes, 0, documentBytes.Length)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes at the stream's current position and advances it; the caller owns fs and must dispose
    ''' it.
    ''' </summary>
    Public Shared Function AppendDocumentFromBytes(fs As FileStream, documentBytes As Byte()) As Boolean
        Try
            fs.Write(documentBytes, 0, documentBytes.Length)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FileInfo.Exists is False for a directory, so only an existing file gives True; a path the
    ''' constructor rejects is caught and also gives False.
    ''' </summary>
    Public Shared Function FileExists(fileName As String) As Boolean
        Try
            Dim fl As FileInfo = New FileInfo(fileName)

            If (fl.Exists) Then
                Return True
            End If

            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A missing file and any exception both give 0, so 0 cannot tell an empty file from an absent
    ''' one.
    ''' </summary>
    Public Shared Function GetFileSize(ByVal fileName As String) As Long
        Try
            Dim fl As FileInfo = New FileInfo(fileName)

            If (fl.Exists) Then
                Return fl.Length
            End If

            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Identical path strings count as equal without opening either file.
    ''' </summary>
    Public Shared Function CompareFiles(file1 As String, file2 As String) As Boolean
        If file1 = file2 Then Return True
        If (FileExists(file1) AndAlso FileExists(file2)) Then
            Try
                ' Both files are opened read-only with FileShare.Read, so a file another process
                ' holds open for writing cannot be opened here.
                Using fs1 As FileStream = New FileStream(file1, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using fs2 As FileStream = New FileStream(file2, FileMode.Open, FileAccess.Read, FileShare.Read)

                        'Verify that filestream have the same length
                        If Not (fs1.Length = fs2.Length) Then
                            Return False
                        End If

                        ' Holds each ReadByte result, 0 to 255, or -1 once the end of the stream
                        ' is reached.
                        Dim fs1Value As Integer

                        ' Because the lengths already match, both streams hit -1 on the same pass;
                        ' e.g. two 3-byte files take four passes, the last comparing -1 with -1.
                        Do
                            'Loop through bytes of filestream until endfile (-1) is reached.
                            fs1Value = fs1.ReadByte()

                            'Escape loop if we are at the end of any of the filestreams, since filestreams has the samee length it is not necessary to check
                            'that both filestrems are at the end. They end at the same time
                            Dim fs2Value As Integer = fs2.ReadByte()

                            If Not (fs1Value = fs2Value) Then
                                Return False
                            End If
                        Loop Until (fs1Value = -1)

                    End Using
                End Using
            Catch ex As Exception
                    ' An exception whose message reports the file as in use returns False.
                    If ex.Message.Contains("The process cannot access the file") Then
                        Return False
                    End If
            End Try
        Else
            Return False
            End If


        Return True
    End Function

    ''' <summary>
    ''' errorString is cleared first and receives the exception message only when Delete throws; a
    ''' missing file returns False with errorString left empty.
    ''' </summary>
    Public Shared Function DeleteFile(fileName As String, Optional ByRef errorString As String = Nothing) As Boolean
        errorString = String.Empty
        If Not FileExists(fileName) Then
            Return False
        End If

        Try
            ' Clearing read-only lets Delete remove the file; a failure here is ignored so the
            ' Delete still runs.
            System.IO.File.SetAttributes(fileName, System.IO.FileAttributes.Normal)
        Catch ex As Exception
        End Try

        Try
            System.IO.File.Delete(fileName)
        Catch ex As Exception
            errorString = ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns pathTosave on success and an empty string for null data or a failed write; an empty
    ''' array writes an empty file.
    ''' </summary>
    Public Shared Function SaveFile(byteData As Byte(), pathTosave As String) As String
        If byteData Is Nothing Then Return String.Empty
        ' The result is not checked: if the folder cannot be made, opening the stream throws and
        ' the Catch returns an empty string.
        Functions.Folder.CheckExistsOrCreateFolder(Path.GetDirectoryName(pathTosave))

        Try
            Using fs As New FileStream(pathTosave, FileMode.Create)
                fs.Write(byteData, 0, byteData.Length)
            End Using
        Catch ex As Exception

            Return String.Empty

        End Try
        Return pathTosave

    End Function

    ''' <summary>
    ''' Sizes the array to the file length, so a 0-byte file gives an empty array; a file that
    ''' cannot be opened gives Nothing.
    ''' </summary>
    Public Shared Function StreamFile(filename As String) As Byte()
        Dim ar As Byte() = Nothing
        Try
            Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
                ReDim ar(fs.Length - 1)
                fs.Read(ar, 0, System.Convert.ToInt32(fs.Length))
            End Using
        Catch
        End Try
        Return ar
    End Function

    ''' <summary>
    ''' Returns a size-byte array read from startIndex; any positions the read does not fill stay 0,
    ''' and an open failure returns Nothing.
    ''' </summary>
    Public Shared Function StreamFile_old(filename As String, startIndex As Long, size As Integer) As Byte()
        Dim ar As Byte() = Nothing
        Try
            Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ReDim ar(size - 1)
            fs.Seek(startIndex, SeekOrigin.Begin)
            fs.Read(ar, 0, size)
            fs.Close()
        Catch
        End Try
        Return ar
    End Function

    ''' <summary>
    ''' Reads a specific chunk of a file
    ''' </summary>
    ''' <param name="filename">Path of the file to stream</param>
    ''' <param name="startIndex">Point in the file at which the stream should start</param>
    ''' <param name="size">How far the filestream should go from the startindex</param>
    ''' <returns>Byte content from the file</returns>
    ''' <remarks>https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-read-from-text-files</remarks>
    Public Shared Function StreamFile(filename As String, startIndex As Long, size As Integer) As Byte()

        ' The array is allocated before the Try, so an open or seek failure still returns size
        ' zero bytes rather than Nothing; size 0 gives an empty array.
        Dim ar(size - 1) As Byte

        Try
            ' FileShare.ReadWrite lets this read a file that another process still has open for
            ' writing; the 64 KB buffer and SequentialScan suit forward reading.
            Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 65536, FileOptions.SequentialScan)
                fs.Seek(startIndex, SeekOrigin.Begin)
                fs.Read(ar, 0, size)
            End Using
        Catch ex As Exception

        End Try
        Return ar

    End Function

    ''' <summary>
    ''' Works on the caller's open stream, leaving its position after the bytes read and the stream
    ''' open.
    ''' </summary>
    Public Shared Function StreamFile(fs As FileStream, startIndex As Long, size As Integer) As Byte()
        Dim ar(size - 1) As Byte

        Try
                fs.Seek(startIndex, SeekOrigin.Begin)
                fs.Read(ar, 0, size)
        Catch ex As Exception

        End Try
        Return ar

    End Function

    ''' <summary>
    ''' Loops until size bytes are read or the end of the file is reached, and returns Nothing on
    ''' any error instead of a zero-filled array.
    ''' </summary>
    Public Shared Function StreamFile_candidate2(filename As String, startIndex As Long, size As Integer) As Byte()
        If size <= 0 Then
            ' Zero or negative size gives an empty array without opening the file.
            Return New Byte(-1) {}
        End If

        Dim buffer(size - 1) As Byte
        Dim totalRead As Integer = 0

        Try
            Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 65536, FileOptions.SequentialScan)
                fs.Seek(startIndex, SeekOrigin.Begin)

                While totalRead < size
                    Dim readCount As Integer = fs.Read(buffer, totalRead, size - totalRead)
                    ' Read returning 0 means end of file; e.g. asking for 100 bytes at offset 950
                    ' of a 1000-byte file fills 50 bytes and leaves the last 50 as 0.
                    If readCount = 0 Then
                        Exit While
                    End If
                    totalRead += readCount
                End While
            End Using
        Catch ex As Exception
            Return Nothing
        End Try

        Return buffer

    End Function

    ''' <summary>
    ''' Reads a specific chunk of a file
    ''' </summary>
    ''' <param name="filename">Path of the file to stream</param>
    ''' <param name="startIndex">Point in the file at which the stream should start</param>
    ''' <param name="size">How far the filestream should go from the startindex</param>
    ''' <returns>Byte content from the file</returns>
    ''' <remarks>https://docs.microsoft.com/en-us/dotnet/visual-basic/developing-apps/programming/computer-resources/how-to-read-from-text-files</remarks>
    Public Shared Function StreamFile(content As Byte(), startIndex As Long, size As Integer) As Byte()
        ' Same chunk read over an in-memory array: a startIndex past the end of content leaves the
        ' result all zeros, and a null content or negative size ends with Nothing.
        Dim ar As Byte() = Nothing
        Try
            Dim fs As New MemoryStream(content)
            ReDim ar(size - 1)

            fs.Seek(startIndex, SeekOrigin.Begin)
            fs.Read(ar, 0, size)
            fs.Close()
        Catch
        End Try
        Return ar
    End Function

    ''' <summary>
    ''' The digest is formatted as 32 lowercase hex characters with the dashes removed; the file is
    ''' shared ReadWrite so it can be hashed while open elsewhere.
    ''' </summary>
    Public Shared Function GetMD5(ByVal fileName As String) As String
        Using md5Hash = MD5.Create()
            Using stream = New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Return BitConverter.ToString(md5Hash.ComputeHash(stream)).Replace("-", "").ToLower()
            End Using
        End Using
    End Function

    Public Shared Function GetMD5(ByVal fileBytes As Byte()) As String
        Using md5Hash = MD5.Create()
            Return BitConverter.ToString(md5Hash.ComputeHash(fileBytes)).Replace("-", "").ToLower()
        End Using
    End Function

    ''' <summary>
    ''' Returns the raw 16-byte digest rather than hex text.
    ''' </summary>
    Public Shared Function GetMD5ByteArray(ByVal fileName As String) As Byte()
        Using md5Hash = MD5.Create()
            Using stream = System.IO.File.OpenRead(fileName)
                Return md5Hash.ComputeHash(stream)
            End Using
        End Using
    End Function

End Class
End Namespace
