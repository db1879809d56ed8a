' Abstract provider for Model.DtSearch.ReplacementRule that requires only LoadAll, with XML
' parsing delegated to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    ''' <summary>
    ''' VB names are case-insensitive, so Model.DtSearch here is the same namespace as
    ''' Model.dtSearch in DtSearchLog.
    ''' </summary>
    Public MustInherit Class ReplacementRule
        Inherits ProviderBase(Of Model.DtSearch.ReplacementRule)

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.ReplacementRule)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DtSearch.ReplacementRule
            Return Model.DtSearch.ReplacementRule.FromXml(Me.Provider, currentElement)
        End Function
    End Class
End Namespace
