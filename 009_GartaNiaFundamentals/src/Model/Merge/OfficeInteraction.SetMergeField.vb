' Resolves merge field values from the part lists held by the current document, file, parent file
' or contact, and writes each result into the MergeFieldData it was given. SetMergeFieldList and
' SetMergeField send plain fields to the built-in filler and designer picker fields to
' FillPickerMergeField. FillPickerMergeField picks a part list by source type and hands it to
' GetPartValue. GetPartValue and GetAddressFormatType both use GetPartListFull to find and sort
' the parts for a field, then select one by the 1-based PartIndex, which is read only after
' ParsePicker has run in the value paths. SetMergeCPFieldForWorkflow repeats the lookup and fill
' inline, always through the substitution lookup and without catching exceptions, while the
' Document, ModelFile, ModelParentFile and Contact members are only read here.
Imports System.IO
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.StringHelper
Imports GartaNia.Fundamentals.Model.Merge

Namespace Model.Merge
    Partial Public Class OfficeInteraction
        Inherits OfficeInteractionBase

#Region "Private Methods"

        ''' <summary>
        ''' Returns the parts matching the field name, sorted, or Nothing when none match. The name
        ''' is lowercased before the dictionary lookup, so a key stored with capitals is never found
        ''' directly. When the dictionary is empty or lacks the key, GetSubstitutionPartList
        ''' supplies the list instead. The list that the lookup produced is the one sorted and
        ''' returned.
        ''' </summary>
        Private Function GetPartListFull(mergeFieldData As MergeFieldData, parts As GartaNiaObjectList(Of Part.Part), sourceType As SourceType) As GartaNiaObjectList(Of Part.Part)

            ' Stays Nothing until the first part is seen, then holds the single table id shared by
            ' all parts, or 99 once two parts differ.
            Dim partTableId As TableId? = Nothing

            Dim partDictionary = GetPartDictionary(parts)
            Dim part As GartaNiaObjectList(Of Part.Part)
            Dim substitutionParts As New GartaNiaObjectList(Of String)

            If partDictionary.Count = 0 OrElse (Not partDictionary.ContainsKey(mergeFieldData.FieldName.ToLower)) Then
                part = GetSubstitutionPartList(mergeFieldData.FieldName, partDictionary, sourceType, substitutionParts)
            Else
                part = partDictionary(mergeFieldData.FieldName.ToLower)
            End If

            If part Is Nothing OrElse part.Count = 0 Then
                Return Nothing
            End If


            ' Scans the table ids and stops at the first mismatch. Example: parts from table 23,
            ' table 23 and a third table give 99 at the third item, so the list falls to the Order
            ' sort; three parts all from table 23 keep 23 and sort by PartId.
            For Each item In part
                If partTableId Is Nothing Then
                    partTableId = CType(item.PartTableId, TableId)
                Else
                    Dim tableId = CInt(partTableId)
                    Dim itemTableId = CInt(item.PartTableId)
                    If tableId <> itemTableId Then
                        partTableId = CType(99, TableId)
                        Exit For
                    End If
                End If
            Next

            ' Only a list whose parts all come from table id 23 sorts by PartId; every other list,
            ' mixed lists marked 99 included, sorts by Order.
            If partTableId = 23 Then
                part.Sort("PartId", ListSortDirection.Ascending)
            Else
                part.Sort("Order", ListSortDirection.Ascending)
            End If

            Return part


        End Function

        ''' <summary>
        ''' Fills mergeFieldData from the selected part, or for group fields from all matched parts,
        ''' and returns whether a value was set. It returns False for an empty list, a name with
        ''' fewer than two dot-separated segments, no matching parts, an index past the end, or any
        ''' exception.
        ''' </summary>
        Private Function GetPartValue(mergeFieldData As MergeFieldData, parts As GartaNiaObjectList(Of Part.Part), sourceType As SourceType) As Boolean

            If parts Is Nothing OrElse parts.Count = 0 Then Return False
            If mergeFieldData.NameDotSeparatedList.Length <= 1 Then Return False
            Dim result = False

            Try
                Dim part = GetPartListFull(mergeFieldData, parts, sourceType)
                If part Is Nothing OrElse part.Count = 0 Then Return False
                ' ParsePicker gets the full list passed in, not the filtered one, and runs before
                ' PartIndex, PartType and PartFieldName are read below; SetMergeCPFieldForWorkflow
                ' passes the filtered list instead.
                mergeFieldData.ParsePicker(parts)
                ' PartIndex is 1-based: with three parts, index 3 selects item 2 and index 4
                ' returns False here.
                If part.Count < mergeFieldData.PartIndex Then Return False

                ' The contact merge property is changed only when PartFieldName names a defined
                ' enum member; otherwise it is left as it was.
                If [Enum].IsDefined(GetType(ContactMergeProperty), mergeFieldData.PartFieldName) Then
                    mergeFieldData.SetContactMergeProperty([Enum].Parse(GetType(ContactMergeProperty), mergeFieldData.PartFieldName))
                End If
                ' Set before the branch so that every path that finishes without returning False
                ' reports success, including paths that end by writing an empty value.
                result = True

                Select Case mergeFieldData.PartType
                    ' Group fields ignore PartIndex and join the display names of every matched
                    ' part, so two groups named A and B give "A, B".
                    Case TableId.Group
                        Dim strSeparator = ", "
                        Dim strGroupName = String.Join(strSeparator, part.Select(Function(p) p.DisplayName).ToArray)
                        mergeFieldData.SetValue(strGroupName, MergeValueType.Simple)
                    Case Else
                        ' For the other part types, the selected part decides the value; a Nothing
                        ' entry returns False.
                        Dim oPart = part.Item(mergeFieldData.PartIndex - 1)
                        If oPart Is Nothing Then Return False

                        ' For any part type except User, contact merge property values 9 and 10
                        ' are filled as addresses and return True at once. A part carrying its own
                        ' address format uses the part-defined filler; otherwise 9 goes to the
                        ' primary address filler and 10 to the other address filler.
                        If mergeFieldData.PartType <> TableId.User AndAlso mergeFieldData.ContactMergeProperty = 9 Then
                            If oPart.AddressFormatType <> AddressFormatType.None Then
                                FillDefinedOnPartFromContact(mergeFieldData, oPart)
                            Else
                                FillPrimaryAddressFromContact(mergeFieldData, oPart)
                            End If
                            Return True
                        ElseIf mergeFieldData.PartType <> TableId.User AndAlso mergeFieldData.ContactMergeProperty = 10 Then
                            If oPart.AddressFormatType <> AddressFormatType.None Then
                                FillDefinedOnPartFromContact(mergeFieldData, oPart)
                            Else
                                FillOtherAddressFromContact(mergeFieldData, oPart)
                            End If
                            Return True
                        End If

                        ' AndAlso binds tighter than OrElse, so this reads Company, or Private
                        ' with a company part; a Private field on a person part falls to the next
                        ' branch.
                        If mergeFieldData.PartType = TableId.Company OrElse mergeFieldData.PartType = TableId.[Private] AndAlso oPart.PartTableId = TableId.Company Then
                            ' The part's default member is read with True and cast to Company;
                            ' built-in properties go through the property filler, anything else
                            ' through the custom filler that also receives the part.
                            Dim company = CType(CType(oPart, CompanyPart)(True), Company)
                            If mergeFieldData.IsContactMergeProperty Then
                                FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Company, Nothing)
                            Else
                                FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                            End If
                            If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                        ElseIf mergeFieldData.PartType = TableId.Person OrElse mergeFieldData.PartType = TableId.Private AndAlso oPart.PartTableId = TableId.Person Then
                            Dim person = CType(oPart, PersonPart)(True)
                            If mergeFieldData.IsContactMergeProperty Then
                                FillBuiltInMergeFieldDataFromPart(mergeFieldData, person)
                            Else
                                FillCustomMergeFieldDataFromPart(mergeFieldData, person, oPart)
                            End If
                            If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                        ElseIf mergeFieldData.PartType = TableId.Contact Then
                            If oPart.PartTableId = TableId.Person Then
                                Dim company = CType(oPart, PersonPart).PrimaryCompany
                                If mergeFieldData.IsContactMergeProperty Then
                                    Dim person = CType(oPart, PersonPart)(True)
                                    If person IsNot Nothing Then
                                        FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Person, person)
                                    End If
                                Else
                                    FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                                End If
                            ElseIf oPart.PartTableId = TableId.Company Then
                                Dim company = CType(CType(oPart, CompanyPart)(True), Company)
                                If mergeFieldData.IsContactMergeProperty Then
                                    FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Company, Nothing)
                                Else
                                    FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                                End If
                            End If
                            If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                        ElseIf mergeFieldData.PartType = TableId.User Then
                            Dim user = CType(oPart, UserPart)(True)
                            If mergeFieldData.IsContactMergeProperty Then
                                FillBuiltInMergeFieldDataFromPart(mergeFieldData, user)
                                If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                            Else
                                FillCustomMergeFieldDataFromPart(mergeFieldData, user, oPart)
                                Return True
                            End If
                        ElseIf mergeFieldData.PartType = TableId.Group Then
                            Dim group = CType(oPart, GroupPart).Group
                            FillCustomMergeFieldDataFromPart(mergeFieldData, group, oPart)
                        End If
                        ' Last fallback for paths above that leave the field undefined, applied
                        ' only while the field is still marked correct.
                        If Not mergeFieldData.IsDefined AndAlso mergeFieldData.IsFieldCorrect Then
                            mergeFieldData.SetValue("", MergeValueType.Simple)
                        End If
                End Select
            Catch ex As Exception
                result = False
            End Try

            Return result
        End Function

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Chooses the address template for the field's selected part. User fields always get the
        ''' contact template without reading parts; otherwise Unknown is returned when no part
        ''' matches or PartIndex is past the end. It reads the PartIndex already held by
        ''' mergeFieldData and does not call ParsePicker itself.
        ''' </summary>
        Public Function GetAddressFormatType(mergeFieldData As MergeFieldData, parts As GartaNiaObjectList(Of Part.Part), sourceType As SourceType) As AddressFormatBase.TemplateType

            Dim templateType = AddressFormatBase.TemplateType.Unknown
            If mergeFieldData.PartType = TableId.User Then
                templateType = AddressFormatBase.TemplateType.ContactTemplate
            Else
                Dim part = GetPartListFull(mergeFieldData, parts, sourceType)
                If part Is Nothing OrElse part.Count = 0 Then Return templateType
                If part.Count < mergeFieldData.PartIndex Then Return templateType

                Dim firstPart = part(mergeFieldData.PartIndex - 1)
                If firstPart Is Nothing Then Return templateType

                ' A part with its own address format maps straight to a template; a format value
                ' outside the three Case labels leaves Unknown.
                If firstPart.AddressFormatType <> AddressFormatType.None Then
                    Select Case firstPart.AddressFormatType
                        Case AddressFormatType.CompanyOnly
                            templateType = AddressFormatBase.TemplateType.CompanyTemplate
                        Case AddressFormatType.CompanyWithContact
                            templateType = AddressFormatBase.TemplateType.CompanyContactTemplate
                        Case AddressFormatType.ContactOnly
                            templateType = AddressFormatBase.TemplateType.ContactTemplate
                    End Select
                Else
                    ' With no format on the part, person and company start unassigned, are passed
                    ' to FillContactsFromPart with index 0, and the choice is left to
                    ' GetAddressFormatTemplateType, which also receives the person's primary
                    ' address.
                    Dim person As Person
                    Dim company As Company
                    FillContactsFromPart(mergeFieldData, firstPart, 0, person, company)
                    Dim contactPrimaryAddress = GetContactPrimaryAddress(company)
                    Dim primaryAddress = GetContactPrimaryAddress(person)
                    templateType = GetAddressFormatTemplateType(mergeFieldData, firstPart, person, company, primaryAddress)
                End If
            End If

            Return templateType

        End Function


#End Region

        ''' <summary>
        ''' Applies SetMergeField to every entry in the dictionary's order; keys are not read, and
        ''' each MergeFieldData is updated in place.
        ''' </summary>
        Private Sub SetMergeFieldList(actionType As ActionType, mergeFieldList As Dictionary(Of String, MergeFieldData), sourceType As SourceType)
            Dim index = 0
            For Each mergeFieldData In mergeFieldList.Values
                SetMergeField(actionType, mergeFieldData, sourceType)
                index += 1
            Next
        End Sub


        ''' <summary>
        ''' Handles one field. A field already marked incorrect is left untouched. Built-in fields
        ''' always end with a value, empty when the filler defines none, while designer fields that
        ''' cannot be found by name are left unchanged.
        ''' </summary>
        Public Sub SetMergeField(actionType As ActionType, mergeFieldData As MergeFieldData, sourceType As SourceType)

            If Not mergeFieldData.IsFieldCorrect Then Exit Sub

            If mergeFieldData.FieldType = Model.MicrosoftOfficeProperty.GartaNiaFieldType.Field Then
                FillBuiltInMergeField(mergeFieldData, actionType, sourceType)
                If Not mergeFieldData.IsDefined Then
                    mergeFieldData.SetValue("", MergeValueType.Simple)
                End If
                Exit Sub
            End If

            Dim field = GetDesignerFieldByName(mergeFieldData.FieldName)
            If field Is Nothing Then
                Exit Sub
            End If

            ' Picker fields resolve through part lists; other designer fields go to the custom
            ' filler.
            If IsPickerField(field) Then
                FillPickerMergeField(mergeFieldData, sourceType, field)
            Else
                FillCustomMergeField(mergeFieldData, field, sourceType)
            End If

        End Sub

        ''' <summary>
        ''' Resolves a picker field for a workflow from the document or file part list. Unlike
        ''' GetPartValue it catches nothing, so errors reach the caller, and it has neither the
        ''' address branch for properties 9 and 10 nor the name joining for groups.
        ''' </summary>
        Public Sub SetMergeCPFieldForWorkflow(actionType As ActionType, mergeFieldData As MergeFieldData, sourceType As SourceType)

            ' The field must be found both among the designer fields and through FieldByName, and
            ' must be a picker, before any parts are read.
            If GetDesignerFieldByName(mergeFieldData.FieldName) Is Nothing Then
                Exit Sub
            End If

            Dim field = MergeFieldData.FieldByName(mergeFieldData.FieldName)
            If field Is Nothing OrElse Not IsPickerField(field) Then
                Exit Sub
            End If

            ' Only the Document and File source types supply parts; any other source type leaves
            ' parts Nothing and exits at the check below.
            Dim parts As GartaNiaObjectList(Of Part.Part) = Nothing
            If sourceType = SourceType.Document Then
                If Document IsNot Nothing Then
                    parts = Document.PartList
                End If
            End If
            If sourceType = SourceType.File Then
                If ModelFile IsNot Nothing Then
                    parts = ModelFile.PartList
                End If
            End If
            If parts Is Nothing OrElse parts.Count = 0 Then Exit Sub
            If mergeFieldData.NameDotSeparatedList.Length <= 1 Then Exit Sub

            Dim partDictionary = GetPartDictionary(parts)
            Dim substitutionParts As New GartaNiaObjectList(Of String)
            ' Goes straight to the substitution lookup with the extra True argument, skipping the
            ' direct dictionary match that GetPartListFull tries first.
            Dim part = GetSubstitutionPartList(mergeFieldData.FieldName, partDictionary, sourceType, substitutionParts, True)

            ' Same scan and sort as GetPartListFull: 99 marks mixed tables, and only an all-23
            ' list sorts by PartId.
            Dim partTableId As TableId? = Nothing
            If part IsNot Nothing AndAlso part.Count <> 0 Then

                For Each item In part
                    If partTableId Is Nothing Then
                        partTableId = CType(item.PartTableId, TableId)
                    Else
                        Dim tableId = CInt(partTableId)
                        Dim itemTableId = CInt(item.PartTableId)
                        If tableId <> itemTableId Then
                            partTableId = CType(99, TableId)
                            Exit For
                        End If
                    End If
                Next

                If partTableId = 23 Then
                    part.Sort("PartId", ListSortDirection.Ascending)
                Else
                    part.Sort("Order", ListSortDirection.Ascending)
                End If

            End If

            If part Is Nothing OrElse part.Count = 0 Then Exit Sub

            ' ParsePicker receives the filtered, sorted list here rather than the full part list.
            mergeFieldData.ParsePicker(part)
            If part.Count < mergeFieldData.PartIndex Then Exit Sub

            If [Enum].IsDefined(GetType(ContactMergeProperty), mergeFieldData.PartFieldName) Then
                mergeFieldData.SetContactMergeProperty([Enum].Parse(GetType(ContactMergeProperty), mergeFieldData.PartFieldName))
            End If

            ' PartIndex is 1-based as in GetPartValue: with two parts, PartIndex 2 selects item 1.
            Dim oPart = part.Item(mergeFieldData.PartIndex - 1)

            ' Same precedence as in GetPartValue: Company, or Private with a company part. Each
            ' branch except the built-in User one exits after filling.
            If mergeFieldData.PartType = TableId.Company OrElse mergeFieldData.PartType = TableId.[Private] AndAlso oPart.PartTableId = TableId.Company Then
                Dim company = CType(CType(oPart, CompanyPart)(True), Company)
                If mergeFieldData.IsContactMergeProperty Then
                    FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Company, Nothing)
                Else
                    FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                End If
                If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                Exit Sub
            End If
            If mergeFieldData.PartType = TableId.Person OrElse mergeFieldData.PartType = TableId.Private AndAlso oPart.PartTableId = TableId.Person Then
                Dim person = CType(oPart, PersonPart)(True)
                If mergeFieldData.IsContactMergeProperty Then
                    FillBuiltInMergeFieldDataFromPart(mergeFieldData, person)
                Else
                    FillCustomMergeFieldDataFromPart(mergeFieldData, person, oPart)
                End If
                If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                Exit Sub
            End If
            ' A person part merges through its primary company; a company part merges as a
            ' company; other part kinds reach only the empty fallback.
            If mergeFieldData.PartType = TableId.Contact Then
                If oPart.PartTableId = TableId.Person Then
                    Dim company = CType(oPart, PersonPart).PrimaryCompany
                    If mergeFieldData.IsContactMergeProperty Then
                        Dim person = CType(oPart, PersonPart)(True)
                        If person IsNot Nothing Then
                            FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Person, person)
                        End If
                    Else
                        FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                    End If
                ElseIf oPart.PartTableId = TableId.Company Then
                    Dim company = CType(CType(oPart, CompanyPart)(True), Company)
                    If mergeFieldData.IsContactMergeProperty Then
                        FillBuiltInMergeFieldDataFromPart(mergeFieldData, company, TableId.Company, Nothing)
                    Else
                        FillCustomMergeFieldDataFromPart(mergeFieldData, company, oPart)
                    End If
                End If
                If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                Exit Sub
            End If
            ' A built-in user property falls through to the Group check, which cannot match, after
            ' getting its empty fallback; a custom one exits without any fallback.
            If mergeFieldData.PartType = TableId.User Then
                Dim user = CType(oPart, UserPart)(True)
                If mergeFieldData.IsContactMergeProperty Then
                    FillBuiltInMergeFieldDataFromPart(mergeFieldData, user)
                    If Not mergeFieldData.IsDefined Then mergeFieldData.SetValue(String.Empty, MergeValueType.Simple)
                Else
                    FillCustomMergeFieldDataFromPart(mergeFieldData, user, oPart)
                    Exit Sub
                End If
            End If
            ' Group fields merge custom data from the selected part's group only, with no
            ' empty-value fallback afterwards.
            If mergeFieldData.PartType = TableId.Group Then
                Dim group = CType(oPart, GroupPart).Group
                FillCustomMergeFieldDataFromPart(mergeFieldData, group, oPart)
            End If

        End Sub

        ''' <summary>
        ''' Selects the part list for the source and stores in IsDefined whether GetPartValue
        ''' resolved the field. When the holder of the chosen list is Nothing, IsDefined keeps its
        ''' previous value. Any field still undefined at the end goes to
        ''' ProcessNotDefinedMergeField.
        ''' </summary>
        Private Sub FillPickerMergeField(ByRef mergeFieldData As MergeFieldData, sourceType As SourceType, field As Field)

            ' A single-segment name has no part field to read, so the field is flagged incorrect,
            ' and later calls to SetMergeField skip it.
            If mergeFieldData.NameDotSeparatedList.Length = 1 Then
                mergeFieldData.IsFieldCorrect = False
                Exit Sub
            End If

            If sourceType = SourceType.Document Then
                If Document IsNot Nothing Then
                    mergeFieldData.IsDefined = GetPartValue(mergeFieldData, Document.PartList, sourceType)
                End If
            ElseIf sourceType = SourceType.File Then
                ' For File sources the field's own MergeSourceType chooses the parent file over
                ' the file.
                If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                    If ModelParentFile IsNot Nothing Then
                        mergeFieldData.IsDefined = GetPartValue(mergeFieldData, ModelParentFile.PartList, sourceType)
                    End If
                Else
                    If ModelFile IsNot Nothing Then
                        mergeFieldData.IsDefined = GetPartValue(mergeFieldData, ModelFile.PartList, sourceType)
                    End If
                End If
            ElseIf sourceType = SourceType.Contact Then
                If Contact IsNot Nothing Then
                    mergeFieldData.IsDefined = GetPartValue(mergeFieldData, CType(Contact, Model.AddressBook.Contact).PartList, sourceType)
                End If
            ElseIf sourceType = SourceType.Unknown Then
                ' With an Unknown source, ParentFile selects the parent file and File the file;
                ' any other binding tries the document first and then the file. Example: a field
                ' bound to Document that the document does not resolve stays undefined, while one
                ' with another binding falls through to ModelFile.
                If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                    If ModelParentFile IsNot Nothing Then
                        mergeFieldData.IsDefined = GetPartValue(mergeFieldData, ModelParentFile.PartList, sourceType)
                    End If
                Else
                    If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.File Then
                        If ModelFile IsNot Nothing Then
                            mergeFieldData.IsDefined = GetPartValue(mergeFieldData, ModelFile.PartList, sourceType)
                        End If
                    Else
                        If Document IsNot Nothing Then
                            mergeFieldData.IsDefined = GetPartValue(mergeFieldData, Document.PartList, sourceType)
                        End If
                        If Not mergeFieldData.IsDefined AndAlso mergeFieldData.SourceType <> MergeFieldData.MergeSourceType.Document AndAlso ModelFile IsNot Nothing Then
                            mergeFieldData.IsDefined = GetPartValue(mergeFieldData, ModelFile.PartList, sourceType)
                        End If
                    End If
                End If
            End If

            If Not mergeFieldData.IsDefined Then
                ProcessNotDefinedMergeField(mergeFieldData, sourceType, field)
            End If

        End Sub

    End Class
End Namespace
