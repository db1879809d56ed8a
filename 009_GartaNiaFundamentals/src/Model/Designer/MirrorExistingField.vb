' Defines a read-only designer control that mirrors another form control, and names it by a "label
' (type label)" string. Assigning ParentField computes that string and marks the parent as
' mirrored; SetParentField also copies the parent's label, label width and tooltip. ToXml nests
' the parent under a "parentField" element and writes the name, source and related-to attributes.
' FromXml rebuilds the parent and recomputes the name through the same setter.
' GetFieldByParentName parses such a name back into a field type and, for custom fields, a Field
' from a label-keyed dictionary, while shared cached label arrays convert SourceParentField values
' to display text and back.
#Region "Imports"

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Users
Imports System.Diagnostics
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml

#End Region

Namespace Model.Designer


    ''' <summary>
    ''' The debugger shows ToDebugString, which summarizes the mirrored parent, its source and the
    ''' related-to name instead of the type name.
    ''' </summary>
    <DebuggerDisplay("{ToDebugString}")>
    Public Class MirrorExistingField
        Inherits XamlControl

#Region "SourceParentFieldArray"

        ''' <summary>
        ''' Cached display texts for the current-metaform and parent-field sources, filled on first
        ''' read and then kept for the life of the process.
        ''' </summary>
        Private Shared _SourceParentFieldArray As String()

        Public Shared ReadOnly Property SourceParentFieldArray As String()
            Get
                ' A new two-slot array is made only when the array is missing or too short; ReDim
                ' without Preserve clears it, so both labels are then looked up again.
                If _SourceParentFieldArray Is Nothing OrElse _SourceParentFieldArray.Length < 2 Then
                    ReDim _SourceParentFieldArray(1)
                End If

                ' Labels are resolved without a provider and stored, so later reads return the
                ' cached text rather than looking it up again.
                If String.IsNullOrEmpty(_SourceParentFieldArray(0)) Then
                    _SourceParentFieldArray(0) = Fundamentals.Label.GetLabel("@Currency_CurrentMetaform")
                End If

                If String.IsNullOrEmpty(_SourceParentFieldArray(1)) Then
                    _SourceParentFieldArray(1) = Fundamentals.Label.GetLabel("@Currency_ParentField")
                End If

                Return _SourceParentFieldArray
            End Get
        End Property

#End Region

