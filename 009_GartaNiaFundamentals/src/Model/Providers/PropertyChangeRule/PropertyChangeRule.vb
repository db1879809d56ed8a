' Declares the storage contract for property change rules: loading one rule, all rules or only
' enabled ones, saving, deleting by id, and checking a name. The class keeps the provider and
' converts XML into PropertyChangeRule objects through the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.PropertyChangeRule
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.PropertyChangeRule
    Public MustInherit Class PropertyChangeRule
        Inherits ProviderBase(Of Model.PropertyChangeRule.PropertyChangeRule)

        Public MustOverride Function LoadById(propertyChangeRuleId As Integer) As Model.PropertyChangeRule.PropertyChangeRule

        Public MustOverride Function Save(propertyChangeRule As Model.PropertyChangeRule.PropertyChangeRule) As Integer

        Public MustOverride Sub Delete(propertyChangeRuleId As Integer)

        ''' <summary>
        ''' Receives the rule id as well as the name, so the Boolean answer concerns that name in
        ''' the context of that rule.
        ''' </summary>
        Public MustOverride Function CheckName(propertyChangeRuleId As Integer, name As String) As Boolean

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)

        Public MustOverride Function LoadEnabled() As GartaNiaObjectList(Of Model.PropertyChangeRule.PropertyChangeRule)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.PropertyChangeRule.PropertyChangeRule
            Return Model.PropertyChangeRule.PropertyChangeRule.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
