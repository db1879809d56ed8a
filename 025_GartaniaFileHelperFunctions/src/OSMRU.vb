Imports System.IO
Imports System.Runtime.InteropServices
''' <summary>
''' Builds recent-file lists from the shortcuts in the user's Recent folder. Each entry has the
''' form "folder|name|extension".
''' </summary>
Public Class OSMRU
    Public Class OSMRUFileInfo
        Public FileGeneralInfo As FileInfo
        Public FileInfoString As String = ""
        ''' <summary>
        ''' GetMRUList2 never sets these times, so they keep their construction time there.
        ''' </summary>
        Public LastModifiedTime As Date = Date.Now
        Public LastAccessTime As Date = Date.Now

    End Class
    ''' <summary>
    ''' Returns every local, non-UNC shortcut target, with the most recently modified target
    ''' first and ties broken by last access.
    ''' </summary>
    Public Shared Function GetMRUList() As List(Of String)
        Dim fileInfoList As New List(Of OSMRUFileInfo)
        Try

            Dim RecentFolder As String = System.Environment.
                       GetFolderPath(Environment.SpecialFolder.Recent).Trim
            ' An empty folder path leaves the list empty instead of scanning the current
            ' directory.
            If RecentFolder <> "" Then

                Dim filePaths As String() =
                    Directory.GetFileSystemEntries(RecentFolder)

                ' We go through and find real file names by getting
                ' each shortcuts and reading it...

                For Each filePath In filePaths
                    ' See if this is a .lnk file
                    If IO.File.GetAttributes(filePath) <> FileAttributes.Directory Then
                        Dim realFilePath As String = ""
                        Try
                            realFilePath = FileShortcut.GetShortcutTargetFile(filePath)
                        Catch ex As Exception
                            Continue For
                        End Try

                        If Not String.IsNullOrEmpty(realFilePath) Then
                            ' '?' cannot appear in a Windows file name, so such paths are
                            ' dropped.
                            If Not realFilePath.Contains("?") Then
                                ' UNC paths are dropped so that no network access happens
                                ' while reading their timestamps.
                                If Not realFilePath.StartsWith("\\") Then ' ignore the network path
                                    Try

                                        ' Get actual file info
                                        Dim mruFileInfo As New OSMRUFileInfo
                                        ' An invalid path throws here and the entry is
                                        ' skipped. A target that no longer exists does not
                                        ' throw. It reports the earliest file time, so it
                                        ' sorts last.
                                        mruFileInfo.FileGeneralInfo = New FileInfo(realFilePath)
                                        mruFileInfo.FileGeneralInfo.Refresh()
                                        ' For example, "C:\docs\report.docx" becomes
                                        ' "C:\docs|report.docx|.docx".
                                        mruFileInfo.FileInfoString =
                                            System.IO.Path.GetDirectoryName(mruFileInfo.FileGeneralInfo.FullName) & "|" &
                                            mruFileInfo.FileGeneralInfo.Name & "|" &
                                            mruFileInfo.FileGeneralInfo.Extension


                                        mruFileInfo.LastModifiedTime = mruFileInfo.FileGeneralInfo.LastWriteTime
                                        mruFileInfo.LastAccessTime = mruFileInfo.FileGeneralInfo.LastAccessTime
                                        fileInfoList.Add(mruFileInfo)
                                    Catch ex As Exception
                                        ' skip file if a problem occurs do not display it in list
                                    End Try
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            Return (From o As OSMRUFileInfo In fileInfoList
                   Order By o.LastModifiedTime Descending,
                            o.LastAccessTime Descending Select o.FileInfoString).ToList
        Catch ex As Exception
            ' If anything fails part-way, the entries collected so far are returned in folder
            ' order, unsorted.
            Return (From o As OSMRUFileInfo In fileInfoList Select o.FileInfoString).ToList
        End Try
    End Function

    ''' <summary>
    ''' Orders entries by the shortcut's own write time, not the target's, and never checks that
    ''' the target exists.
    ''' </summary>
    Public Shared Function GetMRUList2(maxCount As Integer) As List(Of String)
        Dim fileInfoList As New List(Of OSMRUFileInfo)
        Try
            ' An empty Recent path makes DirectoryInfo throw, and the outer Catch returns an
            ' empty list.
            Dim RecentFolderFiles As IEnumerable(Of FileInfo) = New DirectoryInfo(System.Environment.GetFolderPath(Environment.SpecialFolder.Recent)).GetFiles("*.lnk")
            Dim last5Folders As IEnumerable(Of FileInfo) =
              (From FolderInfo As FileInfo In RecentFolderFiles Order By FolderInfo.LastWriteTime Descending Select FolderInfo)
            ' Count holds the number of accepted entries, so with maxCount = 5 the loop stops
            ' after the fifth accepted entry. With maxCount of 0 or less, it stops after the
            ' first shortcut that reaches the check.
            Dim Count As Integer = 0
            For Each i As FileInfo In last5Folders
                Try
                    Dim recentFileName As String = ResolveShortcut(i.FullName)
                    If String.IsNullOrEmpty(recentFileName) Then Continue For
                    If recentFileName.Contains("?") Then Continue For
                    If recentFileName.StartsWith("\\") Then Continue For
                    ' Treats a path as a file only when a dot appears in its last seven
                    ' characters. For example, "C:\docs\report.docx" passes and
                    ' "C:\Users\me\Desktop" is skipped.
                    If recentFileName.Substring(Math.Max(0, recentFileName.Length - 7)).Contains(".") Then
                        Count += 1
                        Dim mruFileInfo As New OSMRUFileInfo
                        mruFileInfo.FileInfoString = System.IO.Path.GetDirectoryName(recentFileName) & "|" & System.IO.Path.GetFileName(recentFileName) & "|" & System.IO.Path.GetExtension(recentFileName)
                        fileInfoList.Add(mruFileInfo)
                    End If
                    If Count >= maxCount Then Exit For
                Catch ex As Exception
                End Try
            Next
            Return (From o As OSMRUFileInfo In fileInfoList Select o.FileInfoString).ToList
        Catch ex As Exception
            Return (From o As OSMRUFileInfo In fileInfoList Select o.FileInfoString).ToList
        End Try
    End Function


    '''<summary>
    ''' Find the target of a windows shortcut .lnk file
    ''' </summary>
    Public Shared Function ResolveShortcut(strPath As String) As String

        ' This is the same parsing as FileShortcut.GetShortcutTargetFile, except that it does
        ' not require the .lnk name. Any failure gives an empty string.
        Try
            ' check that the shortcut exists         
            If Not IO.File.Exists(strPath) Then Return String.Empty

            Dim fileBytes() As Byte = IO.File.ReadAllBytes(strPath)
            ' validate shortcut file size and the ShellLinkHeader size field   

            If fileBytes.Length < &H4C Then Return String.Empty
            If fileBytes(&H0) <> &H4C OrElse
                fileBytes(&H1) <> &H0 OrElse
                fileBytes(&H2) <> &H0 OrElse
                fileBytes(&H3) <> &H0 Then Return String.Empty

            ' examine the ShellLinkDataFlags to determine if they shortcut         
            ' file specified the LinkTargetIDList and/or LinkInfo entries         

            Dim linkFlags As UInt32 = BitConverter.ToUInt32(fileBytes, &H14)
            Dim hasLinkTargetIDList As Boolean = (linkFlags And &H1L) <> 0L
            Dim hasLinkInfo As Boolean = (linkFlags And &H2L) <> 0L

            ' The format of the Shell Link Header is clearly documented 
            ' http://msdn.microsoft.com/en-us/library/dd871305(PROT.10).aspx 

            ' Skip the Shell Link Header (76 bytes)     
            ' skip LinkTargetIDList (the ID is prepended with the length of the list) 

            Dim fieldIndex As Integer = &H4C

            If hasLinkTargetIDList Then
                If fieldIndex + &H2 > fileBytes.Length Then Return String.Empty
                Dim idListLength As UInt16 = BitConverter.ToUInt16(fileBytes, fieldIndex)
                ' For example, an ID list size of 0x20 moves the index to 0x4C + 2 + 0x20 =
                ' 0x6E.
                fieldIndex += (&H2I + idListLength)        '(2 + idlistLength)     
            End If

            ' Read the LinkInfo section to get to the target path  
            ' Good info at http://forensicswiki.org/wiki/LNK    

            If hasLinkInfo Then

                If fieldIndex + 4 > fileBytes.Length Then Return String.Empty

                Dim linkInfoStart As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex)
                Dim linkInfoSize As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex + 4)
                Dim linkInfoFlags As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex + 8)

                ' Only continue when the VolumeID and LocalBasePath are specified      

                If (linkInfoFlags And &H1L) = 0L Then Return String.Empty

                ' The path starts at this offset from the LinkInfo block start and ends at the
                ' next NUL byte, or at the end of the file if there is none.
                Dim localBasePathOffset As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex + &H10)
                ' a null-terminated string following linkInfoStart + LocalBasePathOffset      

                Dim localBasePathStart As Integer = fieldIndex + CInt(localBasePathOffset)

                ' find the next NUL byte (\0) following the LocalBasePath string.       

                Dim localBasePathEnd As Integer = localBasePathStart

                While localBasePathEnd < fileBytes.Length AndAlso fileBytes(localBasePathEnd) <> 0
                    localBasePathEnd += 1
                End While

                Dim localBasePath As String = System.Text.Encoding.Default.GetString(fileBytes, localBasePathStart, localBasePathEnd - localBasePathStart)

                Return localBasePath
            End If

            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