#Region "SourceAllItemsArray"

        ''' <summary>
        ''' Full list of source texts, where index i holds the text for SourceParentField value i (0
        ''' CurrentMetaform, 1 ParentFields, 2 ContactPicker); SourceParentFieldFromString and
        ''' StringFromSourceParentField rely on this order.
        ''' </summary>
        Private Shared _SourceAllItemsArray As String()

        Public Shared ReadOnly Property SourceAllItemsArray As String()
            Get
                If _SourceAllItemsArray Is Nothing OrElse _SourceAllItemsArray.Length < 3 Then
                    ReDim _SourceAllItemsArray(2)
                End If

                If String.IsNullOrEmpty(_SourceAllItemsArray(0)) Then
                    _SourceAllItemsArray(0) = Fundamentals.Label.GetLabel("@Currency_CurrentMetaform")
                End If

                If String.IsNullOrEmpty(_SourceAllItemsArray(1)) Then
                    _SourceAllItemsArray(1) = Fundamentals.Label.GetLabel("@Currency_ParentField")
                End If

                If String.IsNullOrEmpty(_SourceAllItemsArray(2)) Then
                    _SourceAllItemsArray(2) = Fundamentals.Label.GetLabel("@Partpicker_Partpicker")
                End If

                Return _SourceAllItemsArray
            End Get
        End Property

#End Region

#Region "SourceContactPickerFieldArray"

        ''' <summary>
        ''' Two-item variant offering the current metaform and the contact picker; its index 1 is
        ''' the contact picker, so unlike SourceAllItemsArray its indexes do not match the enum
        ''' values.
        ''' </summary>
        Private Shared _SourceContactPickerFieldArray As String()

        Public Shared ReadOnly Property SourceContactPickerFieldArray As String()
            Get
                If _SourceContactPickerFieldArray Is Nothing OrElse _SourceContactPickerFieldArray.Length < 2 Then
                    ReDim _SourceContactPickerFieldArray(1)
                End If

                If String.IsNullOrEmpty(_SourceContactPickerFieldArray(0)) Then
                    _SourceContactPickerFieldArray(0) = Fundamentals.Label.GetLabel("@Currency_CurrentMetaform")
                End If

                If String.IsNullOrEmpty(_SourceContactPickerFieldArray(1)) Then
                    _SourceContactPickerFieldArray(1) = Fundamentals.Label.GetLabel("@Partpicker_Partpicker")
                End If

                Return _SourceContactPickerFieldArray
            End Get
        End Property

#End Region

#Region "FieldType"

        ''' <summary>
        ''' A mirror always reports the built-in field type whatever it mirrors; only FieldTypeLabel
        ''' follows the parent.
        ''' </summary>
        Public Overrides ReadOnly Property FieldType As BaseFieldType
            Get
                Return BaseFieldType.BuiltInField
            End Get
        End Property

#End Region

#Region "FieldTypeLabel"

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                ' With a parent the type label is the parent's own, so a mirrored multi-line text
                ' shows the multi-line text label; without one it falls back to the generic mirror
                ' label.
                If Not ParentField Is Nothing Then
                    Return ParentField.FieldTypeLabel
                Else
                    Return Fundamentals.Label.GetLabel("@General_MirrorField", Me.Provider)
                End If
            End Get
        End Property

#End Region

#Region "TagName"

        Public Overrides ReadOnly Property TagName As String
            Get
                Return "MirrorExistingField"
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Every instance, including those built by FromXml, starts read-only before any base
        ''' attributes are applied.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)

            Me.ReadOnly = True
        End Sub

#Region "ParentField As XamlControl"

        ''' <summary>
        ''' The control being mirrored; assigning it through the property keeps ParentFieldName and
        ''' the parent's IsMirrorField flag in step with it.
        ''' </summary>
        Private _ParentField As XamlControl

        Public Property ParentField As XamlControl
            Get
                Return _ParentField
            End Get
            Set(value As XamlControl)
                _ParentField = value

                ' Clearing the parent resets the control to the signature built-in label with a
                ' label width of 100 and an empty name, which the ParentFieldName getter then
                ' reports as the localized none text.
                If Not _ParentField Is Nothing Then
                    'set the field name for this XamlControl
                    ParentFieldName = GetNameForMirrorFieldParentXamlControl(_ParentField, Me.Provider)
                    'set IsMirrorField to true of the ParentField
                    _ParentField.IsMirrorField = True
                Else
                    Me.Label = Field.GetLabelByBuiltInField(BuiltInField.Signature)
                    LabelWidth = 100
                    ParentFieldName = String.Empty
                    ToolTip = Me.Label
                End If
            End Set
        End Property

#End Region


#Region "SetParentField(ByVal parentXamlControl As XamlControl)"

        ''' <summary>
        ''' Unlike a plain assignment to ParentField, this also copies the parent's label, label
        ''' width and tooltip so the mirror looks like its source; the name is built from the
        ''' parent's label, giving the same text the setter produced. Passing Nothing takes the same
        ''' reset path as the setter.
        ''' </summary>
        Public Sub SetParentField(ByVal parentXamlControl As XamlControl)
            ParentField = parentXamlControl

            If Not _ParentField Is Nothing Then
                Me.Label = parentXamlControl.Label
                LabelWidth = parentXamlControl.LabelWidth
                ParentFieldName = GetNameForMirrorFieldParentXamlControl(parentXamlControl, Me.Provider)
                ToolTip = _ParentField.ToolTip
                'set IsMirrorField to true of the ParentField
                _ParentField.IsMirrorField = True
            Else
                Me.Label = Field.GetLabelByBuiltInField(BuiltInField.Signature)
                LabelWidth = 100
                ParentFieldName = String.Empty
                ToolTip = Me.Label
            End If
        End Sub

#End Region

#Region "ParentFieldName"

        Public Const PROPERTYNAME_PARENTFIELDNAME As String = "ParentFieldName"

        Private _ParentFieldName As String = String.Empty

        ''' <summary>
        ''' An empty or Nothing stored name reads back as the localized none label; assigning the
        ''' empty string is how the name is cleared.
        ''' </summary>
        Public Property ParentFieldName As String
            Get
                If String.IsNullOrEmpty(_ParentFieldName) Then
                    Return Fundamentals.Label.GetLabel("@custom_none", Me.Provider)
                Else
                    Return _ParentFieldName
                End If
            End Get
            Set(value As String)
                _ParentFieldName = value
            End Set
        End Property

#End Region

#Region "ParentFieldSource As SourceParentField"

        Public Const PROPERTYNAME_PARENTFIELDSOURCE As String = "ParentFieldSource"

        ''' <summary>
        ''' Defaults to CurrentMetaform, and FromXml keeps this default when the attribute is
        ''' missing or holds a number the enum does not define.
        ''' </summary>
        Private _ParentFieldSource As SourceParentField = SourceParentField.CurrentMetaform

        Public Property ParentFieldSource As SourceParentField
            Get
                Return _ParentFieldSource
            End Get
            Set(value As SourceParentField)
                _ParentFieldSource = value
            End Set
        End Property

#End Region

#Region "ParentFieldSource As SourceParentField(String)"

        Public Const PROPERTYNAME_PARENTFIELDSOURCE_STRING As String = "ParentFieldSourceString"

        ''' <summary>
        ''' Text view of ParentFieldSource: empty or unknown text sets CurrentMetaform, and None
        ''' reads back as Nothing because the text arrays have no entry for it.
        ''' </summary>
        Public Property ParentFieldSourceString As String
            Get
                Return StringFromSourceParentField(ParentFieldSource)
            End Get
            Set(value As String)
                Dim parsedSource As SourceParentField? = SourceParentFieldFromString(value)
                If Not parsedSource.HasValue Then
                    parsedSource = SourceParentField.CurrentMetaform
                End If
                ParentFieldSource = parsedSource.Value
            End Set
        End Property

#End Region

#Region "RelatedToName constant"


        Public Const PROPERTYNAME_RELATED_TO As String = "RelatedToName"

#End Region

#Region "RelatedToName"

        Private _RelatedToName As String = String.Empty

        ''' <summary>
        ''' Uses the same none-label substitution as ParentFieldName, so an unset value never reads
        ''' as the empty string from here.
        ''' </summary>
        Public Property RelatedToName As String
            Get
                If String.IsNullOrEmpty(_RelatedToName) Then
                    Return Fundamentals.Label.GetLabel("@custom_none", Me.Provider)
                Else
                    Return _RelatedToName
                End If
            End Get
            Set(value As String)
                _RelatedToName = value
            End Set
        End Property

#End Region

#Region "RelatedToDisplayName"

        Public Const PROPERTY_DISPLAY_NAME_RELATED_TO As String = "RelatedToDisplayName"

        Private _RelatedToDisplayName As String = String.Empty

        ''' <summary>
        ''' Same none-label substitution; this value is not part of what ToXml writes.
        ''' </summary>
        Public Property RelatedToDisplayName As String
            Get
                If String.IsNullOrEmpty(_RelatedToDisplayName) Then
                    Return Fundamentals.Label.GetLabel("@custom_none", Me.Provider)
                Else
                    Return _RelatedToDisplayName
                End If
            End Get
            Set(value As String)
                _RelatedToDisplayName = value
            End Set
        End Property

#End Region

#Region "Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement"

        ''' <summary>
        ''' Writes the base element, then the shared base attributes, then the nested parent;
        ''' ParentFieldSource is stored as its integer value, e.g. ContactPicker as 2.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(currentElement)

            If Not ParentField Is Nothing Then
                ParentField.ToXml(currentElement, "parentField")
            End If

            ' The getters return the localized none text for empty values, so the name and
            ' related-to values pass through None_TextReplaceToAlias before being stored.
            SetAttribute(currentElement, "parentFieldName", EnumValueToLabel.None_TextReplaceToAlias(ParentFieldName))
            SetAttribute(currentElement, PROPERTYNAME_PARENTFIELDSOURCE, CInt(ParentFieldSource))
            SetAttribute(currentElement, PROPERTYNAME_RELATED_TO, EnumValueToLabel.None_TextReplaceToAlias(RelatedToName))

            Return currentElement
        End Function

#End Region

#Region "FromXml(ByVal currentElement As XmlElement) As MirrorExistingField"

        ''' <summary>
        ''' Rejects an element whose tag is not MirrorExistingField, builds a fresh instance,
        ''' applies the base attributes, then restores the parent, the source and the related-to
        ''' name.
        ''' </summary>
        Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As MirrorExistingField
            If currentElement.Name <> GetType(MirrorExistingField).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(MirrorExistingField).Name, currentElement.Name))
            End If

            Dim currentObject As New MirrorExistingField(provider)
            BaseFromXml(provider, currentElement, currentObject)

            ' Assigned through the property setter, so ParentFieldName is recomputed from the
            ' deserialized parent rather than read from the parentFieldName attribute. The
            ' parent's label is not copied here, so the mirror keeps the label from BaseFromXml,
            ' unless the parent comes back as Nothing, in which case the setter resets it to the
            ' signature label.
            currentObject.ParentField = XamlControl.FromXml(provider, currentElement, "parentField")
            If currentElement.HasAttribute(PROPERTYNAME_PARENTFIELDSOURCE) Then
                Dim parentFieldSourceInteger As Integer = SerializableObject.GetInteger(currentElement, PROPERTYNAME_PARENTFIELDSOURCE)
                ' Undefined numbers are ignored; a defined one, including None (3), sets both
                ' ParentFieldSource and MirrorredFieldSource.
                If [Enum].IsDefined(GetType(SourceParentField), parentFieldSourceInteger) Then
                    currentObject.ParentFieldSource = CType(parentFieldSourceInteger, SourceParentField)
                    currentObject.MirrorredFieldSource = currentObject.ParentFieldSource
                End If
            End If
            ' The parent receives the mirror's source even when the attribute was absent or
            ' rejected, in which case that source is CurrentMetaform.
            If Not currentObject.ParentField Is Nothing Then
                currentObject.ParentField.MirrorredFieldSource = currentObject.ParentFieldSource
            End If

            If currentElement.HasAttribute(PROPERTYNAME_RELATED_TO) Then
                ' RelatedToName is restored only when there is a current user whose language is
                ' positive, defined in Languages and among the supported active languages;
                ' otherwise it stays empty and reads as the none label. The stored text is passed
                ' through None_ReplaceToCurrentLanguageText with that language.
                If Not provider Is Nothing AndAlso Not provider.CurrentUser Is Nothing AndAlso provider.CurrentUser.Language > 0 AndAlso [Enum].IsDefined(GetType(Languages), provider.CurrentUser.Language) AndAlso LanguagesExtension.SupportedActiveLanguages.Contains(CType(provider.CurrentUser.Language, Languages)) Then
                    currentObject.RelatedToName = EnumValueToLabel.None_ReplaceToCurrentLanguageText(SerializableObject.GetString(currentElement, PROPERTYNAME_RELATED_TO), provider.CurrentUser.Language)
                End If
            End If

            Return currentObject
        End Function

