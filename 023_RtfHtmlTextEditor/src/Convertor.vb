' Converts between RichTextBox formatting and a small HTML dialect, in both directions.
' ConvertToHTML walks the box one character at a time and compares each character's formatting,
' held in an HtmlFont value, with the previous character's. It writes closing and opening
' paragraph, span or font, and b/i/u/s tags only where that formatting changes. ConvertToRTF reads
' the dialect back by cutting the first tag or text run off the front of the string, collecting
' font names and colours into lists as it goes. The RTF header is built last, because body control
' words refer to positions in those lists.
Option Strict On
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Web
''' <summary>
''' All members are Shared and the class has no fields, so nothing carries over between calls; the
''' lists and HtmlFont values live only inside one conversion.
''' </summary>
Public Class Convertor
    ''' <summary>
    ''' Formatting of one run of text; characters that give equal values are written under the same
    ''' tags. Colours are "#RRGGBB" when read from a control but bare "RRGGBB" when parsed back from
    ''' HTML.
    ''' </summary>
    Private Structure HtmlFont
        Dim Colour As String
        Dim BackColour As String
        Dim Name As String
        Dim Size As Short
        Dim Align As String
        Dim Bold As Boolean
        Dim Italic As Boolean
        Dim Underline As Boolean
        Dim Strike As Boolean

        ''' <summary>
        ''' Compares all nine fields; ConvertToHTML relies on it through the = and &lt;&gt;
        ''' operators to decide where tags change. VB string equality treats Nothing and "" alike,
        ''' so a fresh value equals one whose string fields are empty.
        ''' </summary>
        Public Overrides Function Equals(ByVal o As Object) As Boolean
            If Not TypeOf o Is HtmlFont Then
                Return False
            End If

            Dim htmlFon As HtmlFont = CType(o, HtmlFont)

            If Me.Colour = htmlFon.Colour AndAlso
               Me.BackColour = htmlFon.BackColour AndAlso
               Me.Name = htmlFon.Name AndAlso
               Me.Size = htmlFon.Size AndAlso
               Me.Bold = htmlFon.Bold AndAlso
               Me.Italic = htmlFon.Italic AndAlso
               Me.Underline = htmlFon.Underline AndAlso
               Me.Strike = htmlFon.Strike AndAlso
               Me.Align = htmlFon.Align Then

                Return True

            Else
                Return False

            End If
        End Function

        Public Shared Operator =(ByVal item1 As HtmlFont, ByVal item2 As HtmlFont) As Boolean
            Return item1.Equals(item2)
        End Operator

        Public Shared Operator <>(ByVal item1 As HtmlFont, ByVal item2 As HtmlFont) As Boolean
            Return Not (item1.Equals(item2))
        End Operator

        ''' <summary>
        ''' Describes a whole text in one font and colour. BackColour and Align stay empty, and the
        ''' font-tag output that uses this value reads neither.
        ''' </summary>
        Public Shared Function GetHtmlFont(ByVal font As Font, ByVal color As Color) As HtmlFont
            Dim htmlFont As HtmlFont

            htmlFont.Colour = HtmlColorFromColor(color)
            htmlFont.BackColour = ""
            htmlFont.Align = ""

            htmlFont.Bold = font.Bold
            htmlFont.Italic = font.Italic
            htmlFont.Underline = font.Underline
            htmlFont.Strike = font.Strikeout

            htmlFont.Name = font.FontFamily.Name
            ' Converting to Short rounds to the nearest whole point, so 8.25 pt becomes 8.
            htmlFont.Size = CType(font.Size, Short)

            Return htmlFont
        End Function
    End Structure

    ''' <summary>
    ''' Each character is selected in turn and its formatting is read. On any change, the previous
    ''' run's tags are closed in reverse order of opening and the new run's tags are opened. The
    ''' caller's selection is changed while this runs.
    ''' </summary>
    Public Shared Function ConvertToHTML(ByVal rtfSource As RichTextBox, ByVal simpleTextMode As Boolean) As String
        Dim HTML As String
        Dim sChar As String

        Dim currentFont As New HtmlFont
        Dim htmlFont As New HtmlFont

        If rtfSource.Text.Length = 0 Then Return String.Empty

        Dim oldCaretPosition As Int64 = 0
        Dim oldLenght As Int64 = rtfSource.TextLength
        HTML = "<html>"

        Dim text As String = rtfSource.Text
        For currentCharacterCounter As Integer = 1 To rtfSource.Text.Length

            ' Selecting a single character makes the Selection* properties report that character's
            ' own formatting. The counter is 1-based for Mid, so the selection starts one position
            ' earlier.
            rtfSource.Select(currentCharacterCounter - 1, 1)
            htmlFont = GetFontFromSelection(rtfSource)

            ' currentFont starts empty and the read colour is never empty, so the first character
            ' always differs and opens the first tags.
            If htmlFont <> currentFont Then
                ' Nothing is open before the first character, so closing is skipped there. Closing
                ' runs s, u, i, b to mirror the b, i, u, s opening order, which keeps the markup
                ' nested.
                If currentCharacterCounter <> 1 Then
                    If currentFont.Strike Then HTML = HTML & "</s>"
                    If currentFont.Underline Then HTML = HTML & "</u>"
                    If currentFont.Italic Then HTML = HTML & "</i>"
                    If currentFont.Bold Then HTML = HTML & "</b>"

                    If Not simpleTextMode Then HTML = HTML & "</span>" Else HTML = HTML & "</font>"
                    ' A paragraph is closed and reopened only when alignment changes; other
                    ' changes stay inside the current p. Simple mode writes no paragraphs at all.
                    If (Not simpleTextMode) AndAlso htmlFont.Align <> currentFont.Align Then HTML = HTML & "</p>" & vbNewLine
                End If
                ' For the first character the empty starting Align differs from the real one, such
                ' as "Left", so non-simple output always begins with a paragraph.
                If (Not simpleTextMode) AndAlso (htmlFont.Align <> currentFont.Align) Then HTML = HTML & GetParagraphText(htmlFont.Align)
                If Not simpleTextMode Then HTML = HTML & GetSpanText(htmlFont) Else HTML = HTML & GetFontText(htmlFont)
                If htmlFont.Bold Then HTML = HTML & "<b>"
                If htmlFont.Italic Then HTML = HTML & "<i>"
                If htmlFont.Underline Then HTML = HTML & "<u>"
                If htmlFont.Strike Then HTML = HTML & "<s>"
            End If
            sChar = Mid(text, currentCharacterCounter, 1)
            If sChar = Convert.ToChar(10) Then   'søker etter linsjesjakk
                ' A line feed becomes a break tag instead of text; the two modes differ only in
                ' the self-closing form.
                If Not simpleTextMode Then HTML = HTML & "<br>" Else HTML = HTML & "<br/>"
            Else
                If Not simpleTextMode Then
                    ' Mid with length 1 yields one character for every counter in range, so
                    ' CharHtmlEncode handles it. Named escapes such as &amp; are kept, but numeric
                    ' ones are turned back into the raw character.
                    If Not String.IsNullOrEmpty(sChar) AndAlso sChar.Length = 1 Then
                        Dim html_encode As String = CharHtmlEncode(sChar(0))
                        HTML = HTML & html_encode
                    Else
                        HTML = HTML & HttpUtility.HtmlEncode(sChar)
                    End If
                Else
                    HTML = HTML & SimpleHtmlEncode(sChar)
                End If
            End If
            ' Stored so the next character is compared with this one, not with the start of the
            ' run.
            currentFont = htmlFont
        Next
        ' The last run is still open after the loop. Its tags are closed here, along with the span
        ' and p (or the font tag) opened for it.
        If currentFont.Strike Then HTML = HTML & "</s>"
        If currentFont.Underline Then HTML = HTML & "</u>"
        If currentFont.Italic Then HTML = HTML & "</i>"
        If currentFont.Bold Then HTML = HTML & "</b>"
        If Not simpleTextMode Then
            HTML = HTML & "</span></p></html>"
        Else
            HTML = HTML & "</font></html>"
        End If
        ' Leaves a selection from position 0 over the text length saved before the loop.
        rtfSource.Select(CInt(oldCaretPosition), CInt(oldLenght))

        Return HTML

    End Function

    ''' <summary>
    ''' Builds the same markup for a plain string in one font and colour. A single font tag and the
    ''' b/i/u/s tags wrap the whole text, line feeds become &lt;br&gt;, and each other character
    ''' goes through CharHtmlEncode. The font-tag form is one that ConvertToRTF also accepts.
    ''' </summary>
    Public Shared Function ConvertToHTML(ByVal text As String, ByVal font As Font, ByVal color As Color) As String
        Dim retVal As String

        If text.Length = 0 Then Return String.Empty

        Dim currentFont As New HtmlFont
        currentFont = HtmlFont.GetHtmlFont(font, color)

        retVal = "<html>"
        retVal = retVal & GetFontText(currentFont)
        If font.Bold Then retVal = retVal & "<b>"
        If font.Italic Then retVal = retVal & "<i>"
        If font.Underline Then retVal = retVal & "<u>"
        If font.Strikeout Then retVal = retVal & "<s>"

        Dim sChar As String
        For currentCharacterCounter As Integer = 1 To text.Length
            sChar = Mid(text, currentCharacterCounter, 1)
            If sChar = Convert.ToChar(10) Then   'søker etter linsjesjakk
                retVal = retVal & "<br>"
            ElseIf Not String.IsNullOrEmpty(sChar) AndAlso sChar.Length = 1 Then
                Dim html_encode As String = CharHtmlEncode(sChar(0))
                retVal = retVal & html_encode
            Else
                retVal = retVal & HttpUtility.HtmlEncode(sChar)
            End If
        Next

        If font.Strikeout Then retVal = retVal & "</s>"
        If font.Underline Then retVal = retVal & "</u>"
        If font.Italic Then retVal = retVal & "</i>"
        If font.Bold Then retVal = retVal & "</b>"
        retVal = retVal & "</font></html>"

        Return retVal
    End Function

    ''' <summary>
    ''' Runs HttpUtility.HtmlEncode and undoes only numeric character references. For "&amp;#233;"
    ''' the Substring starts after "&amp;#" and takes Length - 3 = 3 characters, "233", which parses
    ''' and comes back as ChrW(233). Named results such as "&amp;lt;" are returned as HtmlEncode
    ''' gave them.
    ''' </summary>
    Private Shared Function CharHtmlEncode(ByVal currentCharacter As Char) As String
        Dim result As String = HttpUtility.HtmlEncode(currentCharacter)
        If Not String.IsNullOrEmpty(result) AndAlso result.StartsWith("&#") AndAlso result.EndsWith(";") Then
            Dim temp = result.Substring("&#".Length, result.Length - 3)
            Dim resultNumber As Integer = 0
            If (Not String.IsNullOrEmpty(temp)) AndAlso Int32.TryParse(temp, resultNumber) Then
                Return ChrW(resultNumber)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Writes two hex digits per channel, padding because Hex drops leading zeros. R=255, G=0,
    ''' B=128 gives "FF", "00" and "80", so the result is "#FF0080".
    ''' </summary>
    Private Shared Function HtmlColorFromColor(ByRef clr As Color) As String
        Dim sHtmlColor As String = ""
        Dim sRed As String
        Dim sGreen As String
        Dim sBlue As String

        sRed = Hex(clr.R)
        sGreen = Hex(clr.G)
        sBlue = Hex(clr.B)

        If sRed.Length = 1 Then sRed = "0" & sRed
        If sGreen.Length = 1 Then sGreen = "0" & sGreen
        If sBlue.Length = 1 Then sBlue = "0" & sBlue

        sHtmlColor = sRed & sGreen & sBlue
        sHtmlColor = "#" & sHtmlColor

        Return sHtmlColor
    End Function


    ''' <summary>
    ''' Reads the formatting of the current selection; ConvertToHTML calls it with one character
    ''' selected. BackColour is always filled here, so spans written from a RichTextBox always carry
    ''' a background. Align is the alignment enum's name, such as "Center".
    ''' </summary>
    Private Shared Function GetFontFromSelection(ByVal rtfSource As RichTextBox) As HtmlFont
        Dim html As HtmlFont
        Dim font As Font

        With rtfSource
            html.Colour = HtmlColorFromColor(.SelectionColor)
            html.BackColour = HtmlColorFromColor(.SelectionBackColor)
            html.Align = .SelectionAlignment.ToString
            font = .SelectionFont
            html.Bold = font.Bold
            html.Italic = font.Italic
            html.Underline = font.Underline
            html.Strike = font.Strikeout
            html.Name = font.FontFamily.Name
            html.Size = CType(font.Size, Short)
        End With

        Return html
    End Function

    ''' <summary>
    ''' Builds the inline style for one run, adding background only when BackColour is non-empty.
    ''' GetFontFromSpanTag parses this exact text back, so the field order, the "pt;" suffix and the
    ''' closing double quote must stay. Arial 10 pt black on white gives style="font-family: Arial;
    ''' font-size: 10pt; color: #000000; background: #FFFFFF".
    ''' </summary>
    Private Shared Function GetSpanText(ByVal font As HtmlFont) As String
        Dim spanHTML As String
        If String.IsNullOrEmpty(font.BackColour) Then
            spanHTML = "<span style=" & Chr(34) & "font-family: " & font.Name & "; font-size: " & font.Size & "pt; color: " & font.Colour & Chr(34) & ">"
        Else
            spanHTML = "<span style=" & Chr(34) & "font-family: " & font.Name & "; font-size: " & font.Size & "pt; color: " & font.Colour & "; background: " & font.BackColour & Chr(34) & ">"
        End If
        Return spanHTML
    End Function

    ''' <summary>
    ''' Writes the point size straight into the size attribute, for example size='10'.
    ''' GetFontFromFontTag depends on single quotes around face and size and double quotes around
    ''' color.
    ''' </summary>
    Private Shared Function GetFontText(ByVal font As HtmlFont) As String
        Dim fontHTML As String
        fontHTML = "<font face='" & font.Name & "' size='" & font.Size & "' color=" & Chr(34) & font.Colour & Chr(34) & ">"
        Return fontHTML
    End Function

    ''' <summary>
    ''' Puts the alignment name in both attributes: "Center" gives &lt;p align=Center
    ''' style='text-align:Center'&gt;, and GetAlign reads the single-quoted style back.
    ''' </summary>
    Private Shared Function GetParagraphText(ByVal align As String) As String
        Return String.Format("<p align={0} style='text-align:{0}'>", align)
    End Function

    ''' <summary>
    ''' Escapes only &amp;, &lt; and &gt;; every other character, quotes included, is returned
    ''' unchanged. SimpleHtmlDecode reverses it.
    ''' </summary>
    Private Shared Function SimpleHtmlEncode(ByVal character As String) As String
        Select Case character
            Case "&"
                character = "&amp;"
            Case "<"
                character = "&lt;"
            Case ">"
                character = "&gt;"
        End Select

        Return character
    End Function
