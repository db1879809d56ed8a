' Builds the explorer-view cells for one hierarchy item (document, file, file folder or
' organizational-unit folder). It gathers the item's custom field values, turns each column's
' field names into formatted strings, lets each cloned column descriptor compose its value,
' evaluates cell-formatting rules for documents and files, and hands the results back to the item.
' CheckFieldTypes scans the same columns and reports whether only document-date fields and any
' picker fields are used. A database-backed loader reads documents shared to OneDrive through a
' stored procedure, maps each row onto a Document item and returns the list sorted by display
' name.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Setting
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits Providers.OrganizationHierachy


#Region " Public Methods "

        ''' <summary>
        ''' Fills the column responses of whichever item is passed. When several are given, the
        ''' first non-Nothing one in the order document, file, fileFolder, ouFolder receives the
        ''' results. If columns is Nothing or empty, nothing is computed and no response is
        ''' attached. Built-in fields are resolved for every kind of item. Custom fields and
        ''' formatting rules apply only when neither folder is passed.
        ''' </summary>
        Public Shared Sub FillCustomColumnsProperties(document As HierachyItems.Organization.Document,
                                                      file As HierachyItems.Organization.File,
                                                      fileFolder As HierachyItems.Organization.FileFolder,
                                                      ouFolder As HierachyItems.Organization.OrganizationalUnitFolder,
                                                      columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                                      fieldNameType As Dictionary(Of String, BaseFieldType),
                                                      onlyBuiltInFieldsPresent As Boolean,
                                                      dateFormat As String,
                                                      timeFormat As String,
                                                      explorerViewRowCount As Integer,
                                                      localOffsetHoursSummer As Integer,
                                                      localOffsetHoursWinter As Integer,
                                                      cultureName As String,
                                                      fieldExtractorCache As FieldExtractorCache,
                                                      databaseProvider As Provider,
                                                      metaFieldsCache As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field),
                                                      builtInFieldList As GartaNiaObjectList(Of BuiltInField),
                                                      Optional useExistingCustomData As Boolean = False)

            ' Filled from the database only when the extended searchable custom data setting is
            ' on; otherwise the lookup below falls back to ExtractByObjectId on first demand.
            Dim allCustomFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue)
            ' Reads the admin-level value of the setting by casting it to BooleanValue and
            ' indexing it with TypeSetting.AdminSetting.
            Dim loadCustomField As Boolean = DirectCast(Settings.AllSettings(SettingEnum.USE_EXTENDED_SEARCHABLE_CUSTOM_DATA).Value, BooleanValue)(TypeSetting.AdminSetting)
            Dim doc As GartaNia.Fundamentals.Model.Document = Nothing
            Dim f As GartaNia.Fundamentals.Model.File = Nothing

            If Not columns Is Nothing AndAlso columns.Count > 0 Then

                ' Both dictionaries are keyed by the lower-cased field name. The first holds the
                ' value used for display; the second holds the raw stored value, which is also
                ' what the condition evaluators receive.
                Dim customFieldsSummary As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim customFieldsRawValueSummary As Dictionary(Of String, String) = New Dictionary(Of String, String)

                Dim customDataString As String
                Dim customFieldId As Integer
                ' Set once custom values have been loaded by either path, so ExtractByObjectId
                ' runs at most once per call; later misses only add empty placeholders.
                Dim dataReadFromCustomDataAlreadyExecuted As Boolean = False

                Dim fieldExtractor As FieldExtractor
                Dim currentDocumentRuleConditionEvaluator As GartaNia.Fundamentals.Model.Explorers.ConditionEvaluator = Nothing
                Dim currentFileRuleConditionEvaluator As GartaNia.Fundamentals.Model.Explorers.ConditionEvaluator = Nothing

                ' True when a file folder is passed; together with isOUFolder it decides whether
                ' custom data and rules are processed at all.
                Dim isFieldFolder As Boolean = Not fileFolder Is Nothing
                Dim isOUFolder As Boolean = Not ouFolder Is Nothing

                Dim columnDesriptorList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
                Dim columnsResponse As GartaNiaDictionary(Of Integer, String) = New GartaNiaDictionary(Of Integer, String)()
                Dim applyCellFormattingRuleToColumnResponse As GartaNiaObjectList(Of Integer) = New GartaNiaObjectList(Of Integer)
                Dim applyColumnRuleDescriptorToColumnCollection As GartaNiaDictionary(Of Integer, String) = New GartaNiaDictionary(Of Integer, String)

                ' Together with customFieldId, identifies the record whose custom values are
                ' extracted lazily further down.
                Dim customFieldTableId As TableId = Nothing

                ' Only documents and files carry custom data; folders get built-in field values
                ' only.
                If Not isFieldFolder AndAlso Not isOUFolder Then
                    'Read CustomData column if document or file

                    If Not document Is Nothing Then
                        customFieldId = document.Id
                        customFieldTableId = TableId.Documents
                        doc = document.ConvertToDocument()

                        If loadCustomField Then
                            allCustomFields = Global.GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.LoadByObjectId(databaseProvider, document.Id,
                                                                                             TableId.Documents)
                        End If

                        ' With no stored rows (or the setting off), the flag stays False, so the
                        ' first custom-field lookup in the column loop triggers an extraction
                        ' instead.
                        If Not allCustomFields Is Nothing AndAlso allCustomFields.Count > 0 Then
                            For Each cf In allCustomFields

                                ' Keys are lower-cased, so "Client" and "CLIENT" collide and only
                                ' the first value is kept; the same holds for the raw-value
                                ' dictionary.
                                If Not customFieldsSummary.ContainsKey(cf.FieldName.ToLower()) Then
                                    customFieldsSummary.Add(cf.FieldName.ToLower(), cf.Value)
                                End If

                                If Not customFieldsRawValueSummary.ContainsKey(cf.FieldName.ToLower()) Then
                                    customFieldsRawValueSummary.Add(cf.FieldName.ToLower(), cf.RawValue)
                                End If

                            Next

                            dataReadFromCustomDataAlreadyExecuted = True
                        End If

                        ' Kept so ExtractByObjectId can parse the item's own custom data text when
                        ' useExistingCustomData is True.
                        customDataString = document.CustomData

                    ElseIf Not file Is Nothing Then

                        ' Same loading steps as for a document, but keyed on the file record and
                        ' its TableId.Files entries.
                        customFieldId = file.Id

                        customFieldTableId = TableId.Files

                        f = file.ConvertToFile()

                        If loadCustomField Then
                            allCustomFields = Global.GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.LoadByObjectId(databaseProvider, file.Id, TableId.Files)
                        End If

                        If Not allCustomFields Is Nothing AndAlso allCustomFields.Count > 0 Then
                            For Each cf In allCustomFields

                                If Not customFieldsSummary.ContainsKey(cf.FieldName.ToLower()) Then
                                    customFieldsSummary.Add(cf.FieldName.ToLower, cf.Value)
                                End If

                                If Not customFieldsRawValueSummary.ContainsKey(cf.FieldName.ToLower()) Then
                                    customFieldsRawValueSummary.Add(cf.FieldName.ToLower(), cf.RawValue)
                                End If

                            Next

                            dataReadFromCustomDataAlreadyExecuted = True
                        End If

                        customDataString = file.CustomData

                    End If


                    ' Condition evaluators are prepared only when at least one column has Type
                    ' "Field"; otherwise no rule can match below.
                    If columns.Where(Function(x) x.Type = "Field").Count > 0 Then

                        Dim builtInFieldTypes As List(Of GartaniaBuiltInField) = New List(Of GartaniaBuiltInField)

                        ' A supplied built-in field list is converted to GartaniaBuiltInField
                        ' values, and conversions that are not greater than zero are dropped. With
                        ' no list, the full system field list from ExplorerCellFormattingRule is
                        ' used instead.
                        If Not builtInFieldList Is Nothing AndAlso builtInFieldList.Count > 0 Then
                            For Each builtInfield As BuiltInField In builtInFieldList

                                Dim msBuiltInField As GartaniaBuiltInField = Converting.BuilInFieldToMsPropertyField(builtInfield)

                                If msBuiltInField > 0 Then
                                    builtInFieldTypes.Add(msBuiltInField)
                                End If
                            Next
                        Else
                            builtInFieldTypes = Global.GartaNia.Fundamentals.Model.Explorers.ExplorerCellFormattingRule.GetAvailabelSystemFieldList()
                        End If

                        ' Creates an evaluator for the document with its converted model object,
                        ' time offsets and the raw-value dictionary, or refreshes an existing one
                        ' with the same data. The file branches below do the same for a file.
                        If Not document Is Nothing AndAlso currentDocumentRuleConditionEvaluator Is Nothing Then
                            currentDocumentRuleConditionEvaluator = GartaNia.Fundamentals.Model.Explorers.ConditionEvaluator.Create(databaseProvider, doc,
                                                                                localOffsetHoursSummer, localOffsetHoursWinter,
                                                                                fieldExtractor, builtInFieldTypes, Global.GartaNia.Fundamentals.Model.Explorers.ExplorerCellFormattingRule.GetAvailabelBaseFieldTypeList, customFieldsRawValueSummary)
                        ElseIf Not document Is Nothing AndAlso Not currentDocumentRuleConditionEvaluator Is Nothing Then
                            currentDocumentRuleConditionEvaluator.UpdateConditionEvaluatorObjectInfo(
                                doc, localOffsetHoursSummer, localOffsetHoursWinter, fieldExtractor, customFieldsRawValueSummary)
                        ElseIf Not file Is Nothing AndAlso currentFileRuleConditionEvaluator Is Nothing Then
                            currentFileRuleConditionEvaluator = GartaNia.Fundamentals.Model.Explorers.ConditionEvaluator.Create(databaseProvider, f,
                                                                                localOffsetHoursSummer, localOffsetHoursWinter,
                                                                                fieldExtractor, builtInFieldTypes, Global.GartaNia.Fundamentals.Model.Explorers.ExplorerCellFormattingRule.GetAvailabelBaseFieldTypeList, customFieldsRawValueSummary)
                        ElseIf Not file Is Nothing AndAlso Not currentFileRuleConditionEvaluator Is Nothing Then
                            currentFileRuleConditionEvaluator.UpdateConditionEvaluatorObjectInfo(
                                f, localOffsetHoursSummer, localOffsetHoursWinter, fieldExtractor, customFieldsRawValueSummary)
                        End If

                    End If

                End If

                ' Each column is cloned so the shared descriptors in columns are not altered by
                ' SetValue or by removing rules.
                For Each columndescriptor In columns
                    Dim newColumndescriptor As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor =
                        columndescriptor.Clone(False)
                    ' Maps each field name, with its original casing, to its formatted text;
                    ' SetValue later fills the column pattern from it.
                    Dim columnPartsResponse As Dictionary(Of String, String) = New Dictionary(Of String, String)

                    ' Field names missing from fieldNameType produce no part at all, not even an
                    ' empty one.
                    For Each stroka In newColumndescriptor.Fields
                        If fieldNameType.ContainsKey(stroka.ToLower()) Then
                            Dim type = fieldNameType(stroka.ToLower())
                            Dim stringPartResponse As String = String.Empty

                            ' Built-in fields are read by GetSystemFieldValue for any item kind,
                            ' with customFieldsSummary passed along.
                            If type = BaseFieldType.BuiltInField Then

                                stringPartResponse = GetSystemFieldValue(
                                    Global.GartaNia.Fundamentals.Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(stroka),
                                    document, file, fileFolder, ouFolder, localOffsetHoursSummer, localOffsetHoursWinter,
                                    dateFormat, timeFormat, databaseProvider, customFieldsSummary)

                                ' DocumentPublished and FileFolderLastModified arrive as OLE
                                ' Automation date numbers in text form. VB converts the text to
                                ' Double using the current culture, and the result is rendered as
                                ' date and time joined by one space. For example, dateFormat
                                ' "dd.MM.yyyy" with timeFormat "HH:mm" gives text shaped like
                                ' "dd.MM.yyyy HH:mm".
                                If stroka.ToLower.Equals(BuiltInField.DocumentPublished.ToString().ToLower()) AndAlso Not String.IsNullOrEmpty(stringPartResponse) Then
                                    Dim _value As DateTime = DateTime.FromOADate(stringPartResponse)
                                    stringPartResponse = _value.ToString(dateFormat) + " " + _value.ToString(timeFormat)
                                End If
                                If stroka.ToLower.Equals(BuiltInField.FileFolderLastModified.ToString().ToLower()) AndAlso Not String.IsNullOrEmpty(stringPartResponse) Then
                                    Dim _value As DateTime = DateTime.FromOADate(stringPartResponse)
                                    stringPartResponse = _value.ToString(dateFormat) + " " + _value.ToString(timeFormat)
                                End If


                            ElseIf Not isFieldFolder AndAlso Not isOUFolder Then

                                ' Any exception while loading or formatting leaves this part as an
                                ' empty string, and the loop continues with the next field.
                                Try
                                    If Not customFieldsSummary.ContainsKey(stroka.ToLower) Then

                                        ' On the first miss, all custom values are extracted in
                                        ' one call. It passes the stored custom data text only
                                        ' when useExistingCustomData is True, and String.Empty
                                        ' otherwise.
                                        If Not dataReadFromCustomDataAlreadyExecuted Then

                                            Dim customFieldsFromData As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue) = Global.GartaNia.Fundamentals.Model.Explorers.ObjectCustomFieldValue.ExtractByObjectId(databaseProvider, customFieldId, customFieldTableId, loadCustomField, If(useExistingCustomData = True, customDataString, String.Empty))
                                            dataReadFromCustomDataAlreadyExecuted = True

                                            If Not customFieldsFromData Is Nothing Then
                                                For Each customField In customFieldsFromData

                                                    ' Extracted values overwrite entries already
                                                    ' collected from LoadByObjectId, so the extraction
                                                    ' wins when both sources name the same field.
                                                    If customFieldsSummary.ContainsKey(customField.FieldName.ToLower()) Then
                                                        customFieldsSummary(customField.FieldName.ToLower()) = customField.Value
                                                    Else
                                                        customFieldsSummary.Add(customField.FieldName.ToLower(), customField.Value)
                                                    End If


                                                    If customFieldsRawValueSummary.ContainsKey(customField.FieldName.ToLower()) Then
                                                        customFieldsRawValueSummary(customField.FieldName.ToLower()) = customField.RawValue
                                                    Else
                                                        customFieldsRawValueSummary.Add(customField.FieldName.ToLower(), customField.RawValue)
                                                    End If

                                                Next
                                            End If

                                        Else
                                            ' Once values are loaded, a field that is still absent
                                            ' gets an empty placeholder, so GetCustomFieldValue
                                            ' finds a key and later columns do not repeat the
                                            ' lookup.
                                            If Not customFieldsSummary.ContainsKey(stroka.ToLower) Then
                                                customFieldsSummary.Add(stroka.ToLower, String.Empty)

                                            End If
                                            If Not customFieldsRawValueSummary.ContainsKey(stroka.ToLower) Then
                                                customFieldsRawValueSummary.Add(stroka.ToLower(), String.Empty)

                                            End If
                                        End If

                                    End If

                                    ' Formats the value according to the field's BaseFieldType,
                                    ' using the time offsets, date and time formats, the column's
                                    ' numeric pattern and the culture.
                                    stringPartResponse = GetCustomFieldValue(customFieldsSummary, customFieldsRawValueSummary, stroka, type, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat, newColumndescriptor.NumericPattern, cultureName)
                                Catch ex As Exception

                                End Try


                            End If

                            ' Keys keep the original casing, so "Title" and "title" in one column
                            ' become two entries. An exact repeat keeps its first value.
                            If Not columnPartsResponse.ContainsKey(stroka) Then
                                columnPartsResponse.Add(stroka, stringPartResponse)
                            End If

                        End If

                    Next
                    ' For email folders, a column that resolved exactly two parts drops the fields
                    ' listed in EmailFolder_FieldToIgnoreWithoutValue. Removing a name that is not
                    ' present does nothing. If both parts were such fields, the count falls to 0
                    ' and the pattern is cleared, so the cell shows nothing.
                    If Not fileFolder Is Nothing _
                        AndAlso fileFolder.FolderType = Model.FileFolder.FolderTypes.Email AndAlso columnPartsResponse.Count = 2 Then
                        For Each item In EmailFolder_FieldToIgnoreWithoutValue
                            columnPartsResponse.Remove(item)
                        Next

                        If columnPartsResponse.Count = 0 Then
                            newColumndescriptor.ValuePattern = ""

                        End If
                    End If
                    ' The descriptor builds its Value from the parts; the row count and provider
                    ' are passed through to it.
                    newColumndescriptor.SetValue(columnPartsResponse, explorerViewRowCount, databaseProvider)

                    ' Rules are evaluated in list order against the current item's evaluator. The
                    ' first rule whose condition holds is marked applied and the loop stops, so
                    ' earlier rules take precedence.
                    If Not isFieldFolder AndAlso Not isOUFolder AndAlso Not newColumndescriptor(True) Is Nothing AndAlso newColumndescriptor(True).Count > 0 Then

                        For Each rule In newColumndescriptor(True)

                            Dim ruleIsApplied As Boolean = False

                            If Not document Is Nothing AndAlso Not currentDocumentRuleConditionEvaluator Is Nothing Then
                                If Not fieldExtractor Is Nothing Then
                                    ' Display values are switched off on the extractor, and the
                                    ' meta field cache is assigned to the evaluator, before every
                                    ' check.
                                    fieldExtractor.ShowDisplayValue = False
                                End If
                                currentDocumentRuleConditionEvaluator.Fields = metaFieldsCache
                                ruleIsApplied = currentDocumentRuleConditionEvaluator.CheckCondition(databaseProvider, rule.Code, Nothing)
                            ElseIf Not file Is Nothing AndAlso Not currentFileRuleConditionEvaluator Is Nothing Then
                                If Not fieldExtractor Is Nothing Then
                                    fieldExtractor.ShowDisplayValue = False
                                End If
                                currentFileRuleConditionEvaluator.Fields = metaFieldsCache
                                ruleIsApplied = currentFileRuleConditionEvaluator.CheckCondition(databaseProvider, rule.Code, Nothing)
                            End If

                            If ruleIsApplied Then
                                rule.IsApplied = True
                                applyCellFormattingRuleToColumnResponse.Add(rule.ExplorerCellFormattingRuleId)
                                ' Records the applied colors under the rule's ParentId as
                                ' "#font|#back" in hex RGB. For example, font 255,0,0 and back
                                ' 255,255,255 give "#FF0000|#FFFFFF".
                                applyColumnRuleDescriptorToColumnCollection.Add(rule.ParentId,
                                                                                $"#{rule.FontColor.R:X2}{rule.FontColor.G:X2}{rule.FontColor.B:X2}|#{rule.BackColor.R:X2}{rule.BackColor.G:X2}{rule.BackColor.B:X2}")
                                Exit For
                            End If

                        Next

                        ' Walks backwards so that RemoveAt does not shift entries not yet visited;
                        ' only rules marked IsApplied remain on the clone.
                        For i = newColumndescriptor(True).Count - 1 To 0 Step -1
                            If Not newColumndescriptor(False)(i).IsApplied Then
                                newColumndescriptor(False).RemoveAt(i)
                            End If
                        Next
                    End If
                    columnDesriptorList.Add(newColumndescriptor)
                    ' Keyed by the descriptor id, holding the composed cell text for this item.
                    columnsResponse.Add(newColumndescriptor.ExplorerColumnDescriptorId, newColumndescriptor.Value)
                Next

                ' Hands the three responses to the item; the branch order matches the precedence
                ' used throughout the method.
                If Not document Is Nothing Then
                    document.AddExplorerColumnDescriptorResponse(columnsResponse)
                    document.AddExplorerCellFormattingRuleResponse(applyCellFormattingRuleToColumnResponse)
                    document.AddExplorerColumnRuleDescriptorResponse(applyColumnRuleDescriptorToColumnCollection)
                ElseIf Not file Is Nothing Then
                    file.AddExplorerColumnDescriptorResponse(columnsResponse)
                    file.AddExplorerCellFormattingRuleResponse(applyCellFormattingRuleToColumnResponse)
                    file.AddExplorerColumnRuleDescriptorResponse(applyColumnRuleDescriptorToColumnCollection)
                ElseIf Not fileFolder Is Nothing Then
                    fileFolder.AddExplorerColumnDescriptorResponse(columnsResponse)
                    fileFolder.AddExplorerCellFormattingRuleResponse(applyCellFormattingRuleToColumnResponse)
                    fileFolder.AddExplorerColumnRuleDescriptorResponse(applyColumnRuleDescriptorToColumnCollection)
                ElseIf Not ouFolder Is Nothing Then
                    ouFolder.AddExplorerColumnDescriptorResponse(columnsResponse)
                    ouFolder.AddExplorerCellFormattingRuleResponse(applyCellFormattingRuleToColumnResponse)
                    ouFolder.AddExplorerColumnRuleDescriptorResponse(applyColumnRuleDescriptorToColumnCollection)
                End If


            End If

        End Sub

        ''' <summary>
        ''' Reports through two ByRef flags. onlyDateFieldsPresent starts True and turns False on
        ''' any known field whose type is not DocumentDate. pickersPresent turns True on any picker
        ''' type. With no columns or no known field names, the results are True and False. For
        ''' example, a DocumentDate field plus one picker field gives False and True.
        ''' </summary>
        Public Shared Sub CheckFieldTypes(columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor),
                                          fieldNameType As Dictionary(Of String, BaseFieldType),
                                          ByRef onlyDateFieldsPresent As Boolean,
                                          ByRef pickersPresent As Boolean)

            onlyDateFieldsPresent = True
            pickersPresent = False

            If Not columns Is Nothing AndAlso columns.Count > 0 Then

                For Each column In columns

                    If Not column.Fields Is Nothing AndAlso column.Fields.Count > 0 Then

                        For Each fieldName In column.Fields

                            ' Names are matched lower-cased, the same way as in
                            ' FillCustomColumnsProperties; unknown names affect neither flag.
                            If fieldNameType.ContainsKey(fieldName.ToLower()) Then

                                Dim fieldType As BaseFieldType = fieldNameType(fieldName.ToLower())

                                If Not fieldType = BaseFieldType.DocumentDate Then
                                    onlyDateFieldsPresent = False
                                End If

                                If Global.GartaNia.Fundamentals.Model.MetaForms.Field.IsKindOfPicker(fieldType) Then
                                    pickersPresent = True
                                End If

                            End If

                        Next

                    End If

                Next

            End If

        End Sub

#End Region


#Region " Debug_CatchDifferentYesOrJa "

#If DEBUG Then

        ''' <summary>
        ''' Compiled only in DEBUG builds, because it sits inside the #If DEBUG block.
        ''' </summary>
        Private Sub Debug_CatchDifferentYesOrJa(oUItemList As GartaNiaObjectList(Of HierachyItems.HierarchyItem), columnDescriptorIdList As List(Of Integer))


        End Sub

