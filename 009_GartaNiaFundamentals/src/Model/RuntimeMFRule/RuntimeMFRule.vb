' Represents a stored rule made of a condition XML string (Rule) and an action XML string
' (Action), plus audit data and the tables it applies to. Parsing methods read those strings to
' report which field names the condition refers to and which fields the actions target. Shared
' methods check that a provider was given and pass load, save, delete and name checks to its
' RuntimeMFRule member. ToXml and FromXml round-trip every property as attributes, including the
' Selected and Dirty flags. Changing Selected marks the object Dirty.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GartaNia.Workflow.ActivitiesV1.DesigneClasses
Imports GartaNia.SharedControls
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model.RuntimeMFRule

    Public Class RuntimeMFRule

        Inherits GartaNiaObject

        ''' <summary>
        ''' Public limit for Name length; the Name property itself accepts any length, so callers
        ''' have to apply it.
        ''' </summary>
        Public Const MaxNameLength As Integer = 50

#Region "Constructor"

        ''' <summary>
        ''' Serialization use only
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Create new RuntimeMFRule object
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Create(ByVal provider As Provider) As RuntimeMFRule
            ' Create is the public way to get an instance, since the constructor is protected;
            ' FromXml also builds through it.
            Dim EN As New RuntimeMFRule(provider)
            Return EN
        End Function

#End Region ' Constructor

#Region "Properties"

        Public Property RuntimeMFRuleId As Integer

        Public Property Name As String

        Public Property Enabled As Boolean

        Public Property Rule As String

        Public Property Action As String

        Public Property Created As Date

        ''' <summary>
        ''' Created is kept in UTC and this property converts on the way in and out. By .NET rules,
        ''' ToUniversalTime treats an Unspecified-kind value as local time, so a plain date typed by
        ''' the user is shifted by the machine's offset before storage.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime()
            End Get
            Set(value As Date)
                Created = value.ToUniversalTime()
            End Set
        End Property

        Public Property CreatedBy As Integer

        Public Property LastEdited As Date

        Public Property LastEditedBy As Integer

        Public Property CreatedByDisplayName As String

        Public Property TableId As TableId

        Public Property ConditionTableId As TableId

        Public Property InUse As Boolean

        Private _Selected As Boolean

        ''' <summary>
        ''' Uzywane do sprawdzania czy rule jest do zaznaczenia (na diable - designer formatki - prawi trun time field)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Selected As Boolean
            Set(value As Boolean)
                ' Dirty is raised only when the value actually changes, so setting Selected to its
                ' current value leaves Dirty alone. This setter never lowers Dirty; that needs an
                ' explicit Dirty = False.
                If Me._Selected <> value Then
                    Me.Dirty = True
                End If
                Me._Selected = value
            End Set
            Get
                Return Me._Selected
            End Get
        End Property


        Private _Dirty As Boolean

        ''' <summary>
        ''' Uzywane do zaznaczenia ze pole zostalo zaznaczone/odznaczone (potrzebne do zapisywania)
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property Dirty As Boolean
            Set(value As Boolean)
                Me._Dirty = value
            End Set
            Get
                Return Me._Dirty
            End Get
        End Property

        ''' <summary>
        ''' The fieldsToPlace list is ByRef and is created when Nothing, so the caller always gets a
        ''' list back. Names already in it are kept, so passing one list to several rules collects
        ''' their fields without duplicates. Returns True if at least one action row changes
        ''' visibility or mandatory state.
        ''' </summary>
        Public Function HasVisibilityOrMandatoryAction(ByRef fieldsToPlace As List(Of String)) As Boolean
            Dim rval As Boolean = False
            If fieldsToPlace Is Nothing Then
                fieldsToPlace = New List(Of String)
            End If
            If Not String.IsNullOrEmpty(Me.Action) Then
                ' Each row's Combo0 holds the action type and Combo1 the target field, both as
                ' ComboItem XML.
                Dim setMetaFormActionList As SetMetaFormFieldList = SetMetaFormFieldList.FromXMLString(Me.Action)
                If setMetaFormActionList IsNot Nothing Then
                    For Each row In setMetaFormActionList
                        Dim actionType As ConditionRowActionType = SingleConditionRow.GetActionType(ComboItem.FromXMLString(row.Combo0))
                        If actionType = ConditionRowActionType.MoveFieldVisibility OrElse actionType = ConditionRowActionType.ChangeMandatory Then
                            Dim combo1 As ComboItem = ComboItem.FromXMLString(row.Combo1)
                            ' Names are lower-cased before the duplicate check. For example, a
                            ' visibility action on "Amount" and a mandatory action on "amount" add
                            ' "amount" only once.
                            If Not fieldsToPlace.Contains(combo1.NameMember.ToLower) Then
                                fieldsToPlace.Add(combo1.NameMember.ToLower)
                            End If
                            rval = True
                        End If
                    Next
                End If
            End If
            Return rval
        End Function

