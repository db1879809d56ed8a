Namespace Model.Providers
    ''' <summary>
    ''' Contract for currency rates. Rates load by id, by effective date, or by currency and date.
    ''' </summary>
    Public MustInherit Class CurrencyRate
        Inherits ProviderBase(Of Model.Currency.CurrencyRate)

        Public MustOverride Function Save(currencyRate As Model.Currency.CurrencyRate) As Integer
        Public MustOverride Function LoadById(currencyRateId As Integer) As Model.Currency.CurrencyRate
        ''' <summary>
        ''' LoadByDate returns a list, while LoadByCurrencyIdAndDate returns a single rate.
        ''' </summary>
        Public MustOverride Function LoadByDate(effectiveDate As Date) As Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate)
        Public MustOverride Function LoadByCurrencyIdAndDate(currencyId As Integer, effectiveDate As Date) As Model.Currency.CurrencyRate
        ''' <summary>
        ''' Load by currency Id
        ''' </summary>
        ''' <param name="currencyRateId">If exists currencyRateId is provided - loading starts from this one, if not m then laodin starts from most actual</param>
        ''' <param name="recordCount">How many records to load before and after the given sart point</param>
        Public MustOverride Function LoadByCurrencyId(currencyRateId As Integer, recordCount As Integer) As Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate)
        ''' <summary>
        ''' Disable and Delete are separate operations on the same rate id.
        ''' </summary>
        Public MustOverride Sub Disable(currencyRateId As Integer)
        Public MustOverride Sub Delete(currencyRateId As Integer)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Currency.CurrencyRate
            Return Model.Currency.CurrencyRate.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
