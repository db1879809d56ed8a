' Builds the parallel name, value and value-type arrays that a merge into an Office document
' reads. The entries come from three sources: listed or designer-defined merge fields, document
' and file type properties, and built-in system fields picked by ranges of the
' GartaniaBuiltInField enum. Each source becomes a dictionary of MergeFieldData keyed by name and
' is passed through SetMergeFieldList to resolve values; for merge and built-in fields, only the
' entries marked defined are then appended. SetMergeArray clears the shared merge arrays, so
' SetBuiltInArray, which appends to them, only adds to its result when it runs afterwards.
' SetPropertyArray empties and refills its own standard and custom arrays.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Extensions.GeneralExtensions
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.DocumentSummay
Imports GartaNia.Fundamentals.Model.Formula
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Extensions.StringExtensions

Namespace Model.Merge
Partial Public Class OfficeInteraction
    Inherits OfficeInteractionBase

#Region "Property Declarations"
#End Region

#Region "Merge Field Declarations"
    ''' <summary>
    ''' Resolves one custom field whose name has exactly one dot-separated part; any other part
    ''' count only marks the field incorrect and leaves IsDefined as it was. sourceType picks the
    ''' owner of the data: Document, File (the parent file when the field asks for it), Contact, or
    ''' Unknown. With Unknown, the field's own SourceType decides, and a field not bound to the
    ''' document falls back from the document to the file. When GetCustomFieldValue leaves IsDefined
    ''' False, ProcessNotDefinedMergeField gets a second chance to define it from the designer.
    ''' </summary>
    Private Sub FillCustomMergeField(ByRef mergeFieldData As MergeFieldData, ByVal designerField As Field, ByVal sourceType As SourceType)
        If mergeFieldData.NameDotSeparatedList.Length = 1 Then
            If sourceType = SourceType.Document Then
                If Not Me.Document Is Nothing Then
                    'single Name {name}
                    mergeFieldData.IsDefined = GetCustomFieldValue(Me.Document.CustomData, mergeFieldData, designerField, ObjectType.Document, False, Me.NewDocumentDesignCollection, Me.Document, Nothing, Nothing, True)
                End If
            ElseIf sourceType = SourceType.File Then
                'for ParentFile
                If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                    ' A ParentFile field with no parent file loaded gets no data lookup here and
                    ' goes straight to the designer check below.
                    If Not Me.ModelParentFile Is Nothing Then
                        mergeFieldData.IsDefined = GetCustomFieldValue(Me.ModelParentFile.CustomData, mergeFieldData, designerField, ObjectType.File, False, Me.NewParentFileDesignCollection, Nothing, Me.ModelParentFile, Nothing, True)
                    End If
                    'for File
                ElseIf Not Me.ModelFile Is Nothing Then
                    'single Name {name}
                    mergeFieldData.IsDefined = GetCustomFieldValue(Me.ModelFile.CustomData, mergeFieldData, designerField, ObjectType.File, False, Me.NewFileDesignCollection, Nothing, Me.ModelFile, Nothing, True)
                End If
            ElseIf sourceType = SourceType.Contact Then
                If Not Me.Contact Is Nothing Then
                    ' Contact values come from GetCustomDataBySourceType rather than a CustomData
                    ' property.
                    Dim contactData As String = GetCustomDataBySourceType(MergeFieldData.MergeSourceType.Contact)
                    ' The designer collection depends on the runtime type of Contact; a contact
                    ' that is neither Company nor Person passes Nothing as the designer.
                    Dim contactDesigner As Dictionary(Of String, XamlControl) = Nothing
                    If TypeOf Me.Contact Is Company Then
                        contactDesigner = Me.NewCompanyDesignCollection
                    ElseIf TypeOf Me.Contact Is Person Then
                        contactDesigner = Me.NewPersonDesignCollection
                    End If

                    mergeFieldData.IsDefined = GetCustomFieldValue(contactData, mergeFieldData, designerField, ObjectType.Contact, False, contactDesigner, Nothing, Nothing, Me.ModelContact, True)

                End If
            ElseIf sourceType = SourceType.Unknown Then

                'NOTE: The following code works because we have defined a mergeFieldData.Source property. If the property is not set we
                '      try to read the value from all available sources 
                If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                    If Not Me.ModelParentFile Is Nothing Then
                        mergeFieldData.IsDefined = GetCustomFieldValue(Me.ModelParentFile.CustomData, mergeFieldData, designerField, ObjectType.File, False, Me.NewParentFileDesignCollection, Nothing, Me.ModelParentFile, Nothing, True)
                    End If
                ElseIf mergeFieldData.SourceType = MergeFieldData.MergeSourceType.File Then
                    If Not Me.ModelFile Is Nothing Then
                        mergeFieldData.IsDefined = GetCustomFieldValue(Me.ModelFile.CustomData, mergeFieldData, designerField, ObjectType.File, False, Me.NewFileDesignCollection, Nothing, Me.ModelFile, Nothing, True)
                    End If
                Else
                    If Not Me.Document Is Nothing Then
                        mergeFieldData.IsDefined = GetCustomFieldValue(Me.Document.CustomData, mergeFieldData, designerField, ObjectType.Document, False, Me.NewDocumentDesignCollection, Me.Document, Nothing, Nothing, True)
                    End If

                    ' Fallback order: the file is tried only when the document gave no value and
                    ' the field is not explicitly bound to the document, so a document value wins
                    ' over a file value of the same name.
                    If mergeFieldData.IsDefined = False Then
                        'only process if Option Explicit = off
                        If Not mergeFieldData.SourceType = MergeFieldData.MergeSourceType.Document AndAlso Not Me.ModelFile Is Nothing Then
                            mergeFieldData.IsDefined = GetCustomFieldValue(Me.ModelFile.CustomData, mergeFieldData, designerField, ObjectType.File, False, Me.NewFileDesignCollection, Nothing, Me.ModelFile, Nothing, True)
                        End If
                    End If
                End If
            End If

            'a custom field can have two defined data values: defined and undefined. Updated:16.10.2012
            If mergeFieldData.IsDefined = False Then
                ' Having no data value does not yet make the field undefined: the designer is
                ' consulted and may still define it with an empty value.
                ProcessNotDefinedMergeField(mergeFieldData, sourceType, designerField)
                Return
            End If

            Return
        End If

        ' Reached only when the name does not have exactly one dot-separated part, since the
        ' single-part path always returns above.
        mergeFieldData.IsFieldCorrect = False

    End Sub

    ''' <summary>
    ''' Second chance for a field with no data value: if the field exists in the design of the
    ''' matching object type, it becomes defined with empty text. The object type follows the same
    ''' branch choice as FillCustomMergeField, including the document-then-file fallback for
    ''' Unknown. A Contact source has no design check here, so only the VariableFieldText rule below
    ''' can apply to it.
    ''' </summary>
    Private Sub ProcessNotDefinedMergeField(ByRef mergeFieldData As MergeFieldData, ByVal sourceType As SourceType, ByVal [field] As Field)
        If sourceType = SourceType.Document Then
            mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.Document)
        ElseIf sourceType = SourceType.File Then
            If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.ParentFile)
            Else
                mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.File)
            End If
        ElseIf sourceType = SourceType.Unknown Then
            If mergeFieldData.SourceType = MergeFieldData.MergeSourceType.ParentFile Then
                mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.ParentFile)
            ElseIf mergeFieldData.SourceType = MergeFieldData.MergeSourceType.File Then
                mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.File)
            Else
                If Not Me.Document Is Nothing Then
                    mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.Document)
                End If
                ' Unlike the document check above, this file check runs even when no file is
                ' loaded, and leaves that case to IsFieldPresentInDesign.
                If mergeFieldData.IsDefined = False AndAlso Not mergeFieldData.SourceType = MergeFieldData.MergeSourceType.Document Then
                    mergeFieldData.IsDefined = IsFieldPresentInDesign([field], ObjectType.File)
                End If
            End If
        End If

        'a custom field can have two defined data values: defined and undefined. Updated:16.10.2012
        If mergeFieldData.IsDefined = True Then
            mergeFieldData.SetValue(String.Empty, MergeValueType.Text)
        ElseIf mergeFieldData.IsDefined = False AndAlso [field].Type = BaseFieldType.VariableFieldText Then
            mergeFieldData.SetValue(String.Empty, MergeValueType.Text)
        End If
    End Sub

    ''' <summary>
    ''' Appends one entry at the last index of three parallel arrays: the name array passed in, plus
    ''' the shared mergeValues and mergeValuesType fields. The indexes only line up while the name
    ''' array has the same length as mergeValues before the call. Each call reallocates all three
    ''' arrays, growing each by exactly one.
    ''' </summary>
    Private Sub AddMergeFieldData(ByVal MergeFieldData As MergeFieldData, ByRef mergeProperties_OR_mergeFields() As String)
        ' A Nothing array becomes a one-element array, so callers need not initialise it.
        If mergeProperties_OR_mergeFields Is Nothing Then
            Array.Resize(mergeProperties_OR_mergeFields, 1)
        Else
            Array.Resize(mergeProperties_OR_mergeFields, mergeProperties_OR_mergeFields.Length + 1)
        End If

        If Me.mergeValues Is Nothing Then
            Array.Resize(Me.mergeValues, 1)
        Else
            Array.Resize(Me.mergeValues, Me.mergeValues.Length + 1)
        End If

        If Me.mergeValuesType Is Nothing Then
            Array.Resize(Me.mergeValuesType, 1)
        Else
            Array.Resize(Me.mergeValuesType, Me.mergeValuesType.Length + 1)
        End If

        mergeProperties_OR_mergeFields(mergeProperties_OR_mergeFields.Length - 1) = MergeFieldData.Name
        Me.mergeValues(Me.mergeValues.Length - 1) = MergeFieldData.Value
        Me.mergeValuesType(Me.mergeValuesType.Length - 1) = MergeFieldData.ValueType
    End Sub
    ''' <summary>
    ''' Resets the merge arrays to zero length rather than Nothing, which lets later appends read
    ''' Length, and starts a fresh NumericFields list.
    ''' </summary>
    Private Sub ClearMergeData()
        Array.Resize(Me.mergeProperties, 0)
        Array.Resize(Me.mergeValues, 0)
        Array.Resize(Me.mergeValuesType, 0)
        Me.NumericFields = New GartaNiaObjectList(Of FormulaField)
    End Sub

    ''' <summary>
    ''' Rebuilds the merge arrays from scratch. With a non-empty list, each name becomes a
    ''' MergeFieldData, SetMergeFieldList resolves the values, and the defined entries are appended.
    ''' With Nothing, every designer field is used instead. A non-Nothing empty array takes neither
    ''' path and leaves the arrays empty.
    ''' </summary>
    Public Sub SetMergeArray(ByVal mergeFields() As String, Optional ByVal actionType As ActionType = ActionType.None, Optional ByVal sourceType As SourceType = SourceType.Unknown)
        ClearMergeData()

        Dim mergeFieldList As Dictionary(Of String, MergeFieldData)
        If Not mergeFields Is Nothing AndAlso mergeFields.Length > 0 Then
            mergeFieldList = New Dictionary(Of String, MergeFieldData)

            ' Keys are the names, so a repeated name yields a single entry; for example,
            ' {"A","B","A"} gives two entries and at most two appended names.
            For Each mergeField As String In mergeFields
                mergeFieldList(mergeField) = New MergeFieldData(Me.Provider, mergeField)
            Next

            SetMergeFieldList(actionType, mergeFieldList, sourceType)

            ' mergeProperties is passed ByRef, so the appends grow the class's own name array.
            Me.UpdateMergeFieldData(mergeFieldList, Me.mergeProperties)

        End If

        'FILL ALL DESIGNER FIELDS IF OPTION EXPLICIT = OFF
        'We have to distinguish between the domain field name and the document field name
        If mergeFields Is Nothing Then
            Dim mergeFieldListDesinger As New Dictionary(Of String, MergeFieldData)
            ' mergeFields is still Nothing at this point, so this loop turns it into an array of
            ' every designer field name. If AllFields yields nothing, it stays Nothing and nothing
            ' is added.
            For Each formField As Field In Me.AllFields(Me.Provider)
                If mergeFields Is Nothing Then
                    Array.Resize(mergeFields, 1)
                Else
                    Array.Resize(mergeFields, mergeFields.Length + 1)
                End If
                mergeFields(mergeFields.Length - 1) = formField.Name

            Next

            If Not mergeFields Is Nothing Then
                For Each mergeField As String In mergeFields

                    'IMPORTANT: Here we have to write into the dictionary the name of the field as designed
                    mergeFieldListDesinger(mergeField) = New MergeFieldData(Me.Provider, mergeField)

                    'Why? Because we must add the doc unique 
                    Dim designerField As Field = Me.GetDesignerFieldByName(mergeField)
                    ' A field flagged LetterMergeDistribution starts with its Tag text as its
                    ' value before SetMergeFieldList runs.
                    If designerField.LetterMergeDistribution Then
                        mergeFieldListDesinger(mergeField).SetValue(designerField.Tag.ToString, MergeValueType.Text)
                    End If
                Next
                SetMergeFieldList(actionType, mergeFieldListDesinger, sourceType)
                Me.UpdateMergeFieldData(mergeFieldListDesinger, Me.mergeProperties)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends only the entries whose IsDefined is True, in the dictionary's enumeration order;
    ''' undefined entries never reach the arrays.
    ''' </summary>
    Private Sub UpdateMergeFieldData(ByRef mergeFieldList As Dictionary(Of String, MergeFieldData), ByRef mergeProperties_OR_mergeFields() As String)
        For Each mergeFieldData As MergeFieldData In mergeFieldList.Values
            If mergeFieldData.IsDefined Then
                Me.AddMergeFieldData(mergeFieldData, mergeProperties_OR_mergeFields)
            End If
        Next
    End Sub

#End Region

#Region "Property Field Data"
    'Do after dealing with the merge fields
    Public Sub SetPropertyArray(Optional ByVal actionType As ActionType = ActionType.None)
        ' Captured so the thread culture can be restored by name at the end of the method.
        Dim currentCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture

        ' Collects document type properties first and file type properties second into one
        ' dictionary keyed by MergeFieldData name; a later assignment under the same key replaces
        ' the earlier entry.
        Dim allPropertiesAndFields As New Dictionary(Of String, MergeFieldData)
        If Not Me.Document Is Nothing Then
            For Each prop As [Property] In Me.Document.DocumentType.PropertyProfile.Properties
                Dim mergeFieldData As New MergeFieldData(Me.Provider, prop, Me.UseMsPropertyPattern)
                allPropertiesAndFields(mergeFieldData.Name) = mergeFieldData
            Next
            Me.SetMergeFieldList(actionType, allPropertiesAndFields, SourceType.Document)
        End If

        If Not Me.ModelFile Is Nothing Then
            Dim propertiesList As New Dictionary(Of String, MergeFieldData)
            For Each prop As [Property] In Me.ModelFile.FileType.PropertyProfile.Properties
                Dim mergeFieldData As New MergeFieldData(Me.Provider, prop, Me.UseMsPropertyPattern)

                ' A file property whose name already came from the document is skipped only if the
                ' document entry was defined; otherwise the file property is resolved and later
                ' replaces it. For example, an undefined document property X and a defined file
                ' property X yield the file value.
                If allPropertiesAndFields.ContainsKey(mergeFieldData.Name) Then
                    Dim checkData As MergeFieldData = allPropertiesAndFields(mergeFieldData.Name)
                    If checkData.IsDefined AndAlso checkData.Name = mergeFieldData.Name Then
                        'we need to handle multiple properties with the same name (standard and multiselect)
                        Continue For
                    Else
                        checkData = Nothing
                    End If
                End If

                propertiesList(mergeFieldData.Name) = mergeFieldData

            Next
            Me.SetMergeFieldList(actionType, propertiesList, SourceType.File)

            ' File entries overwrite document entries of the same name in the combined dictionary.
            For Each propertyData As MergeFieldData In propertiesList.Values
                allPropertiesAndFields(propertyData.Name) = propertyData
            Next
        End If

        ' Both property array sets are emptied after resolution, so each call rebuilds them
        ' completely and the add methods never see Nothing arrays.
        Me.ClearStandartPropertyData()
        Me.ClearPropertyData()

        For Each mergeFieldData As MergeFieldData In allPropertiesAndFields.Values
            ' Undefined properties are still written, with empty text, so every property of both
            ' profiles appears in the output arrays; this differs from merge fields, where
            ' undefined entries are dropped.
            If mergeFieldData.IsDefined = False Then
                mergeFieldData.SetValue(String.Empty, MergeValueType.Text)
            End If

            ' Standard properties go to the standard arrays, and every other PropertyType goes to
            ' the custom arrays.
            If mergeFieldData.PropertyType = MicrosoftOfficeProperty.PropertyType.Standard Then
                Me.AddStandartPropertyFieldData(mergeFieldData)
            Else
                Me.AddPtropertyFieldData(mergeFieldData)
            End If
        Next

        ' Sets the current thread's culture to a new CultureInfo built from the captured name, so
        ' the thread leaves with the culture it had on entry.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(currentCultureInfo.Name)

    End Sub

    ''' <summary>
    ''' Appends to the three parallel custom arrays at the same new last index; the arrays must not
    ''' be Nothing, which ClearPropertyData ensures beforehand.
    ''' </summary>
    Private Sub AddPtropertyFieldData(ByVal MergeFieldData As MergeFieldData)
        Array.Resize(customProperties, customProperties.Length + 1)
        Array.Resize(customValues, customValues.Length + 1)
        Array.Resize(Me.customValuesType, Me.customValuesType.Length + 1)

        customProperties(customProperties.Length - 1) = MergeFieldData.Name
        customValues(customValues.Length - 1) = MergeFieldData.Value
        Me.customValuesType(Me.customValuesType.Length - 1) = MergeFieldData.ValueType
    End Sub
    Private Sub ClearPropertyData()
        Array.Resize(Me.customProperties, 0)
        Array.Resize(Me.customValues, 0)
        Array.Resize(Me.customValuesType, 0)
    End Sub

    ''' <summary>
    ''' Appends to the three parallel standard arrays at the same new last index;
    ''' ClearStandartPropertyData must have run first so that Length can be read.
    ''' </summary>
    Private Sub AddStandartPropertyFieldData(ByVal mergeFieldData As MergeFieldData)
        Array.Resize(standardProperties, standardProperties.Length + 1)
        Array.Resize(standardValues, standardValues.Length + 1)
        Array.Resize(Me.standardValuesType, Me.standardValuesType.Length + 1)

        standardProperties(standardProperties.Length - 1) = mergeFieldData.Name
        standardValues(standardValues.Length - 1) = mergeFieldData.Value
        Me.standardValuesType(Me.standardValuesType.Length - 1) = mergeFieldData.ValueType
    End Sub
    Private Sub ClearStandartPropertyData()
        Array.Resize(Me.standardProperties, 0)
        Array.Resize(Me.standardValues, 0)
        Array.Resize(Me.standardValuesType, 0)
    End Sub
#End Region

#Region "BuiltIn - Merge Field Data"
    ''' <summary>
    ''' Linear search for the first element equal to propertyName under VB string equality. On a
    ''' match it sets index and returns True; otherwise it returns False and leaves index as the
    ''' caller passed it. Example: {"A","B","B"} searched for "B" returns True with index 1. A
    ''' Nothing array throws when Length is read.
    ''' </summary>
    Public Function IsPropertyInArray(ByVal stringArray() As String, ByVal propertyName As String, ByRef index As Integer) As Boolean
        Dim found As Boolean = False
        'this whole thing is a hack untill I get paramaters working
        For n = 0 To stringArray.Length - 1
            If stringArray(n) = propertyName Then
                found = True
                index = n
                Exit For
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Appends built-in system fields to a name array, defaulting to mergeProperties when none is
    ''' given. Ranges for the parent file, file and document are added only when each is loaded, in
    ''' that order, and three single fields are always tried. Contact fields are added only for a
    ''' digital mail merge with a contact. Values go to the shared mergeValues arrays, which
    ''' SetMergeArray clears.
    ''' </summary>
    Public Sub SetBuiltInArray(Optional ByRef mergeProperties_OR_mergeFields() As String = Nothing, _
                               Optional ByVal actionType As ActionType = ActionType.None, _
                               Optional ByVal mergeType As Document.MergeType = GartaNia.Fundamentals.Model.Document.MergeType.StandardMerge) 'StandardMerge or ContentMerge

        ' This copies the reference only; because appends reallocate the array, mergeProperties
        ' sees the result only through the store-back at the end.
        If mergeProperties_OR_mergeFields Is Nothing Then
            mergeProperties_OR_mergeFields = Me.mergeProperties
        End If

        Dim firstBuildInEnum As GartaniaBuiltInField
        Dim lastBuildInEnum As GartaniaBuiltInField

        If Not Me._ModelParentFile Is Nothing Then
            firstBuildInEnum = GartaniaBuiltInField.firstParentFileItem
            lastBuildInEnum = GartaniaBuiltInField.lastParentFileItem
            FillSystemFieldsByEnum(firstBuildInEnum, lastBuildInEnum, mergeProperties_OR_mergeFields, actionType)
        End If

        'IMPORTANT: Code below MUST fire only for single file AND not for multi-file 
        If Not Me._ModelFile Is Nothing Then
            firstBuildInEnum = GartaniaBuiltInField.firstFileItem
            lastBuildInEnum = GartaniaBuiltInField.lastFileItem
            FillSystemFieldsByEnum(firstBuildInEnum, lastBuildInEnum, mergeProperties_OR_mergeFields, actionType)
        End If

        If Not Me.Document Is Nothing Then
            firstBuildInEnum = GartaniaBuiltInField.firstDocumentItem
            lastBuildInEnum = GartaniaBuiltInField.lastDocumentItem
            FillSystemFieldsByEnum(firstBuildInEnum, lastBuildInEnum, mergeProperties_OR_mergeFields, actionType)
        End If

        ' These three are tried whatever objects are loaded, each as its own one-element list.
        FillSystemFieldsByEnum(New GartaniaBuiltInField() {GartaniaBuiltInField.InputFormName}, mergeProperties_OR_mergeFields)
        FillSystemFieldsByEnum(New GartaniaBuiltInField() {GartaniaBuiltInField.WorkspaceName}, mergeProperties_OR_mergeFields)
        FillSystemFieldsByEnum(New GartaniaBuiltInField() {GartaniaBuiltInField.GartaNiaBase}, mergeProperties_OR_mergeFields)

        ' For DigitalMailMerge, the grown array is not stored back into mergeProperties and
        ' reaches only the caller's ByRef argument.
        If mergeType = Document.MergeType.DigitalMailMerge Then
            If Not Me.Contact Is Nothing Then
                firstBuildInEnum = GartaniaBuiltInField.firstContactItem
                lastBuildInEnum = GartaniaBuiltInField.lastContactItem
                FillSystemFieldsByEnum(firstBuildInEnum, lastBuildInEnum, mergeProperties_OR_mergeFields, actionType)
            End If
        Else
            mergeProperties = mergeProperties_OR_mergeFields
        End If
    End Sub

    ''' <summary>
    ''' Uses each member's ToString name as both the dictionary key and the field name, resolves the
    ''' names with SourceType.Unknown, and appends the defined ones.
    ''' </summary>
    Private Sub FillSystemFieldsByEnum(ByVal list() As GartaniaBuiltInField, _
                    ByRef mergeProperties_OR_mergeFields() As String, _
                    Optional ByVal actionType As ActionType = ActionType.None)

        Dim mergeFieldList As New Dictionary(Of String, MergeFieldData)
        For Each buildInFieldName As GartaniaBuiltInField In list
            mergeFieldList(buildInFieldName.ToString) = New MergeFieldData(Me.Provider, buildInFieldName.ToString)
        Next

        Me.SetMergeFieldList(actionType, mergeFieldList, SourceType.Unknown)
        Me.UpdateMergeFieldData(mergeFieldList, mergeProperties_OR_mergeFields)
    End Sub

    ''' <summary>
    ''' Adds every named enum value strictly between the two marker values; the markers themselves
    ''' are excluded. For example, markers at 10 and 14 visit 11, 12 and 13.
    ''' </summary>
    Private Sub FillSystemFieldsByEnum(ByVal firstItem As GartaniaBuiltInField, _
                                         ByVal lastItem As GartaniaBuiltInField, _
                                         ByRef mergeProperties_OR_mergeFields() As String, _
                                         Optional ByVal actionType As ActionType = ActionType.None)

        Dim mergeFieldList As New Dictionary(Of String, MergeFieldData)
        Dim name As String
        For i As GartaniaBuiltInField = CInt(firstItem) + 1 To CInt(lastItem) - 1
            name = System.Enum.GetName(GetType(Model.MicrosoftOfficeProperty.GartaniaBuiltInField), i)
            ' Enum.GetName returns Nothing for a value with no member, so gaps in the numbering
            ' are skipped.
            If Not String.IsNullOrEmpty(name) Then
                mergeFieldList(name) = New MergeFieldData(Me.Provider, name)
            End If
        Next

        Me.SetMergeFieldList(actionType, mergeFieldList, SourceType.Unknown)
        Me.UpdateMergeFieldData(mergeFieldList, mergeProperties_OR_mergeFields)

    End Sub

    ''' <summary>
    ''' Works like the range fill, but the dictionary key is the mapped Contact member name while
    ''' each MergeFieldData is built from the Userx member name.
    ''' </summary>
    Private Sub FillContactFieldsByUserEnum(ByVal firstItem As GartaniaBuiltInField, _
                                            ByVal lastItem As GartaniaBuiltInField, _
                                            ByRef mergeProperties_OR_mergeFields() As String, _
                                            Optional ByVal actionType As ActionType = ActionType.None)

        Dim mergeFieldList As New Dictionary(Of String, MergeFieldData)
        Dim userFieldName As String
        Dim nameFile As String

        For i As GartaniaBuiltInField = CInt(firstItem) + 1 To CInt(lastItem) - 1
            'user fields are verified on addresbook field => UserxContactName etc in Designer
            'these fields (Word template) are mapped in order ot have displayed data
            nameFile = System.Enum.GetName(GetType(Model.MicrosoftOfficeProperty.GartaniaBuiltInField), i)

            If Not String.IsNullOrEmpty(nameFile) Then
                'known usage: displayed data : UserxContactName for Merge with Address Book data use : ContactName => in Designer is configured for Merge
                userFieldName = System.Enum.GetName(GetType(Model.MicrosoftOfficeProperty.GartaniaBuiltInField), ConvertUserBuildInFiledToContact(i))
                ' Values with no mapping convert to firstContactItem, so they all share that
                ' member's name as key and each one overwrites the one before.
                If Not String.IsNullOrEmpty(userFieldName) Then
                    mergeFieldList(userFieldName) = New MergeFieldData(Me.Provider, nameFile)
                End If
            End If

        Next

        Me.SetMergeFieldList(actionType, mergeFieldList, SourceType.Unknown)
        Me.UpdateMergeFieldData(mergeFieldList, mergeProperties_OR_mergeFields)

    End Sub
    ''' <summary>
    ''' Maps each Userx contact member to its Contact counterpart; any other value returns
    ''' firstContactItem, the start marker of the contact range.
    ''' </summary>
    Private Function ConvertUserBuildInFiledToContact(ByVal userField As GartaniaBuiltInField) As GartaniaBuiltInField

        Select Case userField

            Case GartaniaBuiltInField.UserxContactName ' = 11050
                Return GartaniaBuiltInField.ContactName
            Case GartaniaBuiltInField.UserxContactFirstName ' = 11002
                Return GartaniaBuiltInField.ContactFirstName
            Case GartaniaBuiltInField.UserxContactLastName ' = 11001
                Return GartaniaBuiltInField.ContactLastName
            Case GartaniaBuiltInField.UserxContactCorrespondanceName ' = 11007
                Return GartaniaBuiltInField.ContactCorrespondenceName
            Case GartaniaBuiltInField.UserxContactLetterSalutation ' = 11008
                Return GartaniaBuiltInField.ContactLetterSalutation
            Case GartaniaBuiltInField.UserxContactInEnvelope ' = 11004
                Return GartaniaBuiltInField.ContactInEnvelope
            Case GartaniaBuiltInField.UserxContactEnvelopeSalutation ' = 11006
                Return GartaniaBuiltInField.ContactEnvelopeSalutation
            Case GartaniaBuiltInField.UserxContactExtensionLine1 ' = 11015
                Return GartaniaBuiltInField.ContactExtensionLine1
            Case GartaniaBuiltInField.UserxContactExtensionLine2 ' = 11020
                Return GartaniaBuiltInField.ContactExtensionLine2
            Case GartaniaBuiltInField.UserxContactExtensionLine3 ' = 11005
                Return GartaniaBuiltInField.ContactExtensionLine3
            Case GartaniaBuiltInField.UserxContactExtensionLine4 ' = 11003
                Return GartaniaBuiltInField.ContactExtensionLine4
            Case GartaniaBuiltInField.UserxContactStreet2Line1 ' = 11019
                Return GartaniaBuiltInField.ContactStreet2Line1
            Case GartaniaBuiltInField.UserxContactStreet2Line2 ' = 11021
                Return GartaniaBuiltInField.ContactStreet2Line2
            Case GartaniaBuiltInField.UserxContactAddresseeGreeting ' = 11017
                Return GartaniaBuiltInField.ContactAddresseeGreeting
            Case GartaniaBuiltInField.UserxContactReference ' = 11018
                Return GartaniaBuiltInField.ContactReference
            Case GartaniaBuiltInField.UserxContactStreet2Line1 ' = 11019
                Return GartaniaBuiltInField.ContactStreet2Line1
            Case Else
                Return GartaniaBuiltInField.firstContactItem
        End Select
    End Function
#End Region

End Class
End Namespace