#Region " Convert HTML to RTF"
    ''' <summary>
    ''' Turns the dialect written by ConvertToHTML into an RTF document. Each pass cuts the first
    ''' tag off sHTML. A p tag starts a paragraph with its alignment, a span or font tag records the
    ''' run's formatting and collects its text, and the closing tag writes the run. Empty input
    ''' returns an empty string, as does input that still has text left but no more tags.
    ''' </summary>
    Public Shared Function ConvertToRTF(ByVal sHTML As String, ByVal defFont As Font, ByVal simpleTextMode As Boolean) As String
        Dim sRTF As String
        Dim sTag As String
        Dim sSpanText As String
        Dim sFont As String = String.Empty

        Dim currentFont As New HtmlFont
        Dim lstFont As New List(Of String)
        Dim lstColor As New List(Of String)

        If String.IsNullOrEmpty(sHTML) Then Return String.Empty

        ' The html wrapper carries no formatting and is dropped before the loop starts cutting
        ' tags.
        sHTML = sHTML.Replace("<html>", "").Replace("</html>", "")
        sRTF = String.Empty
        sSpanText = String.Empty
        sTag = String.Empty
        Dim oldSHTML As String
        Dim tempSTR As String

        ' The default font's name is placed before any parsed font, so once CreateRtfHead inserts
        ' the blank entry it becomes \f1.
        If defFont IsNot Nothing Then
            lstFont.Add(defFont.Name)
        End If

        ' Starts the body; the header is prepended after the loop, once all fonts and colours are
        ' known.
        sRTF = "\viewkind4\uc1"

        Dim count As Integer = 0
        'Process Span Text
        Do While Not String.IsNullOrEmpty(sHTML)
            count += 1
            oldSHTML = sHTML
            sTag = GetFirstTag(sHTML)
            'if the input is not a home made input (i.e. TextBox with no . . .)
            If oldSHTML = sHTML Then
                ' GetFirstTag leaves sHTML untouched when no '<' remains. Unchanged input
                ' therefore means leftover plain text, and the conversion ends with an empty
                ' string; this check also guarantees the loop terminates.
                Return String.Empty
            End If

            ' "</p>" does not contain "<p", so closing paragraph tags match no branch and are
            ' skipped.
            If sTag.Contains("<p") Then
                sRTF = sRTF & "\pard"
                sRTF = sRTF & GetAlign(sTag)
            ElseIf sTag.Contains("<span") OrElse sTag.Contains("<font") Then
                If sTag.Contains("<span") Then
                    currentFont = GetFontFromSpanTag(sTag)
                Else
                    currentFont = GetFontFromFontTag(sTag)
                End If

                ' Each distinct name and colour is stored once, and its list position later
                ' becomes the \f or \cf number, so entries must never be removed or reordered.
                If Not lstFont.Contains(currentFont.Name) Then lstFont.Add(currentFont.Name)
                If Not lstColor.Contains(currentFont.Colour) Then lstColor.Add(currentFont.Colour)
                If (Not String.IsNullOrEmpty(currentFont.BackColour)) AndAlso (Not lstColor.Contains(currentFont.BackColour)) Then lstColor.Add(currentFont.BackColour)

                sFont = String.Empty
                ' Takes everything up to the first closing span or font tag and leaves that tag at
                ' the front of sHTML for the next outer pass. sFont was cleared just above, so
                ' each run writes only its own text.
                sSpanText = GetSpanText(sHTML, simpleTextMode)
                Do While Not String.IsNullOrEmpty(sSpanText)

                    ' The text is HTML-decoded first, then backslash and braces, which are RTF
                    ' control characters, are escaped. Backslash goes first so the added
                    ' backslashes are not doubled.
                    sFont = sFont & GetFirstText(sSpanText, simpleTextMode).Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
                    ' Flags apply to the whole run wherever the tag appears, because the run's
                    ' formatting is written only at its closing tag. Closing tags such as </b>
                    ' match no case and change nothing.
                    sTag = GetFirstTag(sSpanText)

                    'Only check the BIUS and <br> tags we don't need anything else:
                    Select Case sTag.ToLower
                        Case "<b>"
                            currentFont.Bold = True
                        Case "<i>"
                            currentFont.Italic = True
                        Case "<u>"
                            currentFont.Underline = True
                        Case "<s>"
                            currentFont.Strike = True
                        ' Both break spellings, one from each mode, become an RTF paragraph mark.
                        Case "<br>", "<br/>"
                            sFont = sFont + "\par " + vbCrLf
                    End Select

                Loop

            ElseIf sTag.Contains("</span>") OrElse sTag.Contains("</font>") Then
                'Build H/B/I/U
                If Not String.IsNullOrEmpty(sFont) Then
                    'StartRtfFormat
                    sRTF = sRTF & GetStartRtfFormat(currentFont, lstFont, lstColor)
                    ' Text
                    sRTF = sRTF & sFont
                    'EndRtfFormat
                    sRTF = sRTF & GetEndRtfFormat(currentFont, lstFont, lstColor)
                End If
            End If
        Loop

        'Create RTF Head
        tempSTR = CreateRtfHead(lstFont, lstColor)
        ' The header must be built after the body: CreateRtfHead inserts a blank first font into
        ' lstFont, and GetStartRtfFormat has already added 1 to allow for it.
        sRTF = tempSTR & sRTF
        ' Closes the last paragraph and the {\rtf1 group opened by the header.
        sRTF = sRTF & "\par" & vbCrLf & "}"

        Return sRTF

    End Function
