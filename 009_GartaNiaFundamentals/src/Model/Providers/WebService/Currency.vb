' Serves currency reads and writes through web-service jobs. When CacheExists is true, reads go to
' the shared offline provider instead. Delete, Disable, Save, CodeExists and CheckCode always call
' the server and leave the cache untouched. Each call packs its arguments into a Request and
' converts the Response text or XML element into the result type.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice


    Public Class Currency
        Inherits GartaNia.Fundamentals.Model.Providers.Currency

        Sub New(provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property


        Public Overrides Sub Delete(currencyId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currencyId", currencyId)

            WebServiceProvider.Execute(Job.Currency_Command_Delete, request)
        End Sub


        ''' <summary>
        ''' The argument is sent under the lower-case key currencyId, the same key Delete uses.
        ''' </summary>
        Public Overrides Sub Disable(CurrencyId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currencyId", CurrencyId)

            WebServiceProvider.Execute(Job.Currency_Command_Disable, request)
        End Sub


        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.Currency)
            ' When a cache is present the server is not asked at all, so the list holds whatever
            ' the offline provider has.
            If CacheExists Then
                Return SharedOfflineProvider.Currency.LoadAll
            End If

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

            Dim response = WebServiceProvider.Execute(Job.Currency_Command_LoadAll, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.Currency)
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Currency.Currency).FromXmlString(Provider.Currency, response.ToString)
        End Function


        Public Overrides Function LoadById(currencyId As Integer) As Model.Currency.Currency
            If CacheExists Then
                Return SharedOfflineProvider.Currency.LoadById(currencyId)
            End If

            ' Before the server is asked for one currency, the full list from LoadAll is scanned;
            ' if LoadAll returns Nothing an empty list is used, so the loop does nothing and the
            ' single-item request follows. Example: with ids 1, 2 and 3 loaded, LoadById(2)
            ' returns the listed item with no further request, while LoadById(7) falls through to
            ' the server.
            For Each currency In If(LoadAll(), New GartaNiaObjectList(Of Model.Currency.Currency))
                If currency.CurrencyId = currencyId Then
                    Return currency
                End If
            Next

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currencyId", currencyId)

            Dim response = WebServiceProvider.Execute(Job.Currency_Command_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' A single currency is built from the reply's XML element rather than from its text.
            Return GartaNia.Fundamentals.Model.Currency.Currency.FromXml(Provider, response.ToXmlElement)
        End Function


        Public Overrides Function Save(currency As Model.Currency.Currency) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currency", currency.ToXmlString)

            Dim response = WebServiceProvider.Execute(Job.Currency_Command_Save, request)

            ' The reply text becomes the Integer result by implicit conversion, so a non-numeric
            ' reply throws InvalidCastException.
            Return response.ToString
        End Function


        Public Overrides Function CodeExists(currencyCode As String) As Boolean
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currencyCode", currencyCode)

            Dim response = WebServiceProvider.Execute(Job.Currency_Command_CodeExists, request)

            ' The reply text is converted to Boolean: True or False convert, a number converts
            ' with nonzero giving True, and anything else throws InvalidCastException.
            Return response.ToString
        End Function

        Public Overrides Function CheckCode(currencyId As Integer, currencyCode As String) As Boolean
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("currencyId", currencyId)
            request.Parameters.Add("currencyCode", currencyCode)

            Dim response = WebServiceProvider.Execute(Job.Currency_Command_CheckCode, request)

            ' Uses the same Boolean conversion as CodeExists, but sends the currency id along with
            ' the code.
            Return response.ToString
        End Function
    End Class
End Namespace
