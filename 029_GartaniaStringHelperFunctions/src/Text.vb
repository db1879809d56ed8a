' Converts RTF text to plain text or to simple HTML paragraphs. GetPlainTextFromRtf walks the RTF
' one character at a time, tracking brace depth and whether it is inside a group whose content is
' skipped. It keeps only visible text plus line and tab breaks. GetHtmlFromRtf reuses that plain
' text and wraps each line in a paragraph tag, while input without an RTF header is passed
' through, HTML-encoded in the HTML case.
Imports System.Globalization
Imports System.Net
Imports System.Text

Public Class Text
    Public Shared Function GetPlainTextFromRtf(ByVal rtf As String) As String
        If String.IsNullOrEmpty(rtf) Then Return String.Empty

        ' Non-RTF input comes back unchanged and untrimmed.
        If Not rtf.TrimStart().StartsWith("{\rtf") Then
            Return rtf
        End If

        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        Dim depth As Integer = 0
        Dim inIgnoreGroup As Boolean = False
        ' ignoreDepth records the depth of the outermost skipped group; nested groups inside it do
        ' not overwrite it.
        Dim ignoreDepth As Integer = 0

        While i < rtf.Length
            Dim c As Char = rtf(i)

            Select Case c
                Case "{"c
                    depth += 1

                    ' Check for {\* ignore group or a font table, color table or stylesheet group
                    If i + 2 < rtf.Length AndAlso rtf(i + 1) = "\"c AndAlso (rtf(i + 2) = "*"c OrElse
                        String.CompareOrdinal(rtf, i + 1, "\fonttbl", 0, 8) = 0 OrElse
                        String.CompareOrdinal(rtf, i + 1, "\colortbl", 0, 9) = 0 OrElse
                        String.CompareOrdinal(rtf, i + 1, "\stylesheet", 0, 11) = 0) Then
                        If Not inIgnoreGroup Then ignoreDepth = depth
                        inIgnoreGroup = True
                    End If

                    i += 1
                Case "}"c
                    depth -= 1
                    ' Skipping ends once a closing brace takes depth below ignoreDepth. In
                    ' "{\rtf1{\fonttbl{\f0 Arial;}}Hi\par}" the font table opens at depth 2 and
                    ' its inner group reaches 3. Only the brace back to depth 1 ends skipping, so
                    ' the result is "Hi".
                    If depth = 0 OrElse (inIgnoreGroup AndAlso depth < ignoreDepth) Then inIgnoreGroup = False
                    i += 1

                Case "\"c
                    ' Control word or symbol
                    i += 1
                    If i >= rtf.Length Then Exit While

                    Select Case rtf(i)
                        Case "\"c, "{"c, "}"c
                            ' Escaped character
                            If Not inIgnoreGroup Then sb.Append(rtf(i))
                            i += 1
                        Case "'"c
                            ' Hex escape: \'xx
                            If i + 2 < rtf.Length Then
                                Dim charCode As Integer
                                ' The two hex digits become a character through ChrW, so the byte
                                ' value is used directly as a UTF-16 code unit with no code page
                                ' applied. If parsing fails, the three characters are still
                                ' skipped.
                                If Integer.TryParse(rtf.Substring(i + 1, 2), System.Globalization.NumberStyles.HexNumber, Nothing, charCode) Then
                                    If Not inIgnoreGroup Then sb.Append(ChrW(charCode))
                                End If
                                i += 3
                            Else
                                i += 1
                            End If
                        Case Else
                            ' Read control word (letters and optional parameter)
                            Dim word As New StringBuilder()
                            ' Read letters
                            While i < rtf.Length AndAlso Char.IsLetter(rtf(i))
                                word.Append(rtf(i))
                                i += 1
                            End While
                            ' Skip optional numeric parameter
                            While i < rtf.Length AndAlso (Char.IsDigit(rtf(i)) OrElse rtf(i) = "-"c)
                                i += 1
                            End While
                            ' Skip trailing space delimiter
                            If i < rtf.Length AndAlso rtf(i) = " "c Then i += 1

                            Dim cmd As String = word.ToString()
                            If Not inIgnoreGroup Then
                                ' Only par, line and tab produce output; every other control word
                                ' is dropped along with its parameter.
                                If cmd = "par" OrElse cmd = "line" Then
                                    sb.AppendLine()
                                ElseIf cmd = "tab" Then
                                    sb.Append(vbTab)
                                End If
                            End If
                    End Select

                Case Else
                    ' Text outside every group is dropped, and so are raw line breaks.
                    If Not inIgnoreGroup AndAlso depth > 0 AndAlso c <> ControlChars.Cr AndAlso c <> ControlChars.Lf Then
                        sb.Append(c)
                    End If
                    i += 1
            End Select
        End While

        ' Trim removes whitespace and line breaks left at either end, for example by a trailing
        ' par.
        Return sb.ToString().Trim()
    End Function

    Public Shared Function GetHtmlFromRtf(ByVal rtf As String) As String
        If String.IsNullOrEmpty(rtf) Then Return String.Empty

        If Not rtf.TrimStart().StartsWith("{\rtf") Then
            Return WebUtility.HtmlEncode(rtf)
        End If

        Dim plainText As String = GetPlainTextFromRtf(rtf)
        Dim html As New StringBuilder()
        ' AppendLine writes Environment.NewLine, so splitting on it recovers the par and line
        ' breaks. "A\par B" gives "<p>A</p><p>B</p>", and empty plain text still gives one empty
        ' paragraph.
        Dim lines() As String = plainText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

        For Each line In lines
            html.Append("<p>")
            Dim encoded As String = WebUtility.HtmlEncode(line)
            ' Tabs are replaced after encoding so that the em-space entity is not itself escaped.
            encoded = encoded.Replace(vbTab, "&emsp;")
            html.Append(encoded)
            html.Append("</p>")
        Next

        Return html.ToString()
    End Function
End Class
