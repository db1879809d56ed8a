' Evaluates a list of runtime meta-form rules against one document, file or contact, and applies
' the actions of the rules whose conditions hold. Each typed Create overload stores the target and
' rules, builds a FieldExtractor and ConditionEvaluator with a system field list for that target,
' and loads the named fields into the evaluator; the general Create dispatches on the runtime
' type. EvaluateRulesAndPerformAction checks each rule's code against the dirty fields. For each
' rule that passes, it runs the rule's action through a RuntimeMFRuleActionProcessor addressed by
' TableId and RecordId, and collects the resulting field values under the rule id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MetaForms
Namespace Model.RuntimeMFRule
Public Class RuntimeMFRuleProcessor
    Inherits GartaNiaObject

    Private _Document As Document
    Private _File As File
    Private _Contact As AddressBook.Contact
    Private _Rules As GartaNiaObjectList(Of RuntimeMFRule)

    ''' <summary>
    ''' Built by Create; EvaluateRulesAndPerformAction uses it both to test conditions and to supply
    ''' the loaded fields to each action processor.
    ''' </summary>
    Private _ConditionEvaluator As Explorers.ConditionEvaluator
    Private _FieldList As GartaNiaObjectList(Of Field)
    ''' <summary>
    ''' Protected, so outside callers go through Create, which sets up the ConditionEvaluator that
    ''' evaluation needs.
    ''' </summary>
    Protected Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    Public Shared Function Create(ByVal provider As Provider, ByVal objectData As GartaNiaObject, ByVal rules As GartaNiaObjectList(Of RuntimeMFRule), ByVal fieldList As List(Of String)) As RuntimeMFRuleProcessor
        ' The casts select the matching typed overload at compile time. A Nothing objectData
        ' matches none of the branches and reaches the Else branch, where GetType is called on it.
        If TypeOf objectData Is Document Then
            Return Create(provider, CType(objectData, Document), rules, fieldList)
        ElseIf TypeOf objectData Is File Then
            Return Create(provider, CType(objectData, File), rules, fieldList)
        ElseIf TypeOf objectData Is AddressBook.Contact Then
            Return Create(provider, CType(objectData, AddressBook.Contact), rules, fieldList)
        Else
            Throw New Exception($"Unsupported type of objectData: {objectData.GetType.Name}")
        End If
    End Function
    Public Shared Function Create(ByVal provider As Provider, ByVal document As Document, ByVal rules As GartaNiaObjectList(Of RuntimeMFRule), ByVal fieldList As List(Of String)) As RuntimeMFRuleProcessor
        Dim Res As New RuntimeMFRuleProcessor(provider) With {.Document = document, .Rules = rules}


        ' For a document, the extractor gets the document and its part list, with the file slot
        ' left Nothing.
        Dim FieldExtractor As New FieldExtractor(provider, document, Nothing, document.PartList, False, Nothing)
        ' Document targets use the document system field list; the file and contact overloads pass
        ' project and company lists instead.
        Res.ConditionEvaluator = Explorers.ConditionEvaluator.Create(provider, document, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, FieldExtractor, RuntimeMFRule.GetDocumentAvailabelSystemFieldList, RuntimeMFRule.GetAvailabelBaseFieldTypeList, Nothing)
        ' Field names are packed into one semicolon-separated string, so {"A","B"} becomes "A;B".
        ' fieldList must not be Nothing.
        Res.ConditionEvaluator.Fields = Field.LoadByNameList(provider, String.Join(";", fieldList.ToArray), Nothing)
        Return Res
    End Function
    Public Shared Function Create(ByVal provider As Provider, ByVal [file] As File, ByVal rules As GartaNiaObjectList(Of RuntimeMFRule), ByVal fieldList As List(Of String)) As RuntimeMFRuleProcessor
        Dim Res As New RuntimeMFRuleProcessor(provider) With {.File = [file], .Rules = rules}


        ' Mirrors the document overload, but the file goes in the second extractor slot.
        Dim FieldExtractor As New FieldExtractor(provider, Nothing, [file], [file].PartList, False, Nothing)
        Res.ConditionEvaluator = Explorers.ConditionEvaluator.Create(provider, [file], Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, FieldExtractor, RuntimeMFRule.GetProjectAvailabelSystemFieldList, RuntimeMFRule.GetAvailabelBaseFieldTypeList, Nothing)
        Res.ConditionEvaluator.Fields = Field.LoadByNameList(provider, String.Join(";", fieldList.ToArray), Nothing)
        Return Res
    End Function
    Public Shared Function Create(ByVal provider As Provider, ByVal contact As AddressBook.Contact, ByVal rules As GartaNiaObjectList(Of RuntimeMFRule), ByVal fieldList As List(Of String)) As RuntimeMFRuleProcessor
        Dim Res As New RuntimeMFRuleProcessor(provider) With {.Contact = contact, .Rules = rules}

        ' Contacts use a separate FieldExtractor overload that takes no part list.
        Dim FieldExtractor As New FieldExtractor(provider, contact, False, Nothing)
        Res.ConditionEvaluator = Explorers.ConditionEvaluator.Create(provider, contact, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, FieldExtractor, RuntimeMFRule.GetCompanyAvailabelSystemFieldList, RuntimeMFRule.GetAvailabelBaseFieldTypeList, Nothing)
        Res.ConditionEvaluator.Fields = Field.LoadByNameList(provider, String.Join(";", fieldList.ToArray), Nothing)
        Return Res
    End Function
    Public Property Document As Document
        Get
            Return _Document
        End Get
        Set(ByVal value As Document)
            _Document = value
        End Set
    End Property
    Public Property File As File
        Get
            Return _File
        End Get
        Set(ByVal value As File)
            _File = value
        End Set
    End Property
    Public Property Contact As AddressBook.Contact
        Get
            Return _Contact
        End Get
        Set(ByVal value As AddressBook.Contact)
            _Contact = value
        End Set
    End Property
    Public Property Rules As GartaNiaObjectList(Of RuntimeMFRule)
        Get
            Return _Rules
        End Get
        Set(ByVal value As GartaNiaObjectList(Of RuntimeMFRule))
            _Rules = value
        End Set
    End Property
    Private Property ConditionEvaluator As Explorers.ConditionEvaluator
        Get
            Return _ConditionEvaluator
        End Get
        Set(ByVal value As Explorers.ConditionEvaluator)
            _ConditionEvaluator = value
        End Set
    End Property
    Private Property FieldList As GartaNiaObjectList(Of Field)
        Get
            Return _FieldList
        End Get
        Set(ByVal value As GartaNiaObjectList(Of Field))
            _FieldList = value
        End Set
    End Property
    Public ReadOnly Property TableId As TableId
        Get
            ' Checks Document, then File, then Contact, so exactly one target is expected to be
            ' set. With none set, the getter returns the default TableId value.
            If Me.Document IsNot Nothing Then
                Return TableId.Document
            ElseIf Me.File IsNot Nothing Then
                Return TableId.File
            ElseIf Contact IsNot Nothing Then
                ' A contact supplies its own table id instead of a fixed value.
                Return Contact.TableId
            End If
        End Get
    End Property
    Public ReadOnly Property RecordId As Integer
        Get
            ' Uses the same precedence as TableId. With no target set, RecordId is 0.
            If Me.Document IsNot Nothing Then
                Return Me.Document.Id
            ElseIf Me.File IsNot Nothing Then
                Return Me.File.Id
            ElseIf Contact IsNot Nothing Then
                Return Contact.ContactId
            End If
        End Get
    End Property
    '=> MetaFieldValuesList_ByRules not effective if same MF is used in multiple rules => 
    Public Sub EvaluateRulesAndPerformAction(ByVal dirtyFields As GartaNiaDictionary(Of String, Object), ByRef MetaFieldValuesList_ByRules As Dictionary(Of Integer, List(Of SomeTempClasses.MetaFieldValues)))
        ' The caller may pass Nothing; a fresh dictionary is then created and handed back through
        ' ByRef.
        If MetaFieldValuesList_ByRules Is Nothing Then MetaFieldValuesList_ByRules = New Dictionary(Of Integer, List(Of SomeTempClasses.MetaFieldValues))
        For Each Rule As RuntimeMFRule In Rules
            ' Rules with no extractable code are skipped without any evaluation.
            Dim RuleCode As String = Rule.ExtractRuleCode()
            If Not String.IsNullOrEmpty(RuleCode) Then
                If ConditionEvaluator.CheckCondition(Me.Provider, RuleCode, dirtyFields) Then
                    '=> make changes and do new action
                    Dim RuntimeMFRuleActionProcessor As RuntimeMFRuleActionProcessor = Nothing

                    ' A new action processor is made for each matching rule, all sharing the
                    ' evaluator's loaded field list.
                    RuntimeMFRuleActionProcessor = New RuntimeMFRuleActionProcessor(Me.Provider, TableId, RecordId, ConditionEvaluator.Fields)

                    ' The rule's Action holds XML. A Nothing or empty list means the rule adds no
                    ' dictionary entry even though its condition held.
                    Dim SetMetaFormFieldList As Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList = Global.GartaNia.Workflow.ActivitiesV1.DesigneClasses.SetMetaFormFieldList.FromXMLString(Rule.Action)
                    If SetMetaFormFieldList IsNot Nothing AndAlso SetMetaFormFieldList.Count > 0 Then
                        Dim TypedMetaFieldValuesList As List(Of SomeTempClasses.MetaFieldValues)
                        RuntimeMFRuleActionProcessor.SetMetaFormFields(SetMetaFormFieldList, Rule, TypedMetaFieldValuesList)

                        ' Dictionary.Add throws if this rule id is already a key. That happens
                        ' when two rules share an id or a reused dictionary already holds the
                        ' rule.
                        MetaFieldValuesList_ByRules.Add(Rule.RuntimeMFRuleId, TypedMetaFieldValuesList)

                    End If
                End If
            End If
        Next


    End Sub
End Class
End Namespace
