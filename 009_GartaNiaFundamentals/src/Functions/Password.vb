' Reversibly encrypts strings with TripleDES in ECB mode, using the MD5 hash of the ASCII bytes of
' KEY_ENCRYPT as the key. EncryptData turns the UTF-16 text into Base64 and appends END_TAG;
' DecryptData strips the tag, decodes the Base64 and hands the bytes to the private overload,
' which derives the same key. Both public methods use the tag to tell encrypted text from plain
' text, so encrypting twice, or decrypting plain text, returns the input unchanged.
Imports System.Security.Cryptography
Imports System.Text

Namespace Functions

    Public Class Password

        Public Const KEY_ENCRYPT As String = "<ENCRYPTION_KEY>"
        ''' <summary>
        ''' END_TAG mixes "@" with NUL characters, which Base64 output never contains, so the tag
        ''' cannot occur inside the encoded part.
        ''' </summary>
        Public Const END_TAG As String = "@" & ChrW(0) & "@" & ChrW(0) & "@" & ChrW(0) & "@"

        Public Shared Function EncryptData(strForEncrypt As String) As String
            If strForEncrypt.EndsWith(END_TAG) Then
                ' Already encrypted..
                Return strForEncrypt
            End If

            Try
                Dim bytes As Byte() = System.Text.Encoding.Unicode.GetBytes(strForEncrypt)
                Dim TDES As New TripleDESCryptoServiceProvider
                Dim hashMD5 As New MD5CryptoServiceProvider
                ' The 16-byte MD5 digest is a valid TripleDES key length, and the provider's
                ' default padding lets text of any length be encrypted; any failure returns an
                ' empty string instead of throwing.
                TDES.Key = hashMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(KEY_ENCRYPT.ToCharArray))
                TDES.Mode = CipherMode.ECB
                Dim cryptByte As Byte() = TDES.CreateEncryptor().TransformFinalBlock(bytes, 0, bytes.Length)
                Dim unicode As New System.Text.UnicodeEncoding()
                Return System.Convert.ToBase64String(cryptByte) & END_TAG
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Public Shared Function DecryptData(cryptString As String) As String
            If String.IsNullOrEmpty(cryptString) Then
                Return String.Empty
            End If

            If Not cryptString.EndsWith(END_TAG) Then
                ' Not encrypted
                Return cryptString
            End If

            ' LastIndexOf finds the trailing tag, since EndsWith confirmed it sits at the end; bad
            ' Base64 or a wrong key yields an empty string.
            Dim tagIndex As Integer = cryptString.LastIndexOf(END_TAG)
            cryptString = cryptString.Remove(tagIndex, END_TAG.Length)

            Try
                Return DecryptData(System.Convert.FromBase64String(cryptString), KEY_ENCRYPT)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        Private Shared Function DecryptData(bytes() As Byte, key As String) As String
            Try
                Dim decryptByte As Byte()
                Dim TDES As New TripleDESCryptoServiceProvider
                Dim hashMD5 As New MD5CryptoServiceProvider
                TDES.Key = hashMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(key))
                TDES.Mode = CipherMode.ECB
                decryptByte = TDES.CreateDecryptor().TransformFinalBlock(bytes, 0, bytes.Length)
                Dim encode As New System.Text.UnicodeEncoding()
                Return encode.GetString(decryptByte)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

    End Class

End Namespace
