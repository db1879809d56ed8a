' Helpers that write a merge value into a Word field and tidy up the runs around it. The caller
' gives the paragraph, the run after which text goes (lastRun), the run that closes the field
' (endFieldRun) and the paragraph holding it. Values are written as plain text split on CRLF, as
' FormattedText parts, or as a bordered table built from row and cell XML. The multi-line and
' table variants all follow the same order: collect and detach the runs after the end run, detach
' the end run, write the content, then append the end run and the collected runs to the last new
' paragraph. Other helpers create hyperlinks, make sure a hyperlink style exists, and find runs
' between a field's begin and end characters.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.ExtendedProperties
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports GartaNia.Fundamentals.Model.Merge

Namespace Office2007merge
    Partial Public Class DocxDocument
        Inherits OfficeDocument

#Region "Private methods"

#Region "InsertTextRunAfterRun helper methods"

        ''' <summary>
        ''' Builds a single-run hyperlink whose text is HyperlinkText; no run formatting or style is
        ''' set here.
        ''' </summary>
        Private Function CreateHyperlink(ByVal mergeHyperlink As GartaNia.Fundamentals.Model.Merge.Hyperlink, ByVal part As OpenXmlPart) As DocumentFormat.OpenXml.Wordprocessing.Hyperlink
            Dim linkRun = New Run(New Text(mergeHyperlink.HyperlinkText))
            Dim newHyperlink = New DocumentFormat.OpenXml.Wordprocessing.Hyperlink(linkRun)
            ' The link opens its address through an external relationship of the part that will
            ' hold it (the main document, a header or a footer). An empty address leaves the link
            ' without a target.
            If Not String.IsNullOrEmpty(mergeHyperlink.Url) Then
                ' RelativeOrAbsolute lets relative addresses through; a string the Uri constructor
                ' cannot parse throws a UriFormatException.
                newHyperlink.Id = part.AddHyperlinkRelationship(New Uri(mergeHyperlink.Url, UriKind.RelativeOrAbsolute), True).Id
            End If
            Return newHyperlink
        End Function

        ''' <summary>
        ''' Makes sure hyperlinkStyleId names a style the document has, and may change it through
        ''' ByRef. If the package has no styles part, one is added with a new style under the given
        ''' id. If the id already exists, nothing changes. Otherwise a style named "Hyperlink" is
        ''' looked up by name; for example, a caller passing "X" to a document whose "Hyperlink"
        ''' style has id "Y" gets "Y" back. Only when neither the id nor the name is found is a new
        ''' style added under the caller's id.
        ''' </summary>
        Private Sub CheckCreateHyperlinkStyle(ByVal wordDoc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument, ByRef hyperlinkStyleId As String)
            Dim hyperlinkStyleName As String = "Hyperlink"
            Dim stylesPart = wordDoc.MainDocumentPart.StyleDefinitionsPart
            If stylesPart Is Nothing Then
                stylesPart = AddStylesPartToPackage(wordDoc)
                AddNewHyperlinkStyle(stylesPart, hyperlinkStyleId, hyperlinkStyleName)
            Else
                If Not IsStyleIdInDocument(wordDoc, hyperlinkStyleId) Then
                    Dim foundStyleId = GetStyleIdFromStyleName(wordDoc, hyperlinkStyleName)
                    If foundStyleId Is Nothing Then
                        AddNewHyperlinkStyle(stylesPart, hyperlinkStyleId, hyperlinkStyleName)
                    Else
                        hyperlinkStyleId = foundStyleId
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only CRLF splits lines, so a lone LF stays inside one run. A null, empty or single-line
        ''' value goes through the single-line path.
        ''' </summary>
        Private Sub InsertNewRuns_PlainText(ByVal newValue As String, ByVal paragraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRunParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal lastRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)
            Dim lines() As String = Nothing
            If Not String.IsNullOrEmpty(newValue) Then
                ' StringSplitOptions.None keeps empty lines, so "a" & vbCrLf gives {"a", ""} and
                ' the last new paragraph holds an empty run plus the end run.
                lines = newValue.Split(New String() {vbCrLf}, StringSplitOptions.None)
            End If
            If lines Is Nothing OrElse lines.Length <= 1 Then
                InsertNewRun_SingleLineValue(New FormattedText(newValue), paragraph, endFieldRunParagraph, endFieldRun, lastRun, runProperties)
            Else
                ' get tag xml elements
                Dim tagXmlElement = endFieldRun.NextSibling()

                ' get tag Run elements tag
                Dim tagRuns = InsertNewRunHelper_CollectTagRuns(endFieldRun)

                ' the endFieldRun will be cut off from the endFieldRunParagraph and restored to the last paragraph - the one with the last \n\r
                InsertNewRunHelper_RemoveEndRunFromOldParagraph(endFieldRunParagraph, endFieldRun)

                ' the first run will be added to the paragraph 
                Dim newRun = CreateTextRun(New FormattedText(lines(0)), False, runProperties)

                ' insert the run to the paragraph, next to the lastRun
                paragraph.InsertAfter(newRun, lastRun)

                ' one new paragraph is needed for each further line (formatting is taken from the paragraph properties and the runProperties param)
                Dim parProps = paragraph.ParagraphProperties
                ' Each new paragraph is inserted directly after the original one, so lines are
                ' handled from last to first to end up in order. For {"a","b","c"}: i=2 places
                ' P(c), then i=1 places P(b) ahead of it, giving paragraph(...a), P(b), P(c).
                For i = lines.Length - 1 To 1 Step -1
                    If parProps IsNot Nothing Then
                        ' An element can have only one parent, so every new paragraph gets its own
                        ' copy of the properties.
                        parProps = DirectCast(parProps.Clone(), ParagraphProperties)
                    End If
                    Dim newPar = CreateParagraph((parProps))
                    paragraph.Parent.InsertAfter(newPar, paragraph)
                    If runProperties IsNot Nothing Then
                        runProperties = DirectCast(runProperties.Clone(), RunProperties)
                    End If
                    newRun = CreateTextRun(New FormattedText(lines(i)), False, runProperties)
                    newPar.AppendChild(newRun)
                    ' The first paragraph created holds the last line and ends up last in the
                    ' document, so the end run and tag runs go there.
                    If i = lines.Length - 1 Then
                        InsertNewRunHelper_RestoreEndRunToNewParagraph(newPar, endFieldRun, tagXmlElement, tagRuns)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds a bordered table from XML whose root holds "row" elements with "cell" children.
        ''' Other element names are skipped, and the root's name is not checked. Every child node is
        ''' cast to XmlElement, so the rows and cells must hold only element children.
        ''' </summary>
        Private Sub InsertNewRuns_SimpleGrid(ByVal newValue As String, ByVal paragraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRunParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal lastRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)
            Const rowElementName = "row"
            Const cellElementName = "cell"
            ' get tag xml elements
            Dim tagXmlElement = endFieldRun.NextSibling()

            ' get tag Run elements tag
            Dim tagRuns = InsertNewRunHelper_CollectTagRuns(endFieldRun)

            ' the endFieldRun will be cut off from the endFieldRunParagraph and restored to the last paragraph - the one with the last \n\r
            InsertNewRunHelper_RemoveEndRunFromOldParagraph(endFieldRunParagraph, endFieldRun)

            Dim doc As New Xml.XmlDocument()
            ' With no resolver, external DTDs and entities are not fetched while parsing.
            ' Malformed XML makes LoadXml throw an XmlException.
            doc.XmlResolver = Nothing
            doc.LoadXml(newValue)

            Dim gridTable As New Table
            ' Border Size follows the OOXML w:sz unit of eighths of a point.
            gridTable.AppendChild(Of TableProperties)(New TableProperties(
                         New TableBorders(
                             New TopBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7},
                              New BottomBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7},
                              New LeftBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7},
                              New RightBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7},
                              New InsideHorizontalBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7},
                              New InsideVerticalBorder() With {.Val = New EnumValue(Of BorderValues)(BorderValues.Single), .Size = 7}
                              )))
            For Each el As Xml.XmlElement In doc.DocumentElement.ChildNodes
                If el.Name = rowElementName Then
                    Dim gridRow As New TableRow
                    gridTable.Append(gridRow)
                    For Each cellEl As Xml.XmlElement In el.ChildNodes
                        If cellEl.Name = cellElementName Then
                            Dim gridCell As New TableCell
                            gridRow.Append(gridCell)
                            ' The cell's InnerText is split into FormattedText parts. Parts marked
                            ' IsLineBreak separate the cell's paragraphs.
                            Dim newLines = FormattedText.GetFormattedStringsList(cellEl.InnerText)
                            Dim lineBreakFound = newLines.Where(Function(o) o.IsLineBreak).Count > 0
                            Dim cellPar As Paragraph = Nothing
                            ' With no break, all parts go into one paragraph; an empty parts list
                            ' still yields one empty paragraph, so the cell is not left empty.
                            If Not lineBreakFound Then
                                If paragraph.ParagraphProperties IsNot Nothing Then
                                    cellPar = CreateParagraph(DirectCast(paragraph.ParagraphProperties.Clone(), ParagraphProperties))
                                Else
                                    cellPar = CreateParagraph(Nothing)
                                End If
                                For Each ft In newLines
                                    Dim cellRun = CreateTextRun(ft, False, runProperties)
                                    cellPar.Append(cellRun)
                                Next
                                gridCell.Append(cellPar)
                            Else
                                ' A break closes the current paragraph and the next part starts a
                                ' new one. For [A, break, break, B] the cell gets P(A), an empty
                                ' P(), then P(B). A trailing break adds nothing after the
                                ' paragraph it closes.
                                For i As Integer = 0 To newLines.Count - 1
                                    If cellPar Is Nothing Then
                                        If paragraph.ParagraphProperties IsNot Nothing Then
                                            cellPar = CreateParagraph(DirectCast(paragraph.ParagraphProperties.Clone(), ParagraphProperties))
                                        Else
                                            cellPar = CreateParagraph(Nothing)
                                        End If
                                    End If
                                    If newLines(i).IsLineBreak Then
                                        gridCell.Append(cellPar)
                                        cellPar = Nothing
                                    Else
                                        Dim cellRun = CreateTextRun(newLines(i), False, runProperties)
                                        cellPar.Append(cellRun)
                                        If i = newLines.Count - 1 Then
                                            gridCell.Append(cellPar)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next

            ' The table goes right after the paragraph. A new paragraph without properties follows
            ' the table and carries the end run and the tag runs.
            paragraph.Parent.InsertAfter(gridTable, paragraph)
            Dim newPar = CreateParagraph(Nothing)
            InsertNewRunHelper_RestoreEndRunToNewParagraph(newPar, endFieldRun, tagXmlElement, tagRuns)
            paragraph.Parent.InsertAfter(newPar, gridTable)
        End Sub

        Private Sub InsertNewRuns_FormattedText(ByVal newValue As String, ByVal paragraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRunParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal lastRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)

            ' Without line-break parts, each part becomes a run in the same paragraph. The
            ' single-line helper advances lastRun through ByRef, so the parts keep their order.
            Dim newLines = FormattedText.GetFormattedStringsList(newValue)
            Dim lineBreakFound = newLines.Where(Function(o) o.IsLineBreak).Count > 0
            If Not lineBreakFound Then
                For Each ft In newLines
                    InsertNewRun_SingleLineValue(ft, paragraph, endFieldRunParagraph, endFieldRun, lastRun, runProperties)
                Next
            Else

                'end run will be cut off from the endFieldRunParagraph
                'the first parts will be added to the paragraph right after the lastRun (the lastRun changes for each added text part)
                'end run will be reinserted after text parts into the new paragraph together with other (tag) Run elements

                Dim textPart As FormattedText
                Dim newRun As Run

                ' get tag xml elements
                Dim tagXmlElement = endFieldRun.NextSibling()

                ' get tag Run elements tag
                Dim tagRuns = InsertNewRunHelper_CollectTagRuns(endFieldRun)

                ' the endFieldRun will be cut off from the endFieldRunParagraph and restored to the last paragraph - the one with the last \n\r
                InsertNewRunHelper_RemoveEndRunFromOldParagraph(endFieldRunParagraph, endFieldRun)

                textPart = newLines(0)
                ' First phase: parts before the first line break are chained after lastRun in the
                ' original paragraph. Each run gets its own clone of the run properties.
                Do While textPart IsNot Nothing AndAlso Not textPart.IsLineBreak
                    If runProperties IsNot Nothing Then
                        runProperties = DirectCast(runProperties.Clone(), RunProperties)
                    End If
                    newRun = CreateTextRun(textPart, True, runProperties)
                    paragraph.InsertAfter(newRun, lastRun)
                    lastRun = newRun
                    newLines.Remove(textPart)
                    If newLines.Count > 0 Then
                        textPart = newLines(0)
                    Else
                        textPart = Nothing
                    End If
                Loop
                ' The break that ends the first line is used up here, so it does not create an
                ' extra empty paragraph.
                If newLines.Count > 0 Then
                    textPart = newLines(0)
                    If textPart IsNot Nothing AndAlso textPart.IsLineBreak Then
                        newLines.Remove(textPart)
                    End If
                End If
                'now we start by the last line break index
                'the end run can not be added to the same element twice, so it is added to the first new paragraph only and the text runs are inserted before it

                Dim parProps = paragraph.ParagraphProperties
                Dim newPar As Paragraph
                ' createNewPar counts passes. It forces at least one new paragraph to hold the end
                ' run, even when the value ended with its first break (e.g. [A, break]).
                Dim createNewPar As Integer = 0
                ' Second phase, from the end backwards. Each pass drops one trailing break,
                ' inserts a paragraph directly after the original one and fills it with the
                ' trailing text parts. For [A, br, B, br, C]: phase one writes A, then P1 gets C
                ' and P2 gets B, giving paragraph(...A), P2(B), P1(C). Consecutive breaks leave an
                ' empty paragraph between the lines.
                Do While newLines.Count > 0 OrElse createNewPar = 0
                    createNewPar += 1
                    If newLines.Count > 0 AndAlso newLines(newLines.Count - 1).IsLineBreak Then
                        newLines.RemoveAt(newLines.Count - 1)
                    End If
                    If parProps IsNot Nothing Then
                        parProps = DirectCast(parProps.Clone(), ParagraphProperties)
                    End If
                    newPar = CreateParagraph(parProps)
                    paragraph.Parent.InsertAfter(newPar, paragraph)
                    If newLines.Count > 0 Then
                        textPart = newLines(newLines.Count - 1)
                        Do While textPart IsNot Nothing AndAlso Not textPart.IsLineBreak
                            If runProperties IsNot Nothing Then
                                runProperties = DirectCast(runProperties.Clone(), RunProperties)
                            End If
                            newRun = CreateTextRun(textPart, True, runProperties)
                            ' Parts are taken from the end of the list, so each new run is put
                            ' before the paragraph's first text run to keep the original order.
                            Dim formerFirstRun = GetFirstTextRun(newPar)
                            If formerFirstRun IsNot Nothing Then
                                newPar.InsertBefore(newRun, formerFirstRun)
                            Else
                                newPar.AppendChild(newRun)
                            End If
                            newLines.Remove(textPart)

                            If newLines.Count > 0 Then
                                textPart = newLines(newLines.Count - 1)
                            Else
                                textPart = Nothing
                            End If
                        Loop
                    End If
                    ' Only the first paragraph created ends up last in the document, and the end
                    ' run can have only one parent, so the end run is restored once.
                    If createNewPar = 1 Then
                        InsertNewRunHelper_RestoreEndRunToNewParagraph(newPar, endFieldRun, tagXmlElement, tagRuns)
                    End If
                Loop
            End If
        End Sub

        ''' <summary>
        ''' lastRun is ByRef so repeated calls append after each other.
        ''' </summary>
        Private Sub InsertNewRun_SingleLineValue(ByVal newValue As FormattedText, ByVal paragraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRunParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByVal endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByRef lastRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByVal runProperties As DocumentFormat.OpenXml.Wordprocessing.RunProperties)
            Dim newRun = CreateTextRun(newValue, False, runProperties)
            paragraph.InsertAfter(newRun, lastRun)
            lastRun = newRun

            ' When the end run sits in another paragraph, it is moved to the end of this one. Its
            ' old paragraph is removed if that leaves it empty. After the first call the end run
            ' already belongs to this paragraph, so later calls skip this block.
            If Not paragraph.Equals(endFieldRun.Parent) Then
                'there was a 'Run' formatting change in the tagged field, we need to repair the paragraph - use theParagraph and keep the endFieldParagraph, delete empty endFieldParagraphs
                endFieldRun.Parent.RemoveChild(Of Run)(endFieldRun)
                If endFieldRunParagraph.Parent IsNot Nothing AndAlso IsEmptyParagraphElement(endFieldRunParagraph) Then
                    endFieldRunParagraph.Parent.RemoveChild(endFieldRunParagraph)
                End If
                paragraph.Append(endFieldRun)
            End If
        End Sub

        ''' <summary>
        ''' Takes every sibling that follows the end run in its parent. It keeps detached clones in
        ''' document order and removes the originals. It needs endFieldRun still attached, so
        ''' callers run it before detaching the end run. Emptying that tail also lets the later
        ''' empty-paragraph check succeed.
        ''' </summary>
        Private Function InsertNewRunHelper_CollectTagRuns(ByRef endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run) As System.Collections.Generic.List(Of DocumentFormat.OpenXml.OpenXmlElement)
            Dim tagRuns As New List(Of OpenXmlElement)()

            ' get tag Run elements
            Dim tagXmlElement = endFieldRun.NextSibling()
            Do While tagXmlElement IsNot Nothing

                If tagXmlElement.Equals(endFieldRun) Then
                    Exit Do
                End If

                tagRuns.Add(DirectCast(tagXmlElement.Clone(), OpenXmlElement))
                Dim nextElement = tagXmlElement.NextSibling()

                ' remove run from docx
                endFieldRun.Parent.RemoveChild(tagXmlElement)
                tagXmlElement = nextElement
            Loop
            Return tagRuns
        End Function

        ''' <summary>
        ''' endFieldRun must still have a parent. The old paragraph is removed only while it is
        ''' attached and holds nothing else.
        ''' </summary>
        Private Sub InsertNewRunHelper_RemoveEndRunFromOldParagraph(ByRef endFieldRunParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByRef endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run)
            ' the endFieldRun will be cut off from the endFieldRunParagraph and restored to the last paragraph - the one with the last \n\r
            endFieldRun.Parent.RemoveChild(Of Run)(endFieldRun)
            If endFieldRunParagraph.Parent IsNot Nothing AndAlso IsEmptyParagraphElement(endFieldRunParagraph) Then
                endFieldRunParagraph.Parent.RemoveChild(endFieldRunParagraph)
            End If
        End Sub

        ''' <summary>
        ''' The end run goes in first, then the cloned tag runs after it, which rebuilds the order
        ''' they had in the source paragraph. The incoming tagXmlElement value is only reused as the
        ''' loop variable.
        ''' </summary>
        Private Sub InsertNewRunHelper_RestoreEndRunToNewParagraph(ByRef newParagraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph, ByRef endFieldRun As DocumentFormat.OpenXml.Wordprocessing.Run, ByRef tagXmlElement As DocumentFormat.OpenXml.OpenXmlElement, ByRef tagRuns As System.Collections.Generic.List(Of DocumentFormat.OpenXml.OpenXmlElement))
            newParagraph.AppendChild(endFieldRun)

            For Each tagXmlElement In tagRuns
                newParagraph.AppendChild(Of OpenXmlElement)(tagXmlElement)
            Next
        End Sub

#End Region

#Region "RemoveText helper methods"
        ''' <summary>
        ''' Walks the siblings after the begin run up to the end run. It returns the last run there
        ''' that holds a FieldCode, or Nothing if there is none or a lookup fails. If the end run is
        ''' in another paragraph, the walk goes on to the end of the begin run's parent.
        ''' </summary>
        Private Function GetLastFieldCodeItemBeforeValues(ByVal beginField As FieldChar, ByVal endField As FieldChar) As Run
            If beginField Is Nothing Then
                Return Nothing
            End If
            Dim beginRun = GetParentRun(beginField)
            If beginRun Is Nothing Then
                Return Nothing
            End If
            Dim endRun = GetParentRun(endField)
            If endRun Is Nothing Then
                Return Nothing
            End If
            Dim lastFieldCodeItemBeforeValues As Run = Nothing
            Dim treeWalker = beginRun.NextSibling()
            Do While treeWalker IsNot Nothing

                If treeWalker.Equals(endRun) Then
                    ' we have reached the end run
                    Exit Do
                End If

                If TypeOf treeWalker Is Run AndAlso treeWalker.Descendants(Of FieldCode)().Count() > 0 Then
                    lastFieldCodeItemBeforeValues = DirectCast(treeWalker, Run)
                End If
                treeWalker = treeWalker.NextSibling()
            Loop
            Return lastFieldCodeItemBeforeValues
        End Function

        ''' <summary>
        ''' Descendants(Of Text) matches w:t elements, not FieldCode (w:instrText). So this returns
        ''' the first run between the begin and end runs that shows text, and stops at the first
        ''' match.
        ''' </summary>
        Private Function GetFisrtFieldCodeTextRun(ByVal beginField As FieldChar, ByVal endField As FieldChar) As Run
            If beginField Is Nothing Then
                Return Nothing
            End If
            Dim beginRun = GetParentRun(beginField)
            If beginRun Is Nothing Then
                Return Nothing
            End If
            Dim endRun = GetParentRun(endField)
            If endRun Is Nothing Then
                Return Nothing
            End If
            Dim result As Run = Nothing
            Dim treeWalker = beginRun.NextSibling()
            Do While treeWalker IsNot Nothing

                If treeWalker.Equals(endRun) Then
                    ' we have reached the end run without finding a text run -> return nothing
                    Exit Do
                End If

                If TypeOf treeWalker Is Run AndAlso treeWalker.Descendants(Of Text)().Count() > 0 Then
                    result = DirectCast(treeWalker, Run)
                    Exit Do
                End If
                treeWalker = treeWalker.NextSibling()
            Loop
            Return result
        End Function

        ''' <summary>
        ''' Returns silently if the run or paragraph of either field char cannot be found. The
        ''' helper takes the end run before the begin run.
        ''' </summary>
        Private Sub RemoveTextRunsFromFieldCode(ByVal beginField As FieldChar, ByVal endField As FieldChar)
            Dim beginRun = GetParentRun(beginField)
            If beginRun Is Nothing Then
                Return
            End If
            Dim beginParagraph = GetParentParagraph(beginField)
            If beginParagraph Is Nothing Then
                Return
            End If
            Dim endRun = GetParentRun(endField)
            If endRun Is Nothing Then
                Return
            End If
            Dim endParagraph = GetParentParagraph(endField)
            If endParagraph Is Nothing Then
                Return
            End If
            ' The paragraphs are passed begin first, but the runs are passed end first.
            RemoveTextRunsFromParagraph(beginParagraph, endParagraph, endRun, beginRun)
        End Sub

#End Region

#End Region

    End Class
End Namespace