#End Region ' Properties

#Region "Serialization Methods"

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Tworzy kopię obiektu
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Function Clone() As RuntimeMFRule
            ' Shadows rather than Overrides, so the typed result comes only when the call is made
            ' through a RuntimeMFRule reference. DirectCast throws InvalidCastException if the
            ' base clone is of another type.
            Return DirectCast(MyBase.Clone(), RuntimeMFRule)
        End Function

        ''' <summary>
        ''' Precondition: Rule must be well-formed XML whose root element has a child named
        ''' Condition. Otherwise LoadXml throws XmlException, or a missing Condition element yields
        ''' Nothing and GetAttribute fails. A missing code attribute returns an empty string.
        ''' </summary>
        Public Function ExtractRuleCode() As String
            If Not String.IsNullOrEmpty(rule) Then
                Dim domRuleCondition As New XmlDocument()
                ' Clearing the resolver stops the document from loading external DTDs or entities
                ' while parsing rule text.
                domRuleCondition.XmlResolver = Nothing
                domRuleCondition.LoadXml(rule)
                Return domRuleCondition.DocumentElement("Condition").GetAttribute("code")
            End If
            Return String.Empty
        End Function

        Public Function GetConditionFieldNames() As List(Of String)
            Dim retList As New List(Of String)
            Dim conditionCode As String = ExtractRuleCode()
            If Not String.IsNullOrEmpty(conditionCode) Then
                ' Field references are words in square brackets. For example, "[Amount] > 10 OR
                ' [Status] = 1 AND [Amount] < 5" yields Amount and Status. A name with spaces or
                ' hyphens, such as "[Due Date]", is not matched because \w excludes them.
                Dim regexFindFieldName As New Regex("\[\w+\]")
                Dim allFound As MatchCollection = regexFindFieldName.Matches(conditionCode)
                For Each fieldName As Match In allFound
                    Dim nameMember As String = fieldName.Value.Trim("["c).Trim("]"c)
                    ' The duplicate check here is case-sensitive and names keep their original
                    ' case, unlike HasVisibilityOrMandatoryAction, which lower-cases them.
                    If Not retList.Contains(nameMember) Then
                        retList.Add(nameMember)
                    End If
                Next
            End If
            Return retList
        End Function

        ''' <summary>
        ''' Collects the target field of every action row, whatever its action type.
        ''' TryFromXMLString skips rows whose Combo1 cannot be parsed instead of throwing.
        ''' </summary>
        Public Function GetActionFieldNames() As List(Of String)
            Dim retList As New List(Of String)
            If Not String.IsNullOrEmpty(action) Then
                Dim setMetaFormActionList As SetMetaFormFieldList = SetMetaFormFieldList.FromXMLString(action)
                If setMetaFormActionList IsNot Nothing Then
                    For Each row In setMetaFormActionList
                        Dim actionField As ComboItem
                        If ComboItem.TryFromXMLString(row.Combo1, actionField) AndAlso Not retList.Contains(actionField.NameMember) Then
                            retList.Add(actionField.NameMember)
                        End If
                    Next
                End If
            End If
            Return retList
        End Function

#End Region 'Serialization Methods

        ''' <summary>
        ''' Copy MFRule data
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="sourceRuntimeMFRule"></param>
        ''' <remarks></remarks>
        Public Shared Function Copy(provider As Provider, sourceRuntimeMFRule As RuntimeMFRule, targetName As String, saveAfterCopy As Boolean) As RuntimeMFRule
            ' Returns Nothing when the source is Nothing. Every other field, including Created,
            ' CreatedBy and Enabled, comes over from the clone unchanged.
            Dim newRuntimeMFRule As RuntimeMFRule = Nothing
            If sourceRuntimeMFRule IsNot Nothing Then
                newRuntimeMFRule = sourceRuntimeMFRule.Clone()
                ' The id is zeroed so the copy does not carry the source's id. When it is saved,
                ' the id returned by the provider replaces the zero.
                newRuntimeMFRule.RuntimeMFRuleId = 0
                newRuntimeMFRule.Name = targetName
                If (saveAfterCopy) Then
                    newRuntimeMFRule.RuntimeMFRuleId = newRuntimeMFRule.Save(provider, newRuntimeMFRule)
                End If
            End If
            Return newRuntimeMFRule
        End Function

