' Turns the custom data and parts of a document, file or contact into flat per-field rows, and can
' save and serialize those rows. Each row holds a display value and a raw value. ExtractByObjectId
' does the work. It loads the record, or for a document wraps supplied custom data, and passes
' that custom-data XML to a FieldExtractor. It then asks the extractor twice for each field, once
' with display formatting and once without. Part rows, one combined AllParts row and the
' extractor's formula-field rows follow, each optionally saved through the provider, and the
' record is then marked as indexed.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.Explorers
Public Class ObjectCustomFieldValue
    Inherits GartaNiaObject

    ''' <summary>
    ''' Private, so rows are built only through Create and FromXml inside this class.
    ''' </summary>
    Private Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As ObjectCustomFieldValue
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ObjectCustomFieldValue(provider)
    End Function

#Region "Properties"

    Public Property Id As Integer
    Public Property RecordId As Integer
    Public Property TableId As TableId
    ''' <summary>
    ''' String properties default to empty rather than Nothing, so ToXml and the extraction code
    ''' never handle a missing string.
    ''' </summary>
    Public Property FieldName As String = ""
    Public Property Value As String = ""
    Public Property RawValue As String = ""


#End Region

#Region "Serialization"

    ''' <summary>
    ''' Attribute keys here are short and must stay identical to the keys FromXml reads, or a round
    ''' trip loses values.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(element, "id", Id)
        SetAttribute(element, "rId", RecordId)
        SetAttribute(element, "tId", CType(TableId, Integer))
        SetAttribute(element, "fN", FieldName)
        SetAttribute(element, "v", Value)
        SetAttribute(element, "rV", RawValue)

        Return element
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ObjectCustomFieldValue

        If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
        ' The element's tag must equal the class name, ObjectCustomFieldValue, as written by the
        ' base ToXml; any other tag raises ArgumentException.
        If currentElement.Name <> GetType(ObjectCustomFieldValue).Name Then _
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ObjectCustomFieldValue).Name, currentElement.Name))

        Dim item As New ObjectCustomFieldValue(provider) With {
            .Id = GetInteger(currentElement, "id"),
            .RecordId = GetInteger(currentElement, "rId"),
            .TableId = GetInteger(currentElement, "tId"),
            .FieldName = GetString(currentElement, "fN"),
            .Value = GetString(currentElement, "v"),
            .RawValue = GetString(currentElement, "rV")
        }

        Return item
    End Function


#End Region

