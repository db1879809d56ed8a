Imports System.IO
Imports System.Text

Public Class FileShortcut
    ''' <summary>
    ''' Returns the local target path stored in a shortcut, or an empty string when the file is
    ''' missing, isn't .lnk, is malformed or has no local path.
    ''' </summary>
    Public Shared Function GetShortcutTargetFile(ByVal shortcutFilename As String) As String
        Try
            If Not IO.File.Exists(shortcutFilename) Then Return String.Empty
            If Not shortcutFilename.EndsWith(".lnk", StringComparison.OrdinalIgnoreCase) Then Return String.Empty

            Dim fileBytes() As Byte = IO.File.ReadAllBytes(shortcutFilename)

            ' Validate shortcut file size and the ShellLinkHeader size field
            If fileBytes.Length < &H4C Then Return String.Empty
            ' The first four bytes are the little-endian header size, which must be 0x4C.
            If fileBytes(&H0) <> &H4C OrElse
               fileBytes(&H1) <> &H0 OrElse
               fileBytes(&H2) <> &H0 OrElse
               fileBytes(&H3) <> &H0 Then Return String.Empty

            ' Examine the ShellLinkDataFlags to determine if they shortcut file specified the LinkTargetIDList and/or LinkInfo entries
            Dim linkFlags As UInt32 = BitConverter.ToUInt32(fileBytes, &H14)
            ' The link flags sit at offset 0x14. Bit 0 means an ID list follows the header,
            ' and bit 1 means a LinkInfo block follows.
            Dim hasLinkTargetIDList As Boolean = (linkFlags And &H1L) <> 0L
            Dim hasLinkInfo As Boolean = (linkFlags And &H2L) <> 0L

            ' The format of the Shell Link Header is clearly documented
            ' http://msdn.microsoft.com/en-us/library/dd871305(PROT.10).aspx
            ' Skip the Shell Link Header (76 bytes)
            Dim fieldIndex As Integer = &H4C

            ' Skip LinkTargetIDList (the ID is prefixed with a length field that dictates how many bytes we skip)
            If hasLinkTargetIDList Then
                If fieldIndex + &H2 > fileBytes.Length Then Return String.Empty
                Dim idListLength As UInt16 = BitConverter.ToUInt16(fileBytes, fieldIndex)
                ' The size field does not count its own two bytes. For example, a size of 0x14
                ' moves the index from 0x4C to 0x62.
                fieldIndex += (&H2I + idListLength)
            End If

            ' Read the LinkInfo section to get to the target path
            ' More info at http://forensicswiki.org/wiki/LNK
            If hasLinkInfo Then
                If fieldIndex + 4 > fileBytes.Length Then Return String.Empty

                Dim linkInfoStart As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex)
                ' Reads past the end of the array throw. The outer Catch then turns them into
                ' an empty result.
                Dim linkInfoFlags As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex + 8)

                ' Only continue when the VolumeID and LocalBasePath are specified
                If (linkInfoFlags And &H1L) = 0L Then Return String.Empty

                Dim localBasePathOffset As UInt32 = BitConverter.ToUInt32(fileBytes, fieldIndex + &H10)
                ' The offset is relative to the start of the LinkInfo block, not the start of
                ' the file.
                Dim localBasePathStart As Integer = fieldIndex + CInt(localBasePathOffset)
                Dim localBasePathEnd As Integer = localBasePathStart

                'Find the next NUL byte (\0) following the LocalBasePath string
                While localBasePathEnd < fileBytes.Length AndAlso fileBytes(localBasePathEnd) <> 0
                    localBasePathEnd += 1
                End While
                ' Encoding.Default is the ANSI code page on .NET Framework and UTF-8 on .NET
                ' Core, so non-ASCII paths decode differently depending on the runtime.
                ' Without a NUL byte, the string runs to the end of the file.
                Dim localBasePath As String = Encoding.Default.GetString(fileBytes, localBasePathStart, localBasePathEnd - localBasePathStart)
                Return localBasePath
            End If

            ' Shortcuts that carry only an ID list, such as virtual shell items, give no path.
            Return String.Empty
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
