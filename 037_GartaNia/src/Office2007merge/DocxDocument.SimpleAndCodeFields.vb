' Fills Word fields in an Open XML document with merge values. Values are looked up by field name
' in the parallel name, value and type arrays of OpenXmlPropertySet. Field instructions are parsed
' into a field type, a field name, and the optional text given by the \b and \f switches. A simple
' field whose value spans several lines, or has a list type, is rebuilt as a complex field (begin,
' code, separate, value and end runs) and then passed on to the code-field insertion path. Other
' simple fields have their runs rewritten in place. The code-field helpers find the separate
' marker and collect the instruction text by walking the sibling runs that follow the begin run.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Merge
Imports CommonEnums

Namespace Office2007merge
Partial Public Class DocxDocument
    Inherits OfficeDocument

#Region " Private methods "

    ''' <summary>
    ''' Looks up a merge field name in the MergeNames array. On a hit, it writes the value at the
    ''' same index (passed through FixNewValue) and that index's type into the ByRef arguments. On a
    ''' miss it leaves both arguments untouched and returns False, so callers can try other sources
    ''' in turn.
    ''' </summary>
    Private Function UpdateMergeValueType(fieldName As String, ByRef newValue As String, _
                                          ByRef newValueType As Enums.MergeValueType) As Boolean
        Dim updated As Boolean = False
        fieldName = fieldName.ToLower()

        Dim index As Integer = GetIndex(OpenXmlPropertySet.MergeNames, fieldName)
        If index >= 0 Then
            newValue = FixNewValue(OpenXmlPropertySet.MergeValues(index))
            newValueType = OpenXmlPropertySet.MergeValueTypes(index)
            updated = True
        End If

        Return updated
    End Function

    ''' <summary>
    ''' Does the same lookup as UpdateMergeValueType, but against the custom-property arrays. The
    ''' names, values and types must stay index-aligned, because one index reads all three arrays.
    ''' </summary>
    Private Function UpdateCustomValueType(fieldName As String, ByRef newValue As String, _
                                           ByRef newValueType As Enums.MergeValueType) As Boolean
        Dim updated As Boolean = False

        Dim index As Integer = GetIndex(OpenXmlPropertySet.CustomPropertyNames, fieldName)
        If index >= 0 Then
            newValue = FixNewValue(OpenXmlPropertySet.CustomPropertyValues(index))
            newValueType = OpenXmlPropertySet.CustomPropertyValueTypes(index)
            updated = True
        End If

        Return updated
    End Function

    ''' <summary>
    ''' Does the same lookup against the standard document-property arrays. The arguments are
    ''' changed only when the return value is True.
    ''' </summary>
    Private Function UpdateStandartValueType(fieldName As String, ByRef newValue As String, _
                                             ByRef newValueType As Enums.MergeValueType) As Boolean

        Dim updated As Boolean = False

        Dim index As Integer = GetIndex(OpenXmlPropertySet.StandardPropertyNames, fieldName)
        If index >= 0 Then
            newValue = FixNewValue(OpenXmlPropertySet.StandardPropertyValues(index))
            newValueType = OpenXmlPropertySet.StandardPropertyValueTypes(index)
            updated = True
        End If

        Return updated
    End Function

    ''' <summary>
    ''' Returns the index of the first entry that matches element, ignoring case, or -1. An entry
    ''' also matches when element is that entry wrapped in double quotes. For example, names(3) =
    ''' "Title" matches element """title""" and gives 3. Null entries are skipped. element must not
    ''' be Nothing once a non-null entry is reached, because ToLower is called on it.
    ''' </summary>
    Private Function GetIndex(ByVal names As String(), ByVal element As String) As Integer
        Dim index As Integer
        If names Is Nothing OrElse names.Length = 0 Then
            index = -1
        Else
            index = -1
            For i As Integer = 0 To names.Length - 1
                If names(i) IsNot Nothing Then
                    If names(i).ToLower() = element.ToLower() _
                        OrElse """" & names(i).ToLower() & """" = element.ToLower() Then
                        index = i
                        Exit For
                    End If
                End If
            Next
        End If

        Return index
    End Function

    ''' <summary>
    ''' Classifies an instruction by its trimmed start and end. Both the prefix and the closing
    ''' marker must be present. The DocProperty prefix is tested before the MergeField prefix, and
    ''' anything else is Unknown.
    ''' </summary>
    Private Function GetFieldType(ByVal instruction As String) As SimpleFieldType
        Dim fieldType As SimpleFieldType = SimpleFieldType.Unknown
        instruction = instruction.Trim()
        If instruction.StartsWith(_DocProperty) AndAlso instruction.EndsWith(_FieldEnd) Then
            fieldType = SimpleFieldType.DocProperty
        ElseIf instruction.StartsWith(_MergeField) AndAlso instruction.EndsWith(_FieldEnd) Then
            fieldType = SimpleFieldType.MergeField
        End If

        Return fieldType
    End Function

    ''' <summary>
    ''' Extracts the bare field name. The case-format switches are removed, then the text is cut at
    ''' the first \b and then at the first \f, so any before or after text never reaches the name.
    ''' The field-end marker and the type prefix are stripped last. An Unknown type returns an empty
    ''' string even when the instruction is not empty.
    ''' </summary>
    Private Function GetFieldName(ByVal instruction As String, ByVal fieldType As SimpleFieldType) As String
        Dim name As String
        If String.IsNullOrEmpty(instruction) Then
            name = String.Empty
        Else
            name = String.Empty

            instruction = instruction.Replace("\* Upper", "")
            instruction = instruction.Replace("\* Lower", "")
            instruction = instruction.Replace("\* FirstCap", "")
            instruction = instruction.Replace("\* Caps", "")
            instruction = instruction.Trim()

            ' The \b cut comes before the \f cut, so "Name \b x \f y" and "Name \f y \b x" both
            ' reduce to "Name".
            If instruction.Contains("\b") Then
                Dim index = instruction.IndexOf("\b")
                instruction = instruction.Substring(0, index)
                instruction = instruction.Trim()
            End If

            If instruction.Contains("\f") Then
                Dim index = instruction.IndexOf("\f")
                instruction = instruction.Substring(0, index)
                instruction = instruction.Trim()
            End If

            Select Case fieldType
                Case SimpleFieldType.DocProperty
                    name = instruction.Replace(_FieldEnd, "")
                    name = name.Replace(_DocProperty, "")
                    name = name.Trim()

                Case SimpleFieldType.MergeField
                    name = instruction.Replace(_FieldEnd, "")
                    name = name.Replace(_MergeField, "")
                    name = name.Trim()
            End Select

        End If

        Return name
    End Function

    ''' <summary>
    ''' Returns the text given after the \b switch, up to any \f switch, with its enclosing quotes
    ''' removed. For example, the remainder \b "Dear \"Sir\" " becomes Dear "Sir" followed by a
    ''' space. Without \b the result is empty.
    ''' </summary>
    Private Function GetTextBefore(instruction As String, fieldType As SimpleFieldType) As String
        Dim textBefore As String
        If String.IsNullOrEmpty(instruction) Then
            textBefore = String.Empty
        Else
            instruction = instruction.Replace("\* Upper", "")
            instruction = instruction.Replace("\* Lower", "")
            instruction = instruction.Replace("\* FirstCap", "")
            instruction = instruction.Replace("\* Caps", "")

            ' Unlike GetFieldName, the prefix and end marker are removed before searching for the
            ' switches, so text following the switch stays intact.
            Select Case fieldType
                Case SimpleFieldType.DocProperty
                    instruction = instruction.Replace(_FieldEnd, "")
                    instruction = instruction.Replace(_DocProperty, "")
                    instruction = instruction.Trim()
                Case SimpleFieldType.MergeField
                    instruction = instruction.Replace(_FieldEnd, "")
                    instruction = instruction.Replace(_MergeField, "")
                    instruction = instruction.Trim()
            End Select

            textBefore = String.Empty

            If instruction.Contains("\b") Then
                Dim index = instruction.IndexOf("\b")
                textBefore = instruction.Remove(0, index + "\b".Length)
                textBefore = textBefore.Trim()

                If textBefore.Contains("\f") Then
                    Dim indexTemp = textBefore.IndexOf("\f")
                    textBefore = textBefore.Substring(0, indexTemp)
                    textBefore = textBefore.Trim()
                End If

                ' Escaped quotes are parked as vbCr so that Trim removes only the outer quote
                ' characters. They are then restored as plain quotes: "a \"b\"" becomes a "b".
                textBefore = textBefore.Replace("\""", vbCr)
                textBefore = textBefore.Trim(""""c)
                textBefore = textBefore.Replace(vbCr, """")

            End If

        End If

        Return textBefore
    End Function

    ''' <summary>
    ''' Mirrors GetTextBefore for the \f switch. It takes the text after the first \f, cuts it at
    ''' any later \b, and unquotes it the same way. Without \f the result is empty.
    ''' </summary>
    Private Function GetTextAfter(instruction As String, fieldType As SimpleFieldType) As String
        Dim textAfter As String
        If String.IsNullOrEmpty(instruction) Then
            textAfter = String.Empty
        Else
            instruction = instruction.Replace("\* Upper", "")
            instruction = instruction.Replace("\* Lower", "")
            instruction = instruction.Replace("\* FirstCap", "")
            instruction = instruction.Replace("\* Caps", "")

            textAfter = String.Empty

            Select Case fieldType
                Case SimpleFieldType.DocProperty
                    instruction = instruction.Replace(_FieldEnd, "")
                    instruction = instruction.Replace(_DocProperty, "")
                    instruction = instruction.Trim()

                Case SimpleFieldType.MergeField
                    instruction = instruction.Replace(_FieldEnd, "")
                    instruction = instruction.Replace(_MergeField, "")
                    instruction = instruction.Trim()
            End Select

            If instruction.Contains("\f") Then
                Dim index = instruction.IndexOf("\f")
                textAfter = instruction.Remove(0, index + "\f".Length)
                textAfter = textAfter.Trim()

                If textAfter.Contains("\b") Then
                    Dim indxTemp = textAfter.IndexOf("\b")
                    textAfter = textAfter.Substring(0, indxTemp)
                    textAfter = textAfter.Trim()
                End If

                textAfter = textAfter.Replace("\""", vbCr)
                textAfter = textAfter.Trim(""""c)
                textAfter = textAfter.Replace(vbCr, """")
            End If
        End If

        Return textAfter
    End Function

#End Region


#Region "SimpleFields"

    ''' <summary>
    ''' Fills a DOCPROPERTY simple field. When the main part is not being merged, a MultiLineText
    ''' value is skipped entirely and the field is left unchanged. A value with a CRLF, or one of
    ''' the multi-line or list types (including HyperlinkList), needs a complex field, so the simple
    ''' field is converted. Any other value is written into the field's runs.
    ''' </summary>
    Public Sub InsertDocPropertyValue(ByVal wordDoc As WordprocessingDocument, ByVal simpleField As SimpleField,
                                      ByVal newValue As String, ByVal newValueType As Enums.MergeValueType, mergeDetailes As MergeDetailes)

        If mergeDetailes.IsMergingMainPart OrElse newValueType <> Enums.MergeValueType.MultiLineText Then

            Dim splitNewValue As String() = Nothing
            ' An empty or Nothing value leaves splitNewValue as Nothing. The choice then rests
            ' only on the value type.
            If Not String.IsNullOrEmpty(newValue) Then
                splitNewValue = newValue.Split(New String() {vbCrLf}, StringSplitOptions.None)
            End If

            Dim replaceWithCodeField As Boolean = False
            If splitNewValue IsNot Nothing AndAlso splitNewValue.Length > 1 Then
                replaceWithCodeField = True
            ElseIf newValueType = Enums.MergeValueType.MultiLineText Then
                replaceWithCodeField = True
            ElseIf newValueType = Enums.MergeValueType.NumberedList Then
                replaceWithCodeField = True
            ElseIf newValueType = Enums.MergeValueType.BulletedList Then
                replaceWithCodeField = True
            ElseIf newValueType = Enums.MergeValueType.HyperlinkList Then
                replaceWithCodeField = True
            End If

            If replaceWithCodeField Then
                ReplaceSimpleFieldWithCodeFiled(wordDoc, simpleField, newValue, newValueType, False, mergeDetailes)
            Else
                Me.UpdateSimpleFieldValue(simpleField, newValue, newValueType)
            End If
        End If

    End Sub

#Region " Merging simple fields "

#Region "DocProperty"

    ''' <summary>
    ''' Rewrites the simple field so that it holds a single run carrying the new value. The first
    ''' run is kept as the template, so its formatting survives. The loop runs backwards because
    ''' each Remove shrinks the live Descendants sequence that is indexed by i.
    ''' </summary>
    Public Sub UpdateSimpleFieldValue(ByVal simpleField As SimpleField, ByVal newValue As String,
                                      ByVal newValueType As Enums.MergeValueType)

        Dim valueRun As Run

        If simpleField.Descendants(Of Run)() IsNot Nothing AndAlso simpleField.Descendants(Of Run)().Count > 0 Then
            valueRun = simpleField.Descendants(Of Run)().First

            ' Delete all existing runs
            For i As Integer = (simpleField.Descendants(Of Run)().Count - 1) To 0 Step -1
                Dim currentRun As Run = simpleField.Descendants(Of Run)()(i)
                If currentRun IsNot Nothing Then
                    currentRun.Remove()
                End If
            Next
        Else
            valueRun = New Run()
        End If

        ' The loop has also removed the template run, so it has no parent and is appended back as
        ' the field's only direct child, even if it was nested deeper before.
        If valueRun.Parent Is Nothing Then
            simpleField.AppendChild(Of Run)(valueRun)
        End If

        UpdateRun(valueRun, newValue, newValueType)
    End Sub


    ''' <summary>
    ''' Swaps a simple field for an equivalent complex field in the same place, then fills it
    ''' through the code-field path. The first run is cloned so that it and its RunProperties
    ''' outlive the removal of the simple field. Those properties are reused for every new
    ''' field-character and field-code run. Nothing happens if the field is not inside a paragraph.
    ''' </summary>
    Public Sub ReplaceSimpleFieldWithCodeFiled(ByVal wordDoc As WordprocessingDocument, ByVal simpleField As SimpleField, _
                                               ByVal newValue As String, ByVal newValueType As Enums.MergeValueType, _
                                               isMergeField As Boolean, mergeDetailes As MergeDetailes)

        Dim parentParagraph As Paragraph = GetParentParagraph(simpleField)
        If parentParagraph Is Nothing Then
            Exit Sub
        End If

        Dim valueRun As Run

        Dim rp As RunProperties = Nothing
        If simpleField.Descendants(Of Run)() IsNot Nothing AndAlso simpleField.Descendants(Of Run)().Count > 0 Then
            valueRun = CType(simpleField.Descendants(Of Run)().First.Clone(), Run)
            If valueRun.Descendants(Of RunProperties)() IsNot Nothing AndAlso valueRun.Descendants(Of RunProperties)().Count > 0 Then
                rp = valueRun.Descendants(Of RunProperties)().First
            End If
        Else
            valueRun = New Run()
        End If

        Dim beginField As Run = CreateFieldCharRun(FieldCharValues.Begin, rp)
        Dim separateField As Run = CreateFieldCharRun(FieldCharValues.Separate, rp)
        Dim endField As Run = CreateFieldCharRun(FieldCharValues.[End], rp)

        Dim fieldName As String = ""
        Dim lastFieldValue As String = ""

        ' The CodeField holds the three FieldChar elements created above, so the code-field
        ' insertion below can find the runs that now sit in the document.
        Dim newCodeField As New CodeField(GetFieldChar(beginField), GetFieldChar(separateField),
                                            GetFieldChar(endField), fieldName, lastFieldValue)

        'Insert fields
        simpleField.InsertAfterSelf(Of Run)(endField)
        ' Each run is inserted directly after the simple field, so inserting in reverse order
        ' leaves begin, code, separate, value, end in document order.
        simpleField.InsertAfterSelf(Of Run)(valueRun)
        simpleField.InsertAfterSelf(Of Run)(separateField)
        simpleField.InsertAfterSelf(Of Run)(CreateFieldCodeRun(simpleField.Instruction, rp))
        simpleField.InsertAfterSelf(Of Run)(beginField)

        simpleField.Remove()

        ' The recursion ends there, because the simple field has been removed and the value now
        ' goes through the CodeField overloads.
        If isMergeField Then
            InsertMergeValue(wordDoc, newCodeField, newValue, newValueType, mergeDetailes)
        Else
            InsertDocPropertyValue(wordDoc, newCodeField, newValue, newValueType, mergeDetailes)
        End If

    End Sub

#End Region

#Region "MergeField"
    ''' <summary>
    ''' Fills a MERGEFIELD simple field. The decision mirrors the DocProperty version, but it uses
    ''' ExpressionList instead of HyperlinkList and applies no main-part check. Multi-line or list
    ''' values go through a complex field. Other values replace the field with plain runs.
    ''' </summary>
    Public Sub InsertMergeValue(ByVal wordDoc As WordprocessingDocument, ByVal simpleField As SimpleField,
                                ByVal newValue As String, ByVal newValueType As Enums.MergeValueType, mergeDetailes As MergeDetailes)

        Dim splitNewValue As String() = Nothing
        If Not String.IsNullOrEmpty(newValue) Then
            splitNewValue = newValue.Split(New String() {vbCrLf}, StringSplitOptions.None)
        End If

        Dim replaceWithCodeField As Boolean = False
        If splitNewValue IsNot Nothing AndAlso splitNewValue.Length > 1 Then
            replaceWithCodeField = True
        ElseIf newValueType = Enums.MergeValueType.MultiLineText Then
            replaceWithCodeField = True
        ElseIf newValueType = Enums.MergeValueType.NumberedList Then
            replaceWithCodeField = True
        ElseIf newValueType = Enums.MergeValueType.BulletedList Then
            replaceWithCodeField = True
        ElseIf newValueType = Enums.MergeValueType.ExpressionList Then
            replaceWithCodeField = True
        End If

        If replaceWithCodeField Then
            ReplaceSimpleFieldWithCodeFiled(wordDoc, simpleField, newValue, newValueType, True, mergeDetailes)
        Else
            InsertMergeSimpleFieldValue(wordDoc, simpleField, newValue, newValueType)
        End If

    End Sub

    ''' <summary>
    ''' Replaces the simple field with a clone of its first run, so the result is no longer a field.
    ''' A single-line value fills that run. For a multi-line value, the first line stays in the
    ''' original paragraph and each later non-empty line gets its own new paragraph after it,
    ''' copying the paragraph properties and the run formatting.
    ''' </summary>
    Public Sub InsertMergeSimpleFieldValue(ByVal wordDoc As WordprocessingDocument, ByVal simpleField As SimpleField,
                                           ByVal newValue As String, ByVal newValueType As Enums.MergeValueType)

        Dim parentParagraph As Paragraph = GetParentParagraph(simpleField)
        If parentParagraph Is Nothing Then
            Exit Sub
        End If

        Dim valueRun As Run
        If simpleField.Descendants(Of Run)() IsNot Nothing AndAlso simpleField.Descendants(Of Run)().Count > 0 Then
            valueRun = CType(simpleField.Descendants(Of Run)().First().Clone(), Run)
        Else
            valueRun = New Run()
        End If

        simpleField.InsertAfterSelf(Of Run)(valueRun)
        simpleField.Remove()

        Dim splitNewValue As String() = Nothing
        If Not String.IsNullOrEmpty(newValue) Then
            splitNewValue = newValue.Split(New String() {vbCrLf}, StringSplitOptions.None)
        End If

        If splitNewValue Is Nothing OrElse splitNewValue.Length <= 1 Then
            UpdateRun(valueRun, newValue, newValueType)
        Else
            Dim pp As ParagraphProperties = Nothing
            ' ChildElements(0) exists at this point, because valueRun has just been inserted into
            ' this paragraph.
            If TypeOf (parentParagraph.ChildElements(0)) Is ParagraphProperties Then
                pp = CType(parentParagraph.ChildElements(0), ParagraphProperties)
            End If

            UpdateRun(valueRun, splitNewValue(0), newValueType)

            ' Every new paragraph goes directly after the original one, so lines are added last to
            ' first to keep their order. For "A", "B", "C", "C" is inserted first and "B" is then
            ' placed before it, giving A / B / C. Any content that followed the field stays in the
            ' first paragraph, after line A.
            For i As Integer = splitNewValue.Length - 1 To 1 Step -1
                If String.IsNullOrEmpty(splitNewValue(i)) = False Then
                    Dim paragraphNew As Paragraph = New Paragraph

                    If pp IsNot Nothing Then
                        paragraphNew.AppendChild(Of ParagraphProperties)(CType(pp.Clone(), ParagraphProperties))
                    End If
                    parentParagraph.InsertAfterSelf(Of Paragraph)(paragraphNew)

                    ' The clone is taken from valueRun after it received the first line, then
                    ' updated with line i. This keeps the run properties across the new
                    ' paragraphs.
                    Dim runNew As Run = CType(valueRun.Clone(), Run)
                    UpdateRun(runNew, splitNewValue(i), newValueType)
                    paragraphNew.AppendChild(Of Run)(runNew)
                End If
            Next
        End If
    End Sub

#End Region

#End Region

#End Region

#Region "CodeFields"

    ''' <summary>
    ''' Finds the separate marker of a complex field. It walks the siblings after the begin run and
    ''' looks only at the first FieldChar of each run. It returns at the first Separate it meets, or
    ''' returns Nothing at the first End. The search stays within the begin run's parent, so markers
    ''' in a following paragraph are not found.
    ''' </summary>
    Private Function GetSeparateField(ByVal beginField As FieldChar) As FieldChar
        If beginField Is Nothing Then
            Return Nothing
        End If

        Dim beginRun As Run = GetParentRun(beginField)
        If beginRun Is Nothing Then
            Return Nothing
        End If

        Dim separateField As FieldChar = Nothing

        Dim node As OpenXmlElement = beginRun
        While node.NextSibling() IsNot Nothing
            node = node.NextSibling

            If TypeOf (node) Is Run AndAlso CType(node, Run).Descendants(Of FieldChar) IsNot Nothing _
                AndAlso CType(node, Run).Descendants(Of FieldChar).Count > 0 Then

                Dim tmpFieldsSep As FieldChar = CType(node, Run).Descendants(Of FieldChar).First
                If tmpFieldsSep.FieldCharType.Value = FieldCharValues.Separate Then
                    separateField = tmpFieldsSep
                    Exit While
                ElseIf tmpFieldsSep.FieldCharType.Value = FieldCharValues.[End] Then
                    ' Separate field not found
                    Exit While
                End If
            End If

        End While

        Return separateField
    End Function

    ''' <summary>
    ''' Concatenates the FieldCode text of the sibling runs between the begin run and whichever
    ''' comes first, the separate run or the end run. The result is returned only if it contains the
    ''' DocProperty or MergeField prefix. Otherwise it is empty, which callers can treat as "not a
    ''' field this class fills".
    ''' </summary>
    Private Function ExtractInstructionFromFieldCode(ByVal beginField As FieldChar, ByVal separateField As FieldChar,
                     ByVal endField As FieldChar) As String

        If beginField Is Nothing Then
            Return String.Empty
        End If

        Dim beginRun As Run = GetParentRun(beginField)
        If beginRun Is Nothing Then
            Return String.Empty
        End If

        Dim endRun As Run = GetParentRun(endField)
        If endRun Is Nothing Then
            Return String.Empty
        End If

        Dim sepRun As Run = GetParentRun(separateField)

        Dim instruction As String = String.Empty

        Dim node As OpenXmlElement = beginRun
        While node.NextSibling() IsNot Nothing
            node = node.NextSibling

            ' When separateField is Nothing, sepRun is Nothing as well and never equals a node, so
            ' only the end run or the end of the siblings stops the walk.
            If node.Equals(sepRun) OrElse node.Equals(endRun) Then
                Exit While
            ElseIf TypeOf (node) Is Run Then
                Dim fieldCodes As IEnumerable(Of FieldCode) = CType(node, Run).Descendants(Of FieldCode)()
                If fieldCodes IsNot Nothing AndAlso fieldCodes.Count > 0 Then
                    For Each code As FieldCode In fieldCodes
                        instruction = instruction & code.Text
                    Next
                End If
            End If

        End While

        If instruction.Contains(_DocProperty) = False AndAlso instruction.Contains(_MergeField) = False Then
            Return String.Empty
        End If

        Return instruction
    End Function

#Region " Merging code fields "

    ''' <summary>
    ''' Fills a complex DOCPROPERTY field in place between its separate and end runs. The gate on
    ''' MultiLineText outside the main part matches the simple-field overload. The method exits
    ''' quietly if the end run, the separate anchor or either paragraph cannot be found, and the
    ''' document is then left unchanged.
    ''' </summary>
    Public Sub InsertDocPropertyValue(ByVal wordDoc As WordprocessingDocument, ByVal mergeField As CodeField,
                                      ByVal newValue As String, ByVal newValueType As Enums.MergeValueType, mergeDetailes As MergeDetailes)


        If mergeDetailes.IsMergingMainPart OrElse newValueType <> Enums.MergeValueType.MultiLineText Then

            Dim endRun As Run = GetParentRun(mergeField.EndField)
            If endRun Is Nothing Then
                Exit Sub
            End If

            Dim parentParagraph As Paragraph = GetParentParagraph(endRun)
            If parentParagraph Is Nothing Then
                Exit Sub
            End If

            Dim separateRun As Run
            If mergeField.SeparateField IsNot Nothing Then
                separateRun = GetParentRun(mergeField.SeparateField)
            Else
                ' A field without a separate marker uses the last field-code item before the
                ' values as the anchor. A separate marker is added after that anchor further down.
                separateRun = GetLastFieldCodeItemBeforeValues(mergeField.BeginField, mergeField.EndField)
            End If

            If separateRun Is Nothing Then
                Exit Sub
            End If

            Dim paragraphSepara As Paragraph = GetParentParagraph(separateRun)
            If paragraphSepara Is Nothing Then
                Exit Sub
            End If

            ' The formatting of the first field-code text run is cloned before the text runs are
            ' removed, so the inserted value runs keep that look.
            Dim firstRunFieldCode As Run = GetFisrtFieldCodeTextRun(mergeField.BeginField, mergeField.EndField)
            Dim rp As RunProperties = Nothing
            If firstRunFieldCode IsNot Nothing AndAlso firstRunFieldCode.RunProperties IsNot Nothing Then
                rp = CType(firstRunFieldCode.RunProperties.Clone(), RunProperties)
            End If

            ' Remove all text runs in field code
            RemoveTextRunsFromFieldCode(mergeField.BeginField, mergeField.EndField)

            If mergeField.SeparateField Is Nothing Then
                ' Add separate field
                Dim sepChar As Run = CreateFieldCharRun(FieldCharValues.Separate, Nothing)
                ' The new separate run goes immediately after the anchor and becomes the new
                ' anchor, so the value runs land between it and the end run.
                paragraphSepara.InsertAfter(Of Run)(sepChar, separateRun)
                separateRun = sepChar
            End If

            ' For BulletedList no value runs are inserted here. Every other type is passed through
            ' FixNewValue, then written as plain or formatted runs, depending on
            ' FormattedText.IsValueFormatted.
            If newValueType <> Enums.MergeValueType.BulletedList Then
                newValue = FixNewValue(newValue)

                If Model.Merge.FormattedText.IsValueFormatted(newValue, newValueType) = False Then
                    InsertNewRuns_PlainText(newValue, paragraphSepara, parentParagraph, endRun, separateRun, rp)
                Else
                    InsertNewRuns_FormattedText(newValue, paragraphSepara, parentParagraph, endRun, separateRun, rp)
                End If
            End If
        End If

    End Sub

#End Region

#End Region

End Class
End Namespace
