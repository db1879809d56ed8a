' Represents a run of text with bold, italic and underline flags, and turns strings marked up with
' <b>, <i> and <u> tags into an ordered list of such runs. SplitFormattedText cuts a string into
' plain-text pieces and tag tokens. FormattingIsValid checks that those tokens nest properly.
' GetFormattedStringsList walks the tokens with a depth counter and builds one run per text piece,
' each carrying the formatting of every enclosing tag. The resulting list is then post-processed
' so that line breaks (CrLf) and leading or trailing spaces become runs of their own, each keeping
' the formatting of the run it came from.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Merge
    Public Class FormattedText
#Region " Properties "
        ''' <summary>
        ''' Backing field that may hold Nothing; it is only read through Text.
        ''' </summary>
        Private _Text As String

        ''' <summary>
        ''' The formatted text will be shown in HTML, like in WYSIWYG HTML editors.
        ''' </summary>
        ''' <remarks>Never NULL or EMPTY when used in Fields</remarks>
        Public Property Text As String
            Get
                ' Nothing is replaced by an empty string and stored, so the split routines can
                ' call Contains, StartsWith and Trim on Text without a null check.
                If _Text Is Nothing Then
                    _Text = String.Empty
                End If
                Return _Text
            End Get
            Set(value As String)
                _Text = value
            End Set
        End Property

        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underlined As Boolean

        Public ReadOnly Property IsAnyFormattingUsed As Boolean
            Get
                Return Bold OrElse Italic OrElse Underlined
            End Get
        End Property

        ''' <summary>
        ''' Is the whole text just a linebreak?
        ''' </summary>
        Public ReadOnly Property IsLineBreak As Boolean
            Get
                ' This is an exact comparison, so text that merely contains a CrLf gives False.
                ' SplitLinesWhichContainsLineBreaks uses this to skip the break runs it has
                ' already produced, which lets its loop end.
                Return Me.Text = ControlChars.CrLf
            End Get
        End Property

        ''' <summary>
        ''' Is the whole text just a preserve whitespace?
        ''' </summary>
        Public ReadOnly Property IsPreserveSpace As Boolean
            Get
                ' This is an exact comparison with one space. SplitLinesWhichContainsPreserveSpace
                ' uses it to skip the space runs it inserted, so its loop ends.
                Return Me.Text = " "
            End Get
        End Property

#End Region

#Region " Constructors "
        Public Sub New(ByVal text As String)
            ' The value goes through the Text setter, so Nothing is accepted and later read back
            ' as an empty string.
            Me.Text = text
        End Sub

        Public Sub New(ByVal text As String, ByVal bold As Boolean, ByVal italic As Boolean, ByVal underlined As Boolean)
            Me.New(text)
            Me.Bold = bold
            Me.Italic = italic
            Me.Underlined = underlined
        End Sub
#End Region

#Region " Methods "
        Public Function Clone() As FormattedText
            ' Text and all three flags are copied. The split routines rely on this so that every
            ' piece keeps the formatting of the run it was cut from.
            Dim value As New FormattedText(text:=Me.Text, bold:=Me.Bold, italic:=Me.Italic, underlined:=Me.Underlined)
            Return value
        End Function

        Public Shared Function IsValueFormatted(ByVal newValue As String, ByVal newValueType As MergeValueType) As Boolean
            If String.IsNullOrEmpty(newValue) Then Return False
            ' All three conditions must hold: the value type is FormattedText, at least one
            ' opening tag appears, and the tags balance. For example, 'a</b>' already fails
            ' TextIsFormatted.
            Return newValueType = MergeValueType.FormattedText AndAlso TextIsFormatted(newValue) AndAlso FormattingIsValid(newValue)
        End Function

        Public Shared Function TextIsFormatted(ByVal text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            ' Only opening tags are searched for, so a string that holds only closing tags counts
            ' as unformatted.
            Return text.Contains("<b>") OrElse text.Contains("<i>") OrElse text.Contains("<u>")
        End Function

        ''' <summary>
        ''' Checks the tag tokens like a stack: each close tag must match the most recently opened
        ''' tag that is still open, and nothing may stay open at the end. Text tokens are ignored.
        ''' For '&lt;b&gt;&lt;i&gt;x&lt;/b&gt;&lt;/i&gt;', the first close tag is '&lt;/b&gt;' while
        ''' '&lt;i&gt;' is on top, so the result is False.
        ''' </summary>
        Public Shared Function FormattingIsValid(ByVal text As String) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Dim allWords As List(Of String) = SplitFormattedText(text)
            Dim openTags As New List(Of String)
            Dim openTagsCount As Integer = 0
            For Each word As String In allWords
                If IsOpenTag(tag:=word) Then
                    openTagsCount = openTagsCount + 1
                    openTags.Add(word)
                ElseIf IsCloseTag(tag:=word) Then
                    ' A close tag with nothing open, as in '</b>x', fails at once. This also keeps
                    ' the openTags index below from going negative.
                    If openTagsCount <= 0 Then Return False
                    openTagsCount = openTagsCount - 1
                    If Not GetCloseTag(openTag:=openTags(openTags.Count - 1)) = word Then Return False
                    openTags.RemoveAt(openTags.Count - 1)
                End If
            Next
            ' Tags left unclosed, as in '<b>x', make the text invalid.
            If Not openTagsCount = 0 Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Returns the formatted string without any formattings.
        ''' </summary>
        ''' <param name="text">The formatted string which will be stripped of all formattings.</param>
        Public Shared Function RemoveFormatting(ByVal text As String) As String
            If String.IsNullOrEmpty(text) Then Return String.Empty
            Dim value As String = text
            ' Every supported opening and closing tag is removed by plain string replacement,
            ' whether or not the tags nest correctly, so '<b>a</i>' becomes 'a'.
            For Each currentTag As String In GetAllSupportedTags()
                value = value.Replace(currentTag, "")
            Next
            Return value
        End Function

        ''' <summary>
        ''' Each opening tag creates a line whose Order is the current nesting depth and whose flags
        ''' combine that tag with every still-open line. The next text piece fills that line, and
        ''' further pieces at the same depth go into child lines with the same flags. Lines are held
        ''' until the outermost tag closes and are then emitted in reading order. Text outside any
        ''' tag goes straight to the result.
        ''' </summary>
        Public Shared Function GetFormattedStringsList(ByVal text As String) As List(Of FormattedText)
            ' Empty or Nothing input yields one unformatted run with empty text, not an empty
            ' list.
            If String.IsNullOrEmpty(text) Then Return New List(Of FormattedText) From {New FormattedText(text:=String.Empty)}
            Dim allWords As List(Of String) = SplitFormattedText(text)
            Dim formattedStrings As New List(Of FormattedText)
            Dim openTagsCount As Integer = 0
            ' Numbers the text pieces from 1 in reading order; the number becomes each line's
            ' LineNumber and fixes the output order.
            Dim currentNumber As Integer = 0
            ' Lines whose tags are still open.
            Dim formattedTextLinesList As New GartaNiaObjectList(Of FormattedTextLine)
            ' Lines whose tag has closed while an outer tag is still open. They wait here so that
            ' all runs inside one top-level tag are emitted together, in reading order.
            Dim formattedTextLinesToFinalize As New GartaNiaObjectList(Of FormattedTextLine)
            For Each currentWord As String In allWords
                If IsOpenTag(tag:=currentWord) Then
                    openTagsCount = openTagsCount + 1
                    Dim newLine As New FormattedTextLine(formattedText:=New FormattedText(String.Empty), order:=openTagsCount)
                    ApplyFormatting(tag:=currentWord, formattedText:=newLine.FormattedText)
                    ' Every line still in the active list belongs to an enclosing open tag, so the
                    ' new line inherits all outer formatting. In '<b><i>x', the '<i>' line ends up
                    ' both bold and italic.
                    ApplyFormattingFromParents(parents:=formattedTextLinesList, formattedText:=newLine)
                    formattedTextLinesList.Add(newLine)
                ElseIf IsCloseTag(tag:=currentWord) Then
                    openTagsCount = openTagsCount - 1
                    ' closedOrder is the depth this tag had while it was open, for example 2 for
                    ' the '</i>' in '<b><i>y</i>'. All lines of that depth, child lines included,
                    ' leave the active list.
                    Dim closedOrder As Integer = openTagsCount + 1
                    While formattedTextLinesList.Where(Function(o) o.Order = closedOrder).Count > 0
                        Dim toMove As FormattedTextLine = formattedTextLinesList.Where(Function(o) o.Order = closedOrder).First
                        formattedTextLinesToFinalize.Add(toMove)
                        formattedTextLinesList.Remove(toMove)
                    End While
                    If openTagsCount = 0 Then
                        ' For 'a<b>x<i>y</i>z</b>', the pieces are numbered a=1, x=2, y=3, z=4. At
                        ' '</b>', the pending lines y(3), x(2) and z(4) are sorted descending to
                        ' z, y, x. The backwards loop then emits x (bold), y (bold, italic) and z
                        ' (bold) after the plain 'a'.
                        formattedTextLinesToFinalize.Sort("LineNumber", System.ComponentModel.ListSortDirection.Descending)
                        For i As Integer = formattedTextLinesToFinalize.Count - 1 To 0 Step -1
                            ' A tag pair with nothing inside, as in '<b></b>', still yields a run
                            ' here, with empty text and LineNumber 0, so it comes out before the
                            ' other pending lines.
                            formattedStrings.Add(formattedTextLinesToFinalize(i).FormattedText)
                            formattedTextLinesToFinalize.RemoveAt(i)
                        Next
                    End If
                Else
                    currentNumber = currentNumber + 1
                    If openTagsCount = 0 Then
                        'Word without formatting
                        formattedStrings.Add(New FormattedText(currentWord))
                    ElseIf Not formattedTextLinesList(formattedTextLinesList.Count - 1).TextIsFilled Then
                        ' The first text piece after an opening tag fills that tag's own line.
                        formattedTextLinesList(formattedTextLinesList.Count - 1).FormattedText.Text = currentWord
                        formattedTextLinesList(formattedTextLinesList.Count - 1).TextIsFilled = True
                        formattedTextLinesList(formattedTextLinesList.Count - 1).LineNumber = currentNumber
                    Else
                        ' A later piece at the same depth, such as 'z' after '</i>' in
                        ' 'a<b>x<i>y</i>z</b>', gets a child line that copies the last active
                        ' line's flags, because that line already holds 'x'.
                        Dim newLine As FormattedTextLine = formattedTextLinesList(formattedTextLinesList.Count - 1).CreateChildLine
                        newLine.FormattedText.Text = currentWord
                        newLine.TextIsFilled = True
                        newLine.LineNumber = currentNumber
                        formattedTextLinesList.Add(newLine)
                    End If
                End If
            Next
            ' Line breaks are split out before spaces are trimmed, because the Trim in the space
            ' step also strips CrLf. Done the other way round, a break next to a leading or
            ' trailing space would be lost.
            SplitLinesWhichContainsLineBreaks(sourceLines:=formattedStrings)
            SplitLinesWhichContainsPreserveSpace(sourceLines:=formattedStrings)
            Return formattedStrings
        End Function