#Region "Shortcuts"

        Public Sub AddFormRelation(ByVal formId As Integer)
            ' Uses the current RuntimeMFRuleId as it stands, so a rule created or copied without
            ' saving still passes 0.
            Me.Provider.RuntimeMFRule.AddFormRelation(formId, Me.RuntimeMFRuleId)
        End Sub

        Public Sub DeleteFormRelation(ByVal formId As Integer)
            Me.Provider.RuntimeMFRule.DeleteFormRelation(formId, Me.RuntimeMFRuleId)
        End Sub

        ' Save
        Public Sub Save()
            ' The integer returned by the provider is discarded here, so RuntimeMFRuleId is not
            ' updated. Copy uses the shared overload to capture the new id.
            Provider.RuntimeMFRule.Save(Me)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, ByVal runtimeMFRule As RuntimeMFRule) As Integer
            ' Like every shared shortcut below, throws ArgumentNullException before delegating
            ' when no provider is given.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.Save(runtimeMFRule)
        End Function

        ''' <summary>
        ''' given formId and determine which files should be displayed
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="formId"></param>
        ''' <param name="tableId"></param>
        ''' <param name="loadOnlyMapped">true zwraca tylko te zmapowane, false - te co nie sa zmapowane</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function LoadForMappingOrMapped(ByVal provider As Provider, ByVal formId As Integer, ByVal tableId As TableId, ByVal loadOnlyMapped As Boolean) As GartaNiaObjectList(Of RuntimeMFRule)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.LoadForMapping(formId, tableId, loadOnlyMapped)
        End Function

        ' Load all by tableId
        Public Shared Function LoadAll(ByVal provider As Provider, tableId As TableId, Optional isShortLoadMode As Boolean = False) As GartaNiaObjectList(Of RuntimeMFRule)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.LoadAll(tableId, isShortLoadMode)
        End Function

        ' Load Enabled
        Public Shared Function LoadEnabled(ByVal provider As Provider) As GartaNiaObjectList(Of RuntimeMFRule)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.LoadEnabled()
        End Function

        ' Load
        Public Shared Function LoadById(ByVal provider As Provider, ByVal runtimeMFRuleId As Integer) As RuntimeMFRule
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.LoadById(runtimeMFRuleId)
        End Function

        ' Delete
        Public Shared Sub Delete(ByVal provider As Provider, ByVal runtimeMFRuleId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.RuntimeMFRule.Delete(runtimeMFRuleId)
        End Sub

        Public Shared Function CheckName(ByVal provider As Provider, ByVal runtimeMFRuleId As Integer, ByVal name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.RuntimeMFRule.CheckName(runtimeMFRuleId, name)
        End Function

        ''' <summary>
        ''' Na ten moment uzywane jest tylko tyle typow
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetAvailabelBaseFieldTypeList() As BaseFieldType()
            ' Builds a new array of eleven types on each call, so a caller may change it without
            ' affecting other callers.
            Return New BaseFieldType() {
                    BaseFieldType.[String], BaseFieldType.Company, BaseFieldType.[Date], BaseFieldType.[Decimal], BaseFieldType.[Integer],
                    BaseFieldType.Person, BaseFieldType.Project, BaseFieldType.Set, BaseFieldType.Combo, BaseFieldType.Text, BaseFieldType.[Boolean]}
        End Function

        Public Shared Function GetDocumentAvailabelSystemFieldList() As List(Of GartaniaBuiltInField)
            Dim retList As New List(Of GartaniaBuiltInField)
            ' These three fields are added first whatever their type. The loop below does not
            ' check for them, so one that also falls in the range with a String base type would be
            ' listed twice.
            retList.Add(GartaniaBuiltInField.User_AccountName)
            retList.Add(GartaniaBuiltInField.User_LastName)
            retList.Add(GartaniaBuiltInField.Name)
            ' Both bounds are inclusive. Casting an integer to the enum does not require a defined
            ' member, so every value in the range, named or not, goes through
            ' ConvertToBaseFieldType, and only those mapped to String are kept.
            For i As Integer = 2001 To 3998
                If Converting.ConvertToBaseFieldType(CType(i, GartaniaBuiltInField)) = BaseFieldType.String Then
                    retList.Add(CType(i, GartaniaBuiltInField))
                End If
            Next
            Return retList
        End Function

        Public Shared Function GetProjectAvailabelSystemFieldList() As List(Of GartaniaBuiltInField)
            ' Fixed list, newly built per call; the same holds for the company and person lists
            ' below.
            Dim retList As New List(Of GartaniaBuiltInField)

            retList.Add(GartaniaBuiltInField.Project_NameObligatory)
            retList.Add(GartaniaBuiltInField.Project_DateBegin)
            retList.Add(GartaniaBuiltInField.Project_Description)
            retList.Add(GartaniaBuiltInField.Project_Notes)
            retList.Add(GartaniaBuiltInField.Project_ProjectId)

            Return retList
        End Function

        Public Shared Function GetCompanyAvailabelSystemFieldList() As List(Of GartaniaBuiltInField)
            Dim retList As New List(Of GartaniaBuiltInField)

            retList.Add(GartaniaBuiltInField.Company_Name)
            retList.Add(GartaniaBuiltInField.Company_Description)
            retList.Add(GartaniaBuiltInField.Company_Created)
            retList.Add(GartaniaBuiltInField.Company_LastEdited)
            retList.Add(GartaniaBuiltInField.Company_CompanyId)

            Return retList
        End Function

        Public Shared Function GetPersonAvailabelSystemFieldList() As List(Of GartaniaBuiltInField)
            Dim retList As New List(Of GartaniaBuiltInField)

            retList.Add(GartaniaBuiltInField.Person_Name)
            retList.Add(GartaniaBuiltInField.Person_Description)
            retList.Add(GartaniaBuiltInField.Person_Created)
            retList.Add(GartaniaBuiltInField.Person_LastEdited)
            retList.Add(GartaniaBuiltInField.Person_PersonId)

            Return retList
        End Function

        ''' <summary>
        ''' Writes the backing fields directly, so Created goes out as its stored UTC value. The two
        ''' TableId values are written as integers. FromXml reads the same attribute names, and
        ''' renaming one here without the other breaks the round trip.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element = MyBase.ToXml(parentElement)

            SetAttribute(element, "runtimeMFRuleId", _RuntimeMFRuleId)
            SetAttribute(element, "name", _Name)
            SetAttribute(element, "enabled", _Enabled)
            SetAttribute(element, "rule", _Rule)
            SetAttribute(element, "action", _Action)
            SetAttribute(element, "createdBy", _CreatedBy)
            SetAttribute(element, "created", _Created)
            SetAttribute(element, "lastEditedBy", _LastEditedBy)
            SetAttribute(element, "lastEdited", _LastEdited)
            SetAttribute(element, "tableId", CInt(_TableId))

            SetAttribute(element, "createdByDisplayName", _CreatedByDisplayName)
            SetAttribute(element, "conditionTableId", CInt(_ConditionTableId))

            SetAttribute(element, "selected", _Selected)
            SetAttribute(element, "dirty", _Dirty)

            SetAttribute(element, "inUse", Me.InUse)

            Return element
        End Function

        ''' <summary>
        ''' Shadows the base FromXml, so it is reached only through this class. Values are assigned
        ''' through properties, so Created receives the stored UTC value rather than going through
        ''' Created_LocalTime's conversion.
        ''' </summary>
        Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As RuntimeMFRule
            Dim ret As RuntimeMFRule = Create(provider)

            ret.RuntimeMFRuleId = GetInteger(currentElement, "runtimeMFRuleId")
            ret.Name = GetString(currentElement, "name")
            ret.Enabled = GetBoolean(currentElement, "enabled")
            ret.Rule = GetString(currentElement, "rule")
            ret.Action = GetString(currentElement, "action")
            ret.CreatedBy = GetInteger(currentElement, "createdBy")
            ret.Created = GetDate(currentElement, "created")
            ret.LastEditedBy = GetInteger(currentElement, "lastEditedBy")
            ret.LastEdited = GetDate(currentElement, "lastEdited")
            ret.TableId = CType(GetInteger(currentElement, "tableId"), TableId)

            ret.CreatedByDisplayName = GetString(currentElement, "createdByDisplayName")
            ret.ConditionTableId = CType(GetInteger(currentElement, "conditionTableId"), TableId)

            ' Selected and Dirty are restored through their backing fields, not the Selected
            ' setter. Otherwise an element with selected true and dirty false would come back with
            ' Dirty set to True.
            ret._Selected = GetBoolean(currentElement, "selected")
            ret._Dirty = GetBoolean(currentElement, "dirty")

            ret.InUse = GetBoolean(currentElement, "inUse")

            Return ret
        End Function

#End Region

    End Class

End Namespace
