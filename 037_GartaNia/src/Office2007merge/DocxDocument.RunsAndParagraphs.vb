' Replaces one merge field in a WordprocessingML body with a merged value and then removes the
' field's own markup. InsertMergeValue drives the process: it finds the runs that hold the begin,
' separate and end field chars and clones the formatting of the field code. It then clears the
' code text, adds a separate char when the field has none, and hands the value to an inserter
' chosen by value type, each anchored after the same run. Finally it deletes the field-char runs
' and may drop the paragraph left empty. The other helpers walk sibling and parent links in the
' OpenXML tree, or build new runs for field chars, field codes and formatted text.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Merge
Imports System.IO
Imports CommonClasses
Imports GartaNia.Fundamentals.Utils
Imports GartaNia.Office2007merge.FieldsParser.Xsd
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.Xml
Imports Fld = DocumentFormat.OpenXml.Wordprocessing.FieldChar
Imports FldVal = DocumentFormat.OpenXml.Wordprocessing.FieldCharValues
Namespace Office2007merge
    Partial Public Class DocxDocument
        Inherits OfficeDocument

        ''' <summary>
        ''' When startRun is omitted and paragraph is not endParagraph, the whole paragraph is
        ''' removed. Otherwise only runs that contain Text are removed, from after startRun (or from
        ''' the first child) up to endRun. With a startRun in a different paragraph than
        ''' endParagraph, the paragraphs in between are also handled, and then the end paragraph
        ''' itself.
        ''' </summary>
        Private Sub RemoveTextRunsFromParagraph(paragraph As Paragraph, endParagraph As Paragraph, endRun As Run, Optional startRun As Run = Nothing)
            If paragraph Is Nothing Then
                Return
            End If

            ' The recursive calls below pass no startRun, so each intermediate paragraph ends up
            ' here and is removed whole.
            If startRun Is Nothing AndAlso Not paragraph.Equals(endParagraph) Then
                If Not paragraph.Parent Is Nothing Then
                    paragraph.Parent.RemoveChild(Of Paragraph)(paragraph)
                End If
                Exit Sub
            End If

            ''Remove runs with text from Start Paragraph to endRun (endRun is not removed).
            ''Do not remove paragraphs (those are part of the template).
            ''Start with startRun if it is provided otherwise start with the first run from the startParagraph
            Dim tmpElem As OpenXmlElement
            ' startRun itself is kept; the scan starts at its next sibling.
            If Not startRun Is Nothing Then
                tmpElem = startRun.NextSibling
            Else
                tmpElem = paragraph.FirstChild
            End If

            ' If endRun lies in another paragraph it is never met here, so the scan runs to the
            ' end of this paragraph.
            While tmpElem IsNot Nothing AndAlso Not tmpElem.Equals(endRun)

                If TypeOf tmpElem Is Run AndAlso tmpElem.Descendants(Of Text).Count > 0 Then
                    ' The next sibling is read before removal so the walk continues from the
                    ' element's old position.
                    Dim nextElem As OpenXmlElement = tmpElem.NextSibling
                    If Not tmpElem.Parent Is Nothing Then
                        tmpElem.Parent.RemoveChild(Of OpenXmlElement)(tmpElem)
                    End If
                    tmpElem = nextElem
                Else
                    tmpElem = tmpElem.NextSibling
                End If

            End While

            'remove all paragraphs betwen start paragaph and end paragraph. Start and end paragraph are ommited (stays in doc)
            If Not startRun Is Nothing AndAlso Not paragraph.Equals(endParagraph) Then

                ' Only one table directly after the start paragraph is skipped, and it is removed.
                ' If the following sibling is something else, or the table is not followed by a
                ' paragraph, pg stays Nothing and only the end paragraph is cleaned.
                Dim pg As Paragraph = TryCast(paragraph.NextSibling, Paragraph)
                If pg Is Nothing Then
                    Dim tbl As Table = TryCast(paragraph.NextSibling, Table)
                    If Not tbl Is Nothing Then
                        pg = TryCast(tbl.NextSibling, Paragraph)
                        tbl.Parent.RemoveChild(Of Table)(tbl)
                    End If
                End If
                ' The walk stops at the first sibling that is not a paragraph, because TryCast
                ' then gives Nothing.
                While Not pg Is Nothing AndAlso Not pg.Equals(endParagraph)

                    Dim nextPara As OpenXmlElement = pg.NextSibling
                    RemoveTextRunsFromParagraph(pg, endParagraph, endRun)
                    pg = TryCast(nextPara, Paragraph)

                End While

                ' Passing endParagraph as both arguments skips the whole-paragraph branch, so only
                ' its text runs before endRun are removed.
                RemoveTextRunsFromParagraph(endParagraph, endParagraph, endRun)
            End If
        End Sub

        ''' <summary>
        ''' Nothing is changed when the begin run, end run, end paragraph, anchor run or anchor
        ''' paragraph cannot be found. The field is left exactly as it was.
        ''' </summary>
        Public Sub InsertMergeValue(wordDoc As WordprocessingDocument, mergeField As FieldsParser.CodeField, newValue As String, newValueType As MergeValueType, mergeDetailes As MergeDetailes)

            ' Only newValue is passed by reference; newValueType, which the branches below
            ' dispatch on, is not changed by this call.
            UpdateNewValueBeforeInsert(mergeField, newValue, newValueType) 'Adds TextBefore and textAfter
            Dim startrun As Run = GetParentRun(mergeField.BeginField)
            If startrun Is Nothing Then
                Exit Sub
            End If
            Dim sepRun As Run = GetParentRun(mergeField.SeparateField)
            Dim endRun As Run = GetParentRun(mergeField.EndField)
            If endRun Is Nothing Then
                Exit Sub
            End If
            Dim endParagraph As Paragraph = GetParentParagraph(endRun)
            If endParagraph Is Nothing Then
                Exit Sub
            End If

            ' The run after which the value goes: the separate run when the field has one,
            ' otherwise the item returned by GetLastFieldCodeItemBeforeValues.
            Dim LastFieldRun As Run
            If Not mergeField.SeparateField Is Nothing Then
                LastFieldRun = GetParentRun(mergeField.SeparateField)
            Else
                LastFieldRun = GetLastFieldCodeItemBeforeValues(mergeField.BeginField, mergeField.EndField)
            End If
            If LastFieldRun Is Nothing Then
                Exit Sub
            End If
            Dim insParagraph As Paragraph = GetParentParagraph(LastFieldRun)
            If insParagraph Is Nothing Then
                Exit Sub
            End If

            ' The formatting is cloned before the field code text is cleared, so the copy does not
            ' depend on what that removal deletes. The inserted value then takes the look of the
            ' field code.
            Dim ffirstRun As Run = GetFisrtFieldCodeTextRun(mergeField.BeginField, mergeField.EndField)
            Dim fieldProps As RunProperties = Nothing
            If Not ffirstRun Is Nothing AndAlso Not ffirstRun.RunProperties Is Nothing Then
                fieldProps = CType(ffirstRun.RunProperties.Clone(), RunProperties)
            End If

            RemoveTextRunsFromFieldCode(mergeField.BeginField, mergeField.EndField)

            'if not mergeField.SeparateField then create a run and fldChar-separate
            If mergeField.SeparateField Is Nothing Then
                Dim r As Run = CreateFieldCharRun(FieldCharValues.Separate, Nothing)
                insParagraph.InsertAfter(r, LastFieldRun)
                LastFieldRun = r
                sepRun = r
            End If


            ' Tables and PNG images get an empty plain-text insert first, then the specific
            ' inserter. Both use the same anchor run and properties.
            If newValueType = MergeValueType.Text_Table Then

                InsertNewRuns_PlainText("", insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)

                InsertDocxDocument(wordDoc, newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps, mergeDetailes)

            ElseIf newValueType = MergeValueType.Text_PNG_Image Then

                InsertNewRuns_PlainText("", insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)
                InsertPngImage(wordDoc, newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)


            ElseIf newValueType = MergeValueType.Text_Hyperlink Then
                InsertHyperlinks(wordDoc, mergeField, newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)
            ElseIf newValueType = MergeValueType.Text_SimpleGrid Then
                InsertNewRuns_SimpleGrid(newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)
            Else
                ' For the remaining types FormattedText.IsValueFormatted decides between the plain
                ' and formatted inserters, after FixNewValue has adjusted the value.
                newValue = FixNewValue(newValue)
                If Not FormattedText.IsValueFormatted(newValue, newValueType) Then
                    InsertNewRuns_PlainText(newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)
                Else
                    InsertNewRuns_FormattedText(newValue, insParagraph, endParagraph, endRun, LastFieldRun, fieldProps)
                End If
            End If


            ' Removes everything from the begin run through the separate run, then the end run.
            ' Only the inserted value remains between them.
            If Not sepRun Is Nothing Then
                'remove the runs from beginField to separateField (both included)
                RemoveRuns(startrun, sepRun, True)
                endRun.Remove() 'remove the run with the endFieldChar
                If newValueType = MergeValueType.Text_Table OrElse RemoveEmptyParagraphsAfterMerge = True Then
                    'There are some bugs in Word 2007 (MS office) document that contains tables. This is when RemoveEmptyParagraphsAfterMerge is set to TRUE.
                    'Removal of PARAGRAPE that contains field merge (user can see MergeField in Word paragraphs while edinting the template with field merge). This paragraph shoud be removed,
                    'but Word 2007 than breaks the table. All formatting then looses (it can curruped the result). So If RemoveEmptyParagraphsAfterMerge flag is set, Word 2007 produce
                    'the result file without errors
                    If newValueType <> MergeValueType.Text_PNG_Image Then

                        RemoveParagraphIfEmpty(insParagraph)

                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' A paragraph counts as non-empty only if a direct Run child has a Text with at least one
        ''' character. Runs with only field chars, breaks or drawings do not count, and neither does
        ''' text inside non-run children. Exit While leaves both loops at the first non-empty Text.
        ''' </summary>
        Private Sub RemoveParagraphIfEmpty(paragraph As Paragraph)
            If paragraph Is Nothing Then
                Exit Sub
            End If

            Dim isParEmpty As Boolean = True

            Dim el As OpenXmlElement = CType(paragraph, OpenXmlElement).FirstChild

            While el IsNot Nothing
                If TypeOf el Is DocumentFormat.OpenXml.Wordprocessing.Run AndAlso el.Descendants(Of Text).Count > 0 Then
                    Dim r As Run = CType(el, Run)
                    If Not r.Descendants(Of Text) Is Nothing AndAlso r.Descendants(Of Text).Count > 0 Then
                        For i As Integer = r.Descendants(Of Text).Count - 1 To 0 Step -1
                            Dim t As Text = r.Descendants(Of Text)(i)
                            If Not t Is Nothing AndAlso Not String.IsNullOrEmpty(t.Text) Then
                                isParEmpty = False
                                Exit While
                            End If
                        Next
                    End If
                End If
                el = el.NextSibling
            End While

            If isParEmpty = True Then
                paragraph.Remove()
            End If

        End Sub


        ''' <summary>
        ''' When the two runs have different parents, the end run's container and its preceding
        ''' siblings are removed one by one until startRun's parent is reached. For example, with
        ''' startRun in paragraph A and endRun in C, and B between them, C goes (with endRun inside
        ''' it), then B, and the walk stops at A. If A is never met, the walk ends when the siblings
        ''' run out.
        ''' </summary>
        Private Sub RemoveRuns(startRun As Run, endRun As Run, Optional removeStartRun As Boolean = False)
            Dim parent As DocumentFormat.OpenXml.OpenXmlElement 'Remove the parent element(s) of the end run, unless the parent is also the parent of the start run. 
            'Remove them all the way up until we get a common parent

            If Not endRun.Parent.Equals(startRun.Parent) Then
                parent = endRun.Parent
                Dim prevSibling As DocumentFormat.OpenXml.OpenXmlElement
                While Not parent Is Nothing AndAlso Not parent.Equals(startRun.Parent)
                    prevSibling = parent.PreviousSibling
                    If Not parent.Parent Is Nothing Then
                        parent.Remove()
                    End If

                    parent = prevSibling
                End While
            End If
            'Now remove everything after startrun, but before endrun.  (does not remove startrun)
            parent = startRun.NextSibling
            Dim nextSibling As DocumentFormat.OpenXml.OpenXmlElement
            While parent IsNot Nothing
                If parent Is endRun Then
                    Exit While
                End If
                nextSibling = parent.NextSibling
                If Not parent.Parent Is Nothing Then
                    parent.Remove()
                End If
                parent = nextSibling
            End While
            ' endRun is always detached; startRun only when removeStartRun is True, as
            ' InsertMergeValue requests.
            endRun.Remove()
            If removeStartRun = True Then
                startRun.Remove()
            End If
        End Sub

        ''' <summary>
        ''' Returns the first run after the separate run that has Text descendants, searching the
        ''' same parent up to endFieldRun. It falls back to the element right after the separate
        ''' run's paragraph, and returns Nothing when neither holds such a run.
        ''' </summary>
        Private Function GetValueRun(separateFieldRun As Run, endFieldRun As Run) As Run
            Dim tmpElem As DocumentFormat.OpenXml.OpenXmlElement = separateFieldRun

            Dim res As Run = Nothing
            While tmpElem.NextSibling IsNot Nothing AndAlso Not tmpElem.Equals(endFieldRun)
                tmpElem = tmpElem.NextSibling
                If TypeOf tmpElem Is Run AndAlso (CType(tmpElem, Run).Descendants(Of Text) IsNot Nothing AndAlso (CType(tmpElem, Run).Descendants(Of Text).Count > 0)) Then
                    res = CType(tmpElem, Run)
                    Exit While
                End If

            End While


            If res Is Nothing Then 'Maybe run is in the next paragrsph?
                ' Only the one element right after the paragraph is searched, and only its direct
                ' children.
                If Not separateFieldRun.Parent Is Nothing AndAlso TypeOf separateFieldRun.Parent Is Paragraph AndAlso Not separateFieldRun.Parent.NextSibling Is Nothing Then
                    tmpElem = separateFieldRun.Parent.NextSibling.FirstChild
                    While Not tmpElem Is Nothing AndAlso Not tmpElem.Equals(endFieldRun)
                        If TypeOf tmpElem Is Run AndAlso (CType(tmpElem, Run).Descendants(Of Text) IsNot Nothing AndAlso (CType(tmpElem, Run).Descendants(Of Text).Count > 0)) Then
                            res = CType(tmpElem, Run)
                            Exit While
                        End If
                        tmpElem = tmpElem.NextSibling
                    End While

                End If
            End If

            Return res
        End Function

        ''' <summary>
        ''' Skipped for empty values, tables and hyperlinks. TextBefore and TextAfter are added
        ''' except for images and simple grids, and only then are the case flags applied, so they
        ''' also affect the added text. Example: "smith" with TextBefore "dear " and IsFirstCapital
        ''' becomes "dear smith", then "Dear smith".
        ''' </summary>
        Private Sub UpdateNewValueBeforeInsert(mergeField As FieldsParser.CodeField, ByRef newValue As String, newValueType As MergeValueType)

            If Not String.IsNullOrEmpty(newValue) AndAlso (newValueType <> MergeValueType.Text_Table) AndAlso newValueType <> MergeValueType.Text_Hyperlink Then 'If the merge field contains Formatting instructions Before and/or After merge field (for text and numeric, find, replace, blank, relpace), append them to the result
                If (Not String.IsNullOrEmpty(mergeField.TextBefore) OrElse Not String.IsNullOrEmpty(mergeField.TextAfter)) AndAlso newValueType <> MergeValueType.Text_PNG_Image AndAlso newValueType <> MergeValueType.Text_SimpleGrid Then

                    If String.IsNullOrEmpty(newValue) Then newValue = String.Empty
                    newValueType = MergeValueType.Text_Plain

                    If Not String.IsNullOrEmpty(mergeField.TextBefore) Then
                        newValue = mergeField.TextBefore & newValue
                    End If
                    If Not String.IsNullOrEmpty(mergeField.TextAfter) Then
                        newValue = newValue & mergeField.TextAfter

                    End If

                End If

                ' The flags are applied in order upper, lower, first capital, so a later one wins.
                ' IsUpper plus IsLower gives lower case, and IsLower plus IsFirstCapital turns
                ' "ABC" into "Abc".
                If mergeField.IsUpper AndAlso Not String.IsNullOrEmpty(newValue) Then
                    newValue = newValue.ToUpper
                End If
                If mergeField.IsLower AndAlso Not String.IsNullOrEmpty(newValue) Then
                    newValue = newValue.ToLower
                End If
                If mergeField.IsFirstCapital AndAlso Not String.IsNullOrEmpty(newValue) Then
                    ' Only the first character is upper-cased; the rest keeps its case, so
                    ' "mcDonald" becomes "McDonald".
                    If newValue.Length > 1 Then
                        newValue = newValue.First.ToString.ToUpper & newValue.Substring(1)
                    Else
                        newValue = newValue.ToUpper
                    End If
                End If


            End If

        End Sub

        ''' <summary>
        ''' Returns the element itself if it is a paragraph, otherwise its nearest paragraph
        ''' ancestor. Returns Nothing when no ancestor is a paragraph.
        ''' </summary>
        Private Function GetParentParagraph(xmlElement As DocumentFormat.OpenXml.OpenXmlElement) As Paragraph
            If xmlElement Is Nothing Then
                Return Nothing
            End If
            Dim parentPar As Paragraph = Nothing

            While Not xmlElement Is Nothing
                If TypeOf xmlElement Is Paragraph Then
                    parentPar = CType(xmlElement, Paragraph)
                    Exit While
                End If

                xmlElement = xmlElement.Parent
            End While


            Return parentPar
        End Function


        ''' <summary>
        ''' True for a paragraph with no children or with no Run anywhere below it, so a paragraph
        ''' holding only properties is empty. A run with empty text makes it non-empty. Nothing or a
        ''' non-paragraph gives False.
        ''' </summary>
        Private Function IsEmptyParagraphElement(openXmlElement As OpenXmlElement) As Boolean
            If openXmlElement Is Nothing OrElse Not TypeOf openXmlElement Is Paragraph Then Return False
            Dim res As Boolean = False

            If openXmlElement.ChildElements.Count = 0 Then
                res = True
                Return res
            End If

            Dim runs As IEnumerable(Of Run) = openXmlElement.Descendants(Of Run)
            If runs Is Nothing OrElse runs.Count = 0 Then
                res = True
            End If
            Return res
        End Function


        ''' <summary>
        ''' The properties are cloned because an OpenXML element can have only one parent, and the
        ''' caller's element stays where it is.
        ''' </summary>
        Private Function CreateParagraph(Optional paragraphProperties As ParagraphProperties = Nothing) As Paragraph
            Dim p As Paragraph = New Paragraph
            If Not paragraphProperties Is Nothing Then
                p.AppendChild(Of ParagraphProperties)(CType(paragraphProperties.Clone(), ParagraphProperties))
            End If
            Return p
        End Function

        ''' <summary>
        ''' Returns the first End or Begin field char after startField's run, or from the paragraph
        ''' start, so a nested field's Begin also ends the search. Only the first field char of each
        ''' run is checked. With a startField, the search goes on through later paragraphs, and any
        ''' exception gives Nothing.
        ''' </summary>
        Private Function GetFinishFieldFromParagraph(paragraph As Paragraph, Optional startField As Fld = Nothing) As Fld
            If paragraph Is Nothing Then
                Return Nothing
            End If

            Dim resField As Fld = Nothing

            Try


                Dim tmpElem As OpenXmlElement
                If Not startField Is Nothing AndAlso Not startField.Parent Is Nothing AndAlso TypeOf startField.Parent Is Run Then
                    tmpElem = startField.Parent.NextSibling
                Else
                    tmpElem = paragraph.FirstChild
                End If


                While Not tmpElem Is Nothing
                    If (TypeOf tmpElem Is Run) Then
                        Dim fields = tmpElem.Descendants(Of Fld)
                        If Not fields Is Nothing AndAlso fields.Count > 0 Then
                            Dim fieldChar As Fld = fields(0)
                            If fieldChar.FieldCharType.Value = FieldCharValues.End OrElse fieldChar.FieldCharType.Value = FieldCharValues.Begin Then
                                resField = fieldChar
                                Exit While
                            End If
                        End If

                    End If
                    tmpElem = tmpElem.NextSibling
                End While


                'If a Field Finish not found in the current paragraph, continue serach in a next paragraph
                If Not startField Is Nothing Then

                    While resField Is Nothing AndAlso Not paragraph Is Nothing
                        Dim nxtPar As OpenXmlElement = CType(paragraph, OpenXmlElement).NextSibling
                        ' Non-paragraph siblings such as tables are skipped; the loop also ends
                        ' when the siblings run out.
                        While Not TypeOf nxtPar Is Paragraph
                            If nxtPar Is Nothing Then
                                Exit While
                            End If
                            nxtPar = nxtPar.NextSibling
                        End While

                        If Not nxtPar Is Nothing AndAlso TypeOf nxtPar Is Paragraph Then

                            paragraph = CType(nxtPar, Paragraph)
                            ' Called without startField, so each following paragraph is scanned
                            ' from its first child and does not recurse further.
                            resField = GetFinishFieldFromParagraph(paragraph, Nothing)
                        Else
                            paragraph = Nothing
                        End If
                    End While
                End If

            Catch ex As Exception
                resField = Nothing
            End Try



            Return resField
        End Function

        ''' <summary>
        ''' Returns the first Run descendant in document order, whether or not it holds Text.
        ''' Returns Nothing for a paragraph with no children or no runs.
        ''' </summary>
        Private Function GetFirstTextRun(paragraph As Paragraph) As Run
            If paragraph Is Nothing OrElse Not paragraph.HasChildren Then
                Return Nothing
            End If
            Dim runs As IEnumerable(Of Run) = paragraph.Descendants(Of Run)
            If runs Is Nothing OrElse runs.Count = 0 Then
                Return Nothing
            Else
                Return CType(runs(0), Run)
            End If
        End Function

        ''' <summary>
        ''' Only a Run that is the field char's direct parent is returned; callers treat Nothing as
        ''' a reason to leave the field untouched.
        ''' </summary>
        Private Function GetParentRun(field As Fld) As Run
            If field Is Nothing OrElse field.Parent Is Nothing OrElse Not TypeOf field.Parent Is Run Then
                Return Nothing
            End If
            Return CType(field.Parent, Run)
        End Function

        ''' <summary>
        ''' Text elements are removed from last to first so the indexes of those still to be removed
        ''' stay valid. The new Text is appended after any remaining children, such as field chars.
        ''' </summary>
        Private Sub UpdateRun(run As Run, newValue As String, newValueType As MergeValueType)

            If Not run.Descendants(Of Text) Is Nothing AndAlso run.Descendants(Of Text).Count > 0 Then

                For i As Integer = run.Descendants(Of Text).Count - 1 To 0 Step -1
                    Dim t As Text = run.Descendants(Of Text)(i)
                    run.RemoveChild(Of Text)(t)
                Next

            End If

            Dim t_new As Text = New Text()
            t_new.Text = newValue
            run.AppendChild(t_new)

        End Sub

        ''' <summary>
        ''' Only the run's first field char is compared; a field char without a type attribute
        ''' counts as no match.
        ''' </summary>
        Private Function HasRunFieldCharWithType(run As Run, fieldCharType As FldVal) As Boolean
            Dim res As Boolean = False
            If Not run.Descendants(Of Fld) Is Nothing AndAlso run.Descendants(Of Fld).Count > 0 Then
                Dim fldChar As Fld = run.Descendants(Of Fld).First
                If Not fldChar.FieldCharType Is Nothing AndAlso fldChar.FieldCharType.Value = fieldCharType Then
                    res = True
                End If
            End If
            Return res
        End Function


        ''' <summary>
        ''' The cloned properties are appended before the field char because WordprocessingML
        ''' requires rPr to be a run's first child.
        ''' </summary>
        Private Function CreateFieldCharRun(fieldCharType As FldVal, Optional runProperties As RunProperties = Nothing) As Run
            Dim r As Run = New Run
            If Not runProperties Is Nothing Then
                r.AppendChild(Of RunProperties)(CType(runProperties.Clone(), RunProperties))
            End If
            Dim fldChar = New Fld
            fldChar.FieldCharType = New EnumValue(Of FldVal)
            fldChar.FieldCharType.Value = fieldCharType
            r.AppendChild(Of Fld)(fldChar)
            Return r
        End Function

        ''' <summary>
        ''' The instruction text is stored as given, without a preserve-space setting.
        ''' </summary>
        Private Function CreateFieldCodeRun(instruction As String, Optional runProperties As RunProperties = Nothing) As Run
            Dim r As Run = New Run
            If Not runProperties Is Nothing Then
                r.AppendChild(Of RunProperties)(CType(runProperties.Clone(), RunProperties))
            End If
            Dim fldCode = New FieldCode
            fldCode.Text = instruction


            r.AppendChild(Of FieldCode)(fldCode)
            Return r
        End Function


        ''' <summary>
        ''' Starts from a clone of the given properties. When the text carries formatting or
        ''' useOwnFormatting is True, bold, italic and underline follow the text's flags, and
        ''' properties inherited from the template are cleared when a flag is False. Example:
        ''' template bold, text not bold, useOwnFormatting True gives no bold; with useOwnFormatting
        ''' False and no formatting the template bold is kept.
        ''' </summary>
        Private Function CreateTextRun(text As FormattedText, useOwnFormatting As Boolean, Optional runProperties As RunProperties = Nothing) As Run

            Dim r As Run = New Run
            Dim rPropClone As RunProperties
            If Not runProperties Is Nothing Then
                rPropClone = CType(runProperties.Clone(), RunProperties)
            End If

            If text.IsAnyFormattingUsed OrElse useOwnFormatting Then
                If rPropClone Is Nothing Then
                    rPropClone = New RunProperties
                End If
                If text.Bold Then
                    rPropClone.Bold = New Bold
                Else
                    rPropClone.Bold = Nothing
                End If
                If text.Italic Then
                    rPropClone.Italic = New Italic
                Else
                    rPropClone.Italic = Nothing
                End If
                If text.Underlined Then
                    ' An existing underline with a value is kept, so a template's double underline
                    ' stays double; otherwise a single underline is set.
                    If rPropClone.Underline Is Nothing OrElse rPropClone.Underline.Val Is Nothing Then
                        rPropClone.Underline = New Underline
                        rPropClone.Underline.Val = New EnumValue(Of UnderlineValues)
                        rPropClone.Underline.Val.Value = UnderlineValues.Single
                    End If
                Else
                    rPropClone.Underline = Nothing
                End If
            End If

            If Not rPropClone Is Nothing Then
                r.AppendChild(Of RunProperties)(rPropClone)
            End If

            Dim t As Text = New Text()
            t.Text = text.Text
            ' Preserve is set only on request, so leading and trailing spaces are kept just for
            ' texts that ask for it.
            If text.IsPreserveSpace Then
                t.Space = SpaceProcessingModeValues.Preserve
            End If
            r.AppendChild(Of Text)(t)

            Return r
        End Function

    End Class
End Namespace