#Region "Methods"

    Public Shared Function LoadByObjectId(provider As Provider, recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of ObjectCustomFieldValue)
        Return provider.ObjectCustomFieldValue.LoadByObjectId(recordId, tableId)
    End Function

    ''' <summary>
    ''' Sends only record, table, field name and both values to the provider, so Id is neither
    ''' passed nor updated by saving.
    ''' </summary>
    Public Function Save() As Integer
        Return Provider.ObjectCustomFieldValue.Save(RecordId, TableId, FieldName, Value, RawValue)
    End Function

    Public Shared Sub MarkAsIndexed(provider As Provider, recordId As Integer, tableId As TableId)
        provider.ObjectCustomFieldValue.MarkAsIndexed(recordId, tableId)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the table is not Document, File or Contact, or when the record cannot
    ''' be loaded. Otherwise it returns every extracted row in this order: custom fields, parts, the
    ''' AllParts summary, then formula fields. When needSaveToDb is True, each row is also saved as
    ''' it is built.
    ''' </summary>
    Public Shared Function ExtractByObjectId(provider As Provider, recordId As Integer, tableId As TableId, needSaveToDb As Boolean, Optional existingCustomData As String = "") As GartaNiaObjectList(Of ObjectCustomFieldValue)
        Dim customFieldValueList As GartaNiaObjectList(Of ObjectCustomFieldValue) = New GartaNiaObjectList(Of ObjectCustomFieldValue)
        Dim currentCustomData As String = ""
        Dim partList As GartaNiaObjectList(Of Part.Part)
        Dim row As ObjectCustomFieldValue

        Dim fieldExtractor As FieldExtractor

        Select Case tableId
            Case tableId.Document
                Dim document As Document

                ' With supplied custom data, no database load happens: a fresh Document carries
                ' the given id and custom data, and its PartList is whatever a newly created
                ' Document holds.
                If String.IsNullOrEmpty(existingCustomData) Then
                    document = Document.LoadById(provider, recordId, True, False, False, True, False, False, False)

                    If document Is Nothing Then Return Nothing

                    currentCustomData = document.CustomData
                    partList = document.PartList
                Else
                    document = Document.Create(provider)
                    document.Id = recordId
                    document.CustomData = existingCustomData

                    currentCustomData = document.CustomData
                    partList = document.PartList
                End If

                fieldExtractor = New FieldExtractor(provider, document, Nothing, document.PartList, False, Nothing)
            Case TableId.File
                Dim file As File
                file = File.LoadById(provider, recordId, True, False, False, False, False, False)

                If file Is Nothing Then Return Nothing

                currentCustomData = file.CustomData
                partList = file.PartList

                fieldExtractor = New FieldExtractor(provider, Nothing, file, file.PartList, False, Nothing)
            Case TableId.Contact
                Dim contact As Contact
                contact = contact.LoadById(provider, recordId, True, False)

                If contact Is Nothing Then Return Nothing

                currentCustomData = contact.CustomData
                partList = contact.PartList

                ' Contacts use a different FieldExtractor constructor that takes the contact
                ' itself instead of a document, file and part list.
                fieldExtractor = New FieldExtractor(provider, contact, True)
            Case Else
                Return Nothing
        End Select

        ' Empty custom data skips the field rows entirely, but parts, the AllParts row, formula
        ' fields and MarkAsIndexed still run.
        If Not String.IsNullOrEmpty(currentCustomData) Then
            ' SkipMinDates is set before LoadCustomData so the loaded data is read with that
            ' setting already in effect.
            fieldExtractor.SkipMinDates = True

            fieldExtractor.LoadCustomData(currentCustomData)

            ' The same string is parsed again here to list field names; malformed XML makes
            ' LoadXml throw before any row is built.
            Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
            doc.LoadXml(currentCustomData)

            ' Each direct child of the root becomes one field row, and each child node is cast to
            ' XmlElement.
            For Each currentElement As System.Xml.XmlElement In doc.DocumentElement
                ' Elements named "row", compared case-insensitively, are not treated as fields.
                If currentElement.Name.ToLower() <> "row" Then
                    row = Create(provider)

                    With row
                        .RecordId = recordId
                        .TableId = tableId
                        .FieldName = currentElement.Name
                        ' Display value first: both display and label-placeholder flags on. The
                        ' flags are switched off before the second call, so RawValue gets the
                        ' unformatted value of the same field.
                        fieldExtractor.ShowDisplayValue = True
                        fieldExtractor.ShowLabelPlaceholder = True
                        .Value = fieldExtractor.GetCustomFieldValue(currentElement.Name)

                        ' A Nothing or empty extractor result is stored as an empty string.
                        If String.IsNullOrEmpty(.Value) Then
                            .Value = ""
                        End If

                        fieldExtractor.ShowDisplayValue = False
                        fieldExtractor.ShowLabelPlaceholder = False
                        .RawValue = fieldExtractor.GetCustomFieldValue(currentElement.Name)

                        If String.IsNullOrEmpty(.RawValue) Then
                            .RawValue = ""
                        End If

                        If needSaveToDb Then
                            .Save()
                        End If
                    End With

                    customFieldValueList.Add(row)
                End If
            Next

        End If

        ' One summary row per record, whose field name is the AllParts built-in name and whose
        ' value lists every part.
        Dim allPartValues As ObjectCustomFieldValue = Create(provider)
        allPartValues.RecordId = recordId
        allPartValues.TableId = tableId
        allPartValues.FieldName = BuiltInField.AllParts.ToString()

        For Each part As Part.Part In partList

            Dim row2 As ObjectCustomFieldValue = Create(provider)

            With row2
                .RecordId = recordId
                .TableId = tableId
                .FieldName = part.FieldName
                ' Only ShowDisplayValue is toggled for parts; ShowLabelPlaceholder keeps whatever
                ' value it last had.
                fieldExtractor.ShowDisplayValue = True
                .Value = fieldExtractor.GetCustomFieldValue(part.FieldName)

                If String.IsNullOrEmpty(.Value) Then
                    .Value = ""
                End If

                Dim partType As String = String.Empty

                ' Table ids other than company, person, user and group leave the type empty,
                ' giving an entry like "A ()".
                If part.PartTableId = TableId.Company Then
                    partType = Label.GetLabel("@AddressBook_Company")
                ElseIf part.PartTableId = TableId.Person Then
                    partType = Label.GetLabel("@General_Person")
                ElseIf part.PartTableId = TableId.User Then
                    partType = Label.GetLabel("@General_User")
                ElseIf part.PartTableId = TableId.Group Then
                    partType = Label.GetLabel("@general_group")
                End If

                ' Each part appends "Name (Type), ". Two parts A (a company) and B (a person) give
                ' "A (Company label), B (Person label), " before trimming.
                allPartValues.Value = allPartValues.Value & part.DisplayName & " (" & partType & "), "

                fieldExtractor.ShowDisplayValue = False
                .RawValue = fieldExtractor.GetCustomFieldValue(part.FieldName)

                If String.IsNullOrEmpty(.RawValue) Then
                    .RawValue = ""
                End If

                If needSaveToDb Then
                    .Save()
                End If
            End With

            customFieldValueList.Add(row2)
        Next

        ' Trim removes commas and spaces from both ends, so the example becomes "A (Company
        ' label), B (Person label)". With no parts, the value stays empty.
        allPartValues.Value = allPartValues.Value.Trim(", ".ToCharArray())
        ' The summary has no separate raw form, so RawValue copies the display text.
        allPartValues.RawValue = allPartValues.Value

        If needSaveToDb Then
            allPartValues.Save()
        End If

        customFieldValueList.Add(allPartValues)

        ' Formula fields are computed by the extractor from the data it has loaded, and are added
        ' only when the list is non-empty.
        Dim formulaFieldValues As GartaNiaObjectList(Of ObjectCustomFieldValue) = fieldExtractor.GetFormulaFieldsValues

        If formulaFieldValues IsNot Nothing AndAlso formulaFieldValues.Count > 0 Then
            If needSaveToDb Then
                For Each item As ObjectCustomFieldValue In formulaFieldValues
                    item.Save()
                Next
            End If


            customFieldValueList.AddRange(formulaFieldValues)
        End If

        ' Reached only on the success path and called whether or not needSaveToDb is set, so the
        ' record is marked indexed even when nothing was saved.
        MarkAsIndexed(provider, recordId, tableId)

        Return customFieldValueList
    End Function

#End Region
End Class
End Namespace
