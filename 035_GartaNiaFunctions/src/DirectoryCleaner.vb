Imports System.IO

''' <summary>
''' Yerel (senkron) dizin temizleme araçları: boş klasörleri ağaçtan budayıp siler.
''' Ağ yolları (UNC/NAS) için Async/istemci kullanımı sende; bu modül SENKRON.
''' </summary>
Public NotInheritable Class DirectoryCleaner
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 1) Kökün altını gez, en derindekilerden yukarıya doğru dener.
    ''' 2) Her klasörde, silmeden önce tüm alt klasörleri de dolaşır ve varsa onları
    '''    da WriteProbe/LockProbe kontrollerinden geçirir.
    ''' 3) Kilitli/izinsiz olan varsa KARIŞTIRMAZ—oraya inmez.
    ''' </summary>
    ''' <returns>Silinen klasör sayısı</returns>
    Public Shared Function PruneEmptyFoldersInHierarhy(rootPath As String) As Integer
        ' Null, blank or missing roots give 0. The root itself is also checked and counted if it
        ' ends up empty.
        If String.IsNullOrWhiteSpace(rootPath) OrElse Not Directory.Exists(rootPath) Then Return 0
        Dim deleted As Integer = 0
        PruneRecursive(rootPath, deleted)
        Return deleted
    End Function

    Private Shared Sub PruneRecursive(current As String, ByRef deleted As Integer)
        ' Önce alt klasörler
        For Each d In SafeEnumerateDirectories(current)
            ' Children are handled first, so a folder whose only entries were empty subfolders is
            ' empty by the time it is checked itself.
            PruneRecursive(d, deleted)
        Next
        ' Bisküvi: Uğraşmadan önce bu klasörde takılı kalmış ~$ kilitlerini (eski ise) sök
        TryDeleteStaleOfficeLocks(current, 30)

        ' O anki klasör, içi (içinden geçilen tüm alt klasörler dahil) tamamen başka dosya içermiyorsa 
        If Not HasOfficeLockFiles(current) AndAlso IsFolderReallyEmpty(current) Then
            'Silmek için akıllı denemeleme yolu
            If DeleteFolderTwoStage(current) Then deleted += 1
        End If

    End Sub

    Private Shared Function DeleteFolderTwoStage(pathStr As String) As Boolean
        Try
            ' The non-recursive overload throws unless the folder is empty, so this first attempt
            ' can only remove a folder that is still empty at this moment.
            Directory.Delete(pathStr)
            Return True
        Catch
            Return TryDeleteFolderHard(pathStr)
        End Try
    End Function

    Private Shared Function TryDeleteFolderHard(pathStr As String) As Boolean
        ' Denemeler için hard sleme konmalı Çünkü IO bırakilmis olsa bile OS yeni sayfalama Taslagi, yapıyor
        ' yada continuous streem ise IO birak deyince buna uymuyor çünkü tüm veri akışı- inter Packets- bitmiş
        ' olmayabiliyor. Bu yüzden Hard sleme yapmak gerek

        For i = 1 To 6
            Try
                NormalizeAttributes(pathStr)
                ' Throwing this type sends the failure to the sleep-and-retry branch below instead
                ' of the catch-all that gives up. The check creates and deletes a probe file
                ' inside the folder itself.
                If Not CanWriteInto(pathStr) Then Throw New UnauthorizedAccessException("Folder is locked or write-protected.")
                ' Sadece izinlerin onaylanmasını beklemek yeterli olmayabilir; birkac kere sleme konmalı

                Directory.Delete(pathStr)
                Return True
            Catch ex As UnauthorizedAccessException
                ' Six attempts with 500 ms after each failure, the last included, add up to at
                ' most about 3 seconds of sleeping per folder.
                Threading.Thread.Sleep(500)
            Catch ex As IOException
                Threading.Thread.Sleep(500)
            Catch
                ' Any other exception type ends the retries at once with no further attempts.
                Return False
            End Try
        Next
        Return False
    End Function

    Private Shared Function HasOfficeLockFiles(dir As String) As Boolean
        Try
            Return Directory.EnumerateFiles(dir, "~$*", SearchOption.TopDirectoryOnly).Any()
        Catch
            Return False
        End Try
    End Function

    Private Shared Function TryDeleteStaleOfficeLocks(dir As String, Optional minutesThreshold As Integer = 30) As Integer
        Dim cleaned = 0
        Dim limit = Date.Now.AddMinutes(-minutesThreshold)

        For Each f In SafeEnumerateFiles(dir, "~$*")
            Try
                Dim fi As New FileInfo(f)
                ' With the 30-minute threshold, a lock file last written 45 minutes ago qualifies
                ' and one written 10 minutes ago does not. Both times are local.
                If fi.LastWriteTime <= limit Then
                    ' The exclusive open fails while another process holds the file, so lock files
                    ' of documents still open are kept.
                    If CanOpenExclusively(f) Then
                        IO.File.SetAttributes(f, FileAttributes.Normal)
                        IO.File.Delete(f)
                        cleaned += 1
                    End If
                End If
            Catch
            End Try
        Next
        Return cleaned
    End Function

    Private Shared Function CanOpenExclusively(pathStr As String) As Boolean
        Try
            Using fs As New FileStream(pathStr, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function
    Private Shared Function IsFolderReallyEmpty(pathStr As String) As Boolean
        Try
            Return Not Directory.EnumerateFileSystemEntries(pathStr).Any()
        Catch
            Return False ' İçine itiraz eden klasöre dokunma
        End Try
    End Function

    ''' Kökte ve alt ağaçta salt-okunur vb. bir bayrak varsa böyle bir klasor silinemeyeceğine göre
    ''' Kökte ve alt ağaçta salt-okunur bayrakları kaldır; başarısızları yut.
    Private Shared Sub NormalizeAttributes(rootStr As String)
        For Each filePath In SafeEnumerateFilesRecursive(rootStr)
            Try
                IO.File.SetAttributes(filePath, FileAttributes.Normal)
            Catch
            End Try
        Next
        For Each dir As String In SafeEnumerateDirectoriesRecursive(rootStr)
            Try
                Dim dirInfo As New DirectoryInfo(dir)
                ' Assigning only Directory also clears read-only, hidden and system flags.
                dirInfo.Attributes = FileAttributes.Directory
            Catch
            End Try
        Next
        Try
            Dim rootInfo As New DirectoryInfo(rootStr)
            rootInfo.Attributes = FileAttributes.Directory
        Catch
        End Try
    End Sub

    ''' Küçük bir probe dosyası yaratıp siler. Başarı = yazım imtiyazı var.
    Private Shared Function CanWriteInto(pathStr As String) As Boolean
        ' Because of CreateNew, an existing file with this name makes the folder look unwritable.
        Dim probe = System.IO.Path.Combine(pathStr, "__dn_probe__.tmp")
        Try
            Using fs As New FileStream(probe, FileMode.CreateNew, FileAccess.Write, FileShare.None)
                fs.Write(New Byte(0) {}, 0, 1)
            End Using
            IO.File.Delete(probe)
            Return True
        Catch
            Return False
        End Try
    End Function


