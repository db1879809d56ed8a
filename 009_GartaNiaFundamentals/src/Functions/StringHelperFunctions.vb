Imports System.Runtime.CompilerServices

Namespace Global.GartaNia.StringHelperFunctions

    ''' <summary>
    ''' The string helpers that the parts call as Gartania.StringHelperFunctions.String, and as
    ''' extension methods where a file imports that name. Most stand in 009's Functions.String
    ''' already, so they hand on to it; the rest are written from their callers.
    ''' </summary>
    Public Module [String]

        <Extension>
        Public Function RemoveIllegalXMLChars(ByVal inputString As String) As String
            Return GartaNia.Fundamentals.Functions.String.RemoveIllegalXMLChars(inputString)
        End Function

        <Extension>
        Public Function FixSearchForString(ByVal searchString As String, Optional ByRef wasChangedText As Boolean = False) As String
            Return GartaNia.Fundamentals.Functions.String.FixSearchForString(searchString, wasChangedText)
        End Function

        <Extension>
        Public Function RemoveTrailingZero(ByVal input As String) As String
            Return GartaNia.Fundamentals.Functions.String.RemoveTrailingZero(input)
        End Function

        <Extension>
        Public Function CutLongText(ByVal text As String, ByVal maxLength As Integer, Optional ByVal endOfLongText As String = "...") As String
            Return GartaNia.Fundamentals.Functions.String.CutLongText(text, maxLength, endOfLongText)
        End Function

        <Extension>
        Public Function CutLongFileName(ByVal fileName As String) As String
            Return GartaNia.Fundamentals.Functions.String.CutLongFileName(fileName)
        End Function

        <Extension>
        Public Function CutLongFileName(ByVal fileName As String, ByVal maxLength As Integer) As String
            Return GartaNia.Fundamentals.Functions.String.CutLongFileName(fileName, maxLength)
        End Function

        ''' <summary>
        ''' Replaces the characters a file name cannot hold with "_", or removes them when
        ''' replaceWithUnderscore is False. The caller's variable gets the result too.
        ''' </summary>
        <Extension>
        Public Function FixFileName(ByRef fileName As String, Optional ByVal replaceWithUnderscore As Boolean = True) As String
            If fileName Is Nothing Then Return Nothing
            fileName = GartaNia.Fundamentals.Functions.String.FixString(fileName, If(replaceWithUnderscore, "_", String.Empty))
            Return fileName
        End Function

        <Extension>
        Public Function FixString(ByVal sourceString As String) As String
            Return GartaNia.Fundamentals.Functions.String.FixString(sourceString, "_")
        End Function

        Public Function CorrectFileName(ByVal fileName As String, ByVal replacement As String) As String
            Return GartaNia.Fundamentals.Functions.String.FixString(fileName, replacement)
        End Function

        ''' <summary>True when the name holds none of the characters FixFileName replaces.</summary>
        Public Function CheckFileName(ByVal fileName As String) As Boolean
            If String.IsNullOrEmpty(fileName) Then Return False
            Return GartaNia.Fundamentals.Functions.String.FixString(fileName, String.Empty) = fileName
        End Function

        <Extension>
        Public Function FixSearchString(ByVal searchString As String) As String
            Return GartaNia.Fundamentals.Functions.String.FixSearchString(searchString)
        End Function

        Public Function IsGuid(ByVal value As String) As Boolean
            Return Global.GartaNia.TextHelper.IsGuid(value)
        End Function

        ''' <summary>The bytes as ASCII text (a debug message's body, as the debug form of 028 reads it).</summary>
        Public Function ByteArrayToString(ByVal bytes As Byte()) As String
            Return System.Text.Encoding.ASCII.GetString(bytes)
        End Function

        ''' <summary>The MD5 hash of the text's UTF-16 bytes, each byte written as its decimal number.</summary>
        Public Function EncryptToMD5(ByVal text As String) As String
            Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Dim hashed As New System.Text.StringBuilder
                For Each b As Byte In md5.ComputeHash(System.Text.Encoding.Unicode.GetBytes(text))
                    hashed.Append(b)
                Next
                Return hashed.ToString()
            End Using
        End Function

        ''' <summary>The Base64 form of the text's UTF-8 bytes, as the service requests carry it.</summary>
        <Extension>
        Public Function EncryptToBase64(ByVal text As String) As String
            If text Is Nothing Then Return Nothing
            Return System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
        End Function

        <Extension>
        Public Function DecryptFromBase64(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return text
            Return System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(text))
        End Function

        ''' <summary>A test text of the given length, made of words of wordLength letters.</summary>
        Public Function GetLongText(ByVal length As Integer, ByVal wordLength As Integer) As String
            Dim text As New System.Text.StringBuilder(length)
            Do While text.Length < length
                text.Append(If((text.Length + 1) Mod (wordLength + 1) = 0, " "c, ChrW(AscW("a"c) + text.Length Mod 26)))
            Loop
            Return text.ToString()
        End Function

        ''' <summary>Cuts a text into pieces of at most maxLength characters.</summary>
        Public Function SplitLongTextToList(ByVal text As String, ByVal maxLength As Integer) As List(Of String)
            Dim pieces As New List(Of String)
            If String.IsNullOrEmpty(text) Then Return pieces
            For start = 0 To text.Length - 1 Step Math.Max(1, maxLength)
                pieces.Add(text.Substring(start, Math.Min(Math.Max(1, maxLength), text.Length - start)))
            Next
            Return pieces
        End Function

        ''' <summary>A reload interval is kept between 10 seconds and one hour.</summary>
        Public Function CheckFixIntervalToNeedReloadSeconds(ByVal intervalToNeedReloadSeconds As Integer) As Integer
            Return Math.Min(3600, Math.Max(10, intervalToNeedReloadSeconds))
        End Function

        ''' <summary>
        ''' True when the stamp (yyyyMMddHHmmss) parses and lies no more than the interval's
        ''' seconds before now.
        ''' </summary>
        Public Function ParseToDateAndCheckInterval(ByVal stamp As String, ByVal intervalToNeedReloadSeconds As Integer) As Boolean
            Dim loaded As Date
            If Not Date.TryParseExact(stamp, "yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, loaded) Then Return False
            Dim age = Date.Now - loaded
            Return age.TotalSeconds >= 0 AndAlso age.TotalSeconds <= intervalToNeedReloadSeconds
        End Function

    End Module

End Namespace
