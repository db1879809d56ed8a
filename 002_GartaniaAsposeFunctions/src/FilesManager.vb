''' <summary>
''' Every failure, such as a missing folder or denied access, reaches callers only as a plain
''' Exception with no detail of the cause.
''' </summary>
Public Class FilesManager
    ''' <summary>
    ''' Returns all folders from the given folder.
    ''' </summary>
    ''' <param name="_SourceFolder">The folder to search in.</param>
    Public Shared Function GetFoldersFromFolder(_SourceFolder As String) As List(Of System.IO.DirectoryInfo)
        Try
            Dim dirInfo As New System.IO.DirectoryInfo(_SourceFolder)
            Dim dirs() As System.IO.DirectoryInfo = Nothing
            Dim folders As New List(Of System.IO.DirectoryInfo)


            ' Lists only the direct subfolders, not deeper ones.
            dirs = dirInfo.GetDirectories()

            For i = 1 To dirs.Length
                folders.Add(dirs(i - 1))
            Next

            Return folders

        Catch ex As Exception
            Throw New Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns all files from the given folder.
    ''' </summary>
    ''' <param name="_Folder">The folder to search in.</param>
    ''' <param name="_FilesType">The types of files to search for.</param>
    Public Shared Function GetFilesFromFolder(_Folder As String, Optional _FilesType As String = "*.*") As List(Of System.IO.FileInfo)
        Try
            Dim dirInfo As New System.IO.DirectoryInfo(_Folder)
            Dim files() As System.IO.FileInfo = Nothing
            Dim resultFiles As New List(Of System.IO.FileInfo)


            files = dirInfo.GetFiles(_FilesType)

            For i = 1 To files.Length
                resultFiles.Add(files(i - 1))
            Next

            Return resultFiles

        Catch ex As Exception
            Throw New Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns whether the folder or its underlying folders contains files.
    ''' </summary>
    ''' <param name="_FolderPath">The folder to check.</param>
    Public Shared Function FolderContainsFilesRecursively(_FolderPath As String) As Boolean
        ' Searches depth-first and stops at the first file found. A failure in any subfolder
        ' makes the whole call throw.
        Try
            'check if folder contains any files
            If GetFilesFromFolder(_FolderPath, "*.*").Count > 0 Then Return True

            'check folders
            Dim folders As List(Of System.IO.DirectoryInfo) = GetFoldersFromFolder(_FolderPath)

            If folders.Count = 0 Then Return False

            For Each folder As System.IO.DirectoryInfo In folders
                If FolderContainsFilesRecursively(folder.FullName) Then Return True
            Next

            Return False
        Catch ex As Exception
            Throw New Exception
        End Try
    End Function


    ''' <summary>
    ''' Trims the given filename if too long
    ''' </summary>
    ''' <param name="fullFileName">Full name of the file.</param>
    ''' <param name="maxLength">The file name max length.</param>
    Public Shared Function ShortifyFileName(ByVal fullFileName As String, Optional ByVal maxLength As Integer = 100) As String
        'IO.Path.GetFileNameWithoutExtension throws on files with names longer than 259 chars, that's why the string is substring before the extension is got.
        'This happens when the file is located in Desktop or uploaded from the clip board.
        Dim maxPossibleLength = 250
        Dim fileName As String = IO.Path.GetFileNameWithoutExtension(fullFileName)
        Dim extension As String = IO.Path.GetExtension(fullFileName)
        Dim filePath As String = If(fullFileName.Length > maxPossibleLength, New IO.FileInfo(fullFileName.Substring(0, maxPossibleLength)).DirectoryName, New IO.FileInfo(fullFileName).DirectoryName)

        ' Only the name before the extension is cut. The folder and extension are kept, so the
        ' result can be longer than maxLength. For example, a 120-character name with ".pdf"
        ' becomes its first 100 characters plus ".pdf". Names within the limit come back
        ' unchanged.
        If fileName.Length > maxLength Then
            fileName = fileName.Substring(0, maxLength)
            ' The path is rebuilt with a backslash separator.
            fullFileName = filePath & "\" & fileName & extension
        End If

        Return fullFileName
    End Function
End Class
