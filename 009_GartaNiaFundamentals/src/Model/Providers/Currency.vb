' Abstract provider for currencies. Subclasses implement saving, listing, lookup, deletion,
' disabling and two code checks, while this base reports the Currency node type and parses XML
' through the model's shared FromXml with its Provider.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class Currency
        Inherits ProviderBase(Of Model.Currency.Currency)

        Public MustOverride Function Save(currency As Model.Currency.Currency) As Integer
        Public MustOverride Function LoadAll() As Model.GartaNiaObjectList(Of Model.Currency.Currency)
        Public MustOverride Function LoadById(accountId As Integer) As Model.Currency.Currency
        Public MustOverride Sub Delete(currencyId As Integer)
        Public MustOverride Sub Disable(CurrencyId As Integer)
        ''' <summary>
        ''' CodeExists receives only the code, while CheckCode below also receives a currencyId, so
        ''' only the latter can take into account which record is being edited.
        ''' </summary>
        Public MustOverride Function CodeExists(currencyCode As String) As Boolean
        ''' <summary>
        ''' Check if currency code is unique
        ''' </summary>
        Public MustOverride Function CheckCode(currencyId As Integer, currencyCode As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Currency.Currency
            Return Model.Currency.Currency.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.Currency
            End Get
        End Property
    End Class
End Namespace
