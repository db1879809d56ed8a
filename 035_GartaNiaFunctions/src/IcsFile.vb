' Pulls the subject, location and body out of an iCalendar text file by searching for fixed marker
' strings rather than parsing its properties. The path constructor reads the file only when it
' exists and has an .ics extension in any letter case. It fills Subject and Location, then, if the
' HTML marker occurs, HTMLBody plus a plain Body made by StripHTML, and otherwise Body from the
' DESCRIPTION text. The shared extractors work on any text and return an empty string for null or
' empty input or when their markers are not found.
Imports System.IO

Public Class IcsFile

    ''' <summary>
    ''' The subject value starts after the first colon that follows this marker, which skips the
    ''' LANGUAGE parameter's value.
    ''' </summary>
    Public Const SUBJECT_START_TAG As String = "SUMMARY;LANGUAGE="
    Public Const SUBJECT_END_TAG As String = "TRANSP:"
    Public Const BODY_START_TAG As String = "DESCRIPTION:"
    Public Const BODY_END_TAG As String = "DTEND;"
    ''' <summary>
    ''' The HTML body starts right after this marker and runs until HTML_BODY_END_TAG or, failing
    ''' that, a closing HTML tag.
    ''' </summary>
    Public Const HTML_BODY_START_TAG As String = "FMTTYPE=text/html:"
    Public Const HTML_BODY_END_TAG As String = "X-MICROSOFT-CDO-BUSYSTATUS:"
    Public Const SEPARATOR As String = ":"
    Public Const LOCATION_START_TAG As String = "LOCATION:"

    Private _Subject As String = String.Empty
    Private _Body As String = String.Empty
    Private _HTMLBody As String = String.Empty
    Private _Location As String = String.Empty

    Public Property Subject As String
        Get
            Return _Subject
        End Get
        Set(value As String)
            _Subject = value
        End Set
    End Property
    Public Property Body As String
        Get
            Return _Body
        End Get
        Set(value As String)
            _Body = value
        End Set
    End Property
    Public Property HTMLBody As String
        Get
            Return _HTMLBody
        End Get
        Set(value As String)
            _HTMLBody = value
        End Set
    End Property
    Public Property Location As String
        Get
            Return _Location
        End Get
        Set(value As String)
            _Location = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(icsFilePath As String)
        MyClass.New()
        If File.FileExists(icsFilePath) AndAlso Path.GetExtension(icsFilePath).ToLower = ".ics" Then
            Dim icsText As String = IO.File.ReadAllText(icsFilePath)
            Me.Subject = ExtcarctSubject(icsText)
            Me.Location = ExtractLocation(icsText)
            If Not String.IsNullOrEmpty(icsText) Then
                If icsText.Contains(HTML_BODY_START_TAG) Then
                    Me.HTMLBody = ExtcarctHtmlBody(icsText)
                    Me.Body = StripHTML(Me.HTMLBody)
                Else
                    Me.Body = ExtcarctBody(icsText)
                End If
                ' Body is a property, so VB passes a temporary copy ByRef and writes the unescaped
                ' text back to Body after the call; HTMLBody is never unescaped.
                FixExtractedFromIcsText(Me.Body)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Cuts from the marker to the next colon, then up to TRANSP:, and otherwise to the end of the
    ''' first line. For example, "SUMMARY;LANGUAGE=en-us:Team sync" followed by a line break and
    ''' "TRANSP:" gives "Team sync" once the trailing line break is dropped.
    ''' </summary>
    Public Shared Function ExtcarctSubject(fileContent As String) As String
        If String.IsNullOrEmpty(fileContent) Then
            Return String.Empty
        End If
        Dim subject As String = String.Empty
        Dim index As Integer = fileContent.IndexOf(SUBJECT_START_TAG)
        If index > 0 Then
            fileContent = fileContent.Remove(0, index)
            index = fileContent.IndexOf(":")
            If index > 0 Then
                fileContent = fileContent.Remove(0, index + ":".Length)
                index = fileContent.IndexOf(SUBJECT_END_TAG)
                If index > 0 Then
                    subject = fileContent.Remove(index, fileContent.Length - index)
                    ' A line break followed by a tab is an iCalendar folded continuation line, so
                    ' removing the pair rejoins the value.
                    subject = subject.Replace(vbNewLine + vbTab, "")
                    ' VB literals have no escapes, so "\n" here is the two-character iCalendar
                    ' escape, and it is turned into a real line break.
                    subject = subject.Replace("\n", vbNewLine)
                Else
                    ' Without TRANSP:, the subject is the rest of the first line; if no line break
                    ' follows either, the subject stays empty.
                    index = fileContent.IndexOf(vbNewLine)
                    If index > 0 Then
                        subject = fileContent.Remove(index, fileContent.Length - index)
                    End If
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(subject) Then
            If subject.EndsWith(vbNewLine) Then
                ' Only one trailing line break is removed.
                index = subject.LastIndexOf(vbNewLine)
                If index > 0 Then
                    subject = subject.Remove(index, vbNewLine.Length)
                End If
            End If
            FixExtractedFromIcsText(subject)
        End If
        Return subject
    End Function

    Public Shared Function ExtractLocation(fileContent As String) As String
        If String.IsNullOrEmpty(fileContent) Then
            Return String.Empty
        End If
        Dim location As String = String.Empty
        ' Splitting on CR and LF separately leaves an empty entry between the two characters of
        ' each line break, and the emptiness check below skips it.
        Dim splitByNewLine = fileContent.Split(vbNewLine.ToCharArray())
        If splitByNewLine IsNot Nothing Then
            For Each line In splitByNewLine
                If Not String.IsNullOrEmpty(line) Then
                    ' Collects the LOCATION line and the tab-indented continuation lines right
                    ' after it, stopping at the first other non-empty line; continuation lines
                    ' keep their leading tab.
                    If line.StartsWith(IcsFile.LOCATION_START_TAG) Then
                        location += line
                    Else
                        If Not String.IsNullOrEmpty(location) Then
                            If line.StartsWith(vbTab) Then
                                location += line
                            Else
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If Not String.IsNullOrEmpty(location) Then
            location = location.Replace(IcsFile.LOCATION_START_TAG, "")
            location = location.Replace(vbNewLine, "")
            FixExtractedFromIcsText(location)
        End If
        Return location
    End Function

    ''' <summary>
    ''' Takes everything between DESCRIPTION: and the next DTEND;, rejoins folded lines and turns
    ''' literal "\n" escapes into line breaks. The other escapes are left for
    ''' FixExtractedFromIcsText, and if DTEND; never follows, the result is empty.
    ''' </summary>
    Public Shared Function ExtcarctBody(fileContent As String) As String
        If String.IsNullOrEmpty(fileContent) Then
            Return String.Empty
        End If
        Dim body As String = String.Empty
        Dim index As Integer = fileContent.IndexOf(BODY_START_TAG)
        If index > 0 Then
            fileContent = fileContent.Remove(0, index + BODY_START_TAG.Length)
            index = fileContent.IndexOf(BODY_END_TAG)
            If index > 0 Then
                body = fileContent.Remove(index, fileContent.Length - index)
                body = body.Replace(vbNewLine + vbTab, "")
                body = body.Replace("\n", vbNewLine)
            End If
        End If
        Return body
    End Function

    ''' <summary>
    ''' Returns the text from the HTML marker up to the busy-status marker, with folded lines
    ''' rejoined. Without that marker it rejoins the whole remainder, cuts at the first
    ''' "&lt;/HTML&gt;" or, only when that is absent, "&lt;/html&gt;", and appends "&lt;/HTML&gt;".
    ''' Other letter casings are not found and give an empty result.
    ''' </summary>
    Public Shared Function ExtcarctHtmlBody(fileContent As String) As String
        If String.IsNullOrEmpty(fileContent) Then
            Return String.Empty
        End If
        Dim body As String = String.Empty
        Dim index As Integer = fileContent.IndexOf(HTML_BODY_START_TAG)
        If index > 0 Then
            fileContent = fileContent.Remove(0, index + HTML_BODY_START_TAG.Length)
            index = fileContent.IndexOf(HTML_BODY_END_TAG)
            If index > 0 Then
                body = fileContent.Remove(index, fileContent.Length - index)
                body = body.Replace(vbNewLine + vbTab, "")
            Else
                fileContent = fileContent.Replace(vbNewLine + vbTab, "")
                index = fileContent.IndexOf("</HTML>")
                If index = -1 Then
                    index = fileContent.IndexOf("</html>")
                End If
                If index > 0 Then
                    body = fileContent.Remove(index, fileContent.Length - index) + "</HTML>"
                End If
            End If
        End If

        Return body
    End Function

    ''' <summary>
    ''' Turns HTML into plain text through a fixed chain of replacements. It removes the head,
    ''' script and style blocks, marks cells and breaks, drops the remaining tags, decodes a few
    ''' entities, and then squeezes repeated breaks. Breaks are carried as the literal two-character
    ''' marker "\r" and become real line breaks only at the end. Any exception returns the source
    ''' unchanged, so a Nothing source comes back as Nothing.
    ''' </summary>
    Public Shared Function StripHTML(ByVal source As String) As String
        Try
            Dim result As String

            ' Remove HTML Development formatting
            ' Replace line breaks with space
            ' because browsers inserts space
            result = source.Replace("\r", " ")
            ' Replace line breaks with space
            ' because browsers inserts space
            result = result.Replace("\n", " ")
            ' Remove step-formatting
            result = result.Replace("\t", String.Empty)
            ' Remove repeating spaces because browsers ignore them
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                                                                  "( )+", " ")

            ' Remove the header (prepare first by clearing attributes)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*head([^>])*>", "<head>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<( )*(/)( )*head( )*>)", "</head>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Without RegexOptions.Singleline the dot stops at newline characters, and the greedy
            ' .* removes everything from the first <head> to the last </head> on the same line;
            ' scripts and styles below work the same way.
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<head>).*(</head>)", String.Empty, _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' remove all scripts (prepare first by clearing attributes)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*script([^>])*>", "<script>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<( )*(/)( )*script( )*>)", "</script>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<script>).*(</script>)", String.Empty, _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' remove all styles (prepare first by clearing attributes)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*style([^>])*>", "<style>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<( )*(/)( )*style( )*>)", "</style>", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "(<style>).*(</style>)", String.Empty, _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' insert tabs in spaces of <td> tags
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*td([^>])*>", "\t", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' insert line breaks in places of <BR> and <LI> tags
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*br( )*>", "\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*li( )*>", "\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' insert line paragraphs (double line breaks) in place
            ' if <P>, <DIV> and <TR> tags
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*div([^>])*>", "\r\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*tr([^>])*>", "\r\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Also matches other tags whose names start with p, such as <pre>, because [^>]*
            ' accepts the rest of the name.
            result = System.Text.RegularExpressions.Regex.Replace(result, _
                     "<( )*p([^>])*>", "\r\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Remove remaining tags like <a>, links, images,
            ' comments etc - anything that's enclosed inside < >
            result = System.Text.RegularExpressions.Regex.Replace(result, "<[^>]*>", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' replace special characters:
            result = System.Text.RegularExpressions.Regex.Replace(result, " ", " ", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            result = System.Text.RegularExpressions.Regex.Replace(result, "&bull", " * ", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&lsaquo", "<", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&rsaquo", ">", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&trade", "(tm)", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&frasl", "/", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' The \;-escaped entity forms must be replaced before the bare "&lt" and "&gt" ones,
            ' which would otherwise leave a stray "\;" behind.
            result = result.Replace("&gt\;", ">")
            result = result.Replace("&lt\;", "<")
            ' &amp is parked as "amp\;" so the catch-all, which deletes "&" followed by 2 to 6
            ' name characters and a ";", skips it. It becomes "&" again afterwards.
            result = result.Replace("&amp\;", "amp\;")
            result = System.Text.RegularExpressions.Regex.Replace(result, "&lt", "<", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&gt", ">", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&copy", "(c)", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "&reg", "(r)", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' Remove all others.
            result = System.Text.RegularExpressions.Regex.Replace(result, "&([a-z0-9#\\]{2,6});", _
                     String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' make line breaking consistent
            result = result.Replace("amp\;", "&")
            result = result.Replace("\n", "\r")

            ' Remove extra line breaks and tabs:
            ' replace over 2 breaks with 2 and over 4 tabs with 4. 
            ' Prepare first to remove any whitespaces in between
            ' the escaped characters and remove redundant tabs in between line breaks
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\r)( )+(\r)", "\r\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\t)( )+(\t)", "\t\t", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\t)( )+(\r)", "\t\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\r)( )+(\t)", "\r\t", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\r)(\t)+(\r)", "\r\r", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            result = System.Text.RegularExpressions.Regex.Replace(result, "(\r)(\t)+", "\r\t", _
                     System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            ' Remove redundant tabs
            Dim breaks As String = "\r\r\r"
            Dim tabs As String = "\t\t\t\t\t"
            ' The upper bound is taken once when the loop starts. Each pass replaces the current
            ' run with two break markers or four tab markers, then lengthens the searched run by
            ' one marker.
            For index As Integer = 0 To result.Length
                result = result.Replace(breaks, "\r\r")
                result = result.Replace(tabs, "\t\t\t\t")
                breaks += "\r"
                tabs += "\t"
            Next

            ' Remove leading empty-spaces
            While result.Length > 0 AndAlso result(0) = " "c
                result = result.Remove(0, 1)
            End While

            ' that's it.
            If result.StartsWith("\r\r") Then
                result = result.Remove(0, "\r\r".Length)
            End If
            ' Only at this point do the break markers become real line breaks.
            result = result.Replace("\r", vbNewLine)
            Return result
        Catch
            Return source
        End Try
    End Function

    ''' <summary>
    ''' Undoes the iCalendar escapes for comma, backslash and semicolon in the caller's variable and
    ''' leaves null or empty text as it is. Line-break escapes are handled by the subject and body
    ''' extractors instead.
    ''' </summary>
    Private Shared Sub FixExtractedFromIcsText(ByRef text As String)
        If Not String.IsNullOrEmpty(text) Then
            ' Because "\," is replaced first, "a\\,b" becomes "a\,b", an escaped backslash
            ' followed by a comma.
            text = text.Replace("\,", ",")
            text = text.Replace("\\", "\")
            text = text.Replace("\;", ";")
        End If
    End Sub

End Class
