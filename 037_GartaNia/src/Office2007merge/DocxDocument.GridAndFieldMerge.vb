' Fills Word content controls and fields with merge values through the Open XML SDK. For a grid
' content control whose tag resolves to GridML, the control's table is cut down to its first row.
' It then gets one new row per row element, with each cell's formatted text split into paragraphs
' at line breaks. Code fields are merged part by part: the main document, then the footers, then
' the headers. Each scan works from a snapshot of the begin field chars and starts over after a
' merge returns True. Simple fields and code fields both end in MergeField, which tries the
' standard, custom and merge value lookups in that order.
Imports System.Xml
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports GartaNia.Fundamentals

Namespace Office2007merge
Partial Public Class DocxDocument
    Inherits OfficeDocument

#Region "Grid"

    ''' <summary>
    ''' The content control's Tag value is the lookup key. Nothing changes unless the lookup yields
    ''' the Grid type and non-empty GridML. The table's first row is kept: its cell count sets the
    ''' column limit, and the data rows are appended after it.
    ''' </summary>
    Private Sub MergeGrid(ByVal wordDoc As WordprocessingDocument, ByVal contextControl As SdtBlock)

        'The XML document that contains the GridML
        Dim gridDoc As XmlDocument

        'The GridML from the editing session, retrieved from the content control's DataBinding object
        Dim strGridML As String

        ' These names are matched case-sensitively against GridML element names; elements with any
        ' other name are skipped.
        Dim rowName As String = "row"
        Dim cellName As String = "cell"

        Dim strTagExtraData As String
        Dim fteValueType As Enums.MergeValueType

        'Get the Tag element of the content control
        Dim contentTag = contextControl.SdtProperties.GetFirstChild(Of Tag)()

        If contentTag IsNot Nothing Then

            strTagExtraData = contentTag.Val

            strGridML = String.Empty
            ' The lookup is expected to write both strGridML and fteValueType, and only the Grid
            ' type with non-empty GridML goes on.
            UpdateCustomValueType(strTagExtraData, strGridML, fteValueType)

            If fteValueType = Enums.MergeValueType.Grid AndAlso Not String.IsNullOrEmpty(strGridML) Then

                gridDoc = New XmlDocument()
                ' LoadXml throws on malformed GridML, and nothing in this method catches it, so
                ' the exception reaches the caller.
                gridDoc.LoadXml(strGridML)

                ' Get the table from the content control. We need to work with
                ' OpenXML tables so we can get a cell and its properties.
                Dim gridTable As Table = contextControl.Descendants(Of Table)().FirstOrDefault()

                If gridTable IsNot Nothing Then

                    'remove all extra rows
                    If gridTable.Elements(Of TableRow)().Count > 1 Then
                        gridTable = RemoveAllRowsFromTableExceptFirst(gridTable)
                    End If

                    'Get the cell count to limit the number of cells added.
                    Dim cellCount As Integer = gridTable.Elements(Of TableRow).First().Elements(Of TableCell).Count()

                    ' Loop through each row.
                    For Each row As XmlElement In gridDoc.DocumentElement.ChildNodes
                        If row.Name = rowName Then

                            ' Create a new row for the Table.
                            Dim newRow As New TableRow()
                            ' The row is appended before its cells are filled, so a row element
                            ' with no cell children still adds an empty row.
                            gridTable.Append(newRow)

                            ' Loop through the Cells and copy them to the new row.
                            Dim intCellCount As Integer = 1
                            For Each cell As XmlElement In row.ChildNodes
                                If cell.Name = cellName Then

                                    ' Limit the number of cells added. 
                                    ' (Otherwise there may be overflow.)
                                    'Consider if the number of cells in the XML 
                                    'is greater than the number of cells in the Table.
                                    If intCellCount <= cellCount Then
                                        ' Create a cell.
                                        Dim newCell As New TableCell()
                                        newRow.Append(newCell)

                                        'take the runs int the cell and split them at br / linebreak
                                        Dim currentcellformattext = GartaNia.Fundamentals.Model.Merge.FormattedText.GetFormattedStringsList(cell.InnerXml)
                                        ' With no breaks, all runs go into one paragraph. When the
                                        ' list is empty that paragraph has no runs, but the cell
                                        ' still gets a paragraph.
                                        Dim contatinsbreak = currentcellformattext.Where(Function(o) o.IsLineBreak).Count > 0
                                        Dim newpara As Paragraph = Nothing
                                        If contatinsbreak = False Then
                                            newpara = CreateParagraph(Nothing)
                                            For Each t In currentcellformattext
                                                Dim run = CreateTextRun(t, False, Nothing)
                                                newpara.Append(run)
                                            Next
                                            newCell.Append(newpara)
                                        Else
                                            ' Each break closes the current paragraph, and a break
                                            ' with no text before it closes a freshly created
                                            ' empty one. Example: [A, break, break, B] gives
                                            ' paragraphs A, empty, B. [A, break] gives only A,
                                            ' because the trailing break closes A and no item
                                            ' remains to open another.
                                            For i As Integer = 0 To currentcellformattext.Count - 1
                                                If newpara Is Nothing Then
                                                    newpara = CreateParagraph(Nothing)
                                                End If
                                                Dim t = currentcellformattext(i)
                                                If t.IsLineBreak Then
                                                    newCell.Append(newpara)
                                                    newpara = Nothing
                                                Else
                                                    Dim r = CreateTextRun(t, False, Nothing)
                                                    newpara.Append(r)
                                                    ' The last text item flushes the open paragraph; no
                                                    ' later break exists to append it otherwise.
                                                    If i = currentcellformattext.Count - 1 Then
                                                        newCell.Append(newpara)
                                                    End If
                                                End If
                                            Next

                                        End If

                                    End If
                                End If
                                intCellCount += 1
                            Next   ' cell

                        End If
                    Next  ' row

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Rows are collected into a list first and removed afterwards, so the Elements sequence is not
    ''' changed while it is being walked. It returns the same table instance, now holding only its
    ''' first row.
    ''' </summary>
    Private Function RemoveAllRowsFromTableExceptFirst(ByVal table As Table) As Table

        Dim RowCount = table.Elements(Of TableRow)().Count
        Dim FirstRow As TableRow = table.Elements(Of TableRow)().FirstOrDefault()

        Dim rowsToRemove As New List(Of TableRow)()
        For Each otherRow In table.Elements(Of TableRow)()

            If Not otherRow.Equals(FirstRow) Then
                rowsToRemove.Add(otherRow)
            End If

        Next

        For Each rowToRemove In rowsToRemove
            table.RemoveChild(rowToRemove)
        Next

        Return table

    End Function