#End If

#End Region

        ''' <summary>
        ''' Runs the stored procedure for the current user and maps each row to a Document item. The
        ''' list is sorted ascending by DisplayName before it is returned.
        ''' </summary>
        Public Overrides Function LoadSharedToOneDriveDocuments(dateFormat As String, timeFormat As String, localOffsetHours As Integer, cultureName As String) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim _result As GartaNiaObjectList(Of HierachyItems.HierarchyItem) =
                New GartaNiaObjectList(Of HierachyItems.HierarchyItem)
            Dim dr As OrganizationHierachy_LoadSharedToOneDriveDocuments = Nothing
            Try
                ' If opening the reader throws, dr stays Nothing and the Finally block skips
                ' Close.
                dr = New OrganizationHierachy_LoadSharedToOneDriveDocuments(Me.OrganizationHierachy_LoadSharedToOneDriveDocuments_DR())

                While dr.Read()
                    Dim item = New GartaNia.Fundamentals.Model.HierachyItems.Organization.Document(Me.DatabaseProvider)
                    FillProperties(item, dr)
                    _result.Add(item)
                End While
            Finally
                If Not dr Is Nothing Then
                    ' Closing the reader also closes its connection, because it was opened with
                    ' CommandBehavior.CloseConnection.
                    dr.Close()
                End If
            End Try

            _result.Sort("DisplayName", ListSortDirection.Ascending)
            Return _result
        End Function

        ''' <summary>
        ''' Copies one reader row onto a Document. Four user lookups run per row, for the
        ''' checked-out, created-by, last-edited-by and published-by users.
        ''' </summary>
        Private Overloads Sub FillProperties(item As GartaNia.Fundamentals.Model.HierachyItems.Organization.Document, dr As OrganizationHierachy_LoadSharedToOneDriveDocuments)

            With item

                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = dr.NodeType
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                ' Only here is the whole UserInformation kept. The other lookups also pass the
                ' row's stored name and keep only DisplayName.
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                ' Description takes priority; Summary is used only when Description is Nothing or
                ' empty.
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If

                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                ' Builds "major.minor", so major 2 and minor 5 give "2.5".
                .Version = dr.MajorVersion.ToString + "." + dr.MinorVersion.ToString
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .ImageSize = dr.ImageSize
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .HasNotes = dr.HasNotes
                .DocumentTypeId = dr.DocumentTypeId
                .TasksCount = dr.TasksCount
                .FileStatusId = dr.FileStatus
                ' Defaults to Document; switched to MergeSourceTemplate only when the row's type
                ' is MergeSourceTemplate and the parent is itself a Document.
                .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
                .MailListId = dr.MailListId
                .CheckOutDate = dr.CheckOutDate
                .DocumentType = dr.Type
                If dr.Type = Global.GartaNia.Fundamentals.Enums.DocumentType.MergeSourceTemplate AndAlso .ParentType = NodeType.Document Then
                    .DocumentUsageType = HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
                End If

                .StatusId = dr.Status
                .Status = dr.StatusName
                .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                .Description = dr.Description
                .OutlookItemKind = dr.OutlookItemKind

                .HasShortcut = dr.HasShortcut
                .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .TemplateVersion = dr.TemplateVersion
                .DocumentIsBeingEditedNow = dr.DocumentIsBeingEditedNow
                .Discussed = dr.Discussed
                .Length = dr.Length
                .IdentityValue = dr.IdentityValue
                .IdentityType = dr.IdentityType
                .DocumentProjectNumber = dr.DocumentProjectNumber
                .DocumentProjectTitle = dr.DocumentProjectTitle
                .ArchivingAction = dr.ArchivingAction
                .LetterMailingListId = dr.LetterMailingListId
                .PublicAccess = dr.PublicAccess
                .ShowIconInGreyTone = dr.ShowIconInGreyTone
                .ShowDocumentAsConfidential = dr.ShowConfidentialIcon
                .PACReferenceId = dr.PACReferenceiId
                .AgendaItemId = dr.AgendaItemId
                .UseAsSource = dr.UseAsSource
                .DocumentDirection = dr.DocumentDirection
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
                .IsInProcessSigning = dr.IsInProcessSigning
                .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
                .CertifiedBySigning = dr.CertifiedBySigning
                .DateTaken = dr.DateTaken
                .OneDriveId = dr.OneDriveId
                .OneDrivePublishDate = dr.OneDrivePublishDate
                .ETag = dr.ETag
                ' VB strings have no escape sequences, so "\\" here is two real backslashes. A
                ' location like "Org\\Docs" becomes "Org\Docs".
                .Path = dr.GartaNiaLocation.Replace("\\", "\")

            End With
        End Sub

        ''' <summary>
        ''' Passes the current user's id to the stored procedure. On success, the caller owns the
        ''' returned reader and must close it to release the connection. If opening or executing
        ''' fails, the command and connection are disposed here and the exception is rethrown.
        ''' </summary>
        Private Function OrganizationHierachy_LoadSharedToOneDriveDocuments_DR() As SqlDataReader
            Dim connection As SqlConnection = New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand("OrganizationHierachy_LoadSharedToOneDriveDocuments", connection)
            command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure
            Try
                connection.Open()
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                command.Dispose()
                connection.Dispose()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' This provider always throws NotImplementedException from ApplyProperties.
        ''' </summary>
        Public Overrides Function ApplyProperties(id As Integer, tableId As Enums.TableId, applyPropertiesAction As String) As String
            Throw New NotImplementedException("Database provider should not call ApplyProperties")
        End Function

        Partial Private Class LoadDailyMailAttachments
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase


            ''' <summary>
            ''' Hands the reader to StoredProcedureWrapperBase.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field is an Integer named after a column of the result set the wrapper reads.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Title As Integer
            Private _CheckOutTo As Integer
            Private _Extension As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Summary As Integer
            Private _FileId As Integer
            Private _Number As Integer
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _IsOffline As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _ImageSize As Integer
            Private _Deleted As Integer
            Private _DeletedRefNodeId As Integer
            Private _DeletedNodeType As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _ReadOnlyExtension As Integer
            Private _TypeName As Integer
            Private _HasNotes As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _DocumentTypeId As Integer
            Private _IsEncripted As Integer
            Private _EncriptContractName As Integer
            Private _TasksCount As Integer
            Private _FullOffline As Integer
            Private _FileStatus As Integer
            Private _Description As Integer
            Private _MailListId As Integer
            Private _CheckOutDate As Integer
            Private _FileSize As Integer
            Private _Type As Integer
            Private _Status As Integer
            Private _StatusName As Integer
            Private _DocumentIsUsedAsLetterMergeSource As Integer
            Private _OutlookItemKind As Integer
            Private _HasShortcut As Integer
            Private _TemplateId As Integer
            Private _PathToSlideShow As Integer
            Private _IsPublishedOnExternalSite As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _TemplateVersion As Integer
            Private _DocumentIsBeingEditedNow As Integer
            Private _Length As Integer
            Private _IdentityValue As Integer
            Private _Confidential As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer
        End Class

    End Class

End Namespace
