Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Office2007merge

    Public Class XlsxDocument
        Inherits OfficeDocument

#Region "PRIVATE CONSTANTS"

        Private Const OPENXML_NAMESPACE As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        ''' <summary>
        ''' This is the prefix of the defined names that MarkCellAsTableRow puts on the first cell
        ''' of each generated grid row.
        ''' </summary>
        Private Const TABLE_ROW_IDENTIFIER As String = "TABLEROWSTARTUNIQUEIDENTIFIER"

#End Region

#Region "PRIVATE VARIABLES"

        Private Property GlobalDefinedNamesList As List(Of DefinedNameVal)

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Erzeugt ein neues Excel-Dokument
        ''' </summary>
        ''' <param name="inputFileName"></param>
        ''' <param name="openXmlPropertySet"></param>
        Public Sub New(inputFileName As String, openXmlPropertySet As Fundamentals.OpenXmlPropertySet)
            MyBase.New(inputFileName, openXmlPropertySet)
        End Sub

#End Region

#Region "Merge"

        ''' <summary>
        ''' Füllt das Dokument mit Informationen
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Merge()
            ' Without a property set the file is not opened and stays unchanged.
            If Me.OpenXmlPropertySet Is Nothing Then Exit Sub

            ' The file is opened for editing, and changes are written back when the package
            ' closes.
            Using spreadSheet As SpreadsheetDocument = SpreadsheetDocument.Open(MyBase.InputFileName, True)
                If MyBase.OpenXmlPropertySet.AssignProperties = True Then
                    MergeProperties(spreadSheet)
                    MergeStandartProperties(spreadSheet)
                End If
                ' MergeOnlyProperties suppresses value merging even when PerformMerge is set.
                If MyBase.MergeOnlyProperties = False AndAlso MyBase.OpenXmlPropertySet.PerformMerge = True Then
                    If MergeValues(spreadSheet) = True Then
                        'Formeln angleichen
                        FixFormulas(spreadSheet)
                    End If
                End If

                spreadSheet.Dispose()

                spreadSheet.Dispose()
            End Using

            GC.Collect()
        End Sub

        ''' <summary>
        ''' Merged die Dokument-Eigenschaften
        ''' </summary>
        ''' <param name="spreadSheet"></param>
        ''' <remarks></remarks>
        Private Function MergeValues(spreadSheet As SpreadsheetDocument) As Boolean
            'Falls keine neuen Werte hineingeschrieben wurden
            Dim atLeastOneValueWasAdded As Boolean = False

            Dim DefinedNames As List(Of DefinedNameVal) = BuildDefinedNamesTable(spreadSheet.WorkbookPart.Workbook)
            GlobalDefinedNamesList = DefinedNames

            ' Each defined name is checked against three sources in turn: merge fields, custom
            ' properties and standard properties. A name found in several is written once per
            ' source, so the later source overwrites the cell.
            For Each itemName As DefinedNameVal In DefinedNames
                'Tabellenname hat keine Bedeutung
                'Zellbezeichnung ist wichtig
                If Not (MyBase.OpenXmlPropertySet.MergeNames Is Nothing) AndAlso MyBase.OpenXmlPropertySet.MergeNames.Contains(itemName.Key.ToLower) Then
                    Dim index As Integer = Array.IndexOf(MyBase.OpenXmlPropertySet.MergeNames, itemName.Key.ToLower)
                    InsertCellValue(spreadSheet, itemName, MyBase.OpenXmlPropertySet.MergeValues(index), MyBase.OpenXmlPropertySet.MergeValueTypes(index))
                    atLeastOneValueWasAdded = True
                End If

                If Not OpenXmlPropertySet.CustomPropertyNames Is Nothing Then
                    Dim IndexInUserPropertyNameArray = -1
                    For Index As Integer = 0 To OpenXmlPropertySet.CustomPropertyNames.Length - 1
                        ' Custom property names match with spaces removed and case ignored, so
                        ' "Order No" matches a defined name OrderNo.
                        If Not String.IsNullOrEmpty(OpenXmlPropertySet.CustomPropertyNames(Index)) AndAlso OpenXmlPropertySet.CustomPropertyNames(Index).Replace(" ", "").ToLower = itemName.Key.ToLower Then
                            IndexInUserPropertyNameArray = Index
                            Exit For
                        End If
                    Next
                    If IndexInUserPropertyNameArray > -1 Then
                        InsertCellValue(spreadSheet, itemName, OpenXmlPropertySet.CustomPropertyValues(IndexInUserPropertyNameArray), OpenXmlPropertySet.CustomPropertyValueTypes(IndexInUserPropertyNameArray))
                        atLeastOneValueWasAdded = True
                    End If
                End If

                ' Standard property names must match the key exactly, including case.
                If Not MyBase.OpenXmlPropertySet.StandardPropertyNames Is Nothing AndAlso MyBase.OpenXmlPropertySet.StandardPropertyNames.Contains(itemName.Key) Then
                    Dim index As Integer = Array.IndexOf(MyBase.OpenXmlPropertySet.StandardPropertyNames, itemName.Key)
                    InsertCellValue(spreadSheet, itemName, MyBase.OpenXmlPropertySet.StandardPropertyValues(index), MyBase.OpenXmlPropertySet.StandardPropertyValueTypes(index))
                    atLeastOneValueWasAdded = True
                End If
            Next

            ' This is true only if something was written, and Merge marks formulas only then.
            Return atLeastOneValueWasAdded
        End Function

        Private Sub FixFormulas(spreadSheet As SpreadsheetDocument)
            If spreadSheet.WorkbookPart Is Nothing Then Exit Sub
            Dim worksheetParts As System.Collections.Generic.IEnumerable(Of WorksheetPart)
            Try
                worksheetParts = spreadSheet.WorkbookPart.WorksheetParts
                'Die Folgenden Zeilen sind noch nötig, da es sonst keinen Fehler gibt,
                'wenn kein Arbeitsblatt gefunden wird
                If worksheetParts Is Nothing OrElse worksheetParts.Count = 0 Then Exit Sub
                ' An exception from any sheet ends this loop and is not passed on. Sheets already
                ' handled keep their changes.
                For Each worksheetPart As WorksheetPart In worksheetParts
                    FixFormulas(worksheetPart)
                Next
                Exit Sub
            Catch ex As Exception
            Finally
                worksheetParts = Nothing
                GC.Collect()
            End Try
        End Sub
        Private Sub FixFormulas(worksheetPart As WorksheetPart)
            'Grösse des Worksheets überprüfen
            Using worksheetstream As IO.Stream = worksheetPart.GetStream(System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' This is the same megabyte limit as in GetWorksheetPart; an oversized sheet keeps its
                ' formulas unmarked.
                If MyBase.OpenXmlPropertySet.Max_Worksheet_Length > 0 AndAlso worksheetstream.Length > MyBase.OpenXmlPropertySet.Max_Worksheet_Length * 1024 * 1024 Then Exit Sub
            End Using

            Dim XmlDocument As New Xml.XmlDocument

            Dim nsmgr As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(XmlDocument.NameTable)
            nsmgr.AddNamespace("m", OPENXML_NAMESPACE)

            'Create a XmlDocument with the OuterXml of the odp element. This disconnects the XmlDocument from the actual document, so Changes to it will not affect the document. Then Change the XmlDocument and paste it back into the document.


            XmlDocument.LoadXml(worksheetPart.Worksheet.OuterXml)
            ' This sets ca="1" on every formula in the sheet so it is calculated again when the
            ' file is opened. The sheet is edited as a detached XmlDocument and written back only
            ' when it has at least one formula.
            Dim stylexfnodelist As System.Xml.XmlNodeList = XmlDocument.SelectNodes("descendant::m:c/m:f", nsmgr)
            If Not stylexfnodelist Is Nothing AndAlso stylexfnodelist.Count > 0 Then
                For Each subElement As System.Xml.XmlNode In stylexfnodelist
                    If subElement.Attributes("ca") Is Nothing Then
                        Dim newAttr As System.Xml.XmlAttribute = XmlDocument.CreateAttribute("ca")
                        subElement.Attributes.Append(newAttr)
                    End If
                    subElement.Attributes("ca").Value = "1"
                Next
                ' Replacing InnerXml swaps the whole sheet content for the edited copy, and Save
                ' writes it to the part.
                worksheetPart.Worksheet.InnerXml = XmlDocument.DocumentElement.InnerXml
                worksheetPart.Worksheet.Save()
            End If
        End Sub

        Private Sub RemoveFormulasCache(ByRef text As String)
            Dim suchstring As String

            Dim searchStringFormulaStart As String = "f>"
            Dim searchStringValueStart As String = "<((\w)*:)?v>"
            Dim searchStringValueEnd As String = "</((\w)*:)?v>"

            suchstring = searchStringFormulaStart + searchStringValueStart + "[^<>]*" + searchStringValueEnd

            Try
                Dim regex As System.Text.RegularExpressions.Regex
                regex = New System.Text.RegularExpressions.Regex(suchstring, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim formulaCache As System.Text.RegularExpressions.MatchCollection = regex.Matches(text)
                If formulaCache Is Nothing OrElse formulaCache.Count = 0 Then Exit Sub
                For Each formula As System.Text.RegularExpressions.Match In formulaCache
                    If formula.Length > 0 Then
                        Dim Startindex As Integer = text.IndexOf(formula.Value) + searchStringFormulaStart.Length
                        text = text.Substring(0, Startindex) + text.Substring(Startindex + formula.Value.Length - searchStringFormulaStart.Length)
                    End If
                Next
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Liefert die CustomFileProperties eines OpenXml-Dokuments
        ''' </summary>
        ''' <param name="openXmlDocument"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetCustomProperties(openXmlDocument As OpenXmlPackage) As CustomFilePropertiesPart
            Dim spreadsheet As SpreadsheetDocument = DirectCast(openXmlDocument, SpreadsheetDocument)
            ' The part is created when missing, so callers always get one.
            If spreadsheet.CustomFilePropertiesPart Is Nothing Then
                spreadsheet.AddCustomFilePropertiesPart()
            End If
            Return spreadsheet.CustomFilePropertiesPart
        End Function
        ''' <summary>
        ''' Liefert die PackageProperties eines OpenXml-Dokuments
        ''' </summary>
        ''' <param name="openXmlDocument"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetPackageProperties(openXmlDocument As OpenXmlPackage) As IPackageProperties
            Dim spreadsheet As SpreadsheetDocument = DirectCast(openXmlDocument, SpreadsheetDocument)
            Return spreadsheet.PackageProperties
        End Function

        ''' <summary>
        ''' Liefert die ExtendedFilePropertiesPart eines OpenXml-Dokuments
        ''' </summary>
        ''' <param name="openXmlDocument"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function GetExtendedFileProperties(openXmlDocument As OpenXmlPackage) As ExtendedFilePropertiesPart
            Dim spreadsheet As SpreadsheetDocument = DirectCast(openXmlDocument, SpreadsheetDocument)
            ' This may be Nothing when the file has no extended properties part.
            Return spreadsheet.ExtendedFilePropertiesPart
        End Function

#End Region

        ''' <summary>
        ''' Liest alle Zellen auf dem Workbook aus, die vordefiniert wurden. Das heisst, die nicht als Referenz angegeben sind. Das wäre zum Beispiel $A$5:$A$20
        ''' </summary>
        ''' <param name="workbook"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function BuildDefinedNamesTable(workbook As Workbook) As List(Of DefinedNameVal)
            ' An empty list is returned, never Nothing, when there is no workbook or no
            ' DefinedNames.
            If workbook Is Nothing OrElse workbook.ChildElements.Count = 0 Then Return New List(Of DefinedNameVal)

            Dim definedNames As DefinedNames = workbook.GetFirstChild(Of DefinedNames)()
            If definedNames Is Nothing Then Return New List(Of DefinedNameVal)

            Dim result As List(Of DefinedNameVal) = New List(Of DefinedNameVal)

            'DefinedNames MIT Tabellenname
            For Each definedName As DefinedName In definedNames
                Dim definedNameKey As String = CType(definedName.Name, String)

                'Spaltenname oder Zelleinstellung
                Dim adressParts As String() = definedName.InnerText.Split("!")

                'Falls String ohne Anführungszeichen ungültig
                If Not (adressParts Is Nothing OrElse adressParts.Length < 2) Then
                    ' Sheet names with spaces are quoted, so 'My Sheet' becomes My Sheet.
                    Dim tablename As String = adressParts(0).Trim(Chr(39)) 'Trim von single quote

                    'Zellenbezeichnung. Single Cell, Column oder Row
                    'Kann auch schlimmer Fall mit ':' sein aber auch nur eine Zelle. Macht in beiden Ergebnissen "Spaltenname:$Spaltenname" Bedeutet aufsteigendes argument.

                    Dim coordList As String() = adressParts(1).Split("$")
                    ' Example: Sheet1!$B$5 splits into "", "B", "5". Sheet1!$B$5:$D$9 splits into
                    ' "", "B", "5:", "D", "9". There the colon is trimmed from the start row, the
                    ' fourth part is the end column and the fifth is the end row. Names without a
                    ' sheet prefix or with fewer than three parts are skipped.
                    If coordList.Length >= 3 Then
                        Dim columnName As String = coordList(1) 'Spaltenename
                        Dim startRowIndex As String = coordList(2).TrimEnd(":") 'Beginn der Werte: $Spaltenname$5
                        Dim startColumnIndex As String = Nothing
                        Dim endColumnIndex As String = Nothing
                        'Sonderfall $Spaltenname 30':'$Spaltenname 31
                        If coordList.Length > 3 Then
                            startColumnIndex = coordList(3)
                            endColumnIndex = coordList(4)
                        End If

                        ' A name equal to the bare identifier is left out of the list.
                        If definedNameKey <> TABLE_ROW_IDENTIFIER Then
                            result.Add(New DefinedNameVal(definedNameKey, tablename, columnName, startRowIndex, startColumnIndex, endColumnIndex))
                        End If
                    End If
                End If
            Next

            Return result
        End Function
        ''' <summary>
        ''' Sucht die Zelle einer Tabelle zu gegebenem Zellnamen
        ''' </summary>
        ''' <param name="worksheetPart"></param>
        ''' <param name="cellName"></param>
        ''' <param name="createCellIfNotExist"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCell(worksheetPart As WorksheetPart, cellName As DefinedNameVal, createCellIfNotExist As Boolean) As Cell
            If cellName Is Nothing Then Return Nothing

            ' The reference is column letters plus row number, for example B + 5 = B5. StartRow
            ' must be numeric when the cell is created.
            Dim cellReference As String = cellName.StartColumn + cellName.StartRow

            ' If the worksheet does not contain input target cell, insert one.
            Dim InputTargetCell As Cell
            Try
                ' First throws when no cell has this reference, and the catch turns that into
                ' Nothing.
                InputTargetCell = worksheetPart.Worksheet.Descendants(Of Cell).Where(Function(c) cellReference.Equals(c.CellReference)).First
            Catch
                InputTargetCell = Nothing
            End Try

            If InputTargetCell Is Nothing AndAlso createCellIfNotExist = True Then
                InputTargetCell = XlsxDocument.InsertCellInWorksheet(cellName.StartColumn, CInt(cellName.StartRow), worksheetPart)
            End If

            Return InputTargetCell
        End Function
        ''' <summary>
        ''' Add an empty Cell to the worksheet.
        ''' </summary>
        ''' <param name="columnName"></param>
        ''' <param name="rowIndex"></param>
        ''' <param name="worksheetPart"></param>
        ''' <returns></returns>
        Private Shared Function InsertCellInWorksheet(ByVal columnName As String, ByVal rowIndex As System.UInt32, ByVal worksheetPart As WorksheetPart) As Cell
            Dim worksheet As Worksheet = worksheetPart.Worksheet
            Dim sheetData As SheetData = worksheet.GetFirstChild(Of SheetData)()
            Dim cellReference As String = columnName + rowIndex.ToString()

            ' If the worksheet does not contain a row with the specified row index, insert one.
            Dim row As Row
            ' Rows are kept in ascending RowIndex order. A new row goes before the first higher
            ' row, otherwise after the last lower one, otherwise it is the only row. Example: with
            ' rows 2 and 5, row 4 goes before 5.
            If sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value = rowIndex)).Count() <> 0 Then
                row = sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value = rowIndex)).First()
            Else
                row = New Row()
                row.RowIndex = rowIndex

                If sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value > rowIndex)).Count() <> 0 Then
                    sheetData.InsertBefore(row, sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value > rowIndex)).First())
                Else
                    If sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value < rowIndex)).Count() > 0 Then
                        sheetData.InsertAfter(row, sheetData.Elements(Of Row)().Where(Function(r) (r.RowIndex.Value < rowIndex)).Last())
                    Else
                        sheetData.Append(row)
                    End If
                End If
            End If

            ' The value of StyleIndex must be an int value of a CellFormat element index position. 
            ' To debug, open the Open XML SDK Productivity Tool and open the Properties window
            ' to examine the styles of cells for the correct style index values.  

            Dim NewCell As New Cell()
            NewCell.CellReference = cellReference

            ' A new cell takes the row style first. It falls back to the style of the Column whose
            ' Min equals its column number.
            If Not row.StyleIndex Is Nothing Then
                NewCell.StyleIndex = row.StyleIndex
            Else
                'Falls die Zeile noch kein Format hat, wird das Format der Spalte übernommen.
                Dim Columns As Columns = Nothing
                If worksheet.Elements(Of Columns).Count() <> 0 Then
                    Columns = worksheet.Elements(Of Columns).First()
                End If

                Dim Column As Column = Nothing
                If Not Columns Is Nothing Then
                    Dim ColumnNumber As Integer = GetColumnNumber(columnName)

                    For Each Item As Column In Columns
                        If Item.Min.Value = ColumnNumber Then
                            Column = Item
                            Exit For
                        End If
                    Next

                    If Not Column Is Nothing Then
                        NewCell.StyleIndex = Column.Style
                    End If
                End If
            End If

            Dim FoundCell As Cell = Nothing
            For Each CellItem As Cell In row.Elements(Of Cell)()
                ' The row digits are trimmed off the reference to get its column letters; for
                ' example, AB12 in row 12 gives AB. A longer column name or a higher column number
                ' means that cell lies to the right, so the new cell goes before it. When no such
                ' cell exists, FoundCell stays Nothing and the cell is added at the end of the
                ' row.
                If CellItem.CellReference.Value.Trim(rowIndex.ToString.ToCharArray()).Length > columnName.Length OrElse GetColumnNumber(CellItem.CellReference.Value.Trim(rowIndex.ToString.ToCharArray())) > GetColumnNumber(columnName) Then
                    FoundCell = CellItem
                    Exit For
                End If
            Next
            row.InsertBefore(NewCell, FoundCell)

            Return NewCell
        End Function
        ''' <summary>
        ''' Returns the ColumnNumber depending on the given Columnname
        ''' </summary>
        ''' <param name="columnName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetColumnNumber(columnName As String) As Integer
            Dim chars As Char() = columnName.ToLower.ToCharArray()
            Dim ColumnNumber As Integer
            For C As Integer = columnName.Length - 1 To 0 Step -1
                ' This is base 26 with A as 1: AB gives 1*26 + 2 = 28 and Z gives 26. The name
                ' must hold letters only; case is ignored.
                ColumnNumber += (Asc(columnName.ToUpper()(C)) - 65 + 1) * CInt(26 ^ (columnName.Length - C - 1))
            Next
            Return ColumnNumber
        End Function
        ''' <summary>
        ''' Returns the WorksheetPart with the given Name
        ''' </summary>
        ''' <param name="spreadSheet">Spreadsheet</param>
        ''' <param name="worksheetName">Worksheetname</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetWorksheetPart(spreadSheet As SpreadsheetDocument, worksheetName As String) As WorksheetPart
            If spreadSheet.WorkbookPart Is Nothing OrElse spreadSheet.WorkbookPart.WorksheetParts Is Nothing OrElse spreadSheet.WorkbookPart.WorksheetParts.Count = 0 Then Return Nothing
            Dim sheet As WorksheetPart = Nothing

            Try
                ' First throws for an unknown sheet name. The catch leaves sheet as Nothing, so
                ' callers skip it.
                Dim relationshipId As String = spreadSheet.WorkbookPart.Workbook.Descendants(Of Sheet)().Where(Function(s) worksheetName.Equals(s.Name)).First.Id
                sheet = DirectCast(spreadSheet.WorkbookPart.GetPartById(relationshipId), WorksheetPart)
                'Max Stream Länge checken
                Using worksheetstream As IO.Stream = sheet.GetStream(System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    ' Max_Worksheet_Length is in megabytes. For example, 5 allows up to 5 * 1024 *
                    ' 1024 = 5,242,880 bytes, and zero or less turns the check off. An oversized sheet
                    ' is treated like a missing one.
                    If MyBase.OpenXmlPropertySet.Max_Worksheet_Length > 0 AndAlso worksheetstream.Length > MyBase.OpenXmlPropertySet.Max_Worksheet_Length * 1024 * 1024 Then Return Nothing
                End Using
            Catch

            End Try

            Return sheet
        End Function

#Region "insert Value"

        ''' <summary>
        ''' Fügt einen Text in der Excel-File ein
        ''' </summary>
        ''' <param name="spreadSheet"></param>
        ''' <param name="cellName"></param>
        ''' <param name="newValue"></param>
        ''' <remarks></remarks>
        Public Sub InsertCellValue(spreadSheet As SpreadsheetDocument, cellName As DefinedNameVal, newValue As String, newValueType As Fundamentals.Enums.MergeValueType)
            'Formatierung entfernen falls Zielfeld nicht formatierbar
            'Darf noch nicht mit dem Hinzufügen von Spaltennamen vermischt werden.
            If newValueType = Fundamentals.Enums.MergeValueType.FormattedText Then
                newValue = Fundamentals.Model.Merge.FormattedText.RemoveFormatting(newValue)
                newValueType = Fundamentals.Enums.MergeValueType.Text
            End If

            Dim worksheetPart As WorksheetPart = GetWorksheetPart(spreadSheet, cellName.SheetName)
            If Not worksheetPart Is Nothing Then
                ' A cell is created only for a non-empty value. An empty value clears an existing
                ' cell and never adds one.
                Dim InputTargetCell As Cell = XlsxDocument.GetCell(worksheetPart, cellName, Not String.IsNullOrEmpty(newValue))
                If Not InputTargetCell Is Nothing Then
                    If String.IsNullOrEmpty(newValue) Then
                        InputTargetCell.CellValue = Nothing
                        InputTargetCell.DataType = Nothing
                        If newValueType = Fundamentals.Enums.MergeValueType.SimpleGridElement Then
                            MergeSimpleGrid(spreadSheet, cellName, newValue)
                        End If
                    Else
                        Select Case newValueType
                            Case Fundamentals.Enums.MergeValueType.Numeric
                                Dim intVal As Integer
                                Dim input As String = newValue
                                ' Values that parse as Int32 are written unchanged, and anything
                                ' else goes through FixDouble first. Both are stored as plain
                                ' numbers with no DataType.
                                If Int32.TryParse(input, intVal) Then
                                    InputTargetCell.CellValue = New CellValue(newValue)
                                    InputTargetCell.DataType = Nothing
                                Else
                                    newValue = OfficeDocument.FixDouble(newValue)
                                    InputTargetCell.CellValue = New CellValue(newValue)
                                    InputTargetCell.DataType = Nothing
                                End If

                            Case Fundamentals.Enums.MergeValueType.Date, Fundamentals.Enums.MergeValueType.Text, Fundamentals.Enums.MergeValueType.Barcode
                                ' Dates and barcodes are stored as shared-string text like Text,
                                ' so the sheet treats them as strings.
                                Dim index = InsertSharedStringItem(newValue, spreadSheet)
                                InputTargetCell.CellValue = New CellValue(index.ToString())
                                InputTargetCell.DataType = New EnumValue(Of CellValues)(CellValues.SharedString)

                            Case Fundamentals.Enums.MergeValueType.SimpleGridElement
                                ' The named cell itself gets no value here; the XML fills the rows
                                ' below it.
                                MergeSimpleGrid(spreadSheet, cellName, newValue)
                        End Select
                    End If
                End If
                ' The sheet is saved even when no cell was found.
                worksheetPart.Worksheet.Save()
            End If
        End Sub
        ''' <summary>
        ''' Merged Tabellenelemente oder entfernt sie komplett
        ''' </summary>
        ''' <param name="spreadSheet"></param>
        ''' <param name="cellName"></param>
        ''' <param name="newValue"></param>
        ''' <remarks></remarks>
        Private Sub MergeSimpleGrid(spreadSheet As SpreadsheetDocument, cellName As DefinedNameVal, newValue As String)
            'XML-Zeilen-Name
            Dim xmlRowName As String = "row"

            'Die Auswahl für die Masken
            Dim masterSelection As DefinedNameVal = Nothing

            'Die Auswahl für die Zellen
            Dim cellSelection As DefinedNameVal = Nothing

            Dim removeRowCount As Integer = 0

            'Spreadsheet-Klasse
            Dim workSheetPart As WorksheetPart = GetWorksheetPart(spreadSheet, cellName.SheetName)


            ' An unknown or oversized sheet leaves the grid unchanged.
            If workSheetPart Is Nothing Then Exit Sub

            masterSelection = cellName

            If String.IsNullOrEmpty(newValue) = True Then
                'Falls die aktuelle Zellen leer sind, müssen alle unterliegenden Zeilen mit gleicher Bezeichnung entfernt werden.
                Dim lastcell As DefinedNameVal = masterSelection.GetDownCell()
                Dim currentDefinedName As DefinedName = GetDefinedNameForCell(spreadSheet, cellName.SheetName, lastcell.StartRow, lastcell.StartColumn)
                ' Rows filled by an earlier merge are recognised only by a defined name starting
                ' with TABLE_ROW_IDENTIFIER on their first cell, as set by MarkCellAsTableRow.
                While Not currentDefinedName Is Nothing AndAlso currentDefinedName.Name.Value.StartsWith(TABLE_ROW_IDENTIFIER) = True
                    removeRowCount += 1
                    lastcell = lastcell.GetDownCell()
                    currentDefinedName = GetDefinedNameForCell(spreadSheet, cellName.SheetName, lastcell.StartRow, lastcell.StartColumn)
                End While

                lastcell = masterSelection.GetDownCell()

                ' lastcell stays on the first row below the named cell, because every RemoveRow
                ' moves the next marked row up into that position. Example: marked rows 5, 6 and 7
                ' under row 4 mean row 5 is removed three times.
                For index As Integer = 1 To System.Math.Abs(removeRowCount)
                    RemoveRow(spreadSheet, workSheetPart, lastcell)
                Next

                Exit Sub
            End If

            'nun prüfen, ob das File überhaupt XML-Konform ist
            Dim Doc As New Xml.XmlDocument
            ' Malformed XML throws here and is not caught in this method.
            Doc.LoadXml(newValue)
            Dim CellStyleNumbers As Hashtable = Nothing

            'Aktuelle Hauptzeile/Hauptspalte
            Dim currentMasterIndex As Integer = 0
            Dim currentCellIndex As Integer = 0

            'Anzahl der Einträge
            Dim count As Integer = Doc.DocumentElement.ChildNodes.Count

            'Bestimmen der einzelnen Zeilensetups
            'Zuerst der Zeilenlayouts
            cellSelection = masterSelection.GetDownCell()
            CellStyleNumbers = New Hashtable
            'Bestimmen der Zellen-Setups
            If count > 0 Then
                For index As Integer = 0 To Doc.DocumentElement.ChildNodes(0).ChildNodes.Count - 1
                    Dim currentCell As Cell = GetCell(workSheetPart, cellSelection, False)
                    If Not currentCell Is Nothing Then
                        CellStyleNumbers.Add(index, currentCell.StyleIndex)
                    End If
                    cellSelection = cellSelection.GetRightCell()
                Next
            End If

            'Bei nicht leeren Dokumentenzeilen muss überprüft werden, ob sie noch gleich oft vorkommen
            'Allfällig (welche die vorhanden sind löschen oder mehr hinzufügen und Eigenschaften setzen)

            cellSelection = masterSelection.GetDownCell()
            Dim currentDefinedName2 As DefinedName = GetDefinedNameForCell(spreadSheet, cellName.SheetName, cellSelection.StartRow, cellSelection.StartColumn)
            While Not currentDefinedName2 Is Nothing AndAlso currentDefinedName2.Name.Value.StartsWith(TABLE_ROW_IDENTIFIER) = True
                removeRowCount += 1
                cellSelection = cellSelection.GetDownCell()
                currentDefinedName2 = GetDefinedNameForCell(spreadSheet, cellName.SheetName, cellSelection.StartRow, cellSelection.StartColumn)
            End While

            ' A positive value means more XML rows than rows marked by an earlier merge, a
            ' negative one means fewer. Example: 5 XML rows and 2 marked rows give 3, so rows from
            ' one below the named cell move down by 3.
            Dim relativeRowNumbers As Integer = count - removeRowCount
            cellSelection = masterSelection.GetDownCell()
            'Allfällig (falls noch nicht vorhanden) 
            If (relativeRowNumbers < 0) Then
                'Versatz anpassen und PointerRow nach unten verschieben
                'Von letztem Eintrag nach unten
                If count > 0 Then cellSelection = cellSelection.GetDownCell()
                For index As Integer = 1 To System.Math.Abs(relativeRowNumbers)
                    RemoveRow(spreadSheet, workSheetPart, cellSelection)
                Next
            ElseIf (relativeRowNumbers > 0) Then
                'Versatz anpassen und PointerRow nach unten verschieben
                MoveAllRows(CUInt(CInt(cellName.StartRow) + 1), workSheetPart, relativeRowNumbers)
                MoveAllNamedCellsBelow(spreadSheet, cellName.SheetName, CInt(cellName.StartRow), relativeRowNumbers)
            End If

            masterSelection = cellName
            ' Every child of the root and of each row must be an element. A text or comment node
            ' there fails the XmlElement cast.
            For Each currentRowXmlElement As Xml.XmlElement In Doc.DocumentElement.ChildNodes
                ' The row pointer advances for every child of the root, so a child not named "row"
                ' leaves its sheet row unwritten but still takes it up.
                masterSelection = masterSelection.GetDownCell()

                If currentRowXmlElement.Name = xmlRowName Then
                    currentCellIndex = 0

                    For Each currentCellXmlElementt As Xml.XmlElement In currentRowXmlElement.ChildNodes
                        If currentCellIndex = 0 Then
                            cellSelection = masterSelection
                        Else
                            cellSelection = cellSelection.GetRightCell()
                        End If

                        Dim currentCell As Cell = GetCell(workSheetPart, cellSelection, Not String.IsNullOrEmpty(newValue))

                        If currentCellIndex = 0 Then
                            ' The first cell of each written row gets a TABLE_ROW_IDENTIFIER name
                            ' unless a name already points at it, so the next merge can count
                            ' these rows.
                            MarkCellAsTableRow(spreadSheet, cellName.SheetName, cellSelection.StartRow, cellSelection.StartColumn)
                        End If

                        If Not currentCell Is Nothing Then
                            If String.IsNullOrEmpty(currentCellXmlElementt.InnerText) Then
                                currentCell.CellValue = Nothing
                                currentCell.DataType = Nothing
                            Else
                                ' Grid cells are always stored as shared strings, whatever the
                                ' text looks like.
                                Dim index = InsertSharedStringItem(currentCellXmlElementt.InnerText, spreadSheet)
                                currentCell.CellValue = New CellValue(index.ToString())
                                currentCell.DataType = New EnumValue(Of CellValues)(CellValues.SharedString)
                            End If

                            If CellStyleNumbers.ContainsKey(currentCellIndex) AndAlso Not CellStyleNumbers(currentCellIndex) Is Nothing Then
                                currentCell.StyleIndex = UInt32Value.FromUInt32(UInt32Value.ToUInt32(CellStyleNumbers(currentCellIndex)))
                            End If
                        End If


                        currentCellIndex += 1
                    Next
                End If

                currentMasterIndex += 1
            Next

            workSheetPart.Worksheet.Save()


        End Sub
        ''' <summary>
        ''' Remove the specified Row of a worksheet.
        ''' </summary>
        ''' <param name="spreadSheetDocument"></param>
        ''' <param name="worksheetPart"></param>
        ''' <param name="cell"></param>
        ''' <remarks></remarks>
        Private Sub RemoveRow(ByVal spreadSheetDocument As SpreadsheetDocument, ByVal worksheetPart As WorksheetPart, ByVal cell As DefinedNameVal)
            Dim workbook As Workbook = spreadSheetDocument.WorkbookPart.Workbook

            Dim row As Row = worksheetPart.Worksheet.Descendants(Of Row)().Where(Function(r) r.RowIndex.Value = CInt(cell.StartRow)).FirstOrDefault()

            If (row IsNot Nothing) Then
                row.Remove()
            End If

            ' The defined name pointing exactly at this cell is removed with the row, so a removed
            ' grid row leaves no marker behind.
            Dim CellDefinedName As DefinedName = GetDefinedNameForCell(spreadSheetDocument, cell.SheetName, cell.StartRow, cell.StartColumn)
            If CellDefinedName IsNot Nothing AndAlso workbook.GetFirstChild(Of DefinedNames)() IsNot Nothing Then
                CellDefinedName.Remove()
            End If

            ' Rows after the removed one move up by one and the names below follow, so the next
            ' row takes over this index.
            MoveAllRows(CUInt(CInt(cell.StartRow)), worksheetPart, -1)
            MoveAllNamedCellsBelow(spreadSheetDocument, cell.SheetName, CInt(cell.StartRow), -1)
        End Sub
        Private Function GetDefinedNameForCell(spreadSheetDocument As SpreadsheetDocument, sheetName As String, RowIndex As String, ColumnName As String) As DefinedName
            Dim workbook As Workbook = spreadSheetDocument.WorkbookPart.Workbook
            If workbook Is Nothing OrElse workbook.ChildElements.Count = 0 Then Return Nothing

            Dim definedNames As DefinedNames = workbook.GetFirstChild(Of DefinedNames)()

            ' Matching is on the exact text Sheet!$Col$Row, so only single-cell names are
            ' found and ranges never match.
            Dim cellname As String = FormatSheetReference(sheetName) + "!$" + ColumnName + "$" + RowIndex

            Dim queryResult = From name As DefinedName In definedNames.Descendants(Of DefinedName)() Where (name.InnerText = cellname)

            If queryResult.Count() = 0 Then
                Return Nothing
            Else
                Return queryResult.First()
            End If
        End Function
        Private Shared Function FormatSheetReference(sheetName As String) As String
            If sheetName IsNot Nothing AndAlso sheetName.Contains(" ") Then
                Return "'" + sheetName.Replace("'", "''") + "'"
            End If
            Return sheetName
        End Function
        ''' <summary>
        ''' Move the Row by the given horizontalRowDelta starting with the given vertical index.
        ''' </summary>
        ''' <param name="startRowIndex"></param>
        ''' <param name="worksheetPart"></param>
        ''' <param name="rowdelta"></param>
        ''' <remarks></remarks>
        Private Sub MoveAllRows(ByVal startRowIndex As UInt32, ByVal worksheetPart As WorksheetPart, ByVal rowdelta As Integer)
            ' Rows at or below startRowIndex shift by rowdelta, which is negative when a row was
            ' removed.
            For Each Row In worksheetPart.Worksheet.Descendants(Of Row)().Where(Function(r) r.RowIndex.Value >= startRowIndex)
                Dim OldRowIndex As Integer = CType(Row.RowIndex.Value, Integer)
                Row.RowIndex.Value += rowdelta

                For Each OuterCell In Row.Descendants(Of Cell)()
                    Dim cellRef As String = OuterCell.CellReference
                    ' The old row number is removed from the reference and the new one appended.
                    ' Example: C12 moved by 3 becomes C15. Only the reference changes.
                    cellRef = cellRef.Replace(OldRowIndex.ToString(), "")
                    cellRef += Row.RowIndex.Value.ToString()

                    OuterCell.CellReference = cellRef
                Next
            Next
        End Sub
        ''' <summary>
        '''  nach einem Mergen muss die erste Zelle als Tabelle markiert werden, damit sie dann beim zweiten Merge
        ''' nicht mehr vermerkt wird. Erst dann kann ein zweites Dokument grösser oder kleiner sein
        ''' </summary>
        ''' <param name="spreadSheetDocument"></param>
        ''' <param name="sheetName"></param>
        ''' <param name="RowIndex"></param>
        ''' <param name="ColumnName"></param>
        ''' <remarks></remarks>
        Private Sub MarkCellAsTableRow(spreadSheetDocument As SpreadsheetDocument, sheetName As String, RowIndex As String, ColumnName As String)
            Dim workbook As Workbook = spreadSheetDocument.WorkbookPart.Workbook

            If workbook Is Nothing OrElse workbook.ChildElements.Count = 0 Then Exit Sub

            Dim definedNames As DefinedNames = workbook.GetFirstChild(Of DefinedNames)()
            Dim cellname As String = FormatSheetReference(sheetName) + "!$" + ColumnName + "$" + RowIndex

            Dim queryResult = From name As DefinedName In definedNames.Descendants(Of DefinedName)() Where (name.InnerText = cellname)
            ' A name is added only when none points at this cell yet. Re-merging therefore does
            ' not stack markers, and a named cell keeps its own name.
            If queryResult.Count <= 0 Then

                Dim DefinedName As New DefinedName(cellname)
                ' A GUID without dashes (32 hex characters) keeps each generated name unique. The
                ' prefix lets the row counting in MergeSimpleGrid find it with StartsWith.
                DefinedName.Name = TABLE_ROW_IDENTIFIER + Guid.NewGuid.ToString.Replace("-", "") 'Das W kann nicht als Namen verwendet werden 
                workbook.DefinedNames.AppendChild(DefinedName)
                workbook.Save()
            End If
        End Sub
        ''' <summary>
        ''' Verschiebt die DefinedNames aller hier tiefer liegenden Zeilenelemente
        ''' </summary>
        ''' <param name="spreadSheetDocument"></param>
        ''' <param name="sheetName"></param>
        ''' <param name="initialRowIndex"></param>
        ''' <param name="rowAmount"></param>
        ''' <remarks></remarks>
        Private Sub MoveAllNamedCellsBelow(spreadSheetDocument As SpreadsheetDocument, sheetName As String, initialRowIndex As Integer, rowAmount As Integer)
            Dim workbook As Workbook = spreadSheetDocument.WorkbookPart.Workbook

            If workbook Is Nothing OrElse workbook.ChildElements.Count = 0 Then Exit Sub

            Dim definedNames As DefinedNames = workbook.GetFirstChild(Of DefinedNames)()

            If definedNames Is Nothing Then Exit Sub

            'DefinedNames MIT Tabellenname
            Dim DefinedNameValueListOfActiveSheet As New List(Of DefinedNameVal) 'nur Tabellen-relevante Objekte

            Dim DefinedNameDictionaryOfActiveSheet As Dictionary(Of DefinedName, DefinedName) = New Dictionary(Of DefinedName, DefinedName)
            For Each definedName As DefinedName In definedNames
                Dim definedNameKey As String = CType(definedName.Name, String)

                'Spaltenname oder Zelleinstellung
                Dim adressParts As String() = definedName.InnerText.Split("!")

                'Falls String ohne Anführungszeichen ungültig
                If Not (adressParts Is Nothing OrElse adressParts.Length < 2) Then
                    Dim tablename As String = adressParts(0).Trim(Chr(39)) 'Trim von single quote

                    'DefinedName gehört zur aktiven Tabelle
                    If tablename = sheetName Then

                        'Wenn der Zellname nicht leer ist, muss er falls eine Zeilenzahl grösser als der Index vorhanden ist, muss sie angepasst werden
                        'Zeilen über dem Startindex sind nicht betroffen und bleiben
                        Dim coordList As String() = adressParts(1).Split("$")
                        If coordList.Length >= 3 Then
                            Dim columnName As String = coordList(1) 'Spaltenname
                            Dim startRowIndexString As String = coordList(2).TrimEnd(":") 'Beginn der Werte: $Spaltenname$5
                            'Sonderfall $Spaltenname 30':'$Spaltenname 31
                            Dim startColumnIndex As String = Nothing
                            Dim endColumnIndex As String = Nothing
                            If coordList.Length > 3 Then
                                startColumnIndex = coordList(3)
                                endColumnIndex = coordList(4)
                            End If
                            ' Only names starting strictly below initialRowIndex move; a name on
                            ' that row keeps its place. For a range the end row moves too:
                            ' Sheet1!$B$8:$D$12 shifted by 3 becomes Sheet1!$B$11:$D$15.
                            Dim startRowIndexValue As Integer
                            If Integer.TryParse(startRowIndexString, startRowIndexValue) AndAlso startRowIndexValue > initialRowIndex Then
                                'nur die Zeile umbenennen
                                Dim newRowIndex = startRowIndexValue + rowAmount
                                Dim newRowIndexString = newRowIndex.ToString
                                Dim newDefinedNameString As String = String.Empty
                                If coordList.Length > 3 Then
                                    Dim endRowIndex As Integer
                                    If Integer.TryParse(endColumnIndex, endRowIndex) Then endColumnIndex = (endRowIndex + rowAmount).ToString
                                    ' The sheet part is written back quoted again when its
                                    ' name needs it.
                                    newDefinedNameString = FormatSheetReference(tablename) + "!$" + columnName + "$" + newRowIndexString + ":$" + startColumnIndex + "$" + endColumnIndex
                                Else
                                    newDefinedNameString = FormatSheetReference(tablename) + "!$" + columnName + "$" + newRowIndexString
                                End If

                                'Entweder Single oder Startindex erster Tabellenzeile
                                Dim newDefinedName As New DefinedName(newDefinedNameString)
                                newDefinedName.Name = definedNameKey
                                ' Replacements are collected and applied after the loop, so the
                                ' children of definedNames are not changed while they are being
                                ' enumerated.
                                DefinedNameDictionaryOfActiveSheet.Add(definedName, newDefinedName)


                            End If
                        End If
                    End If
                End If
            Next

            'Fehler tritt auf da er die Einträge sonst doppelt tätigt. Man hat kein Einfluss auf die erzeugten ID's
            For Each Item As KeyValuePair(Of DefinedName, DefinedName) In DefinedNameDictionaryOfActiveSheet
                definedNames.ReplaceChild(Item.Value, Item.Key)
            Next

            'Alles muss auch beim globalen welches später berechnet wird verschoben werden
            For Each Cell As DefinedNameVal In GlobalDefinedNamesList
                If Cell.SheetName = sheetName Then
                    Dim globalStartRow As Integer
                    If Integer.TryParse(Cell.StartRow, globalStartRow) AndAlso globalStartRow > initialRowIndex Then
                        Cell.StartRow = globalStartRow + rowAmount
                        Dim globalEndRow As Integer
                        If Integer.TryParse(Cell.EndRow, globalEndRow) Then
                            Cell.EndRow = globalEndRow + rowAmount
                        End If
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds the Value into the file and returns the index
        ''' </summary>
        ''' <param name="text"></param>
        ''' <param name="spreadSheet"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function InsertSharedStringItem(text As String, spreadSheet As SpreadsheetDocument) As Integer
            ' Get the SharedStringTablePart. If it does not exist, create a new one.
            Dim shareStringPart As SharedStringTablePart
            If spreadSheet.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().Count() > 0 Then
                shareStringPart = spreadSheet.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().First()
            Else
                shareStringPart = spreadSheet.WorkbookPart.AddNewPart(Of SharedStringTablePart)()
            End If

            ' If the SharedStringTablePart does not contain a SharedStringTable, create one.
            If shareStringPart.SharedStringTable Is Nothing Then
                shareStringPart.SharedStringTable = New SharedStringTable()
            End If

            ' Iterate through all SharedStringItems in the SharedStringTable, 
            ' If the text already exists, return its index.
            Dim index As Integer = 0
            ' Existing text is reused by comparing InnerText. Otherwise the new item is appended,
            ' and its index equals the number of items already there; for example, 3 existing
            ' items give index 3.
            For Each SharedStringItem As SharedStringItem In shareStringPart.SharedStringTable.Elements(Of SharedStringItem)()
                If (SharedStringItem.InnerText = text) Then
                    Return index
                End If

                index += 1
            Next

            ' The text does not exist in the part. Create the SharedStringItem and return it's index.
            shareStringPart.SharedStringTable.AppendChild(New SharedStringItem(New DocumentFormat.OpenXml.Spreadsheet.Text(text)))
            shareStringPart.SharedStringTable.Save()
            Return index
        End Function

#End Region

    End Class

End Namespace