#End Region

#Region "Simple Fields"

    ''' <summary>
    ''' Fields with no instruction text or no resolvable field name are skipped. The rest go to
    ''' MergeField, and its result is ignored here.
    ''' </summary>
    Private Sub MergeSimpleFields(ByVal wordDoc As WordprocessingDocument, ByVal simpleFields As IEnumerable(Of SimpleField), mergeDetailes As MergeDetailes)

        If simpleFields Is Nothing OrElse simpleFields.Count = 0 Then
            Return
        End If

        ' The input may be a lazy query over the document; copying it first keeps iteration stable
        ' while MergeField alters the tree.
        Dim snapshotSimpleFieldList As New List(Of SimpleField)(simpleFields)

        For Each SimpleField As SimpleField In snapshotSimpleFieldList

            If Not (SimpleField.Instruction Is Nothing) AndAlso Not String.IsNullOrEmpty(SimpleField.Instruction.Value) Then

                Dim fieldType As SimpleFieldType = Me.GetFieldType(SimpleField.Instruction.Value)
                Dim fieldname As String = Me.GetFieldName(SimpleField.Instruction.Value, fieldType)

                If Not String.IsNullOrEmpty(fieldname) Then
                    Me.MergeField(wordDoc, SimpleField, fieldname, fieldType, mergeDetailes)
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True if any processed part contained at least one begin field char. Parts whose
    ''' Footer or Header element is Nothing are skipped.
    ''' </summary>
    Private Function MergeCodeFields(ByVal wordDoc As WordprocessingDocument) As Boolean

        Dim ret As Boolean = False

        'MainPart

        Dim mergeDetailes As New MergeDetailes
        ' A new MergeDetailes per part kind tells the insert methods which part is being merged.
        ' All footers share one object, with FooterPart reassigned for each footer, and the
        ' headers work the same way.
        mergeDetailes.IsMergingMainPart = True

        ret = MergeCodeFields(wordDoc, wordDoc.MainDocumentPart.Document, mergeDetailes)

        'FooterPart

        mergeDetailes = New MergeDetailes
        mergeDetailes.IsMergingFooterPart = True

        If wordDoc.MainDocumentPart.FooterParts IsNot Nothing AndAlso wordDoc.MainDocumentPart.FooterParts.Count > 0 Then
            For Each f In wordDoc.MainDocumentPart.FooterParts
                If f.Footer IsNot Nothing Then
                    mergeDetailes.FooterPart = f
                    ' Or, not OrElse, so every footer is still merged after ret is already True.
                    ret = ret Or MergeCodeFields(wordDoc, f.Footer, mergeDetailes)
                End If
            Next
        End If

        'HeaderPart

        mergeDetailes = New MergeDetailes
        mergeDetailes.IsMergingHeaderPart = True

        If wordDoc.MainDocumentPart.HeaderParts IsNot Nothing AndAlso wordDoc.MainDocumentPart.HeaderParts.Count > 0 Then
            For Each h In wordDoc.MainDocumentPart.HeaderParts
                If h.Header IsNot Nothing Then
                    mergeDetailes.HeaderPart = h
                    ret = ret Or MergeCodeFields(wordDoc, h.Header, mergeDetailes)
                End If
            Next
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Returns True whenever the element holds at least one begin field char, whatever the merges
    ''' did.
    ''' </summary>
    Private Function MergeCodeFields(ByVal wordDoc As WordprocessingDocument, ByVal openXml As OpenXmlElement, mergeDetailes As MergeDetailes) As Boolean

        If openXml Is Nothing Then
            Return False
        End If

        Dim fieldBegins = Me.GetFieldChars(openXml, FieldCharValues.Begin)
        If fieldBegins Is Nothing OrElse fieldBegins.Count = 0 Then
            Return False
        End If

        ' The begin field query is deferred, so it is copied to a list before merging changes the
        ' tree.
        Dim snapshotFieldBegins As New List(Of FieldChar)
        For Each c In fieldBegins
            snapshotFieldBegins.Add(c)
        Next

        For Each fieldChar In snapshotFieldBegins
            Try
                If MergeCodeField(wordDoc, openXml, fieldChar, mergeDetailes) Then
                    ' After a merge returns True, the whole element is rescanned from the start
                    ' with a fresh snapshot, and the old snapshot is abandoned. The recursion ends
                    ' once a pass has no merge returning True. Given MergeField, that happens only
                    ' for an inserted InputText merge value.
                    MergeCodeFields(wordDoc, openXml, mergeDetailes)
                    Exit For
                End If
            Catch ex As Exception
                ' Exceptions are logged to the event log and rethrown, so one failing field stops
                ' the rest of this element.
                GartaNia.Functions.EventViewerLog.WriteEventViewerLog("OpenXml Integration", ex.ToString, EventLogEntryType.Error, GartaNia.Functions.EventViewerLog.EventId.OpenXml_Integration, GartaNia.Functions.EventViewerLog.CategoryId.None)
                Throw ex
            End Try
        Next

        Return True

    End Function

