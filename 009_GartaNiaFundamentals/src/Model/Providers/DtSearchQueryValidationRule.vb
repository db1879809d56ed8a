' Defines the abstract, read-only provider for dtSearch query validation rules. Implementations
' fetch the rules in one call. The base class parses XML elements through the model's shared
' FromXml, passing this provider's Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Namespace Model.Providers
    ''' <summary>
    ''' A load-only contract whose only query is LoadAll. Every instance reports
    ''' NodeType.DtSearchQueryValidationRule.
    ''' </summary>
    Public MustInherit Class DtSearchQueryValidationRule
        Inherits ProviderBase(Of Model.DtSearch.DtSearchQueryValidationRule)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns a constant that depends on no instance state, so the value holds for every
        ''' subclass.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DtSearchQueryValidationRule
            End Get
        End Property

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DtSearch.DtSearchQueryValidationRule
            Return Model.DtSearch.DtSearchQueryValidationRule.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
