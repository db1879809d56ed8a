' Compresses and decompresses byte data with the framework's Deflate or GZip streams. Compress and
' Decompress wrap one of those streams around the output or input and pump the bytes through
' CopyStream. CompressBytes and DeCompressBytes do the same between in-memory streams and take the
' method as a raw byte. StringToByteArray and ByteArrayToString convert text as UTF-16, so text
' can be passed through the byte methods.
Imports System.IO
Imports System.IO.Compression

Namespace Model.Providers.WebService
    Public Class CompressWrapper
        Private Const buffer_size As Integer = 10
        Private Const CHUNKSIZE As Integer = 4096   'How big a chunk to deflate

        ''' <summary>
        ''' Only the values 1 and 2 select a stream; the byte-based methods cast their
        ''' CompressMethod argument to this enum.
        ''' </summary>
        Public Enum eCompressMethod As Byte
            Deflate = 1
            Gzip = 2
        End Enum

        Public Shared Sub Compress(input As Stream, output As Stream, CompressMethod As eCompressMethod)
            Dim Compressor As Stream = Nothing
            Try
                Select Case CompressMethod
                    Case eCompressMethod.Deflate
                        Compressor = New DeflateStream(output, CompressionMode.Compress)
                    Case eCompressMethod.Gzip
                        Compressor = New GZipStream(output, CompressionMode.Compress)
                End Select
                CopyStream(input, Compressor)
            Catch ex As Exception
                Throw ex
            Finally
                ' Closing the compressor writes the final compressed block, so the output is
                ' complete only after this Finally has run. Close also closes the wrapped output
                ' stream.
                If Compressor IsNot Nothing Then
                    Compressor.Close()
                    Compressor = Nothing
                End If
            End Try
        End Sub

        Public Shared Sub Decompress(input As Stream, output As Stream, CompressMethod As eCompressMethod)
            Dim DeCompressor As Stream = Nothing
            Try
                Select Case CompressMethod
                    Case eCompressMethod.Deflate
                        DeCompressor = New DeflateStream(input, CompressionMode.Decompress)
                    Case eCompressMethod.Gzip
                        DeCompressor = New GZipStream(input, CompressionMode.Decompress)
                End Select
                CopyStream(DeCompressor, output)
            Catch ex As Exception
                Throw ex
            Finally
                ' Closing the decompressor also closes the wrapped input stream; the output stream
                ' stays open.
                If DeCompressor IsNot Nothing Then
                    DeCompressor.Close()
                    DeCompressor = Nothing
                End If
            End Try
        End Sub

        Private Shared Sub CopyStream(input As Stream, output As Stream)
            ' An array bound of CHUNKSIZE gives CHUNKSIZE + 1 elements, so each read asks for up
            ' to 4097 bytes.
            Dim buffer As Byte() = New Byte(CHUNKSIZE) {}
            Dim bytesRead As Integer
            Do
                bytesRead = input.Read(buffer, 0, buffer.Length)
                ' A Read that returns 0 marks the end of the input. A short read is fine, because
                ' only bytesRead bytes are written.
                If bytesRead = 0 Then Exit Do
                output.Write(buffer, 0, bytesRead)
            Loop
        End Sub

        Public Shared Function StringToByteArray(text As String) As Byte()
            Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
            ' UnicodeEncoding is UTF-16 little-endian, and GetBytes adds no byte-order mark, so
            ' each char takes two bytes: "AB" becomes 4 bytes.
            Return enc.GetBytes(text)
        End Function

        Public Shared Function ByteArrayToString(bytes As Byte()) As String
            Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding()
            Return enc.GetString(bytes)
        End Function

        Public Shared Function CompressBytes(UnCompressedBytes As Byte(), CompressMethod As Byte) As Byte()
            Dim CompressedBytes As Byte()
            Try
                Dim CompressedStream As New MemoryStream()
                Compress(New MemoryStream(UnCompressedBytes), CompressedStream, CType(CompressMethod, eCompressMethod))
                ' ToArray is used because it still works after the compressor's Close in Compress
                ' has closed this MemoryStream.
                CompressedBytes = CompressedStream.ToArray()
            Catch ex As Exception
                Throw ex
            End Try
            Return CompressedBytes
        End Function

        Public Shared Function DeCompressBytes(CompressedBytes As Byte(), CompressMethod As Byte) As Byte()
            Dim UnCompressedBytes As Byte()
            Try
                Dim UnCompressedStream As New MemoryStream()
                Decompress(New MemoryStream(CompressedBytes), UnCompressedStream, CType(CompressMethod, eCompressMethod))
                ' The output MemoryStream is still open here; only the input stream was closed by
                ' the decompressor.
                UnCompressedBytes = UnCompressedStream.ToArray()
            Catch ex As Exception
                Throw ex
            End Try
            Return UnCompressedBytes
        End Function

    End Class
End Namespace
