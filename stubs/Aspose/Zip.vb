' Stand-in for Aspose.Zip (the archive library): Archive create/save/extract/enumerate as the GartaNia
' parts call them, handed on to System.IO.Compression (ZipArchive). The archive comment is written into
' the zip's end-of-central-directory record.

Namespace Aspose.Zip

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Zip", licenseName)
        End Sub
    End Class

    Public Class Archive
        Implements IDisposable

        Private ReadOnly _Source As IO.Compression.ZipArchive
        Private ReadOnly _Pending As New List(Of Tuple(Of String, Func(Of Stream), Boolean))

        Public Sub New()
        End Sub

        Public Sub New(sourceStream As Stream)
            _Source = New IO.Compression.ZipArchive(sourceStream, IO.Compression.ZipArchiveMode.Read, True)
        End Sub

        Public ReadOnly Property Entries As List(Of StandIn.ArchiveEntry)
            Get
                If _Source Is Nothing Then Return _Pending.Select(Function(p) New StandIn.ArchiveEntry(p.Item1, False, 0UL)).ToList()
                Return _Source.Entries.Select(Function(e) New StandIn.ArchiveEntry(e.FullName, e.FullName.EndsWith("/") AndAlso e.Length = 0, CULng(e.Length))).ToList()
            End Get
        End Property

        Public Sub CreateEntry(name As String, source As Stream)
            _Pending.Add(Tuple.Create(Of String, Func(Of Stream), Boolean)(name, Function() source, False))
        End Sub

        ''' <summary>Adds every file under the folder; with includeRootDirectory the folder's own name leads each path.</summary>
        Public Sub CreateEntries(sourceDirectory As String, includeRootDirectory As Boolean)
            Dim root = New DirectoryInfo(sourceDirectory)
            For Each f In root.GetFiles("*", SearchOption.AllDirectories)
                Dim relative = f.FullName.Substring(root.FullName.TrimEnd(Path.DirectorySeparatorChar).Length + 1).Replace(Path.DirectorySeparatorChar, "/"c)
                If includeRootDirectory Then relative = root.Name & "/" & relative
                Dim fullName = f.FullName
                _Pending.Add(Tuple.Create(Of String, Func(Of Stream), Boolean)(relative, Function() File.OpenRead(fullName), True))
            Next
        End Sub

        Public Sub Save(output As Stream, options As Saving.ArchiveSaveOptions)
            Dim encoding = If(options?.Encoding, Text.Encoding.UTF8)
            Using ms As New MemoryStream()
                Using zip As New IO.Compression.ZipArchive(ms, IO.Compression.ZipArchiveMode.Create, True, encoding)
                    For Each item In _Pending
                        Dim entry = zip.CreateEntry(item.Item1, IO.Compression.CompressionLevel.Optimal)
                        Using target = entry.Open()
                            Dim source = item.Item2.Invoke()
                            Try
                                If source.CanSeek Then source.Position = 0
                                source.CopyTo(target)
                            Finally
                                If item.Item3 Then source.Dispose()
                            End Try
                        End Using
                    Next
                End Using
                Dim bytes = ms.ToArray()
                Dim comment = If(String.IsNullOrEmpty(options?.ArchiveComment), New Byte() {}, encoding.GetBytes(options.ArchiveComment))
                If comment.Length > 0 AndAlso comment.Length <= UShort.MaxValue AndAlso bytes.Length >= 22 Then
                    Dim eocd = bytes.Length - 22
                    bytes(eocd + 20) = CByte(comment.Length And &HFF)
                    bytes(eocd + 21) = CByte(comment.Length >> 8)
                    output.Write(bytes, 0, bytes.Length)
                    output.Write(comment, 0, comment.Length)
                Else
                    output.Write(bytes, 0, bytes.Length)
                End If
            End Using
        End Sub

        Public Sub ExtractToDirectory(destinationDirectory As String)
            Directory.CreateDirectory(destinationDirectory)
            Dim root = Path.GetFullPath(destinationDirectory)
            For Each entry In _Source.Entries
                Dim target = Path.GetFullPath(Path.Combine(root, entry.FullName))
                If Not target.StartsWith(root, StringComparison.OrdinalIgnoreCase) Then Throw New IOException("An entry points outside the folder: " & entry.FullName)
                If entry.FullName.EndsWith("/") Then
                    Directory.CreateDirectory(target)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(target))
                    Using source = entry.Open(), fs As New FileStream(target, FileMode.Create, FileAccess.Write)
                        source.CopyTo(fs)
                    End Using
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _Source?.Dispose()
        End Sub
    End Class

End Namespace

Namespace Aspose.Zip.StandIn

    Public Class ArchiveEntry
        Public ReadOnly Property Name As String
        Public ReadOnly Property IsDirectory As Boolean
        Public ReadOnly Property UncompressedSize As ULong
        Friend Sub New(name As String, isDirectory As Boolean, size As ULong)
            Me.Name = name
            Me.IsDirectory = isDirectory
            UncompressedSize = size
        End Sub
    End Class

End Namespace

Namespace Aspose.Zip.Saving

    Public Class ArchiveSaveOptions
        Public Property Encoding As Encoding
        Public Property ArchiveComment As String
    End Class

End Namespace