#End Region

    ''' <summary>
    ''' Returns False and makes no change when the field has no end char, the end char is not inside
    ''' a run, that run has no parent paragraph, or no field name resolves. Otherwise it returns
    ''' MergeField's result.
    ''' </summary>
    Private Function MergeCodeField(ByVal wordDoc As WordprocessingDocument, ByVal openXml As OpenXmlElement, beginField As FieldChar, mergaDetailes As MergeDetailes) As Boolean

        Dim ret As Boolean = False

        'get the Fieldcode itself
        If beginField Is Nothing Then
            Return ret
        End If

        Dim endField = Me.GetEndField(beginField)
        If endField Is Nothing Then
            Return ret
        End If

        Dim endFieldRun = Me.GetParentRun(endField)
        If endFieldRun Is Nothing Then
            Return ret
        End If

        Dim endFieldRunParagraph = Me.GetParentParagraph(endFieldRun)
        If endFieldRunParagraph Is Nothing Then
            Return ret
        End If

        ' Passed as found, with no null check here, to the instruction extraction and to
        ' CodeField.
        Dim separateField = Me.GetSeparateField(beginField)

        Dim fieldCode As String = Me.ExtractInstructionFromFieldCode(beginField, separateField, endField)
        If String.IsNullOrEmpty(fieldCode) Then
            Return ret
        End If

        Dim fieldType As SimpleFieldType = Me.GetFieldType(fieldCode)
        Dim fieldname As String = Me.GetFieldName(fieldCode, fieldType)

        If String.IsNullOrEmpty(fieldname) Then
            Return ret
        End If

        Dim textBeforeField As String = Me.GetTextBefore(fieldCode, fieldType)
        Dim textAfterField As String = Me.GetTextAfter(fieldCode, fieldType)

        ' Format switches are found by case-sensitive substring match anywhere in the instruction.
        ' For example, "\* Upper" sets upper, but "\* UPPER" or "\*Upper" sets nothing. Several
        ' flags can be True together, and CodeField receives all of them.
        Dim upper As Boolean = If(fieldCode.Contains("\* Upper"), True, False)
        Dim lower As Boolean = If(fieldCode.Contains("\* Lower"), True, False)
        Dim firstCap As Boolean = If(fieldCode.Contains("\* FirstCap"), True, False)
        Dim caps As Boolean = If(fieldCode.Contains("\* Caps"), True, False)

        Dim codefield As New CodeField(beginField, separateField, endField, textBeforeField, textAfterField, upper, lower, firstCap, caps)

        ret = Me.MergeField(wordDoc, codefield, fieldname, fieldType, mergaDetailes)

        Return ret

    End Function

    ''' <summary>
    ''' field is either a SimpleField or a CodeField and is passed unchanged to the insert methods.
    ''' For a DocProperty field, the first lookup that succeeds inserts the value and returns. For a
    ''' MergeField it returns only when PerformMerge is set; otherwise it falls through to the next
    ''' lookup. Returns True only when an InputText merge value was inserted.
    ''' </summary>
    Private Function MergeField(wordDoc As WordprocessingDocument, field As Object, fieldName As String, fieldType As SimpleFieldType, mergeDetailes As MergeDetailes) As Boolean

        ' Nothing assigned to a Boolean is False, so every early return and every failure yields
        ' False.
        Dim ret As Boolean = Nothing

        Dim fteValueType As Enums.MergeValueType
        Dim fieldValue As String = String.Empty
        Dim requestUserInput As Boolean = False

        Try

            'first check standartvalues: user info, date/time
            If UpdateStandartValueType(fieldName, fieldValue, fteValueType) Then

                Select Case fieldType

                    Case SimpleFieldType.DocProperty
                        InsertDocPropertyValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                        Return requestUserInput

                    Case SimpleFieldType.MergeField
                        If OpenXmlPropertySet.PerformMerge Then
                            'if performmerge = false issue.045 = no merge values required
                            InsertMergeValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                            Return requestUserInput
                        End If

                End Select

            End If

            If UpdateCustomValueType(fieldName, fieldValue, fteValueType) Then

                Select Case fieldType
                    Case SimpleFieldType.DocProperty
                        InsertDocPropertyValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                        Return requestUserInput

                    Case SimpleFieldType.MergeField
                        If OpenXmlPropertySet.PerformMerge Then
                            'if performmerge = false issue.045 = no merge values required
                            InsertMergeValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                            Return requestUserInput
                        End If

                End Select

            End If


            If UpdateMergeValueType(fieldName, fieldValue, fteValueType) Then

                Select Case fieldType
                    Case SimpleFieldType.DocProperty
                        InsertDocPropertyValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                        Return requestUserInput
                    Case SimpleFieldType.MergeField
                        ' requestUserInput is set before the PerformMerge check, but ret takes it
                        ' only when the merge is performed. With PerformMerge off, the result
                        ' stays False.
                        requestUserInput = (fteValueType = Enums.MergeValueType.InputText)
                        If OpenXmlPropertySet.PerformMerge Then
                            'if performmerge = false issue.045 = no merge values required
                            InsertMergeValue(wordDoc, field, fieldValue, fteValueType, mergeDetailes)
                            ret = requestUserInput
                        End If
                End Select

            End If

        Catch ex As Exception
            ' Unlike in MergeCodeFields, exceptions are logged and swallowed here, and the
            ' function returns ret as it stood.
            GartaNia.Functions.EventViewerLog.WriteEventViewerLog("OpenXml Integration", ex.ToString, EventLogEntryType.Error, GartaNia.Functions.EventViewerLog.EventId.OpenXml_Integration, GartaNia.Functions.EventViewerLog.CategoryId.None)
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns a deferred query, so the descendants are walked only when the caller enumerates it,
    ''' and callers copy it before changing the tree. Returns Nothing for a Nothing element.
    ''' </summary>
    Private Function GetFieldChars(ByVal xmlElement As OpenXmlElement, ByVal fieldCharType As FieldCharValues) As IEnumerable(Of FieldChar)

        If xmlElement Is Nothing Then
            Return Nothing
        End If

        Try

            Dim FieldChars = xmlElement.Descendants(Of FieldChar)().Where(Function(o) o.FieldCharType = fieldCharType)
            Return FieldChars

        Catch

            Return Nothing

        End Try

    End Function

End Class

End Namespace
