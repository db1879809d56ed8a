' Merges values into Word .docx packages through the Open XML SDK, building on OfficeDocument,
' which supplies the input file name or stream and the property set. Merge opens the package for
' editing and can insert a page-break paragraph. It then merges document properties, then simple
' fields, complex fields and content-control grids, and can finally set the document to update its
' fields when opened. Other public methods work on a file path: appending another .docx as an
' altChunk, setting the update-on-open flag, and listing the merge field names a file holds. Each
' path that opens the input file in place forces a garbage collection after closing it.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports GartaNia.Fundamentals
Imports System.IO
Imports System.Threading

Namespace Office2007merge
Partial Public Class DocxDocument
    Inherits OfficeDocument

    ''' <summary>
    ''' Field-code keywords and the MERGEFORMAT switch as they appear in Word field instructions.
    ''' </summary>
    Public Const _DocProperty As String = "DOCPROPERTY"
    Public Const _FieldEnd As String = "\* MERGEFORMAT"
    Public Const _MergeField As String = "MERGEFIELD"

    Public Property InnerDocumentStream As MemoryStream
    ''' <summary>
    ''' When True, Merge ends by setting the update-fields-on-open flag so Word recalculates fields
    ''' such as a table of contents when the file is next opened.
    ''' </summary>
    Public Property UpdateTableOfContentsAfterMerge As Boolean = False
    Public Property RemoveEmptyParagraphsAfterMerge As Boolean = False
    ''' <summary>
    ''' When True, Merge inserts a paragraph holding a page break as the first element of the body,
    ''' ahead of all existing content.
    ''' </summary>
    Public Property InsertpageBreakAfterMerge As Boolean

    Private Property TryCount As Integer
    Private Property TryDelay As Integer

#Region "Constructors"
    ''' <summary>
    ''' Both constructors hand the source and property set to OfficeDocument and leave the
    ''' page-break option off.
    ''' </summary>
    Public Sub New(inputFileName As String, openXmlPropertySet As OpenXmlPropertySet)
        MyBase.New(inputFileName, openXmlPropertySet)
        Me.InsertpageBreakAfterMerge = False
    End Sub
    Public Sub New(inputStream As Stream, openXmlPropertySet As OpenXmlPropertySet)
        MyBase.New(inputStream, openXmlPropertySet)
        Me.InsertpageBreakAfterMerge = False
    End Sub
#End Region

    ''' <summary>
    ''' Appends a whole .docx at path to the end of the input file as an altChunk. Word renders the
    ''' imported content on open, and this code does not copy it into the body. The input stream is
    ''' not used here.
    ''' </summary>
    Public Sub InsertDocxDocument(path As String)

        ' Opened for editing because a new part and an altChunk element are added and saved.
        Using f As WordprocessingDocument = WordprocessingDocument.Open(Me.InputFileName, True)
            ' Add a new alternative format import part.
            Dim docPart As MainDocumentPart = f.MainDocumentPart
            ' The package assigns a new relationship id on each call.
            Dim chunk As AlternativeFormatImportPart = docPart.AddAlternativeFormatImportPart(AlternativeFormatImportPartType.WordprocessingML)
            ' The relationship id ties the altChunk element to the import part; both must carry
            ' the same id.
            Dim relId As String = docPart.GetIdOfPart(chunk)

            ' FileMode.Open requires path to exist; a missing file throws before anything is
            ' inserted.
            Using fileStream As FileStream = File.Open(path, FileMode.Open)
                ' Feed a WordprocessingML file into the import part.
                chunk.FeedData(fileStream)
            End Using
            ' The body needs at least one Paragraph, because Last throws on an empty sequence; the
            ' chunk goes after the last paragraph, so any non-paragraph elements after it, such as
            ' section properties, stay later.
            Dim altChunkElement As AltChunk = New AltChunk()
            altChunkElement.Id = relId
            ' Add the altChunk into the end of the body of the main document part.
            docPart.Document.Body.InsertAfter(altChunkElement, docPart.Document.Body.Elements(Of Paragraph).Last)

            ' Save the changes in MainDocumentPart.Document.
            docPart.Document.Save()
        End Using
    End Sub

    ''' <summary>
    ''' Does nothing when OpenXmlPropertySet is Nothing. The input file name takes precedence over
    ''' the input stream. Steps run in a fixed order: page break, properties, field values, then the
    ''' table-of-contents flag.
    ''' </summary>
    Public Overrides Sub Merge()
        If Me.OpenXmlPropertySet IsNot Nothing Then
            Dim wordDoc As WordprocessingDocument = Nothing
            Dim count As Integer = 0
            ' Up to 10 open attempts, pausing 300 ms between attempts whose IOException message
            ' contains "cannot access".
            Dim retry As Integer = 10
            Dim timeOut As Integer = 300

            Try
                ' Open a WordprocessingDocument for editing
                If Not String.IsNullOrEmpty(Me.InputFileName) Then

                    Dim lastError As IOException = Nothing
                    ' Only IOException is retried; any other exception from Open leaves the loop
                    ' at once through the outer Finally. Other IOExceptions are retried
                    ' immediately without a pause.
                    While wordDoc Is Nothing And count < retry
                        Try
                            wordDoc = WordprocessingDocument.Open(Me.InputFileName, True)
                        Catch ex As IOException
                            lastError = ex
                            If ex.Message.Contains("cannot access") Then
                                Threading.Thread.Sleep(timeOut)
                            End If
                        End Try
                        count += 1
                    End While
                    ' After 10 failed attempts the last IOException is rethrown, so the caller
                    ' sees the final failure rather than a silent no-op.
                    If wordDoc Is Nothing AndAlso lastError IsNot Nothing Then
                        Throw lastError
                    End If

                ElseIf Me.InputStream IsNot Nothing Then
                    ' The stream is opened once with no retry, and it must be readable, writable
                    ' and seekable for editing.
                    wordDoc = WordprocessingDocument.Open(Me.InputStream, True)
                End If

                ' With neither an input file name nor an input stream, wordDoc is still Nothing and
                ' Merge returns without merging and without raising an error.
                If wordDoc IsNot Nothing Then

                    If Me.InsertpageBreakAfterMerge Then
                        Dim br As New Break With {.Type = BreakValues.Page}
                        Dim p As New Paragraph(New Run(br))
                        wordDoc.MainDocumentPart.Document.Body.InsertAt(p, 0)
                    End If

                    ' Custom properties are merged before the standard ones. Both run only when
                    ' the property set asks for property assignment.
                    If Me.OpenXmlPropertySet.AssignProperties Then
                        'first merge propeties
                        Me.MergeProperties(wordDoc)
                        'then merge standart properties
                        Me.MergeStandartProperties(wordDoc)
                    End If
                    'if we merge the Texts two
                    If Not Me.MergeOnlyProperties Then
                        ' MergeValues saves the main document only if some field kind was found.
                        Me.MergeValues(wordDoc)
                    End If

                    If Me.UpdateTableOfContentsAfterMerge Then
                        Me.UpdateTableOfContents(wordDoc)
                    End If


                End If
            Finally
                If wordDoc IsNot Nothing Then
                    wordDoc.Dispose()
                    wordDoc.Dispose()
                    'Open XML part dispose does not remove file from memory and we must call GC.Collect(); method to clear memory.
                End If
            End Try
            ' Runs only when the Try block finishes without an exception; an exception skips the
            ' collection.
            GC.Collect()

        End If
    End Sub

    ''' <summary>
    ''' Sets the update-on-open flag directly on the input file, independent of Merge.
    ''' </summary>
    Public Sub UpdateTableOfContents()
        Using doc As WordprocessingDocument = WordprocessingDocument.Open(Me.InputFileName, True)
            Me.UpdateTableOfContents(doc)

            doc.Dispose()
            doc.Dispose()
        End Using

        'Open XML part dispose does not remove file from memory and we must call GC.Collect(); method to clear memory.
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Opens fileName and returns the names of its merge fields joined by semicolons. Complex
    ''' fields come first, then simple fields, each from the main document, then footers, then
    ''' headers. A name used by several fields appears once per field. Returns an empty string if
    ''' the file is missing or holds no named fields.
    ''' </summary>
    Public Function GetMergeFieldNames(fileName As String) As String
        Dim fieldNames As New List(Of String)()
        If Gartania.FileHelperFunctions.File.FileExists(fileName) Then
            Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, True)
                Dim fieldChars As IEnumerable(Of FieldChar) = GetFieldChars(wordDoc.MainDocumentPart.Document, FieldCharValues.Begin)
                Dim simpleFields As IEnumerable(Of SimpleField)

                For Each footerItem As FooterPart In wordDoc.MainDocumentPart.FooterParts
                    ' Union drops FieldChar elements already collected, so a field is never
                    ' counted twice across parts.
                    fieldChars = fieldChars.Union(GetFieldChars(footerItem.Footer, FieldCharValues.Begin))
                Next
                For Each headerItem As HeaderPart In wordDoc.MainDocumentPart.HeaderParts
                    fieldChars = fieldChars.Union(GetFieldChars(headerItem.Header, FieldCharValues.Begin))
                Next

                If fieldChars IsNot Nothing AndAlso fieldChars.Count > 0 Then
                    Dim beginFields As New List(Of FieldChar)()
                    ' The lazy union query is copied into a list so the begin markers are fixed
                    ' before they are walked.
                    For Each beginChar As FieldChar In fieldChars
                        beginFields.Add(beginChar)
                    Next

                    ' A complex field is skipped unless it has an end marker inside a run that
                    ' sits in a paragraph and yields a non-empty instruction; the separate marker
                    ' may be absent.
                    For Each beginField As FieldChar In beginFields
                        Try
                            Dim endField As FieldChar = GetEndField(beginField)
                            If endField Is Nothing Then
                                Continue For
                            End If
                            Dim endRun As Run = GetParentRun(endField)
                            If endRun Is Nothing Then
                                Continue For
                            End If
                            If GetParentParagraph(endRun) Is Nothing Then
                                Continue For
                            End If
                            Dim separateField As FieldChar = GetSeparateField(beginField)
                            Dim instruction As String = ExtractInstructionFromFieldCode(beginField, separateField, endField)
                            If String.IsNullOrEmpty(instruction) Then
                                Continue For
                            End If
                            Dim fieldType As SimpleFieldType = GetFieldType(instruction)
                            Dim fieldName As String = GetFieldName(instruction, fieldType)
                            If Not String.IsNullOrEmpty(fieldName) Then
                                fieldNames.Add(fieldName)
                            End If
                        Catch ex As Exception
                            ' Any failure is logged to the event log and rethrown, so one bad
                            ' field aborts the whole listing.
                            GartaNia.Functions.EventViewerLog.WriteEventViewerLog("OpenXml Integration", ex.ToString(), EventLogEntryType.Error, 0, 0)
                            Throw ex
                        End Try
                    Next
                End If

                ' Simple fields carry their instruction as an attribute, so no begin/end pairing
                ' is needed.
                simpleFields = wordDoc.MainDocumentPart.Document.Descendants(Of SimpleField)()
                For Each footerItem As FooterPart In wordDoc.MainDocumentPart.FooterParts
                    simpleFields = simpleFields.Union(footerItem.Footer.Descendants(Of SimpleField)())
                Next
                For Each headerItem As HeaderPart In wordDoc.MainDocumentPart.HeaderParts
                    simpleFields = simpleFields.Union(headerItem.Header.Descendants(Of SimpleField)())
                Next

                If simpleFields IsNot Nothing AndAlso simpleFields.Count > 0 AndAlso wordDoc.MainDocumentPart.Document IsNot Nothing Then
                    For Each field As SimpleField In simpleFields
                        If field.Instruction IsNot Nothing AndAlso Not String.IsNullOrEmpty(field.Instruction.Value) Then
                            Dim fieldType As SimpleFieldType = GetFieldType(field.Instruction.Value)
                            Dim fieldName As String = GetFieldName(field.Instruction.Value, fieldType)
                            If Not String.IsNullOrEmpty(fieldName) Then
                                fieldNames.Add(fieldName)
                            End If
                        End If
                    Next
                End If
            End Using
        End If
        Return String.Join(";", fieldNames.ToArray())
    End Function

    ''' <summary>
    ''' Marked obsolete with error set to True, so any call site fails to compile.
    ''' </summary>
    <Obsolete("Do not use it", True)>
    Public Shared Function PerformPhraseMerge(fileName As String, phraseCodes As String(), phraseFiles As String()) As String
        ' Returns Nothing when the file is missing or phraseCodes is Nothing, an exception message
        ' on failure, and an empty string on success.
        Dim result As String = Nothing
        If Gartania.FileHelperFunctions.File.FileExists(fileName) AndAlso phraseCodes IsNot Nothing Then
            Try
                Dim phrases As New Dictionary(Of String, String)()
                For i As Integer = 0 To phraseCodes.Count - 1
                    ' Duplicate codes make Add throw, and phraseFiles shorter than phraseCodes
                    ' throws on indexing; both end in the Catch and return the message.
                    phrases.Add(phraseCodes(i), phraseFiles(i))
                Next

                Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(fileName, True)
                    Dim mainPart As MainDocumentPart = wordDoc.MainDocumentPart
                    ' ToList snapshots the blocks, so removing a block inside the loop does not
                    ' disturb enumeration.
                    Dim blocks As List(Of SdtBlock) = mainPart.Document.Descendants(Of SdtBlock)().ToList()
                    Dim runs As List(Of SdtRun)

                    If blocks IsNot Nothing AndAlso blocks.Count > 0 Then
                        For Each block As SdtBlock In blocks
                            ' The content control's alias is the phrase code, and it is also
                            ' reused as the relationship id of the import part and of the
                            ' altChunk. A control without an alias throws here.
                            Dim phraseCode As String = block.SdtProperties.GetFirstChild(Of SdtAlias)().Val.Value
                            If phraseCodes.Contains(phraseCode) Then
                                Dim phraseStream As FileStream = File.Open(phrases(phraseCode), FileMode.Open)
                                Dim chunk As AlternativeFormatImportPart = mainPart.AddAlternativeFormatImportPart(AlternativeFormatImportPartType.WordprocessingML, phraseCode)
                                Using phraseStream
                                    chunk.FeedData(phraseStream)
                                End Using
                                Dim altChunkElement As New AltChunk()
                                altChunkElement.Id = phraseCode
                                ' The altChunk takes the control's place: it is inserted right
                                ' after the block, then the block is removed.
                                block.Parent.InsertAfter(altChunkElement, block)
                                block.Remove()
                            End If
                        Next
                        mainPart.Document.Save()
                    End If

                    ' Inline content controls are handled the same way after the block-level ones
                    ' are saved.
                    runs = mainPart.Document.Descendants(Of SdtRun)().ToList()
                    If runs IsNot Nothing Then
                        For Each sdtRunItem As SdtRun In runs
                            Dim phraseCode As String = sdtRunItem.SdtProperties.GetFirstChild(Of SdtAlias)().Val.Value
                            If phraseCodes.Contains(phraseCode) Then
                                Dim phraseStream As FileStream = File.Open(phrases(phraseCode), FileMode.Open)
                                Dim chunk As AlternativeFormatImportPart = mainPart.AddAlternativeFormatImportPart(AlternativeFormatImportPartType.WordprocessingML, phraseCode)
                                Using phraseStream
                                    chunk.FeedData(phraseStream)
                                End Using
                                Dim altChunkElement As New AltChunk()
                                altChunkElement.Id = phraseCode
                                sdtRunItem.Parent.InsertAfter(altChunkElement, sdtRunItem)
                                sdtRunItem.Remove()
                            End If
                        Next
                        mainPart.Document.Save()
                    End If
                End Using
            Catch ex As Exception
                result = ex.Message
                Return result
            End Try
            result = String.Empty
        End If
        Return result
    End Function

    ''' <summary>
    ''' Does not rebuild the table of contents itself; it only sets the flag that makes Word refresh
    ''' fields on open. First throws if the package has no settings part.
    ''' </summary>
    Private Sub UpdateTableOfContents(wordDoc As WordprocessingDocument)
        Dim documentSettingsPart1 = wordDoc.MainDocumentPart.GetPartsOfType(Of DocumentSettingsPart)().First()
        Dim updateFields As UpdateFieldsOnOpen = documentSettingsPart1.Settings.GetFirstChild(Of UpdateFieldsOnOpen)()
        ' An existing UpdateFieldsOnOpen element is reused; otherwise one is added as the first
        ' child of the settings.
        If updateFields IsNot Nothing Then
            ' An existing UpdateFieldsOnOpen element is switched on instead of adding a second
            ' one.
            updateFields.Val = New OnOffValue(True)
        Else
            updateFields = New UpdateFieldsOnOpen() With {
                .Val = New OnOffValue(True)
            }
            documentSettingsPart1.Settings.PrependChild(Of UpdateFieldsOnOpen)(updateFields)
        End If
        documentSettingsPart1.Settings.Save()
    End Sub

    Private Sub MergeValues(wordDoc As WordprocessingDocument)

        If wordDoc.MainDocumentPart IsNot Nothing Then
            ' Or rather than OrElse, so all three merges run even when an earlier one returns
            ' True; the main document is saved if any found something to merge.
            If Me.MergeSimpleFields(wordDoc) Or Me.MergeCodeFields(wordDoc) Or Me.MergeGridFields(wordDoc) Then   'document (open xml part) containers only three containers document, footer and header
                wordDoc.MainDocumentPart.Document.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True if the main document, any footer or any header contains a SimpleField. The
    ''' MergeDetailes object tells the overload which kind of part is being merged, and for footers
    ''' and headers which part.
    ''' </summary>
    Private Function MergeSimpleFields(wordDoc As WordprocessingDocument) As Boolean
        Dim result As Boolean = False
        ' There are three open Xml Document parts supported only - Main Document, footer and header
        Dim sfields As IEnumerable(Of SimpleField) = wordDoc.MainDocumentPart.Document.Descendants(Of SimpleField)()
        Dim containsFields As Boolean = sfields IsNot Nothing AndAlso sfields.Count > 0
        Dim _mergeDetailes As New MergeDetailes()
        _mergeDetailes.IsMergingMainPart = True
        If containsFields AndAlso wordDoc.MainDocumentPart.Document IsNot Nothing Then
            ' A fresh Descendants query is passed rather than sfields, whose Count has already
            ' enumerated it once.
            Me.MergeSimpleFields(wordDoc, wordDoc.MainDocumentPart.Document.Descendants(Of SimpleField)(), _mergeDetailes)
            result = True
        End If

        ' A new MergeDetailes for each part kind keeps the main-part flag from leaking into footer
        ' merges. Within footers, one object is reused and only FooterPart changes per footer.
        _mergeDetailes = New MergeDetailes()
        _mergeDetailes.IsMergingFooterPart = True
        If wordDoc.MainDocumentPart.FooterParts IsNot Nothing AndAlso wordDoc.MainDocumentPart.FooterParts.Count > 0 Then
            For Each f As FooterPart In wordDoc.MainDocumentPart.FooterParts
                sfields = f.Footer.Descendants(Of SimpleField)()
                containsFields = sfields IsNot Nothing AndAlso sfields.Count > 0
                If containsFields AndAlso f.Footer IsNot Nothing Then
                    _mergeDetailes.FooterPart = f
                    Me.MergeSimpleFields(wordDoc, f.Footer.Descendants(Of SimpleField)(), _mergeDetailes)
                    result = True
                End If
            Next
        End If

        _mergeDetailes = New MergeDetailes()
        _mergeDetailes.IsMergingHeaderPart = True
        If wordDoc.MainDocumentPart.HeaderParts IsNot Nothing AndAlso wordDoc.MainDocumentPart.HeaderParts.Count > 0 Then
            For Each headerItem As HeaderPart In wordDoc.MainDocumentPart.HeaderParts
                sfields = headerItem.Header.Descendants(Of SimpleField)()
                containsFields = sfields IsNot Nothing AndAlso sfields.Count > 0
                If containsFields AndAlso headerItem.Header IsNot Nothing Then
                    _mergeDetailes.HeaderPart = headerItem
                    Me.MergeSimpleFields(wordDoc, headerItem.Header.Descendants(Of SimpleField)(), _mergeDetailes)
                    result = True
                End If
            Next
        End If

        Return result
    End Function
    ''' <summary>
    ''' Only SdtBlock content controls in the main document are handed to MergeGrid; headers and
    ''' footers are not scanned. Returns True whenever at least one block exists.
    ''' </summary>
    Private Function MergeGridFields(wordDoc As WordprocessingDocument) As Boolean
        Dim result As Boolean = False
        ' Get all content control references.

        Dim sdtblocks As IEnumerable(Of SdtBlock) = wordDoc.MainDocumentPart.Document.Descendants(Of SdtBlock)()
        Dim containsFields As Boolean = sdtblocks IsNot Nothing AndAlso sdtblocks.Count > 0

        If containsFields AndAlso wordDoc.MainDocumentPart.Document IsNot Nothing Then
            For Each f As SdtBlock In sdtblocks
                Me.MergeGrid(wordDoc, f)

            Next

            ' True as soon as blocks exist, even if MergeGrid changes nothing, so MergeValues will
            ' save.
            result = True
        End If
        Return result
    End Function

End Class
End Namespace
