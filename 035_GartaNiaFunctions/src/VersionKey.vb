' Builds version keys from customer data and a version string. GenerateVersionKey joins the
' customer name, the database name and the first three version parts with a fixed divider, then
' hashes the result with MD5. GenerateVersionKey2 passes the customer number and version, joined
' without a divider, to Password.EncryptData.
Imports System.Security.Cryptography
Imports System.Text
Imports GartaNia.Fundamentals.Functions

Public Class VersionKey

    Private Const DIVIDER = "<VERSION_KEY_DIVIDER>"

    Private Shared Function StringToByteArrayUnicode(ByVal str As String) As Byte()
        Dim enc As UnicodeEncoding = New UnicodeEncoding
        Return enc.GetBytes(str)
    End Function

    ''' <summary>
    ''' The hash of the UTF-16 bytes is written as each byte's decimal value with no padding or
    ''' separator; for example, bytes 7 and 200 give "7200", so the key's length varies.
    ''' </summary>
    Private Shared Function EncryptToMD5(ByVal str As String) As String
        Dim p1 As New MD5CryptoServiceProvider
        Dim byteHashedString() As Byte
        Dim EncryptString As New StringBuilder
        byteHashedString = p1.ComputeHash(StringToByteArrayUnicode(str))
        For Each ch As Byte In byteHashedString
            EncryptString.Append(ch)
        Next
        Return EncryptString.ToString()
    End Function

    Public Shared Function TakeVersionPart(versionName As String, Optional firstNPart As Integer = 3, Optional delimiter As Char = "."c) As String

        If Not versionName.Contains(delimiter) Then
            Return versionName
        Else

            versionName = versionName.Trim(delimiter)
            Dim versionParts As String() = versionName.Split(delimiter)

            Dim resultVersion As String = ""
            For counter As Integer = 1 To Math.Min(firstNPart, versionParts.Count())
                If versionParts(counter - 1) IsNot Nothing Then
                    resultVersion = resultVersion & versionParts(counter - 1) & delimiter
                End If
            Next

            Return resultVersion.Trim(delimiter)

        End If

    End Function


    Public Shared Function GenerateVersionKey(customerName As String, dataBaseName As String, versionNumber As String) As String

        ' Any empty input yields an empty key, and version strings that differ only after the
        ' third part share a key.
        If String.IsNullOrEmpty(customerName) Or String.IsNullOrEmpty(dataBaseName) Or String.IsNullOrEmpty(versionNumber) Then Return String.Empty

        versionNumber = TakeVersionPart(versionNumber)

        Return EncryptToMD5(customerName & DIVIDER & dataBaseName & DIVIDER & versionNumber)

    End Function

    Public Shared Function GenerateVersionKey2(customerNumber As String, versionNumber As String) As String

        Return Password.EncryptData(customerNumber + versionNumber)

    End Function


End Class