#End Region

#Region " Private Methods "
        ''' <summary>
        ''' Replaces each run that contains CrLf with cloned runs that keep its formatting, in which
        ''' every CrLf becomes a run of exactly CrLf. Runs are handled one at a time from the front
        ''' of the list. The loop ends because the only pieces it inserts that contain CrLf are
        ''' exact CrLf runs, which it skips.
        ''' </summary>
        Private Shared Sub SplitLinesWhichContainsLineBreaks(ByRef sourceLines As List(Of FormattedText))
            If sourceLines Is Nothing OrElse sourceLines.Count = 0 Then Return
            While sourceLines.Where(Function(o) o.Text.Contains(ControlChars.CrLf) AndAlso Not o.IsLineBreak).Count > 0
                Dim containsLinbreak As FormattedText = sourceLines.Where(Function(o) o.Text.Contains(ControlChars.CrLf) AndAlso Not o.IsLineBreak).First
                Dim currentIndex As Integer = sourceLines.IndexOf(containsLinbreak)
                sourceLines.Remove(containsLinbreak)
                ' A leading break is emitted here because the empty first part produced by the
                ' split is skipped below.
                If containsLinbreak.Text.StartsWith(ControlChars.CrLf) Then
                    Dim linebreakLine As FormattedText = containsLinbreak.Clone
                    linebreakLine.Text = ControlChars.CrLf
                    sourceLines.Insert(currentIndex, linebreakLine)
                    currentIndex = currentIndex + 1
                End If
                ' Each CrLf is swapped for one NUL character so that a one-character Split can be
                ' used. For example, 'a' CrLf CrLf 'b' gives the parts 'a', '' and 'b'.
                Dim textParts() As String = containsLinbreak.Text.Replace(ControlChars.CrLf, ControlChars.NullChar).Split(ControlChars.NullChar)
                If textParts IsNot Nothing AndAlso textParts.Count > 0 Then
                    For i As Integer = 0 To textParts.Length - 1
                        Dim partText As String = textParts(i)
                        If Not String.IsNullOrEmpty(partText) Then
                            Dim newLine As FormattedText = containsLinbreak.Clone
                            newLine.Text = partText
                            sourceLines.Insert(currentIndex, newLine)
                            currentIndex = currentIndex + 1
                            ' A break follows every non-empty part except the last. 'a' CrLf 'b'
                            ' gives 'a', CrLf, 'b'. 'a' CrLf gives 'a', CrLf, because the trailing
                            ' empty part adds nothing.
                            If Not i = textParts.Length - 1 OrElse containsLinbreak.Text.EndsWith(ControlChars.CrLf) Then
                                Dim linebreakLine As FormattedText = containsLinbreak.Clone
                                linebreakLine.Text = ControlChars.CrLf
                                sourceLines.Insert(currentIndex, linebreakLine)
                                currentIndex = currentIndex + 1
                            End If
                        ElseIf i > 0 AndAlso i < textParts.Length - 1 Then
                            ' An empty part between two breaks still needs its own break.
                            Dim linebreakLine As FormattedText = containsLinbreak.Clone
                            linebreakLine.Text = ControlChars.CrLf
                            sourceLines.Insert(currentIndex, linebreakLine)
                            currentIndex = currentIndex + 1
                        End If
                    Next
                End If
            End While
        End Sub

        ''' <summary>
        ''' Moves the leading and trailing spaces of each run into separate runs of exactly one
        ''' space, cloned to keep the formatting, then trims the run. ' a b ' becomes ' ', 'a b', '
        ''' '. Several leading spaces collapse into a single space run, because Trim removes them
        ''' all.
        ''' </summary>
        Private Shared Sub SplitLinesWhichContainsPreserveSpace(ByRef sourceLines As List(Of FormattedText))
            If sourceLines Is Nothing OrElse sourceLines.Count = 0 Then Return
            While sourceLines.Where(Function(o) (o.Text.StartsWith(" ") OrElse o.Text.EndsWith(" ")) AndAlso
                                                Not o.IsPreserveSpace).Count > 0
                Dim textPart As FormattedText = sourceLines.Where(Function(o) (o.Text.StartsWith(" ") OrElse o.Text.EndsWith(" ")) AndAlso
                                                 Not o.IsPreserveSpace).First
                If textPart.Text.StartsWith(" ") Then
                    Dim currentIndex As Integer = sourceLines.IndexOf(textPart)
                    Dim preserveSpace As FormattedText = textPart.Clone
                    preserveSpace.Text = " "
                    sourceLines.Insert(currentIndex, preserveSpace)
                End If
                If textPart.Text.EndsWith(" ") Then
                    ' The index is looked up again because a space run may just have been inserted
                    ' in front of this run.
                    Dim currentIndex As Integer = sourceLines.IndexOf(textPart) + 1
                    Dim preserveSpace As FormattedText = textPart.Clone
                    preserveSpace.Text = " "
                    sourceLines.Insert(currentIndex, preserveSpace)
                End If
                textPart.Text = textPart.Text.Trim
            End While
        End Sub

        ''' <summary>
        ''' Yields each opening tag followed by its closing tag, giving '&lt;b&gt;', '&lt;/b&gt;',
        ''' '&lt;i&gt;', '&lt;/i&gt;', '&lt;u&gt;', '&lt;/u&gt;'.
        ''' </summary>
        Private Shared Function GetAllSupportedTags() As List(Of String)
            Dim value As New List(Of String)
            For Each key As String In GetAllOpenTags()
                value.Add(key)
                value.Add(GetCloseTag(openTag:=key))
            Next
            Return value
        End Function

        Private Shared Function GetAllOpenTags() As List(Of String)
            Return New List(Of String) From {"<b>", "<i>", "<u>"}
        End Function

        Private Shared Function GetCloseTag(ByVal openTag As String) As String
            Select Case openTag
                Case "<b>" : Return "</b>"
                Case "<i>" : Return "</i>"
                Case "<u>" : Return "</u>"
                Case Else : Return ""
            End Select
        End Function

        Private Shared Function GetAllCloseTags() As List(Of String)
            Dim value As New List(Of String)
            For Each key As String In GetAllOpenTags()
                value.Add(GetCloseTag(openTag:=key))
            Next
            Return value
        End Function

        Private Shared Function IsOpenTag(ByVal tag As String) As Boolean
            Return GetAllOpenTags().Contains(tag)
        End Function

        Private Shared Function IsCloseTag(ByVal tag As String) As Boolean
            Return GetAllCloseTags().Contains(tag)
        End Function

        Private Shared Sub ApplyFormatting(ByVal tag As String, ByRef formattedText As FormattedText)
            ' Any tag other than the three opening tags leaves the flags unchanged.
            Select Case tag
                Case "<b>" : formattedText.Bold = True
                Case "<i>" : formattedText.Italic = True
                Case "<u>" : formattedText.Underlined = True
            End Select
        End Sub

        ''' <summary>
        ''' Flags are only ever switched on, never cleared, so formatting builds up across nesting
        ''' levels.
        ''' </summary>
        Private Shared Sub ApplyFormattingFromParent(ByVal parent As FormattedText, ByRef formattedText As FormattedText)
            If parent.Bold Then formattedText.Bold = True
            If parent.Italic Then formattedText.Italic = True
            If parent.Underlined Then formattedText.Underlined = True
        End Sub

        Private Shared Sub ApplyFormattingFromParents(ByVal parents As GartaNiaObjectList(Of FormattedTextLine), ByRef formattedText As FormattedTextLine)
            For Each parent As FormattedTextLine In parents
                ApplyFormattingFromParent(parent.FormattedText, formattedText.FormattedText)
            Next
        End Sub

        ''' <summary>
        ''' Removes the earliest supported tag from sHTML, wherever it occurs, and returns it. When
        ''' no tag is found, it returns an empty string and leaves sHTML unchanged.
        ''' SplitFormattedText calls this right after GetFirstText, so the tag is then at index 0.
        ''' </summary>
        Private Shared Function GetFirstTag(ByRef sHTML As String, checkOpenTagOnly As Boolean) As String
            Dim firstTag As String = String.Empty
            Dim firstTagIndex As Integer = GetFirstTagIndex(sHTML, checkOpenTagOnly, firstTag)
            Dim firstTagEndIndex As Integer
            If firstTagIndex >= 0 Then
                firstTagEndIndex = firstTagIndex + firstTag.Length
                sHTML = sHTML.Remove(firstTagIndex, firstTagEndIndex - firstTagIndex)
            Else
                firstTag = String.Empty
            End If
            Return firstTag
        End Function

        ''' <summary>
        ''' Cuts off and returns everything before the earliest tag. With no tag left, the whole
        ''' remaining string is returned and sHTML becomes empty, which ends SplitFormattedText's
        ''' loop.
        ''' </summary>
        Private Shared Function GetFirstText(ByRef sHTML As String, checkOpenTagOnly As Boolean) As String
            Dim firstText As String = String.Empty
            ' The found tag is not needed here, so a throwaway value is passed for the ByRef
            ' argument.
            Dim firstTagIndex As Integer = GetFirstTagIndex(sHTML, checkOpenTagOnly, firstTag:="")
            If firstTagIndex >= 0 Then
                firstText = sHTML.Substring(0, firstTagIndex)
                sHTML = sHTML.Remove(0, firstTagIndex)
            Else
                firstText = sHTML
                sHTML = String.Empty
            End If
            Return firstText
        End Function

        ''' <summary>
        ''' Returns the smallest index at which any of the searched tags occurs and puts that tag in
        ''' firstTag. If none occurs, it returns -1 and leaves firstTag unchanged. Opening and
        ''' closing tags differ in their second character, so two tags cannot start at the same
        ''' index.
        ''' </summary>
        Private Shared Function GetFirstTagIndex(ByVal sHTML As String, checkOpenTagOnly As Boolean, ByRef firstTag As String) As Integer
            Dim value As Integer = -1
            Dim tagsToLookFor As List(Of String)
            If checkOpenTagOnly Then
                tagsToLookFor = GetAllOpenTags()
            Else
                tagsToLookFor = GetAllSupportedTags()
            End If
            For Each tagToLookFor As String In tagsToLookFor
                Dim searchIndex As Integer = sHTML.IndexOf(tagToLookFor)
                If searchIndex >= 0 Then
                    If searchIndex < value OrElse value = -1 Then
                        value = searchIndex
                        firstTag = tagToLookFor
                    End If
                End If
            Next
            Return value
        End Function

        ''' <summary>
        ''' Splits the text into different parts where each part represents either a simple text or a opening/closing tag.
        ''' </summary>
        Private Shared Function SplitFormattedText(ByVal text As String) As List(Of String)
            Dim composedList As New List(Of String)
            ' Each pass removes the text before the next tag and then the tag itself, so the
            ' string shrinks every time and the loop ends. 'a<b>c</b> d' becomes 'a', '<b>', 'c',
            ' '</b>', ' d'; text pieces keep their spaces and CrLfs for the later split steps.
            While Not String.IsNullOrEmpty(text)
                Dim textBeforeTag As String = GetFirstText(sHTML:=text, checkOpenTagOnly:=False)
                If Not String.IsNullOrEmpty(textBeforeTag) Then
                    composedList.Add(textBeforeTag)
                End If
                Dim foundTag As String = GetFirstTag(sHTML:=text, checkOpenTagOnly:=False)
                If Not String.IsNullOrEmpty(foundTag) Then
                    composedList.Add(foundTag)
                End If
            End While
            Return composedList
        End Function
#End Region

#Region " SubClasses "
        ''' <summary>
        ''' Working record used by GetFormattedStringsList. It holds a run being built, the nesting
        ''' depth that created it (Order) and the number of the text piece it holds (LineNumber).
        ''' </summary>
        Private Class FormattedTextLine
            Public FormattedText As FormattedText
            Public Property LineNumber As Integer
            Public Order As Integer
            Public Parent As Integer
            ''' <summary>
            ''' Set once a text piece has been assigned; a line that never gets one keeps LineNumber
            ''' 0.
            ''' </summary>
            Public TextIsFilled As Boolean = False

            Public Sub New(ByVal formattedText As FormattedText, order As Integer)
                Me.FormattedText = formattedText
                Me.Order = order
            End Sub

            Public Function CreateChildLine() As FormattedTextLine
                ' The child takes this line's formatting and depth but starts with empty text, so
                ' the same closing tag that closes this line also closes the child.
                Dim line As New FormattedTextLine(formattedText:=Me.FormattedText.Clone, order:=Me.Order)
                line.Parent = Me.Order
                line.FormattedText.Text = ""
                Return line
            End Function
        End Class
#End Region
    End Class
End Namespace