#Region "Utils"
    ''' <summary>
    ''' Reads one channel from a colour stored without "#". For "FF0080", GetRed takes characters
    ''' 1-2, "FF", read as &amp;HFF giving 255; GetGreen takes 3-4 and GetBlue 5-6. On Error Resume
    ''' Next keeps a bad pair from raising.
    ''' </summary>
    Private Shared Function GetRed(ByVal HexString As String) As Integer
        On Error Resume Next
        Dim HexVal As String
        HexVal = Mid(HexString, 1, 2)
        Return Convert.ToInt32(CDec("&H" & HexVal))
    End Function

    Private Shared Function GetGreen(ByVal HexString As String) As Integer
        On Error Resume Next
        Dim HexVal As String
        HexVal = Mid(HexString, 3, 2)
        Return Convert.ToInt32(CDec("&H" & HexVal))
    End Function

    Private Shared Function GetBlue(ByVal HexString As String) As Integer
        On Error Resume Next
        Dim HexVal As String
        HexVal = Mid(HexString, 5, 2)
        Return Convert.ToInt32(CDec("&H" & HexVal))
    End Function

    ''' <summary>
    ''' Returns the half-point value that \fs expects. "1" to "7" are treated as HTML font sizes and
    ''' go through a fixed table, so "3" gives 24, which is 12 pt. Any other value is read as points
    ''' and doubled, so "10" gives "20".
    ''' </summary>
    Private Shared Function GetFontSize(ByVal sSize As String) As String
        On Error Resume Next
        Select Case sSize
            Case "1"
                Return "15"
            Case "2"
                Return "20"
            Case "3"
                Return "24"
            Case "4"
                Return "27"
            Case "5"
                Return "36"
            Case "6"
                Return "48"
            Case "7"
                Return "72"
        End Select

        Return CStr(Math.Round(Val(sSize), 1) * 2)
    End Function

    ''' <summary>
    ''' Writes the opening control words for one run. Colour and font numbers add 1 to the list
    ''' position: the colour table starts with an empty auto entry, and CreateRtfHead puts a blank
    ''' font first. With lstFont = {"Arial","Calibri"}, Calibri becomes \f2. The trailing space ends
    ''' the last control word so the text is not read as part of it.
    ''' </summary>
    Private Shared Function GetStartRtfFormat(ByVal font As HtmlFont, ByVal fontTable As List(Of String), ByVal colorTable As List(Of String)) As String
        Dim ret As String = String.Empty
        Dim fontIndex As Integer
        Dim colorIndex As Integer
        Dim backColorIndex As Integer

        fontIndex = fontTable.IndexOf(font.Name) + 1
        colorIndex = colorTable.IndexOf(font.Colour) + 1
        If (Not String.IsNullOrEmpty(font.BackColour)) Then backColorIndex = colorTable.IndexOf(font.BackColour) + 1

        ret = ret & "\cf" & colorIndex.ToString()
        If (Not String.IsNullOrEmpty(font.BackColour)) Then ret = ret & "\highlight" & backColorIndex.ToString()
        If font.Bold Then ret = ret & "\b"
        If font.Italic Then ret = ret & "\i"
        If font.Underline Then ret = ret & "\ul"
        If font.Strike Then ret = ret & "\strike"
        ret = ret & "\f" & fontIndex.ToString()
        ret = ret & "\fs" & GetFontSize(font.Size.ToString())
        ret = ret & " "

        Return ret

    End Function

    ''' <summary>
    ''' Switches off only bold, italic, underline and strike. Colour, font and size are left as they
    ''' are, and each run's opening writes \cf, \f and \fs again.
    ''' </summary>
    Private Shared Function GetEndRtfFormat(ByVal font As HtmlFont, ByVal fontTable As List(Of String), ByVal colorTable As List(Of String)) As String
        Dim ret As String = String.Empty
        Dim fontIndex As Integer
        Dim colorIndex As Integer
        Dim backColorIndex As Integer

        fontIndex = fontTable.IndexOf(font.Name)
        colorIndex = colorTable.IndexOf(font.Colour)
        backColorIndex = colorTable.IndexOf(font.BackColour)

        If font.Bold Then ret = ret & "\b0"
        If font.Italic Then ret = ret & "\i0"
        If font.Underline Then ret = ret & "\ulnone"
        If font.Strike Then ret = ret & "\strike0"

        Return ret
    End Function

    ''' <summary>
    ''' Builds "{\rtf1\ansi" plus the font and colour tables. It inserts a blank name at position 0
    ''' of the caller's list, so it must run once, after every GetStartRtfFormat call. Each font is
    ''' written as {\fN\fnil\fcharset0 name;}. Colours follow the leading ";" auto entry, each
    ''' written as \redR\greenG\blueB.
    ''' </summary>
    Private Shared Function CreateRtfHead(ByVal fontTable As List(Of String), ByVal colorTable As List(Of String)) As String
        Dim ret As String = String.Empty
        Dim sFontTable As String = String.Empty
        Dim sColorTable As String = String.Empty
        fontTable.Insert(0, "")

        'Create FontTbl
        sFontTable = "\deff0{\fonttbl"
        For fontIndex As Integer = 0 To fontTable.Count - 1
            sFontTable = sFontTable & "{\f" & fontIndex & "\fnil\fcharset0 " & fontTable(fontIndex) & ";}"
        Next
        sFontTable = sFontTable & "}"

        'Create colorTable
        sColorTable = "{\colortbl ;"
        For colorIndex As Integer = 0 To colorTable.Count - 1
            sColorTable = sColorTable & "\red" & GetRed(colorTable(colorIndex)) & "\green" & GetGreen(colorTable(colorIndex)) & "\blue" & GetBlue(colorTable(colorIndex)) & ";"
        Next
        sColorTable = sColorTable & "}"

        ret = "{\rtf1\ansi" & sFontTable & vbCrLf & sColorTable & vbCrLf

        Return ret

    End Function

    Private Shared Function GetAlign(ByVal pTag As String) As String
        Dim sRTF As String = String.Empty
        ' The greedy (.)* runs to the last single quote, so <p align=Center
        ' style='text-align:Center'> matches "'text-align:Center'" and trims to "Center".
        Dim sPattern As String = "'" & "text-align:(.)*'"

        Try
            Dim sCell As New Regex(sPattern, RegexOptions.IgnoreCase)
            sRTF = sCell.Match(pTag).Value
            sRTF = sRTF.Replace("'text-align:", "").Replace("'", "").Trim
        Catch ex As Exception
        End Try

        ' Maps only center, left and right, to \qc, \ql and \qr. The check ignores case and tests
        ' "center" first.
        If sRTF.ToLower.Contains("center") Then
            sRTF = "\qc"
        ElseIf sRTF.ToLower.Contains("left") Then
            sRTF = "\ql"
        ElseIf sRTF.ToLower.Contains("right") Then
            sRTF = "\qr"
        End If

        Return sRTF

    End Function

    ''' <summary>
    ''' Reverses GetSpanText's style string with greedy regexes. The example style yields Arial, 10,
    ''' "000000" and "FFFFFF", with "#" removed to suit GetRed, GetGreen and GetBlue. Any exception
    ''' ends parsing and returns the fields read so far; the rest keep their defaults.
    ''' </summary>
    Private Shared Function GetFontFromSpanTag(ByVal spanTag As String) As HtmlFont
        Dim font As New HtmlFont
        Try

            'Font-Family
            Dim currentRegex As New Regex("font-family:(.)*; font-size:", RegexOptions.IgnoreCase)
            font.Name = currentRegex.Match(spanTag).Value
            font.Name = font.Name.Replace("font-family:", "").Replace("font-size:", "").Replace(";", "").Trim

            ' Font Size
            currentRegex = New Regex("font-size:(.)*pt;", RegexOptions.IgnoreCase)
            Dim strFontSize As String = currentRegex.Match(spanTag).Value
            Dim fontSize As String = strFontSize.Replace("font-size:", "").Replace("pt;", "").Trim
            font.Size = CType(fontSize, Short)

            'Font Color
            currentRegex = New Regex("color:(.)*;", RegexOptions.IgnoreCase)
            font.Colour = currentRegex.Match(spanTag).Value
            font.Colour = font.Colour.Replace("color:", "").Replace(";", "").Replace("#", "").Trim

            'Font Background Color
            currentRegex = New Regex("background:(.)*" & Chr(34), RegexOptions.IgnoreCase)
            Dim backColor As String = currentRegex.Match(spanTag).Value
            If Not String.IsNullOrEmpty(backColor) Then
                font.BackColour = backColor
                font.BackColour = font.BackColour.Replace("background:", "").Replace(Chr(34), "").Replace("#", "").Trim
            End If

        Catch ex As Exception
        End Try
        Return font
    End Function

    ''' <summary>
    ''' Reads the tag GetFontText writes: &lt;font face='Arial' size='10' color="#000000"&gt; gives
    ''' Arial, 10 and "000000". The greedy size pattern stops after 10 only because color uses
    ''' double quotes. Exceptions end parsing, as in GetFontFromSpanTag.
    ''' </summary>
    Private Shared Function GetFontFromFontTag(ByVal fontTag As String) As HtmlFont
        Dim retVal As New HtmlFont
        Try

            '<font face= size= color= >
            Dim currentRegex As New Regex("face='(.)*' size=", RegexOptions.IgnoreCase)
            retVal.Name = currentRegex.Match(fontTag).Value
            retVal.Name = retVal.Name.Replace("face='", "").Replace("' size=", "").Replace(";", "").Trim

            currentRegex = New Regex("size='(.)*'", RegexOptions.IgnoreCase)
            Dim strFontSize As String = currentRegex.Match(fontTag).Value
            Dim fontSize As String = strFontSize.Replace("size='", "").Replace("'", "").Trim
            retVal.Size = CType(fontSize, Short)

            currentRegex = New Regex("color=" & Chr(34) & "(.)*" & Chr(34), RegexOptions.IgnoreCase)
            retVal.Colour = currentRegex.Match(fontTag).Value
            retVal.Colour = retVal.Colour.Replace("color=" & Chr(34), "").Replace(Chr(34), "").Replace("#", "").Trim
        Catch ex As Exception
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Removes the first tag, from the first '&lt;' to the first '&gt;', from the caller's string
    ''' and returns it. Any text before the tag stays in sHTML. With no '&lt;' it returns an empty
    ''' string and leaves sHTML unchanged. Expects a '&gt;' to follow the first '&lt;'.
    ''' </summary>
    Private Shared Function GetFirstTag(ByRef sHTML As String) As String
        Dim leftIndex As Integer
        Dim rightIndex As Integer
        Dim sTag As String = String.Empty

        leftIndex = sHTML.IndexOf("<")
        rightIndex = sHTML.IndexOf(">")
        If leftIndex >= 0 Then
            sTag = sHTML.Substring(leftIndex, rightIndex - leftIndex + 1)
            sHTML = sHTML.Remove(leftIndex, rightIndex - leftIndex + 1)
        End If

        Return sTag

    End Function

    ''' <summary>
    ''' Cuts the text before the first '&lt;' off the caller's string and returns it decoded: fully
    ''' in normal mode, or only the three SimpleHtmlEncode entities in simple mode. With no '&lt;'
    ''' left, the rest is returned as is and sHTML becomes empty, which ends ConvertToRTF's inner
    ''' loop.
    ''' </summary>
    Private Shared Function GetFirstText(ByRef sHTML As String, ByVal simpleTextMode As Boolean) As String
        Dim sText As String = String.Empty
        Dim index As Integer

        index = sHTML.IndexOf("<")
        If index >= 0 Then
            sText = sHTML.Substring(0, index)
            If Not simpleTextMode Then
                sText = HttpUtility.HtmlDecode(sText)
            Else
                sText = SimpleHtmlDecode(sText)
            End If
            sHTML = sHTML.Remove(0, index)
        Else
            sText = sHTML
            sHTML = String.Empty
        End If

        Return sText

    End Function

    ''' <summary>
    ''' Cuts a run's content off the caller's string, up to but not including the first
    ''' "&lt;/span&gt;", or "&lt;/font&gt;" when no span closes. With neither present it returns an
    ''' empty string and leaves sHTML unchanged.
    ''' </summary>
    Private Shared Function GetSpanText(ByRef sHTML As String, ByVal simpleTextMode As Boolean) As String
        Dim sText As String = String.Empty
        Dim index As Integer

        index = sHTML.IndexOf("</span>")
        If index < 0 Then index = sHTML.IndexOf("</font>")

        If index >= 0 Then
            sText = sHTML.Substring(0, index)
            sHTML = sHTML.Remove(0, index)
        End If

        Return sText

    End Function

    ''' <summary>
    ''' Reverses SimpleHtmlEncode; both Nothing and an empty string give an empty string.
    ''' </summary>
    Private Shared Function SimpleHtmlDecode(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        text = text.Replace("&amp;", "&")
        text = text.Replace("&lt;", "<")
        text = text.Replace("&gt;", ">")
        Return text
    End Function
#End Region

#End Region

End Class
