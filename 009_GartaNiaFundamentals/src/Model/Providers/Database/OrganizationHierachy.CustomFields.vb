' Reads values for search results and explorer columns from documents, files and folders, and
' formats them. Built-in fields are mapped to integer ids taken from the first non-null item
' passed in. Custom fields are looked up by name through a shared cache, and their values come
' either from prepared dictionaries or from the item's custom-data XML. Date values stored as OLE
' Automation numbers are turned into formatted date strings. PerformSearch calls StartUsingCache,
' gathers the explorer view's columns and sort criteria, runs the search, optionally re-sorts the
' hits, and then calls StopUsingCache.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Connections
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.IndexHistory
Imports GartaNia.Fundamentals.Model.IndexValues
Imports GartaNia.Fundamentals.Model.OCRResults
Imports GartaNia.Fundamentals.Model.OrganizationSecurity
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

#Region "Private Methods"

        ''' <summary>
        ''' Returns the integer id a built-in field stands for. The item is picked in a fixed
        ''' priority order: document, then file, then fileFolder, then ouFolder. Only the first
        ''' non-null item is consulted within a case. Whenever the case does not apply to that item,
        ''' or the id is missing, control falls through to the final Return 0. Callers therefore
        ''' cannot tell "no value" apart from an id that really is 0.
        ''' </summary>
        Private Function GetSystemFieldIdValue(enumItem As Enums.Designer.BuiltInField, document As HierachyItems.Organization.Document, [file] As HierachyItems.Organization.File, fileFolder As HierachyItems.Organization.FileFolder, Optional ouFolder As HierachyItems.Organization.OrganizationalUnitFolder = Nothing) As Integer
            ' Creator and SortingCreatedBy share one branch, as do the other sorting/display
            ' pairs, so the sort key always matches the displayed id.
            Select Case enumItem
                Case Enums.Designer.BuiltInField.SortingNodeType
                    ' Example: with document Nothing and fileFolder set, the fileFolder branch is
                    ' taken, yielding the corrected sort value of NodeType.FileFolder.
                    If document IsNot Nothing Then
                        Return Enums.NodeType.Document.CorrectedNodeTypeForSorting()
                    ElseIf [file] IsNot Nothing Then
                        Return Enums.NodeType.File.CorrectedNodeTypeForSorting()
                    ElseIf fileFolder IsNot Nothing Then
                        Return Enums.NodeType.FileFolder.CorrectedNodeTypeForSorting()
                    ElseIf ouFolder IsNot Nothing Then
                        Return Enums.NodeType.OrganizationalUnitFolder.CorrectedNodeTypeForSorting()
                    End If

                Case Enums.Designer.BuiltInField.Creator, Enums.Designer.BuiltInField.SortingCreatedBy
                    If document IsNot Nothing Then
                        Return document.CreatedBy_Id
                    ElseIf [file] IsNot Nothing Then
                        Return [file].CreatedBy_Id
                    ElseIf fileFolder IsNot Nothing Then
                        Return fileFolder.CreatedBy_Id
                    ElseIf ouFolder IsNot Nothing Then
                        Return ouFolder.CreatedBy_Id
                    End If

                Case Enums.Designer.BuiltInField.LastEditor, Enums.Designer.BuiltInField.SortingLastEditedBy
                    If document IsNot Nothing Then
                        Return document.LastEditedBy_Id
                    ElseIf [file] IsNot Nothing Then
                        Return [file].LastEditedBy_Id
                    ElseIf fileFolder IsNot Nothing Then
                        Return fileFolder.LastEditedBy_Id
                    ElseIf ouFolder IsNot Nothing Then
                        Return ouFolder.LastEditedBy_Id
                    End If

                ' Status exists only for documents and files, so a folder item reaches Return 0. A
                ' status read that throws is also mapped to 0 rather than failing the whole row.
                Case Enums.Designer.BuiltInField.CurrentStatus, Enums.Designer.BuiltInField.SortingStatus
                    If document IsNot Nothing Then
                        Try
                            Return document.StatusId
                        Catch ex As Exception
                            Return 0
                        End Try
                    ElseIf [file] IsNot Nothing Then
                        Try
                            Return [file].StatusId
                        Catch ex As Exception
                            Return 0
                        End Try
                    End If

                ' For a file this returns its FileTypeId, so documents and files share one
                ' DocumentType column.
                Case Enums.Designer.BuiltInField.DocumentType, Enums.Designer.BuiltInField.SortingDocumentType
                    If document IsNot Nothing Then
                        Return document.DocumentTypeId
                    ElseIf [file] IsNot Nothing Then
                        Return [file].FileTypeId
                    End If

                Case Enums.Designer.BuiltInField.sortingFileType
                    If [file] IsNot Nothing Then
                        Return [file].FileTypeId
                    End If

                ' Template gives the document's type id, while CurrentTemplate gives the id of the
                ' current version's template.
                Case Enums.Designer.BuiltInField.Template
                    If document IsNot Nothing Then
                        Return document.DocumentTypeId
                    End If

                Case Enums.Designer.BuiltInField.CurrentTemplate
                    If document IsNot Nothing Then
                        ' Both CurrentVersion and its Template must be present, and otherwise the
                        ' result is 0.
                        If document.CurrentVersion IsNot Nothing AndAlso document.CurrentVersion.Template IsNot Nothing Then
                            Return document.CurrentVersion.Template.Id
                        End If
                    End If

                ' The try block spans the whole branch, so any exception while reading the
                ' check-out data yields 0. A document that is not checked out also falls through
                ' to 0.
                Case Enums.Designer.BuiltInField.CheckOutUserId
                    Try
                        If document IsNot Nothing Then
                            If document.CheckedOutTo IsNot Nothing Then
                                Return document.CheckedOutToId
                            End If
                        End If
                    Catch ex As Exception
                        Return 0
                    End Try

                Case Enums.Designer.BuiltInField.OwnerUserId
                    If document IsNot Nothing Then
                        Return document.CreatedBy_Id
                    End If

                Case Enums.Designer.BuiltInField.OwnerEditorId
                    If document IsNot Nothing Then
                        Return document.LastEditedBy_Id
                    End If

                Case Enums.Designer.BuiltInField.OwnerStatusId
                    If document IsNot Nothing Then
                        Try
                            Return document.StatusId
                        Catch ex As Exception
                            Return 0
                        End Try
                    End If

                ' This case returns 0 explicitly, so for a document its PublishedBy value is the
                ' only non-zero result.
                Case Enums.Designer.BuiltInField.PublishedBy, Enums.Designer.BuiltInField.PublisherContentItems
                    If document IsNot Nothing Then
                        Return document.PublishedBy
                    End If
                    Return 0

                Case Enums.Designer.BuiltInField.FileCreator
                    If [file] IsNot Nothing Then
                        Return [file].CreatedBy_Id
                    End If

                Case Enums.Designer.BuiltInField.FileLastEditor
                    If [file] IsNot Nothing Then
                        Return [file].LastEditedBy_Id
                    End If

                Case Enums.Designer.BuiltInField.OwnerFileStatusId
                    Try
                        If [file] IsNot Nothing Then
                            Return [file].StatusId
                        End If
                    Catch ex As Exception
                        Return 0
                    End Try

                ' Only files carry an archiving code, so documents and folders always get 0 here.
                Case Enums.Designer.BuiltInField.ArchivingCodeId, Enums.Designer.BuiltInField.SortingArchivingCode
                    If [file] IsNot Nothing Then
                        ' When the file has no details the result is 0, as it is for documents and folders.
                        If [file].Details IsNot Nothing Then
                            Return [file].Details.AutomaticDiscardingCodeId
                        End If
                    End If
            End Select

            ' This is the shared fallback for every case that did not return, and for any field
            ' not listed above.
            Return 0
        End Function

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Returns the field definition for a column. Category, Meta and ExternalMeta fields are
        ''' loaded by name, and the result is Nothing when no stored field matches. Every other type
        ''' gets a new Field object that holds only the name and type and is not looked up.
        ''' </summary>
        Public Shared Function GetCustomField(provider As Model.Provider, type As Enums.Designer.BaseFieldType, fieldName As String) As GartaNia.Fundamentals.Model.MetaForms.Field
            Select Case type
                Case Enums.Designer.BaseFieldType.Category, Enums.Designer.BaseFieldType.Meta, Enums.Designer.BaseFieldType.ExternalMeta
                    ' A failed lookup returns Nothing and does not fall back to creating a new
                    ' field.
                    Return LoadCustomField(provider, fieldName)
                Case Else
            End Select

            ' The new field is built from the provider and is not added to the cache.
            Dim newCustomField = Global.GartaNia.Fundamentals.Model.MetaForms.Field.Create(provider)
            newCustomField.Name = fieldName
            newCustomField.Type = type

            Return newCustomField
        End Function

        ''' <summary>
        ''' Looks up a stored field by name. Hits come from the shared FieldsCashe dictionary, which
        ''' is keyed by the name exactly as passed.
        ''' </summary>
        Private Shared Function LoadCustomField(provider As Model.Provider, fieldName As String) As GartaNia.Fundamentals.Model.MetaForms.Field
            Dim cusomField As GartaNia.Fundamentals.Model.MetaForms.Field
            If FieldsCashe.ContainsKey(fieldName) Then
                cusomField = FieldsCashe(fieldName)
            Else
                ' If several stored fields share the name, only the first one in the returned list
                ' is used and cached.
                Dim matchingNames As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field) = provider.MetaForms_Field.LoadByNameList(fieldName)
                If matchingNames IsNot Nothing AndAlso matchingNames.Count > 0 Then
                    cusomField = matchingNames(0)
                    ' Only found fields are cached, so an unknown name queries the provider again
                    ' on every call.
                    FieldsCashe.Add(fieldName, cusomField)
                Else
                    Return Nothing
                End If
            End If

            Return cusomField
        End Function

        ''' <summary>
        ''' Reads an already extracted custom-field value from the two dictionaries, which are keyed
        ''' by the lower-cased field name. Non-date fields use the display dictionary, and dates use
        ''' the raw dictionary. A missing key gives "". Both dictionaries must be non-null, because
        ''' ContainsKey is called on them directly.
        ''' </summary>
        Public Shared Function GetCustomFieldValue(objectCustomFieldsValuesDictionary As Dictionary(Of String, String), objectCustomFieldsRawValuesDictionary As Dictionary(Of String, String), _
                                                   fieldName As String, fieldType As Enums.Designer.BaseFieldType, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, dateFormat As String, timeFormat As String, pattern As String, cultureName As String) As String
            Dim result As String = ""
            Dim value As String = ""
            If fieldType <> Enums.Designer.BaseFieldType.Date Then
                ' The lookup lower-cases the name, so the dictionaries must have been filled with
                ' lower-case keys. "InvoiceNo" and "invoiceno" hit the same entry.
                If Not objectCustomFieldsValuesDictionary.ContainsKey(fieldName.ToLower()) Then
                    result = ""
                Else
                    value = objectCustomFieldsValuesDictionary(fieldName.ToLower())
                    ' Only Integer, Decimal and Percent values are reformatted, using pattern and
                    ' cultureName. Any other non-date type is returned exactly as stored.
                    If fieldType = Enums.Designer.BaseFieldType.[Integer] OrElse fieldType = Enums.Designer.BaseFieldType.Decimal OrElse fieldType = Enums.Designer.BaseFieldType.Percent Then
                        result = FieldExtractor.GetNumericValueAsString(value, pattern, cultureName)
                    Else
                        result = value
                    End If
                End If
            Else
                ' Dates come from the raw dictionary because the display form cannot be parsed
                ' back into a number.
                If Not objectCustomFieldsRawValuesDictionary.ContainsKey(fieldName.ToLower()) Then
                    result = ""
                Else
                    value = objectCustomFieldsRawValuesDictionary(fieldName.ToLower())
                    Try
                        Try
                            ' Numbers at or below this threshold give an empty string instead of a
                            ' date.
                            Dim supressDateFrom = 3
                            'INFO: Komischerweise funktioniert bei diesen nummerischen Werten System.Convert.ToDouble in einem en-US oder engl-Szenario nur, wenn das Komma gegen den Punkt ausgetauscht wird
                            'das wiederum funktioniert auf deutsch falsch...
                            'deshalb diese bemerkenswerte TryParse mit Invariant
                            Dim valueDouble As Double
                            ' Commas are swapped for dots before parsing with the invariant
                            ' culture. For example, "12,5" becomes "12.5" and parses to 12.5. A
                            ' value that still does not parse is returned unchanged further down.
                            If Double.TryParse(value.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valueDouble) Then
                                ' For example, 2.5 returns "", while 4 or above goes on to date
                                ' formatting.
                                If valueDouble <= supressDateFrom Then
                                    result = String.Empty
                                    Return result
                                ElseIf valueDouble > 0 Then
                                    'Double ist ein OA-Datum, das gilt es entsprechend aufzubereiten
                                    If fieldName.ToLower() = "outlookSentReceivedDate".ToLower() Then
                                        ' The format string is built at run time. With dateFormat
                                        ' "dd.MM.yyyy" and timeFormat "HH:mm" it becomes
                                        ' "{0:dd.MM.yyyy HH:mm}". Because it is applied with
                                        ' InvariantCulture, month and day names do not follow
                                        ' cultureName.
                                        Dim str = "{0:" & dateFormat & " " & timeFormat & "}"
                                        ' The name check is case-insensitive here. This field
                                        ' keeps its time of day, so a fractional part of .75
                                        ' appears as 18:00 before the offset is added.
                                        result = String.Format(CultureInfo.InvariantCulture, str, GartaNiaDate.AddLocalOffsetHours(DateTime.FromOADate(valueDouble), localOffsetHoursSummer, localOffsetHoursWinter))
                                    Else
                                        Dim str = "{0:" & dateFormat & "}"
                                        ' For all other fields, .Date drops the time of day before
                                        ' the local offset is applied.
                                        result = String.Format(CultureInfo.InvariantCulture, str, GartaNiaDate.AddLocalOffsetHours(DateTime.FromOADate(valueDouble).Date, localOffsetHoursSummer, localOffsetHoursWinter))
                                    End If
                                    Return result
                                End If
                            Else
                                ' Raw text that is not numeric is passed through as it is, so
                                ' non-OA date strings still show up.
                                result = value
                                Return result
                            End If
                        Catch ex As Exception
                            result = value
                            Return result
                        End Try

                        result = String.Empty
                    Catch ex As Exception
                        result = String.Empty
                    End Try
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' Extracts one field's value from an item's custom-data XML. Returns "" when field or
        ''' customData is missing. Non-date fields are delegated to FieldExtractor, together with
        ''' the item's parts when the field is a picker. Date fields are parsed from the XML here.
        ''' </summary>
        Private Shared Function GetCustomFieldValue(customData As String, document As Model.Document, [file] As Model.File, field As GartaNia.Fundamentals.Model.MetaForms.Field, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, convertOADateToDate As Boolean,
                                                    dateFormat As String, timeFormat As String, databaseProvider As Provider, Optional showDisplayValue As Boolean = True, Optional pattern As String = "") As String
            If field Is Nothing Then
                Return String.Empty
            End If

            If String.IsNullOrEmpty(customData) Then
                Return String.Empty
            End If

            ' if we have a category, we have to examine the parts' names
            ' returns the name of the part
            Dim partsList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part) = Nothing

            ' Picker values are resolved against the item's parts, so the parts are loaded once
            ' and stored back on the item. Repeated calls for the same item therefore avoid
            ' further loads. The document is checked before the file.
            If Global.GartaNia.Fundamentals.Model.MetaForms.Field.IsKindOfPicker(field) Then
                ' get the parts
                If document IsNot Nothing Then
                    If Not document.PartsAreLoaded Then
                        document.Parts(False, False, False) = databaseProvider.Part.LoadByParent(document.Id, TableId.document, False, False)
                    End If

                    partsList = document.Parts(False, False, False)
                ElseIf [file] IsNot Nothing Then
                    If Not [file].PartsAreLoaded Then
                        [file].Parts(False) = databaseProvider.Part.LoadByParent([file].Id, TableId.file, False, False)
                    End If

                    partsList = [file].Parts(False)
                End If
            End If

            Dim val As String = String.Empty
            ' Non-date fields ignore the offsets, the date formats and convertOADateToDate.
            If field.Type <> Enums.Designer.BaseFieldType.Date Then
                val = FieldExtractor.GetCustomFieldValue(databaseProvider, customData, field, partsList, showDisplayValue, pattern)
            Else
                Dim xdoc As New XmlDocument()

                Try
                    ' Malformed XML raises here and is caught below, giving "".
                    xdoc.LoadXml(customData)
                    ' get the root node
                    Dim customdataNode As XmlNode = xdoc.GetElementsByTagName("customdata").Item(0)

                    ' GetElementsByTagName searches the whole tree, and the first element named
                    ' customdata is used.
                    If customdataNode IsNot Nothing Then
                        For Each fieldNode As XmlNode In customdataNode.ChildNodes
                            ' Child elements are matched to the field name case-insensitively. The
                            ' first match decides the result, because each of its branches
                            ' returns.
                            If fieldNode.Name.ToLower() = field.Name.ToLower() Then
                                'für Bug #712
                                Try
                                    'INFO: Komischerweise funktioniert bei diesen nummerischen Werten System.Convert.ToDouble in einem en-US oder engl-Szenario nur, wenn das Komma gegen den Punkt ausgetauscht wird
                                    'das wiederum funktioniert auf deutsch falsch...
                                    'deshalb diese bemerkenswerte TryParse mit Invariant
                                    Dim supressDateFrom = 3
                                    Dim valueDouble As Double
                                    ' This uses the same invariant parse, threshold and OA-date
                                    ' handling as the dictionary-based overload.
                                    If Double.TryParse(fieldNode.InnerText.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valueDouble) Then
                                        If valueDouble <= supressDateFrom Then
                                            Return String.Empty
                                        ElseIf valueDouble > 0 Then
                                            'Double ist ein OA-Datum, das gilt es entsprechend aufzubereiten
                                            If Not convertOADateToDate Then
                                                ' With convertOADateToDate False the stored number
                                                ' text is returned, so callers can sort or compare
                                                ' it numerically.
                                                Return fieldNode.InnerText
                                            Else
                                                ' Unlike the dictionary overload, this name test is
                                                ' case-sensitive, so a differently cased name gets
                                                ' the date-only format.
                                                If field.Name = "outlookSentReceivedDate" Then
                                                    Dim str = "{0:" & dateFormat & " " & timeFormat & "}"
                                                    Return String.Format(CultureInfo.InvariantCulture, str, GartaNiaDate.AddLocalOffsetHours(DateTime.FromOADate(valueDouble), localOffsetHoursSummer, localOffsetHoursWinter))
                                                Else
                                                    Dim str = "{0:" & dateFormat & "}"
                                                    Return String.Format(CultureInfo.InvariantCulture, str, GartaNiaDate.AddLocalOffsetHours(DateTime.FromOADate(valueDouble).Date, localOffsetHoursSummer, localOffsetHoursWinter))
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Non-numeric content is returned verbatim.
                                        Return fieldNode.InnerText
                                    End If

                                Catch ex As Exception
                                    Return fieldNode.InnerText
                                End Try

                            End If
                        Next
                    End If
                    ' This is reached when there is no customdata element or no child with the
                    ' field's name.
                    Return String.Empty
                Catch ex As Exception
                    Return String.Empty
                End Try

            End If

            Return val
        End Function

        ''' <summary>
        ''' Parses a date field from custom-data XML. It behaves like the private date path, but it
        ''' formats with DateTime.ToString(dateFormat), which follows the current thread culture. It
        ''' uses no time format and no summer/winter offsets.
        ''' </summary>
        Public Shared Function GetDateFieldValue(customData As String, field As GartaNia.Fundamentals.Model.MetaForms.Field, localOffsetHours As Integer, convertOADateToDate As Boolean, dateFormat As String, Optional showDisplayValue As Boolean = True, Optional pattern As String = "") As String
            If field Is Nothing Then
                Return String.Empty
            End If

            If String.IsNullOrEmpty(customData) Then
                Return String.Empty
            End If

            Dim resultVal As String = String.Empty
            Dim xdoc As New XmlDocument()

            Try
                ' Any XML or parsing failure outside the per-field try ends in "".
                xdoc.LoadXml(customData)
                ' get the root node
                Dim customdataNode As XmlNode = xdoc.GetElementsByTagName("customdata").Item(0)

                If customdataNode IsNot Nothing Then
                    For Each fieldNode As XmlNode In customdataNode.ChildNodes
                        ' The match is case-insensitive, and only the first matching child is
                        ' used.
                        If fieldNode.Name.ToLower() = field.Name.ToLower() Then
                            'für Bug #712
                            Try
                                'INFO: Komischerweise funktioniert bei diesen nummerischen Werten System.Convert.ToDouble in einem en-US oder engl-Szenario nur, wenn das Komma gegen den Punkt ausgetauscht wird
                                'das wiederum funktioniert auf deutsch falsch...
                                'deshalb diese bemerkenswerte TryParse mit Invariant
                                Dim supressDateFrom = 3
                                Dim valueDouble As Double
                                ' Example: "4,5" parses as 4.5, which is above the threshold and
                                ' becomes a date. "2" returns "".
                                If Double.TryParse(fieldNode.InnerText.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, valueDouble) Then
                                    If valueDouble <= supressDateFrom Then
                                        Return String.Empty
                                    ElseIf valueDouble > 0 Then
                                        'Double ist ein OA-Datum, das gilt es entsprechend aufzubereiten
                                        If Not convertOADateToDate Then
                                            Return fieldNode.InnerText
                                        Else
                                            ' FromOADate throws for numbers outside its supported
                                            ' range. The inner catch then returns the raw text
                                            ' instead.
                                            Dim newDate = DateTime.FromOADate(valueDouble)
                                            newDate = newDate.Date

                                            ' Only the date part is kept, so any time component in
                                            ' dateFormat renders as midnight.
                                            Return newDate.ToString(dateFormat)
                                        End If
                                    End If
                                Else
                                    Return fieldNode.InnerText
                                End If

                            Catch ex As Exception
                                Return fieldNode.InnerText
                            End Try

                        End If
                    Next
                End If

                ' Every path inside the try returns, so the final Return resultVal is never
                ' reached, and resultVal stays "".
                Return String.Empty
            Catch ex As Exception
                Return String.Empty
            End Try

            Return resultVal
        End Function

        ''' <summary>
        ''' Runs a search and optionally re-sorts the hits. Field lookups are wrapped in
        ''' StartUsingCache and StopUsingCache. The explorer view, when one is set, supplies the
        ''' visible columns, the sort criteria, the custom field types and the row count that
        ''' DoSearch uses.
        ''' </summary>
        Public Overrides Function PerformSearch(search As Model.Search, cultureName As String, documentIdString As String, fileIdString As String, fileFolderIdString As String, ouFolderIDString As String) As GartaNiaObjectList(Of HierarchyItem)
            ' StartUsingCache is paired with StopUsingCache just before the return.
            Global.GartaNia.Fundamentals.Model.MetaForms.Field.StartUsingCache()
            Dim onlyBuiltInFieldsPresent As Boolean = False
            Dim dictOfCustomFieldsAndTheirTypes As New Dictionary(Of String, Enums.Designer.BaseFieldType)
            Dim visibleColumns As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim sortCriteria As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
            Dim explorerViewRowCount As Integer = 0
            Dim systemFields As GartaNiaObjectList(Of Enums.Designer.BuiltInField) = Nothing
            Dim customFields As New GartaNiaObjectList(Of Model.MetaForms.Field)

            ' Without an explorer view, DoSearch receives empty lists, a row count of 0,
            ' onlyBuiltInFieldsPresent False and systemFields Nothing.
            If search.SearchPreferences.ExplorerViewId > 0 Then
                GetExplorerViewInformation(DatabaseProvider,
                                           search.SearchPreferences.ExplorerViewId,
                                           visibleColumns,
                                           sortCriteria,
                                           dictOfCustomFieldsAndTheirTypes,
                                           onlyBuiltInFieldsPresent,
                                           explorerViewRowCount,
                                           customFields,
                                           systemFields,
                                           False)
            End If

            ' The id strings are passed through unchanged and are not interpreted here.
            Dim foundNodes As GartaNiaObjectList(Of HierarchyItem) = DoSearch(search,
                            documentIdString,
                            fileIdString,
                            fileFolderIdString,
                            ouFolderIDString,
                            onlyBuiltInFieldsPresent,
                            dictOfCustomFieldsAndTheirTypes,
                            visibleColumns,
                            sortCriteria,
                            explorerViewRowCount,
                            customFields,
                            systemFields)

            ' Custom sorting happens only when the view supplied criteria and the search found
            ' hits. Otherwise DoSearch's order is kept.
            If search.Sorting = Enums.SearchSorting.Custom AndAlso sortCriteria IsNot Nothing AndAlso sortCriteria.Count > 0 AndAlso foundNodes.Count > 0 Then
                ' The first hit is kept in place. For example, with hits [A, C, B] sorted by name,
                ' A is taken out, [C, B] becomes [B, C], and the result is [A, B, C].
                Dim firstItem As HierarchyItem = foundNodes(0)
                foundNodes.RemoveAt(0)
                foundNodes.SortingType = SortingType
                foundNodes.Sort(sortCriteria, False, cultureName)
                ' The kept item goes back to index 0, so it stays first whatever the criteria.
                foundNodes.Insert(0, firstItem)
            End If
            ' This releases the field cache started at the top before the hits are handed back.
            Global.GartaNia.Fundamentals.Model.MetaForms.Field.StopUsingCache()
            Return foundNodes
        End Function

#End Region

    End Class

End Namespace
