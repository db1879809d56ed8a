' Abstract runtime MF rule provider. FromXml hands each element and Provider to the model's
' FromXml. Derived classes implement loading, saving, deleting, name checks and the links between
' rules and forms.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.RuntimeMFRule

   Public MustInherit Class RuntimeMFRule
      Inherits ProviderBase(Of Model.RuntimeMFRule.RuntimeMFRule)

      Public Sub New(ByVal provider As Provider)

         MyBase.New(provider)

      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.RuntimeMFRule.RuntimeMFRule
         Return Model.RuntimeMFRule.RuntimeMFRule.FromXml(Provider, currentElement)
      End Function

      Public MustOverride Function LoadById(ByVal runtimeMFRuleId As Integer) As Model.RuntimeMFRule.RuntimeMFRule

      Public MustOverride Function Save(ByVal runtimeMFRule As Model.RuntimeMFRule.RuntimeMFRule) As Integer

      Public MustOverride Sub Delete(ByVal runtimeMFRuleId As Integer)

      Public MustOverride Function CheckName(ByVal runtimeMFRuleId As Integer, ByVal name As String) As Boolean

      ''' <summary>
      ''' isShortLoadMode is optional and False when omitted; the implementation decides what a
      ''' short load leaves out.
      ''' </summary>
      Public MustOverride Function LoadAll(ByVal tableId As TableId, Optional ByVal isShortLoadMode As Boolean = False) As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)

      Public MustOverride Function LoadEnabled() As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)

      Public MustOverride Function LoadForMapping(ByVal formId As Integer, ByVal tableId As TableId, ByVal loadOnlyMapped As Boolean) As GartaNiaObjectList(Of Model.RuntimeMFRule.RuntimeMFRule)

      ''' <summary>
      ''' AddFormRelation and DeleteFormRelation take the form id first and the rule id second, and
      ''' LoadForMapping likewise takes formId first.
      ''' </summary>
      Public MustOverride Sub AddFormRelation(ByVal formId As Integer, ByVal ruleId As Integer)

      Public MustOverride Sub DeleteFormRelation(ByVal formId As Integer, ByVal ruleId As Integer)

   End Class
End Namespace