#Region "SAFE iterators"
    Private Shared Iterator Function SafeEnumerateFiles(dir As String, pattern As String) As IEnumerable(Of String)
        ' An error during enumeration ends the sequence quietly, and entries already yielded still
        ' count.
        Try
            For Each f In Directory.EnumerateFiles(dir, pattern, SearchOption.TopDirectoryOnly)
                Yield f
            Next
        Catch
        End Try
    End Function

    Private Shared Iterator Function SafeEnumerateFilesRecursive(rootStr As String) As IEnumerable(Of String)
        Dim st As New Stack(Of String)()
        st.Push(rootStr)
        Do While st.Count > 0
            Dim curr = st.Pop()
            ' Starting from empty sequences means an unlistable folder is skipped instead of
            ' ending the walk.
            Dim files As IEnumerable(Of String) = Array.Empty(Of String)()
            Dim dirs As IEnumerable(Of String) = Array.Empty(Of String)()
            Try
                files = Directory.EnumerateFiles(curr)
            Catch
            End Try
            For Each f In files
                Yield f
            Next
            Try
                dirs = Directory.EnumerateDirectories(curr)
            Catch
            End Try
            For Each d In dirs
                st.Push(d)
            Next
        Loop
    End Function

    Private Shared Iterator Function SafeEnumerateDirectoriesRecursive(rootStr As String) As IEnumerable(Of String)
        Dim st As New Stack(Of String)()
        st.Push(rootStr)
        Do While st.Count > 0
            Dim curr = st.Pop()
            Dim dirs As IEnumerable(Of String) = Array.Empty(Of String)()
            Try
                dirs = Directory.EnumerateDirectories(curr)
            Catch
            End Try
            For Each d In dirs
                Yield d
                st.Push(d)
            Next
        Loop
    End Function

    Private Shared Iterator Function SafeEnumerateDirectories(pathStr As String) As IEnumerable(Of String)
        Try
            For Each d In Directory.EnumerateDirectories(pathStr)
                Yield d
            Next
        Catch
        End Try
    End Function
#End Region

End Class
