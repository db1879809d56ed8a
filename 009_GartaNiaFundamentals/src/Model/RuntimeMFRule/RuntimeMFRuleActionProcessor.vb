' Turns a list of rule action rows into one MetaFieldValues entry per row, describing what to do
' to a form field: set or get its value, or change whether it is mandatory or visible.
' SetMetaFormFields walks the rows in order. For each row, SetMetaField parses two XML combo
' items, one for the action and one for the target field, and builds an entry through
' GetMetaFieldValues. It then hands the row's value item to SetMetaFieldFromComboItem, which fills
' in the value, a picker, or a flag. Field definitions are shared through a name-keyed cache,
' seeded by the constructor and filled on misses. Record system values come from a FieldExtractor
' and its dictionary, both created lazily on first use and then reused.
Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.RuntimeMFRule

    Public Class RuntimeMFRuleActionProcessor
        Inherits GartaNiaObject

#Region "Properties and backing fields"

        ''' <summary>
        ''' Record and table that the FieldExtractor reads system values from. They are assigned
        ''' only by the constructor and never change afterwards.
        ''' </summary>
        Private _RecordId As Integer
        Private _TableId As Enums.TableId
        ''' <summary>
        ''' Lazily created extractor and its field dictionary. After the first successful read, the
        ''' same instances serve every later lookup by this processor.
        ''' </summary>
        Private _FieldExtractorSystemValues As FieldExtractor
        Private _GartaNiaFieldsSystemValues As GartaNiaDictionary(Of String, String) = Nothing

        ''' <summary>
        ''' Builds the extractor on first access from the provider, record id, table id and current
        ''' culture name. Once built, it is never rebuilt or reset, so later reads see the values
        ''' captured by the first build.
        ''' </summary>
        Public ReadOnly Property FieldExtractorSystemValues As FieldExtractor
            Get
                If Me._FieldExtractorSystemValues Is Nothing Then
                    Try
                        ' Any failure in the constructor or the offset setters is caught below,
                        ' and the half-built state is not kept. The field is assigned before the
                        ' offsets, so a throw from an offset call leaves the field already set.
                        Me._FieldExtractorSystemValues = New FieldExtractor(Me._Provider, Me._RecordId, Me._TableId, Globalization.CultureInfo.CurrentCulture.Name, False, True, Nothing)
                        ' The offsets are set right after construction, before any system values
                        ' are read through GartaNiaFieldsSystemValues.
                        Me._FieldExtractorSystemValues.LocalOffsetHoursSummer = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer()
                        Me._FieldExtractorSystemValues.LocalOffsetHoursWinter = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter()
                    Catch ex As Exception
                        ' The original exception survives only as text inside the new message, not
                        ' as InnerException. Callers therefore see a plain Exception type.
                        Throw New Exception("Failed to initialize FieldExtractor. Possibly object was deleted." & vbCrLf & "Text of exception: " & ex.ToString)
                    End Try
                End If
                Return Me._FieldExtractorSystemValues
            End Get
        End Property

        Private ReadOnly Property GartaNiaFieldsSystemValues As GartaNiaDictionary(Of String, String)
            Get
                ' The result is cached after the first non-Nothing read. If GetGartaniaFields
                ' returns Nothing, the call is repeated on the next access.
                If Me._GartaNiaFieldsSystemValues Is Nothing Then
                    ' The getter above either returns an instance or throws, so reaching
                    ' GetGartaniaFields means the extractor was built.
                    If Me.FieldExtractorSystemValues IsNot Nothing Then
                        Me._GartaNiaFieldsSystemValues = Me.FieldExtractorSystemValues.GetGartaniaFields()
                    End If
                End If
                Return Me._GartaNiaFieldsSystemValues
            End Get
        End Property
        ''' <summary>
        ''' Field definitions keyed by field name, using the default case-sensitive string
        ''' comparison. A key may map to Nothing when a lookup by name found no field.
        ''' </summary>
        Private _MetaFieldCache As Dictionary(Of String, Field)
        Public Property MetaFieldCache As Dictionary(Of String, Field)
            Get
                ' Creates an empty dictionary on demand, so the getter never returns Nothing, even
                ' right after the setter was given Nothing.
                If Me._MetaFieldCache Is Nothing Then
                    Me._MetaFieldCache = New Dictionary(Of String, Field)
                End If
                Return Me._MetaFieldCache
            End Get
            Set(value As Dictionary(Of String, Field))
                Me._MetaFieldCache = value
            End Set
        End Property


#End Region

#Region "Constructors"
        ''' <summary>
        ''' Seeds the field cache from fieldList so that GetMetaFieldValues can avoid loading those
        ''' fields by name. A Nothing list simply leaves the cache empty.
        ''' </summary>
        Public Sub New(provider As Provider, tableId As Enums.TableId, recordId As Integer, fieldList As GartaNiaObjectList(Of Field))
            MyBase.New(provider)

            Me._TableId = tableId
            Me._RecordId = recordId
            If fieldList IsNot Nothing Then
                For Each metaField In fieldList
                    ' With duplicate names the first field wins. For example, two fields both
                    ' named "Amount" keep the first one. Without this check, Add would throw
                    ' ArgumentException on the second.
                    If Not Me.MetaFieldCache.ContainsKey(metaField.Name) Then
                        Me.MetaFieldCache.Add(metaField.Name, metaField)
                    End If
                Next
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Appends one entry per row, in row order, to metaFieldValuesList. The list is ByRef, so a
        ''' Nothing list is replaced by a new one the caller receives. An entry is Nothing when
        ''' either combo XML in its row fails to parse. On success the function returns True; any
        ''' failure surfaces as an exception instead.
        ''' </summary>
        Public Function SetMetaFormFields(setMetaFormFieldList As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList, rule As RuntimeMFRule, ByRef metaFieldValuesList As List(Of SomeTempClasses.MetaFieldValues)) As Boolean
            Try
                If metaFieldValuesList Is Nothing Then
                    metaFieldValuesList = New List(Of SomeTempClasses.MetaFieldValues)
                End If
                For Each setMetaFormField In setMetaFormFieldList
                    Dim metaFieldValues = Me.SetMetaField(setMetaFormField)
                    metaFieldValuesList.Add(metaFieldValues)
                Next
            Catch ex As Exception
                ' Rethrows as a plain Exception carrying the original's ToString text. Entries
                ' added before the failing row stay in metaFieldValuesList, because the list is
                ' shared with the caller.
                Throw New Exception(ex.ToString)
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Each SetMetaField overload stores the value as a string in FieldValue. Only the
        ''' conversion to text differs between them.
        ''' </summary>
        Private Sub SetMetaField(metaFieldValues As SomeTempClasses.MetaFieldValues, value As String)
            Dim valueToAssign As String = value
            metaFieldValues.FieldValue = valueToAssign
        End Sub
        Private Sub SetMetaField(metaFieldValues As SomeTempClasses.MetaFieldValues, value As Integer)
            ' Uses current-culture formatting, so a negative number takes the culture's minus
            ' sign.
            Dim valueToAssign As String = value.ToString
            metaFieldValues.FieldValue = valueToAssign
        End Sub
        Private Sub SetMetaField(metaFieldValues As SomeTempClasses.MetaFieldValues, value As Double)
            ' Uses current-culture formatting, so 1.5 becomes "1.5" under an invariant-style
            ' culture and "1,5" under a comma-decimal culture.
            Dim valueToAssign As String = value.ToString
            metaFieldValues.FieldValue = valueToAssign
        End Sub

        Private Sub SetMetaField(metaFieldValues As SomeTempClasses.MetaFieldValues, value As Boolean)
            ' CInt of a Boolean gives -1 for True, so True is stored as "-1" and False as "0".
            Dim valueToAssign As String = (CInt(value)).ToString
            metaFieldValues.FieldValue = valueToAssign
        End Sub
        Private Sub SetMetaField(metaFieldValues As SomeTempClasses.MetaFieldValues, value As Date)
            ' Stored as an OLE Automation date number. For example, 2000-01-01 at midnight is
            ' 36526, and noon on that day is 36526.5. The fraction is formatted with the current
            ' culture's decimal separator.
            Dim valueToAssign = value.ToOADate.ToString
            metaFieldValues.FieldValue = valueToAssign
        End Sub

        ''' <summary>
        ''' Marks visibility only. The field's value and Action are left as they are.
        ''' </summary>
        Private Sub SetMetaFieldVisibility(metaFieldValues As SomeTempClasses.MetaFieldValues, visible As Boolean)
            metaFieldValues.Visible = visible

        End Sub
        ''' <summary>
        ''' Marks the mandatory flag only. The field's value and Action are left as they are.
        ''' </summary>
        Private Sub SetMetaFieldMandatory(metaFieldValues As SomeTempClasses.MetaFieldValues, mandatory As Boolean)
            metaFieldValues.Mandatory = mandatory
        End Sub

        ''' <summary>
        ''' Builds the entry for one row. Combo0 holds the action and Combo1 holds the target field.
        ''' If either fails to parse, the function returns Nothing. The row's value is fetched as an
        ''' object whose shape depends on the target field's BaseFieldType.
        ''' </summary>
        Private Function SetMetaField(setMetaFormField As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField) As SomeTempClasses.MetaFieldValues
            Dim metaFieldValues As SomeTempClasses.MetaFieldValues = Nothing
            Dim action As SharedControls.ComboItem = Nothing
            If SharedControls.ComboItem.TryFromXMLString(setMetaFormField.Combo0, action) Then
                Dim metaFieldComboItem As SharedControls.ComboItem = Nothing
                If SharedControls.ComboItem.TryFromXMLString(setMetaFormField.Combo1, metaFieldComboItem) Then
                    ' The entry is created before the action is checked. An action code that
                    ' matches no Case below still yields an entry with FieldName and Tag, but no
                    ' Action assigned here.
                    metaFieldValues = Me.GetMetaFieldValues(metaFieldComboItem.NameMember, metaFieldComboItem.BaseFieldType)
                    ' ValueMember is cast straight to the enum, so numbers with no matching Case
                    ' fall through without error.
                    Select Case CType(action.ValueMember, Enums.ConditionRowActionType)
                        Case Enums.ConditionRowActionType.SetFieldValue
                            metaFieldValues.Action = Enums.ConditionRowActionType.SetFieldValue
                            Dim metaFieldValueCombiItemObject As Object = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.GetValueMemberObject(setMetaFormField, metaFieldComboItem.BaseFieldType)
                            ' A Nothing value clears the entry while keeping Action set to
                            ' SetFieldValue.
                            If metaFieldValueCombiItemObject Is Nothing Then
                                metaFieldValues.Clear()
                            ElseIf TypeOf metaFieldValueCombiItemObject Is SharedControls.ComboItem Then
                                Dim metaFieldValueCombitem As SharedControls.ComboItem = DirectCast(metaFieldValueCombiItemObject, SharedControls.ComboItem)
                                Me.SetMetaFieldFromComboItem(metaFieldValues, Enums.ConditionRowActionType.SetFieldValue, metaFieldComboItem, metaFieldValueCombitem)
                            End If
                        Case Enums.ConditionRowActionType.GetFieldValue
                            metaFieldValues.Action = Enums.ConditionRowActionType.GetFieldValue
                            Dim metaFieldValueCombiItemObject As Object = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.GetValueMemberObject(setMetaFormField, metaFieldComboItem.BaseFieldType)
                            If metaFieldValueCombiItemObject Is Nothing Then
                                metaFieldValues.Clear()
                            ElseIf TypeOf metaFieldValueCombiItemObject Is SharedControls.ComboItem Then
                                Dim metaFieldValueCombitem As SharedControls.ComboItem = DirectCast(metaFieldValueCombiItemObject, SharedControls.ComboItem)
                                Me.SetMetaFieldFromComboItem(metaFieldValues, Enums.ConditionRowActionType.GetFieldValue, metaFieldComboItem, metaFieldValueCombitem)
                            ElseIf TypeOf metaFieldValueCombiItemObject Is Integer Then
                                SetMetaField(metaFieldValues, CInt(metaFieldValueCombiItemObject))
                            ElseIf TypeOf metaFieldValueCombiItemObject Is Double Then
                                SetMetaField(metaFieldValues, CDbl(metaFieldValueCombiItemObject))
                            ElseIf TypeOf metaFieldValueCombiItemObject Is String Then
                                ' Strings are stored only for Text or Note fields, or for
                                ' ComboAsString fields whose built-in type maps to Text or Note.
                                ' For those ComboAsString fields an empty string clears the entry,
                                ' while a plain Text or Note field stores the empty string as is.
                                Select Case metaFieldComboItem.BaseFieldType
                                    Case Enums.Designer.BaseFieldType.Text,
                                         Enums.Designer.BaseFieldType.Note
                                        SetMetaField(metaFieldValues, CStr(metaFieldValueCombiItemObject))
                                    Case Enums.Designer.BaseFieldType.ComboAsString
                                        ' The target field's TypeMember is read as a built-in
                                        ' field identifier and mapped to a base field type.
                                        Dim baseFieldType As Enums.Designer.BaseFieldType = Converting.ConvertToBaseFieldType(CType(metaFieldComboItem.TypeMember, Model.MicrosoftOfficeProperty.GartaniaBuiltInField))
                                        Select Case baseFieldType
                                            Case Enums.Designer.BaseFieldType.Text, Enums.Designer.BaseFieldType.Note
                                                If String.IsNullOrEmpty(CStr(metaFieldValueCombiItemObject)) Then
                                                    metaFieldValues.Clear()
                                                Else
                                                    SetMetaField(metaFieldValues, CStr(metaFieldValueCombiItemObject))
                                                End If
                                        End Select
                                End Select
                            End If
                        ' Action is assigned only inside the ComboItem branch. Any other value
                        ' type returns the entry with no mandatory or visibility change.
                        Case Enums.ConditionRowActionType.ChangeMandatoryProperty
                            Dim metaFieldValueCombiItemObject As Object = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.GetValueMemberObject(setMetaFormField, metaFieldComboItem.BaseFieldType)
                            If TypeOf metaFieldValueCombiItemObject Is SharedControls.ComboItem Then
                                Dim metaFieldValueCombitem As SharedControls.ComboItem = DirectCast(metaFieldValueCombiItemObject, SharedControls.ComboItem)
                                metaFieldValues.Action = Enums.ConditionRowActionType.ChangeMandatoryProperty
                                Me.SetMetaFieldFromComboItem(metaFieldValues, Enums.ConditionRowActionType.ChangeMandatoryProperty, metaFieldComboItem, metaFieldValueCombitem)
                            End If
                        Case Enums.ConditionRowActionType.ChangeVisibleProperty
                            Dim metaFieldValueCombiItemObject As Object = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormField.GetValueMemberObject(setMetaFormField, metaFieldComboItem.BaseFieldType)
                            If TypeOf metaFieldValueCombiItemObject Is SharedControls.ComboItem Then
                                Dim metaFieldValueCombitem As SharedControls.ComboItem = DirectCast(metaFieldValueCombiItemObject, SharedControls.ComboItem)
                                metaFieldValues.Action = Enums.ConditionRowActionType.ChangeVisibleProperty
                                Me.SetMetaFieldFromComboItem(metaFieldValues, Enums.ConditionRowActionType.ChangeVisibleProperty, metaFieldComboItem, metaFieldValueCombitem)
                            End If
                    End Select
                End If
            End If

            Return metaFieldValues
        End Function

        ''' <summary>
        ''' Fills the entry from a value combo item. The choice depends on the action first, then on
        ''' the value item's own BaseFieldType, and for ComboAsString on the target field's built-in
        ''' type. Unsupported types give a failed OperationResult, but the callers in this class
        ''' discard the result, so an unsupported type just leaves the entry unfilled.
        ''' </summary>
        Private Function SetMetaFieldFromComboItem(metaFieldValues As SomeTempClasses.MetaFieldValues, actionType As Enums.ConditionRowActionType, fieldComboItem As SharedControls.ComboItem, valueComboItem As SharedControls.ComboItem) As OperationResult
            Dim returnOperationResult As OperationResult = OperationResult.GetSuccessResult()

            Select Case actionType
                Case Enums.ConditionRowActionType.SetFieldValue, Enums.ConditionRowActionType.GetFieldValue
                    Select Case valueComboItem.BaseFieldType
                        ' Custom value lists, user email and user name add nothing to the entry.
                        Case Enums.Designer.BaseFieldType.CustomValueList
                        Case Enums.Designer.BaseFieldType.SystemValue
                            Select Case CType(valueComboItem.TypeMember, Enums.Workflow.ValueType)
                                Case Enums.Workflow.ValueType.CurrentUserEmail,
                                    Enums.Workflow.ValueType.CurrentUserName
                                ' Adds the user's manager, not the user. For example, ValueMember
                                ' 12 with ManagerId 7 adds a Users picker for 7. A ManagerId of 0,
                                ' a missing user, or a userId of 0 or less adds nothing.
                                Case Enums.Workflow.ValueType.CurrentUserId
                                    Dim userId As Integer = valueComboItem.ValueMember
                                    If userId > 0 Then
                                        Dim user As Model.Users.User = Model.Users.User.LoadById(Me._Provider, userId, False, False)
                                        If user IsNot Nothing Then
                                            If user.ManagerId > 0 Then
                                                metaFieldValues.AddPicker(Enums.TableId.Users, user.ManagerId)
                                            End If
                                        End If
                                    End If
                                ' Passes the system value string itself to AddPicker, with a space
                                ' as the separator argument.
                                Case Enums.Workflow.ValueType.CurrentUserFullName
                                    If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                        metaFieldValues.AddPicker(Enums.TableId.Users, Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), " "c)
                                    End If
                                Case Enums.Workflow.ValueType.CurrentUserIdFromString
                                    If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                        Dim currentUserId As String = Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember)
                                        If Not String.IsNullOrEmpty(currentUserId) Then
                                            ' Only the first space-separated token is used as the
                                            ' id, parsed with invariant culture. For example, "42
                                            ' rest of text" gives 42, whose manager is then added
                                            ' as in the CurrentUserId case. A non-numeric first
                                            ' token adds nothing.
                                            Dim words() As String = currentUserId.Split(CChar(" "))
                                            'get the user id
                                            If words.Length > 0 Then
                                                Dim userId As Integer
                                                If Integer.TryParse(words(0), System.Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, userId) Then

                                                    Dim user As Model.Users.User = Model.Users.User.LoadById(Me._Provider, userId, False, False)
                                                    If user IsNot Nothing Then
                                                        If user.ManagerId > 0 Then
                                                            metaFieldValues.AddPicker(Enums.TableId.Users, user.ManagerId)
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                            End Select
                        Case Enums.Designer.BaseFieldType.Number
                            ' Number and Decimal values come from the system values dictionary by
                            ' NameMember. A missing key or a failed parse leaves the entry
                            ' unchanged.
                            If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                Dim numberValue As Integer
                                If Parsing.TryParseInteger(Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), numberValue) Then
                                    SetMetaField(metaFieldValues, numberValue)
                                End If
                            End If
                        Case Enums.Designer.BaseFieldType.Decimal
                            If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                Dim numberValue As Double
                                If Parsing.TryParseDouble(Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), numberValue) Then
                                    SetMetaField(metaFieldValues, numberValue)
                                End If
                            End If
                        Case Enums.Designer.BaseFieldType.Text,
                            Enums.Designer.BaseFieldType.Note
                            ' Text and Note copy the system value unchanged. A missing key leaves
                            ' the entry unchanged.
                            If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                SetMetaField(metaFieldValues, CStr(Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember)))
                            End If
                        Case Enums.Designer.BaseFieldType.YesNo
                            ' Stores ValueMember through the numeric overload, so 1 becomes "1".
                            SetMetaField(metaFieldValues, valueComboItem.ValueMember)
                        Case Enums.Designer.BaseFieldType.CheckBox
                            ' Here and in the cases below, a TypeMember of -1 means the value
                            ' comes from the system values dictionary by NameMember. Any other
                            ' TypeMember means ValueMember holds the value.
                            If valueComboItem.TypeMember = -1 Then
                                If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                    ' CBool converts the stored string, for example "True" or "1".
                                    ' A string it cannot convert throws InvalidCastException,
                                    ' which SetMetaFormFields rethrows.
                                    SetMetaField(metaFieldValues, CBool(Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember)))
                                Else
                                    SetMetaField(metaFieldValues, False)
                                End If

                            Else
                                ' Any non-zero ValueMember counts as checked and is stored as
                                ' "-1".
                                SetMetaField(metaFieldValues, valueComboItem.ValueMember <> 0)
                            End If

                        Case Enums.Designer.BaseFieldType.DateAndTime
                            ' The date comes from a predetermined-date kind in TypeMember and a
                            ' number in ValueMember. Taking .Date drops the time, so the stored
                            ' number is whole, for example 36526 rather than 36526.5.
                            Dim dateValue As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetDate(CType(valueComboItem.TypeMember, Enums.PredeterminedDate), valueComboItem.ValueMember)
                            SetMetaField(metaFieldValues, dateValue.Date)
                        Case Enums.Designer.BaseFieldType.User
                            If valueComboItem.TypeMember = -1 Then
                                If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                    metaFieldValues.AddPicker(Enums.TableId.Users, Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), " "c)
                                End If
                            Else
                                ' A fixed user id must be positive to add a picker. Zero or less
                                ' clears the entry.
                                If valueComboItem.ValueMember > 0 Then
                                    metaFieldValues.AddPicker(Enums.TableId.Users, valueComboItem.ValueMember)
                                Else
                                    metaFieldValues.Clear()
                                End If
                            End If
                        Case Enums.Designer.BaseFieldType.Record
                            ' The table is derived from the node type before the -1 check. In the
                            ' -1 branch, -1 itself is converted as a node type. Unlike User,
                            ' WorkFlow and Rule, a fixed ValueMember is passed to AddPicker even
                            ' when it is zero or negative.
                            Dim nodeType As Enums.NodeType = CType(valueComboItem.TypeMember, Enums.NodeType)
                            Dim isDefined As Boolean = True
                            Dim tableId As Enums.TableId = Enums.Convert.NodeTypeToTableId(nodeType, isDefined)
                            If valueComboItem.TypeMember = -1 Then

                                If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                    metaFieldValues.AddPicker(tableId, Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), " "c)
                                End If
                            Else
                                metaFieldValues.AddPicker(tableId, valueComboItem.ValueMember)
                            End If
                        Case Enums.Designer.BaseFieldType.WorkFlow
                            ' The WorkFlow and Rule cases follow the same pattern as User, but
                            ' target their own tables.
                            If valueComboItem.TypeMember = -1 Then
                                If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                    metaFieldValues.AddPicker(Enums.TableId.WorkFlow, Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), " "c)
                                End If
                            Else
                                If valueComboItem.ValueMember > 0 Then
                                    metaFieldValues.AddPicker(Enums.TableId.WorkFlow, valueComboItem.ValueMember)
                                Else
                                    metaFieldValues.Clear()
                                End If
                            End If
                        Case Enums.Designer.BaseFieldType.Rule
                            If valueComboItem.TypeMember = -1 Then
                                If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                    metaFieldValues.AddPicker(Enums.TableId.Rule, Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember), " "c)
                                End If
                            Else
                                If valueComboItem.ValueMember > 0 Then
                                    metaFieldValues.AddPicker(Enums.TableId.Rule, valueComboItem.ValueMember)
                                Else
                                    metaFieldValues.Clear()
                                End If
                            End If

                        Case Enums.Designer.BaseFieldType.ComboAsString
                            ' Branches on the target field's built-in type, not on the value item.
                            ' A ComboAsString target stores ValueMember as a number string. A User
                            ' target adds a picker for a positive id or clears the entry. Text or
                            ' Note targets copy the system value. Any other mapped type leaves the
                            ' entry unchanged.
                            Select Case Converting.ConvertToBaseFieldType(CType(fieldComboItem.TypeMember, Model.MicrosoftOfficeProperty.GartaniaBuiltInField))
                                Case Enums.Designer.BaseFieldType.ComboAsString
                                    SetMetaField(metaFieldValues, valueComboItem.ValueMember)
                                Case Enums.Designer.BaseFieldType.User
                                    If valueComboItem.ValueMember > 0 Then
                                        metaFieldValues.AddPicker(Enums.TableId.Users, valueComboItem.ValueMember)
                                    Else
                                        metaFieldValues.Clear()
                                    End If
                                Case Enums.Designer.BaseFieldType.Text, Enums.Designer.BaseFieldType.Note
                                    If Me.GartaNiaFieldsSystemValues.ContainsKey(valueComboItem.NameMember) Then
                                        SetMetaField(metaFieldValues, CStr(Me.GartaNiaFieldsSystemValues(valueComboItem.NameMember)))
                                    End If
                            End Select
                        Case Enums.Designer.BaseFieldType.Label,
                             Enums.Designer.BaseFieldType.PurchaseInvoice,
                             Enums.Designer.BaseFieldType.TwoColumnsLayout,
                             Enums.Designer.BaseFieldType.ThreeColumnsLayout,
                             Enums.Designer.BaseFieldType.FourColumnsLayout,
                             Enums.Designer.BaseFieldType.AdministrationEntry,
                             Enums.Designer.BaseFieldType.FinancialEntryType,
                             Enums.Designer.BaseFieldType.FinancialEntryTypeMaster,
                             Enums.Designer.BaseFieldType.Unknown
                            ' The message names the target field's base type. These listed types
                            ' and any unlisted type get the same failed result.
                            returnOperationResult.ChangeStatusToFailed(String.Format("{0} meta field is not supported yet", fieldComboItem.BaseFieldType.ToString), Nothing)
                        Case Else
                            returnOperationResult.ChangeStatusToFailed(String.Format("{0} meta field is not supported yet", fieldComboItem.BaseFieldType.ToString), Nothing)
                    End Select
                Case Enums.ConditionRowActionType.ChangeMandatoryProperty
                    ' ValueMember is cast to the mandatory enum. A value matching neither Case
                    ' leaves Mandatory unchanged.
                    Dim mandatoryAction As Enums.ConditionRowMandatoryAction = CType(valueComboItem.ValueMember, Enums.ConditionRowMandatoryAction)
                    Select Case mandatoryAction
                        Case Enums.ConditionRowMandatoryAction.Mandatory
                            SetMetaFieldMandatory(metaFieldValues, True)
                        Case Enums.ConditionRowMandatoryAction.NotMandatory
                            SetMetaFieldMandatory(metaFieldValues, False)
                    End Select
                Case Enums.ConditionRowActionType.ChangeVisibleProperty
                    ' ValueMember is cast to the visibility enum. A value matching neither Case
                    ' leaves Visible unchanged.
                    Dim visibleAction As Enums.ConditionRowVisibleAction = CType(valueComboItem.ValueMember, Enums.ConditionRowVisibleAction)
                    Select Case visibleAction
                        Case Enums.ConditionRowVisibleAction.Visible
                            SetMetaFieldVisibility(metaFieldValues, True)
                        Case Enums.ConditionRowVisibleAction.Invisible
                            SetMetaFieldVisibility(metaFieldValues, False)
                    End Select
            End Select

            Return returnOperationResult
        End Function
        ''' <summary>
        ''' Always returns a new entry carrying the field name. Tag holds the field definition
        ''' whenever one is known.
        ''' </summary>
        Private Function GetMetaFieldValues(fieldName As String, baseFieldType As Enums.Designer.BaseFieldType) As SomeTempClasses.MetaFieldValues
            Dim metaFieldValues As New SomeTempClasses.MetaFieldValues(baseFieldType)
            metaFieldValues.FieldName = fieldName

            Dim metaField As Field
            If Me.MetaFieldCache.ContainsKey(fieldName) Then
                metaField = Me.MetaFieldCache(fieldName)
            Else
                ' The loaded result is cached even when it is Nothing, so a name that was not
                ' found is not looked up again by this processor.
                metaField = Field.LoadByName(Me._Provider, fieldName)
                Me.MetaFieldCache.Add(fieldName, metaField)
            End If
            ' Tag stays unset when no field with that name exists, and the entry is still
            ' returned.
            If metaField IsNot Nothing Then
                metaFieldValues.Tag = metaField
            End If

            Return metaFieldValues
        End Function

    End Class

End Namespace
