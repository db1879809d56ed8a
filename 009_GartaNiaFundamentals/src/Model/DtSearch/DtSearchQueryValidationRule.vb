' Checks search queries against a set of regular-expression rules, each describing a pattern a
' query must not contain. The shared Validate loads the rule set once into a shared cache and
' tries each rule in list order. It reports the first failing rule's message in a
' DtSearchQueryValidationRuleResult. Error messages are stored as keys and resolved through
' Label.GetLabel when read.
Namespace Model.DtSearch
''' <summary>
''' The result defaults to passed with an empty message. A query that breaks no rule, or a run with
''' no rules at all, returns it unchanged.
''' </summary>
Public Class DtSearchQueryValidationRuleResult
    Public Property Validated As Boolean = True
    Public Property ErrorMessage As String = ""
End Class

Public Class DtSearchQueryValidationRule
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    Private Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private _Rule As String = ""
    Public Property Rule As String
        Get
            Return _Rule
        End Get
        Set(value As String)
            _Rule = value
        End Set
    End Property

    Private _ErrorMessage As String = ""
    Public Property ErrorMessage As String
        Get
            ' Returns the label looked up for the stored key, not the key itself. ToXml and
            ' FromXml use the field directly, so the key rather than the translated text
            ' round-trips.
            Return Label.GetLabel(_ErrorMessage, Provider)
        End Get
        Set(value As String)
            _ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' The cache is shared across all instances and providers. The first successful load is reused
    ''' by every later Validate call, whatever provider that call passes.
    ''' </summary>
    Private Shared _Rules As GartaNiaObjectList(Of DtSearchQueryValidationRule)
    Public Shared Property Rules As GartaNiaObjectList(Of DtSearchQueryValidationRule)
        Get
            Return _Rules
        End Get
        Set(value As GartaNiaObjectList(Of DtSearchQueryValidationRule))
            _Rules = value
        End Set
    End Property

    Public Shared Function Create(provider As Provider) As DtSearchQueryValidationRule
        Return New DtSearchQueryValidationRule(provider)
    End Function

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DtSearchQueryValidationRule)
        Return provider.DtSearchQueryValidationRule.LoadAll()
    End Function

    ''' <summary>
    ''' Returns True when the query does not match Rule, ignoring case. For example, with Rule
    ''' "^\s*$" the query "   " matches, so the method returns False.
    ''' </summary>
    Public Function Validate(query As String) As Boolean
        Dim match As New System.Text.RegularExpressions.Regex(Me.Rule, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return Not match.IsMatch(query)
    End Function

    Public Shared Function Validate(provider As Provider, query As String) As DtSearchQueryValidationRuleResult
        Dim result = New DtSearchQueryValidationRuleResult
        ' If LoadAll returns Nothing, the cache stays empty and the next call tries to load again.
        If Rules Is Nothing Then
            Rules = LoadAll(provider)
        End If
        If Rules IsNot Nothing Then
            For Each validationRule As DtSearchQueryValidationRule In Rules
                If Not validationRule.Validate(query) Then
                    result.Validated = False
                    result.ErrorMessage = validationRule.ErrorMessage
                    Exit For
                End If
            Next
        End If
        Return result
    End Function

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "rule", Rule)
        SetAttribute(currentElement, "errorMessage", _ErrorMessage)

        Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As DtSearchQueryValidationRule
        If currentElement.Name <> GetType(DtSearchQueryValidationRule).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DtSearchQueryValidationRule).Name, currentElement.Name))
        Dim result As New DtSearchQueryValidationRule(provider)
        result.Rule = GetString(currentElement, "rule")
        result._ErrorMessage = GetString(currentElement, "errorMessage")

        Return result
    End Function

End Class
End Namespace