#End Region

#Region "Public Overrides Sub Reload()"

        Public Overrides Sub Reload()

        End Sub

#End Region

#Region "Shared Function GetNameForMirrorFieldParentXamlControl(ByVal xamlControl As XamlControl, ByVal provider As Provider) As String"

        ''' <summary>
        ''' This method is used to create a string that will fill the ParentFieldName property of the MirrorField XamlControl.
        ''' </summary>
        ''' <param name="xamlControl">The parent XamlControl we get the field name from.</param>
        Public Shared Function GetNameForMirrorFieldParentXamlControl(ByVal xamlControl As XamlControl, ByVal provider As Provider) As String
            'first look if there is a CurrentUser
            Dim currentUser As User = Nothing
            ' Without a provider or a current user, the label lookup below receives Nothing as the
            ' user.
            If Not provider Is Nothing AndAlso Not provider.CurrentUser Is Nothing Then
                currentUser = provider.CurrentUser
            End If

            'then we get the label. If the label is not a label field we use it as is
            Dim labelText As String = Fundamentals.Label.GetLabelIfIsLabel(xamlControl.Label, currentUser)
            ' Produces the "label (type label)" form that GetFieldByParentName parses, e.g. label
            ' "myBox" with type label "Text Box" gives "myBox (Text Box)".
            Return String.Format("{0} ({1})", labelText, xamlControl.FieldTypeLabel)
        End Function

        ''' <summary>
        ''' This method is used to create a string that will fill the ParentFieldName property of the MirrorField XamlControl.
        ''' Primarily used for built-in fields.
        ''' </summary>
        ''' <param name="fieldType">The field type of the parent field for the MirrorExistingField.</param>
        ''' <param name="fieldName">The field name of the parent XamlControl we get the field name from.</param>
        Public Shared Function GetNameForMirrorFieldParentXamlControl(ByVal fieldType As BaseFieldType, ByVal fieldName As String) As String
            ' Same format, with the type text taken from the enum value rather than from a
            ' control.
            Dim typeLabel As String = EnumValueToLabel.EnumValueToString(fieldType)

            Return String.Format("{0} ({1})", fieldName, typeLabel)
        End Function

        ''' <summary>
        ''' Builds the name for a built-in field: None yields the none label, and any other field
        ''' yields "field label (built-in type label)" only when both parts resolve to non-empty
        ''' text, otherwise the empty string.
        ''' </summary>
        Public Shared Function GetNameForMirrorFieldParentXamlControl(ByVal builtInField As BuiltInField) As String
            Dim result As String = String.Empty

            Select Case builtInField
                Case BuiltInField.None
                    result = Fundamentals.Label.GetLabel("@custom_none")
                Case Else
                    'We build the string in this format: "BUILT-IN FIELD (BUILT-IN-FIELDLABEL)", as per product specifications

                    Dim fieldLabel As String = Field.GetLabelByBuiltInField(builtInField)
                    Dim fieldName As String = String.Empty
                    If Not String.IsNullOrEmpty(fieldLabel) Then
                        ' A label that does not start with "@" leaves fieldName empty, so the
                        ' result stays the empty string.
                        If fieldLabel.StartsWith("@") Then
                            fieldName = Fundamentals.Label.GetLabel(fieldLabel)
                        End If
                    End If

                    Dim typeLabel As String = Fundamentals.Label.GetLabel("@Fieldtype_BuildInField")

                    If Not String.IsNullOrEmpty(fieldName) And Not String.IsNullOrEmpty(typeLabel) Then
                        result = String.Format("{0} ({1})", fieldName, typeLabel)
                    End If
            End Select


            Return result
        End Function

        ''' <summary>
        ''' Reverses the "label (type label)" format: the type text selects baseField through the
        ''' ByRef argument, then either builtInField is set for built-in types or the label is used
        ''' as a key in customFields. Only a matching custom-field key returns a Field; every other
        ''' path returns Nothing, including a successful built-in match. builtInField is left
        ''' untouched when the type is not built-in, and baseField is left untouched on the early
        ''' returns.
        ''' </summary>
        Public Shared Function GetFieldByParentName(ByVal provider As Provider, customFields As GartaNiaDictionary(Of String, Field), ByVal parentFieldName As String, ByVal formType As FormType, ByVal sourceParentField As SourceParentField, ByRef baseField As BaseFieldType?, ByRef builtInField As BuiltInField?) As Field
            'We look for a match in the custom fields (indexed by Label) using the textual value of the parent field name as is seen by end user 
            'Search for ex.: myboxlabel (Text Box)
            If String.IsNullOrEmpty(parentFieldName) Then
                Return Nothing
            End If

            'Test whether parent field name respect "^(.+)\s\((.+)\)$" pattern (remember @label field name is localized)
            Dim pattern As String = "^(.+)\s\((.+)\)$"
            ' The pattern needs at least one character on each side, whitespace before "(" and a
            ' closing ")" at the end, so a bare "myBox" with no type part stops here.
            Dim rx As New Regex(pattern)
            Dim matches As MatchCollection = rx.Matches(parentFieldName)
            If matches Is Nothing OrElse matches.Count = 0 Then
                Return Nothing
            End If

            'Verify that parentFieldName has expected certeria, ex.: "myBoxName (Text Box)"
            Dim firstParenthesisIndex As Integer = parentFieldName.LastIndexOf(" (")
            If firstParenthesisIndex = -1 Then
                Return Nothing
            End If

            ' Parsing splits at the last " (" and the first ")" after it. Example: for "myBox
            ' (Text Box)" the indexes are 5 and 15, so labelPart is "myBox" and fieldTypeString is
            ' Substring(7, 8) = "Text Box". A label that itself contains " (" stays whole.
            Dim endingParenthesisIndex As Integer = parentFieldName.IndexOf(")", firstParenthesisIndex)
            If endingParenthesisIndex = -1 Or endingParenthesisIndex <= firstParenthesisIndex Then
                Return Nothing
            End If

            'Extract label section and verify result
            Dim labelPart As String = parentFieldName.Substring(0, firstParenthesisIndex)
            If String.IsNullOrEmpty(labelPart) Then
                Return Nothing
            End If

            'Extract fieldtype section and verify result
            Dim fieldTypeString As String = String.Empty
            fieldTypeString = parentFieldName.Substring(firstParenthesisIndex + 2, endingParenthesisIndex - firstParenthesisIndex - 2)
            If String.IsNullOrEmpty(fieldTypeString) Then
                Return Nothing
            End If

            'Get basefield and builtinfield according to fieldtypestring extracted
            baseField = EnumValueToLabel.StringToBaseFieldType(fieldTypeString)
            If Not baseField.HasValue Then
                Return Nothing
            End If

            Select Case baseField.Value
                Case BaseFieldType.BuiltInField
                    ' Built-in fields are resolved from the label text and the source; the caller
                    ' reads the result from builtInField, since the function itself returns
                    ' Nothing on this path.
                    builtInField = Field.StringToBaseFieldType(provider, labelPart, sourceParentField)
                Case Else
                    ' An empty or missing dictionary cannot hold a custom field.
                    If customFields Is Nothing OrElse customFields.Count = 0 Then
                        Return Nothing
                    End If
                    If customFields.ContainsKey(labelPart) Then
                        Return customFields(labelPart)
                    Else
                        Exit Function
                    End If
            End Select

            Return Nothing
        End Function

#End Region

#Region "ToDebugString"

        ''' <summary>
        ''' Catches any exception raised while reading the parent, so the debugger display shows the
        ''' exception text instead of failing.
        ''' </summary>
        Public Function ToDebugString() As String
            Dim debugString As String = String.Empty

            Try
                If Not Me.ParentField Is Nothing Then
                    debugString &= String.Format("ParentField: -FieldType: {0}; ", Me.ParentField.FieldType.ToString) & String.Format(" -BuiltInField: {0}; ", Me.ParentField.BuiltInField.ToString)

                    If Not String.IsNullOrEmpty(Me.ParentField.BaseFieldAlias) Then
                        debugString &= String.Format(" -BaseFieldAlias: {0}; ", Me.ParentField.BaseFieldAlias)
                    End If
                End If

                debugString &= String.Format(" ParentFieldSource: {0}; ", Me.ParentFieldSource.ToString)

                If Not String.IsNullOrEmpty(Me.RelatedToName) Then
                    debugString &= String.Format(" RelatedToName: {0}; ", Me.RelatedToName)
                End If
            Catch ex As Exception
                debugString = ex.ToString
            End Try

            Return debugString
        End Function

#End Region

#Region "Public Enum SourceParentField"

        ''' <summary>
        ''' ToXml stores these numbers, so changing them would misread saved forms; the first three
        ''' follow the order of SourceAllItemsArray, and None has neither a label attribute nor a
        ''' text entry.
        ''' </summary>
        Public Enum SourceParentField
            <LabelAttribute("@Currency_CurrentMetaform")>
            CurrentMetaform = 0
            <LabelAttribute("@Currency_ParentField")>
            ParentFields = 1
            <LabelAttribute("@Partpicker_Partpicker")>
            ContactPicker = 2
            ' Further members that callers use, numbered after the last value in order of first use.
            None = 3
        End Enum

