' Builds and keeps one shared list of (currency id, currency code, rate) entries by joining every
' currency with the rates loaded for the current date. One instance is created on first access
' through Instance and is kept with the provider of that first call. AllCurrenciesRatesList builds
' the list lazily under a shared lock and reuses it until ClearCache drops it. CurrencyRate.Save
' calls the shared Clear, so a saved rate makes the next read rebuild the list.
Option Explicit On
Imports GartaNia.Fundamentals.Cache
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.Currency

  Public Class CurrenciesRatesCache
    Inherits CacheBase

    ''' <summary>
    ''' The provider stored here is used for every later rebuild of the list, including the web
    ''' service clones made from it.
    ''' </summary>
    Sub New(provider As Provider)
      MyBase.New

      Me.Provider = provider
    End Sub

    Private Shared ReadOnly _lock As New Object

    Private Shared _Instance As CurrenciesRatesCache

    ''' <summary>
    ''' Only the first call creates the instance; later calls return that same object and ignore
    ''' their provider argument.
    ''' </summary>
    Public Shared ReadOnly Property Instance(provider As Provider) As CurrenciesRatesCache
      Get
        SyncLock _lock
          If (_Instance Is Nothing) Then
            _Instance = New CurrenciesRatesCache(provider)
          End If
        End SyncLock

        Return (_Instance)
      End Get
    End Property

    ''' <summary>
    ''' Does nothing when no instance exists yet; otherwise it routes through the overridden
    ''' ClearCache so the joined list is dropped too.
    ''' </summary>
    Public Shared Sub Clear()
      If (_Instance IsNot Nothing) Then _Instance.ClearCache()
    End Sub

    Private _Provider As Provider
    Private Property Provider As Provider
      Get
        Return _Provider
      End Get
      Set(value As Provider)
        _Provider = value
      End Set
    End Property

    ''' <summary>
    ''' The base cache is cleared first, then the list is set to Nothing so the next
    ''' AllCurrenciesRatesList read rebuilds it.
    ''' </summary>
    Public Overrides Sub ClearCache()
      MyBase.ClearCache()

      _AllCurrenciesRatesList = Nothing
    End Sub

    Private _AllCurrenciesRatesList As List(Of PseudoTuple(Of Integer, String, Decimal)) = Nothing
    Public ReadOnly Property AllCurrenciesRatesList() As List(Of PseudoTuple(Of Integer, String, Decimal))
      Get
        ' The same shared lock guards singleton creation and the rebuild, so concurrent readers
        ' wait for one build and all get the same list object.
        SyncLock _lock
        CheckClearCache()

        If _AllCurrenciesRatesList Is Nothing Then
          _AllCurrenciesRatesList = New List(Of PseudoTuple(Of Integer, String, Decimal))

          Dim allCurrencies As GartaNiaObjectList(Of Currency)
          Dim allCurrenciesRates As GartaNiaObjectList(Of CurrencyRate)

          ' A web service provider is cloned for each load and the clone is disposed in Finally,
          ' so the stored provider itself is never disposed here.
          If (TypeOf Me.Provider Is Model.Providers.WebService.Provider) Then
            Dim ws As Model.Providers.WebService.Provider
            ws = CType(Me.Provider, Model.Providers.WebService.Provider).Clone()

            Try
              allCurrencies = Currency.LoadAll(ws)
            Finally
              If Not ws Is Nothing Then ws.Dispose()
              ws = Nothing
            End Try
          Else
            allCurrencies = Currency.LoadAll(Me.Provider)
          End If

          If (TypeOf Me.Provider Is Model.Providers.WebService.Provider) Then
            Dim ws As Model.Providers.WebService.Provider
            ws = CType(Me.Provider, Model.Providers.WebService.Provider).Clone()

            Try
              allCurrenciesRates = CurrencyRate.LoadByDate(ws, Date.Now)
            Finally
              If Not ws Is Nothing Then ws.Dispose()
              ws = Nothing
            End Try
          Else
            allCurrenciesRates = CurrencyRate.LoadByDate(Me.Provider, Date.Now)
          End If

          ' When either list is Nothing or empty, the new list stays empty but not Nothing, and
          ' that empty result is returned until the cache is cleared.
          If ((Not allCurrenciesRates Is Nothing) AndAlso (allCurrenciesRates.Count > 0) AndAlso
              (Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0)) Then

            For Each currentCurrency As Currency In allCurrencies
              If (Not currentCurrency Is Nothing) Then
                Dim pt As PseudoTuple(Of Integer, String, Decimal)

                If currentCurrency.IsQuoteCurrency Then
                  pt = New PseudoTuple(Of Integer, String, Decimal)(currentCurrency.CurrencyId,
                                                                    currentCurrency.CurrencyCode,
                                                                    CurrencyRate.RATE_FOR_ISQUOTE_CURRENCY)
                Else
                  Dim currentRate As CurrencyRate

                  ' Takes the first rate whose CurrencyId matches. For example, USD as quote
                  ' currency, EUR with rate 0.9 and GBP with no rate yield (USD, 1) and (EUR,
                  ' 0.9); GBP is left out.
                  currentRate = (From itemRate As CurrencyRate In allCurrenciesRates
                                 Where itemRate.CurrencyId = currentCurrency.CurrencyId).FirstOrDefault()

                  If (currentRate Is Nothing) Then
                    Continue For
                  Else
                    pt = New PseudoTuple(Of Integer, String, Decimal)(currentCurrency.CurrencyId,
                                                                      currentCurrency.CurrencyCode,
                                                                      currentRate.Rate)
                  End If
                End If

                If Not pt Is Nothing Then
                  _AllCurrenciesRatesList.Add(pt)
                End If
              End If
            Next
          End If
        End If

        Return _AllCurrenciesRatesList
        End SyncLock
      End Get
    End Property

  End Class

End Namespace
