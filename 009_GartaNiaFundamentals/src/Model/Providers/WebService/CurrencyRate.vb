' Serves currency-rate reads and writes through web-service jobs in the Currency_CurrencyRate
' group. Every load first checks CacheExists and, when it is true, returns the shared offline
' provider's answer without contacting the server. Delete, Disable and Save always go to the
' server. Single rates are built from the reply's XML element and lists from its text, and a null
' server reply gives Nothing in every load.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService


    Public Class CurrencyRate
        Inherits GartaNia.Fundamentals.Model.Providers.CurrencyRate

        Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the web-service type so Execute can be called on it.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends only the rate id and ignores the reply.
        ''' </summary>
        Public Overrides Sub Delete(currencyRateId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("currencyRateId", currencyRateId)

            WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_Delete, request)
        End Sub

        ''' <summary>
        ''' Mirrors Delete and differs only in the job sent.
        ''' </summary>
        Public Overrides Sub Disable(currencyRateId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("currencyRateId", currencyRateId)

            WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_Disable, request)
        End Sub


        Public Overrides Function LoadByCurrencyIdAndDate(currencyId As Integer, effectiveDate As Date) As Model.Currency.CurrencyRate
            ' The cached path is taken before any request is built; otherwise the currency id and
            ' the effective date are sent together and one rate is read back.
            If CacheExists Then
                Return SharedOfflineProvider.CurrencyRate.LoadByCurrencyIdAndDate(currencyId, effectiveDate)
            End If

            Dim request As New Provider.Request
            request.Parameters.Add("currencyId", currencyId)
            request.Parameters.Add("effectiveDate", effectiveDate)
            Dim response = WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_LoadByCurrencyIdAndDate, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Currency.CurrencyRate.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadByCurrencyId(currencyRateId As Integer, recordCount As Integer) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate)
            ' The cache receives the same two arguments; on the server path the first argument is
            ' sent under the key currencyId, with recordCount passed on as given.
            If CacheExists Then
                Return SharedOfflineProvider.CurrencyRate.LoadByCurrencyId(currencyRateId, recordCount)
            End If

            Dim request As New Provider.Request
            request.Parameters.Add("currencyId", currencyRateId)
            request.Parameters.Add("recordCount", recordCount)
            Dim response = WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_LoadByCurrencyId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate)
            ' Parsed with Provider.CurrencyRate as the item factory, the same one LoadByDate uses.
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate).FromXmlString(Provider.CurrencyRate, response.ToString)
        End Function


        Public Overrides Function LoadByDate(effectiveDate As Date) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate)
            If CacheExists Then
                Return SharedOfflineProvider.CurrencyRate.LoadByDate(effectiveDate)
            End If

            Dim request As New Provider.Request
            request.Parameters.Add("effectiveDate", effectiveDate)
            Dim response = WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_LoadByDate, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.CurrencyRate).FromXmlString(Provider.CurrencyRate, response.ToString)
        End Function


        Public Overrides Function LoadById(currencyRateId As Integer) As Model.Currency.CurrencyRate
            ' As in the other loads, a present cache answers alone, even when it returns Nothing.
            If CacheExists Then
                Return SharedOfflineProvider.CurrencyRate.LoadById(currencyRateId)
            End If

            Dim request As New Provider.Request
            request.Parameters.Add("currencyRateId", currencyRateId)
            Dim response = WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return Model.Currency.CurrencyRate.FromXml(Provider, response.ToXmlElement)
        End Function


        Public Overrides Function Save(currencyRate As Model.Currency.CurrencyRate) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("currencyRate", currencyRate.ToXmlString)

            Dim response = WebServiceProvider.Execute(Job.Currency_CurrencyRate_Command_Save, request)

            ' The reply text becomes the Integer result by implicit conversion, so a non-numeric
            ' reply throws InvalidCastException.
            Return response.ToString
        End Function

    End Class

End Namespace
