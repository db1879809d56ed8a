
Namespace Global.GartaNia.Scrypt

    ''' <summary>
    ''' Hashes a text with the scrypt key derivation (RFC 7914) and checks a text against such a
    ''' hash. A hash is one line: "$s2$N$r$p$salt$key", salt and key in Base64. Encode makes a new
    ''' random salt each time, so two hashes of one text differ; Compare reads N, r, p and the salt
    ''' back from the hash. Written from its callers (the users' passwords and the signed document
    ''' links); the algorithm is the published one.
    ''' </summary>
    Public Class ScryptEncoder

        Private Const PREFIX As String = "$s2$"
        Private Const KEY_LENGTH As Integer = 32
        Private Const SALT_LENGTH As Integer = 32

        Private ReadOnly _IterationCount As Integer
        Private ReadOnly _BlockSize As Integer
        Private ReadOnly _ThreadCount As Integer

        Public Sub New()
            Me.New(16384, 8, 1)
        End Sub

        ''' <param name="iterationCount">N, a power of two greater than 1.</param>
        ''' <param name="blockSize">r.</param>
        ''' <param name="threadCount">p.</param>
        Public Sub New(iterationCount As Integer, blockSize As Integer, threadCount As Integer)
            If iterationCount < 2 OrElse (iterationCount And (iterationCount - 1)) <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(iterationCount))
            If blockSize < 1 Then Throw New ArgumentOutOfRangeException(NameOf(blockSize))
            If threadCount < 1 Then Throw New ArgumentOutOfRangeException(NameOf(threadCount))
            _IterationCount = iterationCount
            _BlockSize = blockSize
            _ThreadCount = threadCount
        End Sub

        Public Function Encode(text As String) As String
            If text Is Nothing Then Throw New ArgumentNullException(NameOf(text))
            Dim salt(SALT_LENGTH - 1) As Byte
            Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
                rng.GetBytes(salt)
            End Using
            Dim key As Byte() = DeriveKey(System.Text.Encoding.UTF8.GetBytes(text), salt, _IterationCount, _BlockSize, _ThreadCount, KEY_LENGTH)
            Return String.Concat(PREFIX, _IterationCount, "$", _BlockSize, "$", _ThreadCount, "$", System.Convert.ToBase64String(salt), "$", System.Convert.ToBase64String(key))
        End Function

        ''' <summary>
        ''' True when hashedText is a hash Encode made of text. A hash in another form gives False.
        ''' </summary>
        Public Function Compare(text As String, hashedText As String) As Boolean
            If text Is Nothing OrElse String.IsNullOrEmpty(hashedText) OrElse Not hashedText.StartsWith(PREFIX) Then Return False
            Dim parts As String() = hashedText.Substring(PREFIX.Length).Split("$"c)
            If parts.Length <> 5 Then Return False
            Dim n, r, p As Integer
            If Not Integer.TryParse(parts(0), n) OrElse Not Integer.TryParse(parts(1), r) OrElse Not Integer.TryParse(parts(2), p) Then Return False
            If n < 2 OrElse (n And (n - 1)) <> 0 OrElse r < 1 OrElse p < 1 Then Return False
            Dim salt, expected As Byte()
            Try
                salt = System.Convert.FromBase64String(parts(3))
                expected = System.Convert.FromBase64String(parts(4))
            Catch ex As FormatException
                Return False
            End Try
            If expected.Length = 0 OrElse salt.Length < 8 Then Return False
            Dim actual As Byte() = DeriveKey(System.Text.Encoding.UTF8.GetBytes(text), salt, n, r, p, expected.Length)
            ' Every byte is compared, so the time taken does not tell where a difference lies.
            Dim diff As Integer = 0
            For i As Integer = 0 To expected.Length - 1
                diff = diff Or (CInt(expected(i)) Xor CInt(actual(i)))
            Next
            Return diff = 0
        End Function

#Region "scrypt (RFC 7914)"

        Private Shared Function DeriveKey(password As Byte(), salt As Byte(), n As Integer, r As Integer, p As Integer, length As Integer) As Byte()
            Dim blockLength As Integer = 128 * r
            Dim b As Byte() = Pbkdf2Sha256(password, salt, p * blockLength)
            Dim x(32 * r - 1) As UInteger
            Dim v(32 * r * n - 1) As UInteger
            Dim scratch(32 * r - 1) As UInteger
            For i As Integer = 0 To p - 1
                For k As Integer = 0 To 32 * r - 1
                    x(k) = BitConverter.ToUInt32(b, i * blockLength + k * 4)
                Next
                RoMix(x, v, scratch, n, r)
                For k As Integer = 0 To 32 * r - 1
                    Dim bytes As Byte() = BitConverter.GetBytes(x(k))
                    Buffer.BlockCopy(bytes, 0, b, i * blockLength + k * 4, 4)
                Next
            Next
            Return Pbkdf2Sha256(password, b, length)
        End Function

        Private Shared Sub RoMix(x As UInteger(), v As UInteger(), scratch As UInteger(), n As Integer, r As Integer)
            Dim words As Integer = 32 * r
            For i As Integer = 0 To n - 1
                Array.Copy(x, 0, v, i * words, words)
                BlockMix(x, scratch, r)
            Next
            For i As Integer = 0 To n - 1
                Dim j As Integer = CInt(x((2 * r - 1) * 16) And CUInt(n - 1))
                For k As Integer = 0 To words - 1
                    x(k) = x(k) Xor v(j * words + k)
                Next
                BlockMix(x, scratch, r)
            Next
        End Sub

        Private Shared Sub BlockMix(b As UInteger(), y As UInteger(), r As Integer)
            Dim t(15) As UInteger
            Array.Copy(b, (2 * r - 1) * 16, t, 0, 16)
            For i As Integer = 0 To 2 * r - 1
                For k As Integer = 0 To 15
                    t(k) = t(k) Xor b(i * 16 + k)
                Next
                Salsa208(t)
                ' Even blocks go to the first half, odd blocks to the second.
                Dim target As Integer = If(i Mod 2 = 0, (i \ 2) * 16, (r + i \ 2) * 16)
                Array.Copy(t, 0, y, target, 16)
            Next
            Array.Copy(y, 0, b, 0, 32 * r)
        End Sub

        Private Shared Function Rotl(a As UInteger, count As Integer) As UInteger
            Return (a << count) Or (a >> (32 - count))
        End Function

        Private Shared Sub Salsa208(b As UInteger())
            Dim x(15) As UInteger
            Array.Copy(b, x, 16)
            For i As Integer = 0 To 3
                x(4) = x(4) Xor Rotl(Add(x(0), x(12)), 7) : x(8) = x(8) Xor Rotl(Add(x(4), x(0)), 9)
                x(12) = x(12) Xor Rotl(Add(x(8), x(4)), 13) : x(0) = x(0) Xor Rotl(Add(x(12), x(8)), 18)
                x(9) = x(9) Xor Rotl(Add(x(5), x(1)), 7) : x(13) = x(13) Xor Rotl(Add(x(9), x(5)), 9)
                x(1) = x(1) Xor Rotl(Add(x(13), x(9)), 13) : x(5) = x(5) Xor Rotl(Add(x(1), x(13)), 18)
                x(14) = x(14) Xor Rotl(Add(x(10), x(6)), 7) : x(2) = x(2) Xor Rotl(Add(x(14), x(10)), 9)
                x(6) = x(6) Xor Rotl(Add(x(2), x(14)), 13) : x(10) = x(10) Xor Rotl(Add(x(6), x(2)), 18)
                x(3) = x(3) Xor Rotl(Add(x(15), x(11)), 7) : x(7) = x(7) Xor Rotl(Add(x(3), x(15)), 9)
                x(11) = x(11) Xor Rotl(Add(x(7), x(3)), 13) : x(15) = x(15) Xor Rotl(Add(x(11), x(7)), 18)
                x(1) = x(1) Xor Rotl(Add(x(0), x(3)), 7) : x(2) = x(2) Xor Rotl(Add(x(1), x(0)), 9)
                x(3) = x(3) Xor Rotl(Add(x(2), x(1)), 13) : x(0) = x(0) Xor Rotl(Add(x(3), x(2)), 18)
                x(6) = x(6) Xor Rotl(Add(x(5), x(4)), 7) : x(7) = x(7) Xor Rotl(Add(x(6), x(5)), 9)
                x(4) = x(4) Xor Rotl(Add(x(7), x(6)), 13) : x(5) = x(5) Xor Rotl(Add(x(4), x(7)), 18)
                x(11) = x(11) Xor Rotl(Add(x(10), x(9)), 7) : x(8) = x(8) Xor Rotl(Add(x(11), x(10)), 9)
                x(9) = x(9) Xor Rotl(Add(x(8), x(11)), 13) : x(10) = x(10) Xor Rotl(Add(x(9), x(8)), 18)
                x(12) = x(12) Xor Rotl(Add(x(15), x(14)), 7) : x(13) = x(13) Xor Rotl(Add(x(12), x(15)), 9)
                x(14) = x(14) Xor Rotl(Add(x(13), x(12)), 13) : x(15) = x(15) Xor Rotl(Add(x(14), x(13)), 18)
            Next
            For i As Integer = 0 To 15
                b(i) = Add(b(i), x(i))
            Next
        End Sub

        ''' <summary>Addition modulo 2^32, without the overflow check.</summary>
        Private Shared Function Add(a As UInteger, b As UInteger) As UInteger
            Return CUInt((CULng(a) + CULng(b)) And &HFFFFFFFFUL)
        End Function

        Private Shared Function Pbkdf2Sha256(password As Byte(), salt As Byte(), length As Integer) As Byte()
            Using kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt, 1, System.Security.Cryptography.HashAlgorithmName.SHA256)
                Return kdf.GetBytes(length)
            End Using
        End Function

#End Region

    End Class

End Namespace