#End Region

#Region "Public Shared Function SourceParentFieldFromString(ByVal value As String) As SourceParentField?"

        ''' <summary>
        ''' Compares the text exactly against the cached SourceAllItemsArray entries, so the match
        ''' is case-sensitive and depends on the label texts; empty, unknown and None-like text give
        ''' Nothing.
        ''' </summary>
        Public Shared Function SourceParentFieldFromString(ByVal value As String) As SourceParentField?
            If String.IsNullOrEmpty(value) Then
                Return Nothing
            End If

            If value = SourceAllItemsArray(0) Then
                Return SourceParentField.CurrentMetaform
            ElseIf value = SourceAllItemsArray(1) Then
                Return SourceParentField.ParentFields
            ElseIf value = SourceAllItemsArray(2) Then
                Return SourceParentField.ContactPicker
            Else
                Return Nothing
            End If
        End Function

#End Region

#Region "Public Shared Function StringFromSourceParentField(ByVal value As SourceParentField) As String"

        ''' <summary>
        ''' Inverse of SourceParentFieldFromString; None and any undefined value fall through to
        ''' Nothing.
        ''' </summary>
        Public Shared Function StringFromSourceParentField(ByVal value As SourceParentField) As String
            Select Case value
                Case SourceParentField.CurrentMetaform
                    Return SourceAllItemsArray(0)
                Case SourceParentField.ParentFields
                    Return SourceAllItemsArray(1)
                Case SourceParentField.ContactPicker
                    Return SourceAllItemsArray(2)
            End Select

            Return Nothing
        End Function

#End Region

    End Class

End Namespace
