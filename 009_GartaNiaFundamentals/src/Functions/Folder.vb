' Directory helpers that File.SaveFile and other routines rely on: existence checks, on-demand
' creation, deletion of an empty folder and purging of old files. Failures come back as False or
' are swallowed rather than thrown. CheckExistsOrCreateFolder and DeleteFolder check FolderExists
' first, and CleanFolder removes files through File.DeleteFile.
Imports System.IO

Namespace Functions
Public Class Folder
    Public Shared Function FolderExists(folderName As String) As Boolean
        Try
            Dim fd As DirectoryInfo = New DirectoryInfo(folderName)
            If (fd.Exists) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' After CreateDirectory the folder is checked again, so True means the folder exists at
    ''' return.
    ''' </summary>
    Public Shared Function CheckExistsOrCreateFolder(folderPath As String) As Boolean
        If String.IsNullOrEmpty(folderPath) Then Return False
        If FolderExists(folderPath) = True Then Return True

        Try
            Directory.CreateDirectory(folderPath)
        Catch ex As Exception
            Return False
        End Try

        Return FolderExists(folderPath) 'Return true if exists
    End Function

    Public Shared Function DeleteFolder(folderName As String, ByRef errorString As String) As Boolean
        errorString = String.Empty
        If Not FolderExists(folderName) Then
            Return False
        End If

        Try
            ' The non-recursive Delete throws on a folder that still has contents, which ends as
            ' False with the message in errorString.
            System.IO.Directory.Delete(folderName)
        Catch ex As Exception
            errorString = ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Deletes files directly in folderName created more than timeInterval seconds ago; e.g. 3600
    ''' removes files older than one hour. Subfolders are not visited, and a listing error ends the
    ''' sweep silently.
    ''' </summary>
    Public Shared Sub CleanFolder(folderName As String, timeInterval As Integer)
        Try
            Dim parentDir As DirectoryInfo = New DirectoryInfo(folderName)
            Dim allFiles As FileInfo() = parentDir.GetFiles()

            If Not (allFiles Is Nothing) AndAlso (allFiles.Length > 0) Then
                For Each fl As FileInfo In allFiles
                    If fl.CreationTime < System.DateTime.Now.AddSeconds(-timeInterval) Then
                        ' Per-file failures are absorbed by DeleteFile, so one locked file does
                        ' not stop the loop.
                        Functions.File.DeleteFile(fl.FullName, "")
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
