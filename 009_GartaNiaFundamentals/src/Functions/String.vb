' Static string helpers for the rest of the program: cleaning search text, shortening text, paths
' and file names, mapping languages to culture names, sanitizing file-name and XML text, comparing
' strings for sorting, formatting and parsing file sizes, and packing a web-service response with
' extra info. Most methods keep no state. The only shared state is two caches built on first use:
' the regex pattern and the da-DK culture. The list overload of PermissionString writes a
' "{GROUP}" marker that the string overload swaps for a label. JoinToResponce and
' SplitFromResponce work as a pair through one separator and a placeholder for an empty main part.
Imports GartaNia.Fundamentals.Enums
Imports System.Text
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Functions
    Public Class [String]
        ''' <summary>
        ''' Ids are joined with a bare ";", while display names get "; " with a trailing space.
        ''' </summary>
        Public Const LIST_IDS_DELIMITER As String = ";"
        Public Const LIST_NAMES_DELIMITER As String = "; "

        ''' <summary>
        ''' Default suffix for CutLongText. Its length counts toward the caller's maxLength.
        ''' </summary>
        Private Const DEFAULT_END_OF_LONG_TEXT As String = "..."
        ''' <summary>
        ''' Backing field for DanishCultureInfo. It stays Nothing until the property is first read.
        ''' </summary>
        Private Shared _DanishCultureInfo As CultureInfo

        ''' <summary>
        ''' CutLongPath returns a path as it is only when it is shorter than this. Otherwise it
        ''' shortens the file-name part.
        ''' </summary>
        Public Const MAX_PATH_LENGTH As Integer = 255
        ''' <summary>
        ''' Limit used by the one-argument CutLongFileName overload.
        ''' </summary>
        Public Const MAX_FILENAME_LENGTH As Integer = 160

        ''' <summary>
        ''' Target length of a shortened file name. It is lowered to maxLength when that is smaller,
        ''' and it is lowered by the extension length when there is an extension.
        ''' </summary>
        Private Const FILENAME_LENGTH As Integer = 40 'Default

        ''' <summary>
        ''' Fixed key for SimpleXOREncDec. Because XOR with the same key undoes itself, one call
        ''' encodes and a second call decodes.
        ''' </summary>
        Private Const XOREncDecKey As Integer = 123
        ''' <summary>
        ''' Characters that FixSearchForString removes. Each one is escaped with a backslash in the
        ''' pattern, so adding characters here widens the regex without other changes.
        ''' </summary>
        Private Shared WrongSpecialChars() As Char = {"<"}
        Private Shared _PatternForWrongRegEx As String = String.Empty
        ''' <summary>
        ''' Builds an alternation such as "\&lt;|\x" from WrongSpecialChars, trims the final "|",
        ''' and caches the result. With the single "&lt;" the pattern is "\&lt;".
        ''' </summary>
        Private Shared ReadOnly Property PatternForWrongRegEx() As String
            Get
                If String.IsNullOrEmpty(_PatternForWrongRegEx) Then
                    Dim sb As New StringBuilder
                    For Each c As Char In WrongSpecialChars
                        sb.Append("\" & c & "|")
                    Next
                    If sb.ToString.EndsWith("|") Then
                        sb.Length -= 1
                    End If
                    _PatternForWrongRegEx = sb.ToString
                End If
                Return _PatternForWrongRegEx
            End Get
        End Property
        ''' <summary>
        ''' Deletes every match of PatternForWrongRegEx and sets wasChangedText only when something
        ''' was removed. For example, "a&lt;b" becomes "ab" with the flag True. Nothing or empty
        ''' input comes back as it is, and the flag is left untouched.
        ''' </summary>
        Public Shared Function FixSearchForString(ByVal searchString As String, Optional ByRef wasChangedText As Boolean = False) As String
            If String.IsNullOrEmpty(searchString) Then Return searchString
            Dim rex As New Regex(PatternForWrongRegEx)
            Dim newSearchString As String = rex.Replace(searchString, String.Empty)
            wasChangedText = searchString <> newSearchString
            Return newSearchString
        End Function
        ''' <summary>
        ''' Quotes the words that full-text search reads as operators (and, or, not, near), so
        ''' that they are searched for as words.
        ''' </summary>
        Public Shared Function FixSearchString(ByVal searchString As String) As String
            If String.IsNullOrEmpty(searchString) Then Return searchString
            ' Splits on single spaces only. Repeated spaces produce empty words, and Join restores
            ' them, so the spacing survives.
            Dim words = searchString.Split(" "c)
            For i = 0 To words.Length - 1
                ' A trailing "*" is ignored for the match and the test ignores case, but the
                ' original word, star included, goes inside the quotes. For example, "cats or*
                ' dogs" becomes cats "or*" dogs.
                If {"AND", "OR", "NOT", "NEAR"}.Contains(words(i).TrimEnd("*"c).ToUpperInvariant()) Then words(i) = """" & words(i) & """"
            Next
            Return System.String.Join(" ", words)
        End Function
        ''' <summary>
        ''' Drops a single final character whose code is 0. For example, "abc" &amp; ChrW(0) becomes
        ''' "abc". Only one such character is removed, and Nothing or empty input returns "".
        ''' </summary>
        Public Shared Function RemoveTrailingZero(ByVal input As String) As String
            If Not String.IsNullOrEmpty(input) AndAlso System.Convert.ToInt32(input(input.Length - 1)) = 0 Then
                input = input.Substring(0, input.Length - 1)
            ElseIf String.IsNullOrEmpty(input) Then
                input = ""
            End If
            Return input
        End Function
        ''' <summary>
        ''' The result is never longer than maxLength, because the suffix is counted in it. For
        ''' example, a 10-character text with maxLength 8 gives its first 5 characters plus "...".
        ''' With maxLength 2 only ".." is returned. A non-positive maxLength throws even when the
        ''' text is empty.
        ''' </summary>
        Public Shared Function CutLongText(ByVal text As String, ByVal maxLength As Integer, Optional ByVal endOfLongText As String = DEFAULT_END_OF_LONG_TEXT) As String
            If maxLength <= 0 Then
                Throw New ArgumentException("CutLongText - wrong argument ""maxLength""", "maxLength")
            End If
            If String.IsNullOrEmpty(text) Then Return text
            If text.Length > maxLength Then
                If maxLength >= endOfLongText.Length Then
                    Return text.Substring(0, maxLength - endOfLongText.Length) + endOfLongText
                Else
                    Return endOfLongText.Substring(0, maxLength)
                End If
            End If
            Return text
        End Function
        ''' <summary>
        ''' English maps to the British culture and English_US to the US one. Legal and every value
        ''' not listed fall back to "da-DK".
        ''' </summary>
        Public Shared Function GetCultureNameByLanguage(ByVal language As Languages) As String
            Select Case language
                Case Languages.Danish
                    Return "da-DK"
                Case Languages.English
                    Return "en-GB"
                Case Languages.English_US
                    Return "en-US"
                Case Languages.Swedish
                    Return "sv-SE"
                Case Languages.Norwegian
                    Return "nb-NO"
                Case Languages.Finnish
                    Return "fi-FI"
                Case Languages.Polish
                    Return "pl-PL"
                Case Languages.Czech
                    Return "cs-CZ"
                Case Languages.German
                    Return "de-DE"
                Case Languages.French
                    Return "fr-FR"
                Case Languages.Hungarian
                    Return "hu-HU"
                Case Languages.Slovak
                    Return "sk-SK"
                Case Languages.Dutch
                    Return "nl-NL"
                Case Languages.Russian
                    Return "ru-RU"
                Case Languages.Legal
                    Return "da-DK"
                Case Languages.Latvian
                    Return "lv-LV"
                Case Languages.Slovenian
                    Return "sl-SI"
                Case Languages.Estonian
                    Return "et-EE"
                Case Languages.Lithuanian
                    Return "lt-LT"
                Case Languages.Ukrainian
                    Return "uk-UA"
                Case Else
                    Return "da-DK"
            End Select
        End Function
        ''' <summary>
        ''' Control characters 0 to 31 plus the nine characters that Windows forbids in file names.
        ''' FixFileName and FixString both use this set.
        ''' </summary>
        Private Shared ImPossibleChars() As Char = {ChrW(0), ChrW(1), ChrW(2), ChrW(3), ChrW(4), ChrW(5), ChrW(6), ChrW(7), ChrW(8), ChrW(9), ChrW(10), ChrW(11), ChrW(12), ChrW(13), ChrW(14), ChrW(15), ChrW(16), ChrW(17), ChrW(18), ChrW(19), ChrW(20), ChrW(21), ChrW(22), ChrW(23), ChrW(24), ChrW(25), ChrW(26), ChrW(27), ChrW(28), ChrW(29), ChrW(30), ChrW(31), "\", "/", ":", "?", "<", ">", "|", """", "*"}
        ''' <summary>
        ''' fileName is passed ByRef, so the caller's variable is overwritten with the same value
        ''' that is returned. For example, "a:b?.txt" becomes "a_b_.txt".
        ''' </summary>
        Public Shared Function FixFileName(ByRef fileName As String) As String
            For Each c As Char In ImPossibleChars
                fileName = fileName.Replace(c, "_")
            Next
            Return fileName
        End Function
        ''' <summary>
        ''' Same character set as FixFileName, but the replacement can be any string, and an empty
        ''' one deletes the characters. The caller's variable is not changed.
        ''' </summary>
        Public Shared Function FixString(ByVal sourceString As String, ByVal replacementString As String) As String
            For Each c As Char In ImPossibleChars
                sourceString = sourceString.Replace(c, replacementString)
            Next
            Return sourceString
        End Function
        ''' <summary>
        ''' Replaces the five XML-special characters instead of escaping them. The replacements run
        ''' in sequence, so a replacementString that itself holds "&amp;", "&gt;", "&lt;" or "'" is
        ''' rewritten again by a later step. Nothing or empty input gives "".
        ''' </summary>
        Public Shared Function FixXmlString(ByVal sourceString As String, ByVal replacementString As String) As String
            If String.IsNullOrEmpty(sourceString) Then
                Return ""
            End If
            sourceString = sourceString.Replace("""", replacementString)
            sourceString = sourceString.Replace("&", replacementString)
            sourceString = sourceString.Replace(">", replacementString)
            sourceString = sourceString.Replace("<", replacementString)
            sourceString = sourceString.Replace("'", replacementString)

            Return sourceString
        End Function
        ''' <summary>
        ''' A single backslash separates elements and becomes dividerPathElements, while a doubled
        ''' backslash is a literal one and collapses to "\". For example, "A\B\\C" with " &gt; "
        ''' gives "A &gt; B\C". The input is trimmed first.
        ''' </summary>
        Public Shared Function PathToNode_DisplayAs(ByVal pathToNode As String, ByVal dividerPathElements As String) As String
            If String.IsNullOrEmpty(pathToNode.Trim) Then
                Return pathToNode.Trim
            End If

            ' The lookbehind and lookahead match a backslash only when neither neighbour is a
            ' backslash, so escaped pairs survive until the final Replace.
            Dim regEx As New Regex("(?<!\\)\\(?!\\)")
            Return regEx.Replace(pathToNode.Trim, dividerPathElements).Replace("\\", "\")
        End Function
        ''' <summary>
        ''' Expects the ", "-terminated text made by the list overload. Nothing counts as empty.
        ''' "{GROUP}" is replaced only inside userGroups. Splitting on ", " and dropping empty
        ''' entries removes the trailing separator. For example, "Ann, " and "Admins{GROUP}, " give
        ''' "Ann, Admins" followed by the group label.
        ''' </summary>
        Public Shared Function PermissionString(ByVal userNames As String, ByVal userGroups As String) As String
            If userNames Is Nothing Then
                userNames = String.Empty
            End If
            If userGroups Is Nothing Then
                userGroups = String.Empty
            End If
            Dim strName As String = userNames + userGroups.Replace("{GROUP}", Label.GetLabel("@General_Group"))

            Dim result As String = String.Join(", ", strName.Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries))

            Return result
        End Function
        ''' <summary>
        ''' Sorts the caller's lists in place. Users get ", " after them and groups get "{GROUP}, ",
        ''' so any non-empty result ends with ", ". Both lists go into one string, so the group
        ''' marker is replaced only when this text is passed to the other overload as its userGroups
        ''' argument.
        ''' </summary>
        Public Shared Function PermissionString(ByVal userNameList As List(Of String), ByVal groupNameList As List(Of String)) As String
            Dim sb As New StringBuilder
            If userNameList IsNot Nothing AndAlso userNameList.Count > 0 Then
                userNameList.Sort()
                For Each str As String In userNameList
                    sb.Append(str + ", ")
                Next
            End If
            If groupNameList IsNot Nothing AndAlso groupNameList.Count > 0 Then
                groupNameList.Sort()
                For Each str As String In groupNameList
                    sb.Append(str + "{GROUP}, ")
                Next
            End If

            Return sb.ToString()
        End Function
        ''' <summary>
        ''' Creates the da-DK culture on first access and returns the same instance afterwards.
        ''' </summary>
        Private Shared ReadOnly Property DanishCultureInfo() As CultureInfo
            Get
                If _DanishCultureInfo Is Nothing Then
                    _DanishCultureInfo = New CultureInfo("da-DK")
                End If
                Return _DanishCultureInfo
            End Get
        End Property
        ''' <summary>
        ''' Ignores case and compares with the current thread's culture. It returns negative, zero
        ''' or positive, like String.Compare.
        ''' </summary>
        Public Shared Function CompareStrings(ByVal xValue As String, ByVal yValue As String) As Integer
            Return String.Compare(xValue, yValue, True, CultureInfo.CurrentCulture)
        End Function
        ''' <summary>
        ''' Natural-order comparison after lower-casing both strings. It consumes both strings from
        ''' the left: equal non-digit characters are skipped, and runs of digits are compared as
        ''' numbers. So "a9" sorts before "a10", and "007" equals "07".
        ''' </summary>
        Public Shared Function CompareStringsNumeric(ByVal xValue As String, ByVal yValue As String) As Integer
            Dim xVal As String = xValue.ToLower()
            Dim yVal As String = yValue.ToLower()
            While True
                ' Once both strings are used up they are equal. An exhausted string sorts before
                ' one that still has characters.
                If String.IsNullOrEmpty(xVal) AndAlso String.IsNullOrEmpty(yVal) Then
                    Return 0
                End If
                If String.IsNullOrEmpty(xVal) AndAlso String.IsNullOrEmpty(yVal) = False Then
                    Return -1
                End If
                If String.IsNullOrEmpty(xVal) = False AndAlso String.IsNullOrEmpty(yVal) Then
                    Return 1
                End If
                ' A leading "0" on both sides is dropped. For example, "007" against "07"
                ' continues as "07" against "7", and those then parse to 7 and 7.
                If xVal.Chars(0) = "0" AndAlso yVal.Chars(0) = "0" Then
                    xVal = xVal.Substring(1)
                    yVal = yVal.Substring(1)
                    Continue While
                End If
                Dim x As Long
                Dim y As Long
                ' Neither string starts with a digit. Identical characters are consumed, and the
                ' first different pair decides the result.
                If Not Long.TryParse(xVal.Chars(0), x) AndAlso Not Long.TryParse(yVal.Chars(0), y) Then
                    If xVal.Chars(0) = yVal.Chars(0) Then
                        xVal = xVal.Substring(1)
                        yVal = yVal.Substring(1)
                        Continue While
                    Else
                        Return String.Compare(xVal.Chars(0), yVal.Chars(0), True, CultureInfo.CurrentCulture)
                    End If
                End If
                ' Both strings start with a digit. Each leading digit run is parsed into x or y
                ' and cut off, so the loop can go on with the rest.
                If Long.TryParse(xVal.Chars(0), x) AndAlso Long.TryParse(yVal.Chars(0), y) Then
                    x = -1
                    ' A one-character remainder is the whole number.
                    If xVal.Length = 1 Then
                        Long.TryParse(xVal, x)
                        xVal = String.Empty
                    End If
                    ' Scans forward to the first non-digit or to the last character. For example,
                    ' "12ab" gives x = 12 and leaves "ab", while "10" gives 10 and leaves "".
                    For i As Integer = 1 To xVal.Length - 1
                        If Not Long.TryParse(xVal.Chars(i), x) OrElse i = xVal.Length - 1 Then
                            If i = xVal.Length - 1 AndAlso Long.TryParse(xVal.Chars(i), x) Then
                                Long.TryParse(xVal.Substring(0, i + 1), x)
                                xVal = String.Empty
                            Else
                                Long.TryParse(xVal.Substring(0, i), x)
                                xVal = xVal.Substring(i)
                            End If
                            Exit For
                        End If
                    Next

                    If yVal.Length = 1 Then
                        Long.TryParse(yVal, y)
                        yVal = String.Empty
                    End If
                    For i As Integer = 1 To yVal.Length - 1
                        If Not Long.TryParse(yVal.Chars(i), y) OrElse i = yVal.Length - 1 Then
                            If i = yVal.Length - 1 AndAlso Long.TryParse(yVal.Chars(i), y) Then
                                Long.TryParse(yVal.Substring(0, i + 1), y)
                                yVal = String.Empty
                            Else
                                Long.TryParse(yVal.Substring(0, i), y)
                                yVal = yVal.Substring(i)
                            End If
                            Exit For
                        End If
                    Next
                    ' Unequal numbers decide the result. Equal ones, such as "a10b" against
                    ' "a10c", go on to compare the remainders.
                    If x > y Then
                        Return 1
                    End If
                    If x < y Then
                        Return -1
                    Else
                        Continue While
                    End If

                End If
                ' A digit meets a non-digit, so the two characters are compared by culture rules
                ' and not as numbers.
                If Long.TryParse(xVal.Chars(0), x) AndAlso Long.TryParse(yVal.Chars(0), y) = False Then
                    Return String.Compare(xVal.Chars(0), yVal.Chars(0), True, CultureInfo.CurrentCulture)
                End If
                If Long.TryParse(xVal.Chars(0), x) = False AndAlso Long.TryParse(yVal.Chars(0), y) Then
                    Return String.Compare(xVal.Chars(0), yVal.Chars(0), True, CultureInfo.CurrentCulture)
                End If
            End While
            Return 0
        End Function

        Private Shared Function IsCharNumber(ByVal x As Char) As Boolean

        End Function
        ''' <summary>
        ''' Null becomes empty and both values are lower-cased. ".doc" and ".docx" count as equal,
        ''' and so do ".xls" and ".xlsx" and ".ppt" and ".pptx", which keeps such files together
        ''' when sorting. The dot is required. Everything else goes through CompareStrings.
        ''' </summary>
        Public Shared Function CompareExtensions(ByVal xValue As String, ByVal yValue As String) As Integer
            If xValue Is Nothing Then
                xValue = String.Empty
            End If
            xValue = xValue.ToLower()
            If yValue Is Nothing Then
                yValue = String.Empty
            End If
            yValue = yValue.ToLower()
            If (xValue = ".doc" Or xValue = ".docx") AndAlso (yValue = ".doc" Or yValue = ".docx") Then
                Return 0
            End If
            If (xValue = ".xls" Or xValue = ".xlsx") AndAlso (yValue = ".xls" Or yValue = ".xlsx") Then
                Return 0
            End If
            If (xValue = ".ppt" Or xValue = ".pptx") AndAlso (yValue = ".ppt" Or yValue = ".pptx") Then
                Return 0
            End If
            Return CompareStrings(xValue, yValue)
        End Function
        ''' <summary>
        ''' Trims the path, makes sure the directory ends with "\", and shortens only the file name
        ''' when the full path reaches MAX_PATH_LENGTH. The directory part is never shortened. A
        ''' path with no file name, such as "C:\dir\", returns "".
        ''' </summary>
        Public Shared Function CutLongPath(ByVal filePath As String) As String
            If String.IsNullOrEmpty(filePath.Trim()) Then
                Return String.Empty
            End If
            If filePath.Length <> filePath.Trim().Length Then
                filePath = filePath.Trim()
            End If

            Dim directoryName As String
            ' At MAX_PATH_LENGTH or above, the directory is taken by the backslash-only
            ' GetDirectoryName below and not by System.IO.Path.
            If filePath.Length < MAX_PATH_LENGTH Then
                directoryName = System.IO.Path.GetDirectoryName(filePath)
            Else
                directoryName = GetDirectoryName(filePath)
            End If

            If Not String.IsNullOrEmpty(directoryName) AndAlso directoryName.EndsWith("\") = False Then
                directoryName = directoryName + "\"
            End If
            Dim fileName As String = System.IO.Path.GetFileName(filePath)
            If Not String.IsNullOrEmpty(fileName) Then
                ' For example, a 300-character path ending in "\report.docx" keeps its directory
                ' and gets the name from CutLongFileName. A 10-character name comes back
                ' unchanged, because only base names longer than the limit are cut.
                If (directoryName + fileName).Length < MAX_PATH_LENGTH Then
                    Return directoryName + fileName
                Else
                    Return directoryName + CutLongFileName(fileName)
                End If
            End If

            Return String.Empty
        End Function
        ''' <summary>
        ''' Returns everything before the last "\", or "" when there is none. Forward slashes are
        ''' not treated as separators.
        ''' </summary>
        Private Shared Function GetDirectoryName(ByVal filePath As String) As String
            If String.IsNullOrEmpty(filePath.Trim()) Then
                Return String.Empty
            End If

            If filePath.Length <> filePath.Trim().Length Then
                filePath = filePath.Trim()
            End If

            Dim position As Integer = filePath.LastIndexOf("\"c)
            If position = -1 Then
                Return String.Empty
            End If
            Return filePath.Substring(0, position)
        End Function

        Public Shared Function CutLongFileName(ByVal fileName As String) As String
            Return CutLongFileName(fileName, MAX_FILENAME_LENGTH)
        End Function
        ''' <summary>
        ''' The extension is split off first and is not counted against maxLength. A base name
        ''' longer than maxLength is rebuilt as its first defLength-2 characters, "~", its last
        ''' character, and the extension. For example, a 200-character name ending in "z" plus
        ''' ".docx" gives defLength 40-5=35, so 33 characters + "~" + "z" + ".docx", 40 in all.
        ''' </summary>
        Public Shared Function CutLongFileName(ByVal fileName As String, ByVal maxLength As Integer) As String
            If fileName.Length <> fileName.Trim().Length Then
                fileName = fileName.Trim()
            End If


            Dim extension As String = System.IO.Path.GetExtension(fileName)
            fileName = System.IO.Path.GetFileNameWithoutExtension(fileName)
            ' A name that is only an extension, such as ".txt", has an empty base name. The empty
            ' result drops the extension as well.
            If String.IsNullOrEmpty(fileName) Then
                ' empty file name
                Return fileName
            End If


            If fileName.Length <= maxLength Then
                If String.IsNullOrEmpty(extension) Then
                    ' file name without extension
                    Return fileName
                Else
                    ' file name and extension
                    Return fileName + extension
                End If
            End If

            Dim defLength As Integer = FILENAME_LENGTH

            ' A small maxLength, such as 20, also caps the shortened form at that length.
            If maxLength < FILENAME_LENGTH Then
                defLength = maxLength
            End If

            If String.IsNullOrEmpty(extension) Then
                ' cut file name without extension
                Return fileName.Substring(0, defLength - 2) + "~" + fileName.Substring(fileName.Length - 1, 1)
            Else
                ' cut file name and extension
                If defLength > extension.Length + 1 Then
                    ' Subtracts only when at least two characters remain, which keeps the
                    ' defLength-2 in the Substring below from going negative.
                    defLength = defLength - extension.Length
                End If
                Return fileName.Substring(0, defLength - 2) + "~" + fileName.Substring(fileName.Length - 1, 1) + extension
            End If

        End Function
        ''' <summary>
        ''' ReplaceIllegalXMLChars with an empty replacement, so matches are deleted.
        ''' </summary>
        Public Shared Function RemoveIllegalXMLChars(ByVal inputString As String) As String
            Return ReplaceIllegalXMLChars(inputString, "")
        End Function
        ''' <summary>
        ''' Removes hexadecimal character references first, then raw characters, for the same code
        ''' ranges, except that a raw surrogate goes only when it is unpaired. Tab, LF and CR are
        ''' kept. Only uppercase hex digits and the exact digit counts in the patterns are matched.
        ''' Nothing or empty input returns "", not Nothing.
        ''' </summary>
        Public Shared Function ReplaceIllegalXMLChars(ByVal inputString As String, ByVal replaceTo As String) As String
            If String.IsNullOrEmpty(inputString) Then
                Return String.Empty
            End If

            ' With replaceTo "", "a&#x1;b&#x1F;c" becomes "abc". "&#x9;", "&#xA;" and "&#xD;"
            ' (tab, LF, CR) fit none of these patterns and stay.
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#x([0-8]{1});", replaceTo)
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#x([B-C]{1});", replaceTo)
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#x([E-F]{1});", replaceTo)
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#x1([0-9A-F]{1});", replaceTo)
            ' The first digit after "D" must be 8 or 9 and the next two must be decimal digits, so
            ' only references from "&#xD800;" to "&#xD999;" in that form match.
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#xD([8-9]{1}[0-9]{1}[0-9]{1});", replaceTo)
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "&#xFFF([E-F]{1});", replaceTo)
            ' Matches a high surrogate not followed by a low one, or a low surrogate not preceded
            ' by a high one. Valid pairs are kept, because the loop below does not touch the
            ' surrogate range.
            inputString = System.Text.RegularExpressions.Regex.Replace(inputString, "[\uD800-\uDBFF](?![\uDC00-\uDFFF])|(?<![\uD800-\uDBFF])[\uDC00-\uDFFF]", replaceTo)
            ' The loop walks a snapshot of the characters, so the replacements inside it do not
            ' disturb the iteration. Each hit replaces every copy of that character at once.
            Dim tempInputString() As Char = inputString.ToCharArray()
            For Each c As Char In tempInputString
                Dim intC As Integer = System.Convert.ToInt32(c)
                If (intC >= &H0 AndAlso intC <= &H8) OrElse (intC >= &HB AndAlso intC <= &HC) OrElse (intC >= &HE AndAlso intC <= &H1F) OrElse (intC >= &HFFFE AndAlso intC <= &HFFFF) Then
                    inputString = inputString.Replace(c, replaceTo)
                End If
            Next
            Return inputString
        End Function
        ''' <summary>
        ''' XORs each UTF-16 code unit with key. With key 123, "A" (65) becomes ":" (58), and
        ''' applying the call again gives 65 back. The output can contain control characters.
        ''' Nothing or empty input returns "".
        ''' </summary>
        Public Shared Function XOREncDec(ByVal textToEncrypt As String, ByVal key As Integer) As String
            If String.IsNullOrEmpty(textToEncrypt) Then
                Return String.Empty
            End If

            Dim sb As New StringBuilder(textToEncrypt)
            Dim result As New StringBuilder(textToEncrypt.Length)
            Dim c As Char
            For i As Integer = 0 To textToEncrypt.Length - 1
                c = sb(i)
                c = ChrW(System.Convert.ToInt32(c) Xor key)
                result.Append(c)
            Next
            Return result.ToString
        End Function
        ''' <summary>
        ''' XOREncDec with the class's fixed key, used both for encoding and for decoding.
        ''' </summary>
        Public Shared Function SimpleXOREncDec(ByVal textToEncrypt As String) As String
            Return XOREncDec(textToEncrypt, XOREncDecKey)
        End Function
        ''' <summary>
        ''' Scans from YB down to Bytes and picks the largest unit whose power of 1024 is at most b.
        ''' Values below 1, including 0 and negatives, keep "0 Bytes". For example, 500 gives "500
        ''' Bytes" and 1536 gives "1.50 KB" under a culture that uses "." as the decimal separator.
        ''' </summary>
        Public Shared Function FileSizeToString(ByVal b As Double) As String
            Dim suf As String() = {"Bytes", "KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB"}
            Dim result As String = "0 Bytes"
            b = CDbl(b)
            For i As Integer = suf.Length - 1 To 0 Step -1
                If b >= Math.Pow(1024, i) Then
                    result = ThreeNonZeroDigits(b / Math.Pow(1024, i))
                    ' A whole value loses its zero decimals. For example, 2048 formats as "2.00"
                    ' and becomes "2 KB".
                    If CInt(result) = result Then
                        result = Math.Round(CDbl(result), 0).ToString()
                    End If
                    result = result + " " + suf(i)
                    Exit For
                End If
            Next
            Return result
        End Function
        ''' <summary>
        ''' Keeps about three significant digits: 123.4 becomes "123", 12.34 becomes "12.3" and
        ''' 1.234 becomes "1.23". Formatting uses the current culture.
        ''' </summary>
        Private Shared Function ThreeNonZeroDigits(ByVal value As Double) As String
            If value >= 100 Then
                ' dropping the fraction of a number > 100
                Return value.ToString("F0")
            ElseIf value >= 10 Then
                ' dropping the fraction of a number > 10
                Return value.ToString("F1")
            Else
                ' drop two fraction digits for any number < 10
                Return value.ToString("F2")
            End If
        End Function
        ''' <summary>
        ''' Reverses FileSizeToString on text with exactly one space between the number and the
        ''' unit. The unit ignores case, so "1.5 KB" gives 1536. An unknown unit leaves coef at 0.
        ''' Any other shape, parse error or Nothing input returns 0 through the catch.
        ''' </summary>
        Public Shared Function FromFileSizeStringToDouble(ByVal fileSize As String) As Double
            Try
                Dim coef As Double
                Dim strs As String() = fileSize.Split(" ".ToCharArray())
                If strs IsNot Nothing AndAlso strs.Length = 2 Then
                    Select Case strs(1).ToLower()
                        Case "bytes"
                            coef = 1
                            Exit Select
                        Case "kb"
                            coef = 1024
                            Exit Select
                        Case "mb"
                            coef = 1024.0 * 1024
                            Exit Select
                        Case "gb"
                            coef = 1024.0 * 1024 * 1024
                            Exit Select
                        Case "tb"
                            coef = 1024.0 * 1024 * 1024 * 1024
                            Exit Select
                        Case "pb"
                            coef = 1024.0 * 1024 * 1024 * 1024 * 1024
                            Exit Select
                        Case "eb"
                            coef = 1024.0 * 1024 * 1024 * 1024 * 1024 * 1024
                            Exit Select
                        Case "zb"
                            coef = 1024.0 * 1024 * 1024 * 1024 * 1024 * 1024 * 1024
                            Exit Select
                        Case "yb"
                            coef = 1024.0 * 1024 * 1024 * 1024 * 1024 * 1024 * 1024 * 1024
                            Exit Select
                    End Select
                    Return CDbl(strs(0)) * coef
                End If
                Return 0
            Catch ex As Exception
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Nothing and empty give the distinct words "Nothing" and "Empty". Otherwise the result is
        ''' the text with its length, then a new line, then each character with its code. For
        ''' example, "ab" gives "ab(2)" and then "a(97);b(98)".
        ''' </summary>
        Public Shared Function DebugGetStringInfo(ByVal str As String) As String
            If str Is Nothing Then
                Return "Nothing"
            End If
            If str.Length = 0 Then
                Return "Empty"
            End If
            Dim sb As New StringBuilder
            sb.AppendLine(str + String.Format("({0})", str.Length))
            For i As Integer = 0 To str.Length - 1
                Dim c As Char = str(i)
                sb.Append(c + String.Format("({0});", System.Convert.ToInt32(c)))
            Next
            If sb.ToString().EndsWith(";") Then
                sb.Length -= 1
            End If

            Return sb.ToString()
        End Function
        ''' <summary>
        ''' Character codes only, separated by ";". For example, "ab" gives "97;98". Nothing or
        ''' empty input gives "".
        ''' </summary>
        Public Shared Function DebugGetAscCodes(ByVal str As String) As String
            If String.IsNullOrEmpty(str) Then
                Return String.Empty
            End If
            Dim sb As New StringBuilder
            For i As Integer = 0 To str.Length - 1
                Dim c As Char = str(i)
                sb.Append(System.Convert.ToInt32(c).ToString() + ";")
            Next
            If sb.ToString().EndsWith(";") Then
                sb.Length -= 1
            End If

            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The count depends on the runtime's Encoding.Default, so the same text can give different
        ''' counts on different systems.
        ''' </summary>
        Public Shared Function GeByteCount(ByVal str As String) As Integer
            If String.IsNullOrEmpty(str) Then
                Return 0
            End If
            Return Encoding.Default.GetByteCount(str)
        End Function
        ''' <summary>
        ''' 0 to 9 become localized labels, and 10 and above become digits. A negative number
        ''' matches no case and returns "".
        ''' </summary>
        Public Shared Function ConvertNumberToText(ByVal number As Integer) As String
            Dim result As String = String.Empty
            If number >= 10 Then
                result = number.ToString()
            Else
                Select Case number
                    Case 0
                        result = Fundamentals.Label.GetLabel("@General_Zero")
                    Case 1
                        result = Fundamentals.Label.GetLabel("@General_one")
                    Case 2
                        result = Fundamentals.Label.GetLabel("@General_two")
                    Case 3
                        result = Fundamentals.Label.GetLabel("@General_three")
                    Case 4
                        result = Fundamentals.Label.GetLabel("@General_four")
                    Case 5
                        result = Fundamentals.Label.GetLabel("@General_five")
                    Case 6
                        result = Fundamentals.Label.GetLabel("@General_six")
                    Case 7
                        result = Fundamentals.Label.GetLabel("@General_seven")
                    Case 8
                        result = Fundamentals.Label.GetLabel("@General_eight")
                    Case 9
                        result = Fundamentals.Label.GetLabel("@General_nine")
                End Select

            End If
            Return result

        End Function
        ''' <summary>
        ''' The main part must never be empty on the wire: RemoveEmptyEntries would drop it and the
        ''' additional info would move into index 0. JoinToResponce writes the "Empty GartaNiaObject"
        ''' placeholder for that reason, and the placeholder is read back here as Nothing.
        ''' additionalInfo is assigned only when a second non-blank part exists. Otherwise it keeps
        ''' the value the caller passed in, with Nothing turned into an empty string.
        ''' </summary>
        Friend Shared Sub SplitFromResponce(
                ByVal provider As Fundamentals.Model.Provider,
                ByVal response As String,
                ByRef mainResponse As Fundamentals.Model.Providers.WebService.Provider.Response,
                ByRef additionalInfo As String)
            If String.IsNullOrEmpty(response) Then
                mainResponse = Nothing
                additionalInfo = String.Empty
                Return
            End If

            Try
                ' This separator must stay identical to the one in JoinToResponce.
                Dim separators As String() = {"#^!!!^#"}
                Dim responseParts As String() = response.Split(separators, StringSplitOptions.RemoveEmptyEntries)
                If responseParts.Length = 0 Then
                    mainResponse = Nothing
                    additionalInfo = String.Empty
                    Return
                End If

                If responseParts.Length > 0 Then
                    ' The placeholder or a blank main part gives Nothing and clears
                    ' additionalInfo. The check below can still fill additionalInfo from the
                    ' second part.
                    If String.IsNullOrEmpty(responseParts(0).Trim) OrElse responseParts(0) = "Empty GartaNiaObject" Then
                        mainResponse = Nothing
                        additionalInfo = String.Empty
                    Else
                        ' Any exception, including one raised while building the Response, is
                        ' caught below and resets both outputs. Parts after the second are
                        ' ignored, so a separator inside the additional info cuts it short.
                        mainResponse = New Fundamentals.Model.Providers.WebService.Provider.Response(responseParts(0))
                    End If
                End If

                If responseParts.Length > 1 AndAlso String.IsNullOrEmpty(responseParts(1).Trim) = False Then
                    additionalInfo = responseParts(1)
                End If
            Catch ex As Exception
                mainResponse = Nothing
                additionalInfo = String.Empty
            End Try

            If additionalInfo Is Nothing Then
                additionalInfo = String.Empty
            End If
        End Sub
        ''' <summary>
        ''' An empty main part is written as the placeholder so that SplitFromResponce does not
        ''' shift the additional info into index 0. An empty additionalInfo leaves a trailing
        ''' separator. For example, "X" and "" give "X#^!!!^#", which splits back into one part.
        ''' </summary>
        Public Shared Function JoinToResponce(
                ByVal mainPartOfResponce As String,
                ByVal additionalInfo As String) As String

            If String.IsNullOrEmpty(mainPartOfResponce) Then
                mainPartOfResponce = "Empty GartaNiaObject"
            End If
            If String.IsNullOrEmpty(additionalInfo) Then
                additionalInfo = String.Empty
            End If

            Dim responseParts As String() = {mainPartOfResponce, additionalInfo}
            Return String.Join("#^!!!^#", responseParts)
        End Function
    End Class
End Namespace
