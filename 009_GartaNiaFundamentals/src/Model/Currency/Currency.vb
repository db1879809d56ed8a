' Defines the currency and currency rate business objects and a static rate lookup. Each object
' passes its loads, saves, disables and deletes to the matching part of a Provider, and reads and
' writes itself as XML attributes. Currency also offers shared helpers that load every currency on
' each call and then match by id or code. These helpers fall back to the quote currency, or to the
' alphabetically first enabled one, when the input does not match. CurrencyRate.Save clears
' CurrenciesRatesCache. CurrencyRateCache keeps its own shared rate list and reloads it once the
' first entry's ExpireTimeUTC has passed.
Option Explicit On
Imports System
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Designer.BuiltInControl

Namespace Model.Currency

  ''' <summary>
  ''' Represents a currency entity in the system.
  ''' </summary>
  Public Class Currency
    Inherits GartaNiaObject

#Region "Constructor"

    ''' <summary>
    ''' Friend, so code outside the assembly must go through Create, which rejects a Nothing
    ''' provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As Currency
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New Currency(provider)
    End Function

#End Region

#Region "Implementation of the IXmlSerialization interface"

    ''' <summary>
    ''' Appends the currency fields to the element the base class returns; the attribute names must
    ''' match the ones FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "currencyId", _CurrencyId)
      SetAttribute(currentElement, "currencyCode", _CurrencyCode)
      SetAttribute(currentElement, "currencyName", _CurrencyName)
      SetAttribute(currentElement, "disabled", _Disabled)
      SetAttribute(currentElement, "synchronizeSource", _SynchronizeSource)
      SetAttribute(currentElement, "synchronizeIdentifier", _SynchronizeIdentifier)
      SetAttribute(currentElement, "isQuoteCurrency", _IsQuoteCurrency)

      SetAttribute(currentElement, "hasCurrencyRate", _HasCurrencyRate)
      SetAttribute(currentElement, "actualRate", _ActualRate)

      Return currentElement
    End Function

    ''' <summary>
    ''' Rebuilds a currency from the attribute names written by ToXml, including the rate fields
    ''' that are stored only for serialization.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Currency
      Dim newCurrency As New Currency(provider)
      newCurrency.CurrencyId = GetInteger(currentElement, "currencyId")
      newCurrency.CurrencyCode = GetString(currentElement, "currencyCode")
      newCurrency.CurrencyName = GetString(currentElement, "currencyName")
      newCurrency.Disabled = GetBoolean(currentElement, "disabled")
      newCurrency.SynchronizeSource = GetInteger(currentElement, "synchronizeSource")
      newCurrency.SynchronizeIdentifier = GetString(currentElement, "synchronizeIdentifier")
      newCurrency.IsQuoteCurrency = GetBoolean(currentElement, "isQuoteCurrency")

      newCurrency.HasCurrencyRate = GetBoolean(currentElement, "hasCurrencyRate")
      newCurrency.ActualRate = GetDecimal(currentElement, "actualRate")

      Return (newCurrency)
    End Function

#End Region

#Region "Public properties and constants"

    'Property members of the business object
    Private _CurrencyId As Integer
    'The identifier of the currency. 
    'This is a database generated value and stored in the DB.
    Public Const CurrencyCodeMaxLength As Integer = 3
    ''' <summary>
    ''' Holds the code; lookups in this class compare it case-insensitively through ToLower, except
    ''' the disabled-code filter, which needs an exact match.
    ''' </summary>
    Private _CurrencyCode As String
    'The code of the currency. This is usually a three character code like USD, EUR for example.  
    Private _CurrencyName As String
    'The name of the currency.
    Private _Disabled As Boolean
    'Valid or disabled?
    Private _SynchronizeSource As Integer
    ''' <summary>
    ''' Synchronization source and identifier are only stored, serialized and handed to the provider
    ''' on save; nothing in this class reads them.
    ''' </summary>
    Private _SynchronizeIdentifier As String
    Private _IsQuoteCurrency As Boolean
    'True if it is the Quote Currency.

    Public Property CurrencyId As Integer
      Get
        Return _CurrencyId
      End Get
      Set(value As Integer)
        _CurrencyId = value
      End Set
    End Property

    Public Property CurrencyCode As String
      Get
        Return _CurrencyCode
      End Get
      Set(value As String)
        _CurrencyCode = value
      End Set
    End Property

    Public Property CurrencyName As String
      Get
        Return _CurrencyName
      End Get
      Set(value As String)
        _CurrencyName = value
      End Set
    End Property

    Public Property Disabled As Boolean
      Get
        Return _Disabled
      End Get
      Set(value As Boolean)
        _Disabled = value
      End Set
    End Property

    Public Property SynchronizeSource As Integer
      Get
        Return _SynchronizeSource
      End Get
      Set(value As Integer)
        _SynchronizeSource = value
      End Set
    End Property

    Public Property SynchronizeIdentifier As String
      Get
        Return _SynchronizeIdentifier
      End Get
      Set(value As String)
        _SynchronizeIdentifier = value
      End Set
    End Property

    Public Property IsQuoteCurrency As Boolean
      Get
        Return _IsQuoteCurrency
      End Get
      Set(value As Boolean)
        _IsQuoteCurrency = value
      End Set
    End Property

    ''' <summary>
    ''' ActualRate and HasCurrencyRate are never computed in this class; they are set through these
    ''' setters or by FromXml and travel with the XML.
    ''' </summary>
    Public Property ActualRate As Decimal
      Get
        Return _ActualRate
      End Get
      Set(value As Decimal)
        _ActualRate = value
      End Set
    End Property

    Public Property HasCurrencyRate As Boolean
      Get
        Return _HasCurrencyRate
      End Get
      Set(value As Boolean)
        _HasCurrencyRate = value
      End Set
    End Property

    Private _ActualRate As Decimal
    Private _HasCurrencyRate As Boolean
    'True if there is defined CurrencyRate for this currency.

    Public Const NOCURRENCY_CURRENCYID As Integer = 0
    ''' <summary>
    ''' Id 0 is the no-currency value: CheckAndFixCurrencyId and GetCurrencyIdByCode return 0 when
    ''' nothing matches, and the loaders reject ids of 0 or below.
    ''' </summary>
    Public Const NOCURRENCY_CURRENCYID_STRING As String = "0"

#End Region

#Region "Public shared Methods"

    ''' <summary>
    ''' Ids of 0 or below throw instead of returning Nothing, so helpers check for a positive id
    ''' before they call this.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal currencyId As Integer) As Currency
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyId", currencyId, "The parameter has the value of 0 or below")
      End If

      Return provider.Currency.LoadById(currencyId)
    End Function

    ''' <summary>
    ''' Every lookup helper below calls this once per call, so each helper call costs one full load
    ''' from the provider.
    ''' </summary>
    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Currency)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Currency.LoadAll()
    End Function

    ''' <summary>
    ''' Same argument checks as LoadById; the change itself is done by the provider.
    ''' </summary>
    Public Shared Sub Disable(ByVal provider As Provider, ByVal currencyId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyId", currencyId, "The parameter has the value of 0 or below")
      End If

      provider.Currency.Disable(currencyId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal currencyId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyId", currencyId, "The parameter has the value of 0 or below")
      End If

      provider.Currency.Delete(currencyId)
    End Sub

#End Region

#Region "Implementation of the IGartaNiaObject interface"

    ''' <summary>
    ''' Returns whatever provider.Currency.Save returns for this object.
    ''' </summary>
    Public Function Save() As Integer
      Return Provider.Currency.Save(Me)
    End Function

    ''' <summary>
    ''' The result depends only on provider.Currency.CheckCode; the id is passed along with the
    ''' code.
    ''' </summary>
    Public Shared Function CheckCode(ByVal provider As Provider, ByVal currencyId As Integer, ByVal currencyCode As String) As Boolean
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Currency.CheckCode(currencyId, currencyCode)
    End Function

#End Region

#Region "Public methods"

    ''' <summary>
    ''' For example, code EUR and name Euro give "(EUR) Euro" with CurrencyCodeAndName. An enum
    ''' value not listed leaves result as Nothing.
    ''' </summary>
    Public Function DisplayName(currencyDisplayNameType As CurrencyDisplayNameType) As String
      Dim result As String

      Select Case currencyDisplayNameType
        Case CurrencyDisplayNameType.CurrencyCodeAndName
          result = String.Format("({0}) {1}", CurrencyCode, CurrencyName)

        Case CurrencyDisplayNameType.OnlyCurrencyCode
          result = CurrencyCode

        Case CurrencyDisplayNameType.OnlyCurrencyName
          result = CurrencyName
      End Select

      Return result
    End Function

    'Check an provided currency code against DB values, if not present in DB return an empty sting and
    ' if is in database return the corresponding currency code 
    Public Shared Function CheckAndFixCurrencyCode(provider As Provider, currencyCode As String, allowDisabledCodes As Boolean,
                                                   ByRef isDisabledCode As Boolean, Optional possibleEmptyCurrencyCode As Boolean = False) As String

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' Returns the stored spelling of the code, so "eur" comes back as "EUR". isDisabledCode is
      ' only ever set to True, never reset, so the caller must pass it in as False.
      Dim result As String

      'Do we accept empty code?
      If (String.IsNullOrEmpty(currencyCode) And possibleEmptyCurrencyCode) Then
        ' An empty or Nothing code is accepted as empty only when the caller allows it; otherwise
        ' an empty code falls through to the quote currency search.
        result = String.Empty
      Else
        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)
        Dim isEmptyCode As Boolean = False

        ' An empty code means "use the quote currency", and the first pass then looks only for
        ' that.
        If String.IsNullOrEmpty(currencyCode) Then
          isEmptyCode = True
        End If

        If (Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0) Then
          For Each currentCurrency As Currency In allCurrencies
            ' Skips Nothing entries and entries with no code, and skips disabled ones unless
            ' allowDisabledCodes is set; a disabled match that is allowed still sets
            ' isDisabledCode.
            If (Not currentCurrency Is Nothing) AndAlso (Not String.IsNullOrEmpty(currentCurrency.CurrencyCode)) AndAlso (Not (currentCurrency.Disabled And (Not allowDisabledCodes))) Then
              'If the current currency is disabled and no disabled allowed ignore it
              If (isEmptyCode) Then
                'If is an empty code search the quote currency
                If (currentCurrency.IsQuoteCurrency) Then
                  'If the current code is disabled return it as it is

                  If currentCurrency.Disabled Then
                    isDisabledCode = True
                  End If

                  result = currentCurrency.CurrencyCode

                  Return result
                End If
              ElseIf (currentCurrency.CurrencyCode.ToLower = currencyCode.ToLower) Then
                'If the current code is disabled return it as it is
                If currentCurrency.Disabled Then
                  isDisabledCode = True
                End If

                result = currentCurrency.CurrencyCode

                Return result
              End If
            End If
          Next

          ' Reached only when the first pass found nothing. Without empty permission an unknown
          ' code is replaced by the quote currency's code, so "XYZ" with USD as quote currency
          ' returns "USD".
          If (Not possibleEmptyCurrencyCode) Then
            For Each currentCurrency As Currency In allCurrencies
              If (Not currentCurrency Is Nothing) AndAlso
                  (Not String.IsNullOrEmpty(currentCurrency.CurrencyCode)) AndAlso
                  (Not (currentCurrency.Disabled And (Not allowDisabledCodes))) AndAlso
                  currentCurrency.IsQuoteCurrency Then

                If currentCurrency.Disabled Then
                  isDisabledCode = True
                End If

                result = currentCurrency.CurrencyCode

                Return result
              End If
            Next
          End If
        End If

        ' Empty when the list is empty, nothing matched and empty was allowed, or no usable quote
        ' currency exists.
        result = String.Empty
      End If

      Return result
    End Function

    'Check an provided currency Id against DB values, if the provided value is not valid or is disabled, it will return the first valid currency ID in the DB, or zero if no valid
    ' value is in the database
    Public Shared Function CheckAndFixCurrencyId(provider As Provider, currencyId As Integer, searchOtherCurrencies As Boolean, allowDisabledCurrency As Boolean) As Integer
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Dim result As Integer

      ' A non-positive id never reaches LoadById, which would throw; it goes to the fallback
      ' search or yields 0.
      If currencyId <= 0 Then
        If searchOtherCurrencies Then
          result = CheckAndFixCurrencyId(provider, currencyId, allowDisabledCurrency)
        Else
          result = 0
        End If
      Else
        Dim currentCurrency As Currency = LoadById(provider, currencyId)

        ' An existing, enabled id is returned unchanged. With searchOtherCurrencies False a
        ' disabled id gives 0 even if allowDisabledCurrency is True, because that flag is only
        ' used in the fallback search.
        If ((Not currentCurrency Is Nothing) AndAlso (Not currentCurrency.Disabled)) Then
          result = currencyId
        Else
          If searchOtherCurrencies Then
            result = CheckAndFixCurrencyId(provider, currencyId, allowDisabledCurrency)
          Else
            result = 0
          End If
        End If
      End If

      Return result
    End Function

    'Check an provided currency Id against DB values, if the provided value is not valid or is disabled, it will return the first valid currency ID in the DB, or zero if no valid
    ' value is in the database
    Private Shared Function CheckAndFixCurrencyId(provider As Provider, currencyId As Integer, allowDisabledCurrency As Boolean) As Integer
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' Checks a positive id again, so a valid id passed from the public overload is loaded a
      ' second time before it is returned.
      If (currencyId > 0) Then
        Dim testCurrency As Currency = LoadById(provider, currencyId)

        If ((Not testCurrency Is Nothing) AndAlso (Not testCurrency.Disabled)) Then
          Return currencyId
        End If
      End If

      ' The fallback order is: first the enabled quote currency; then the enabled currency with
      ' the lowest code; then, only if disabled ones are allowed, the first entry after sorting.
      ' For example, CHF disabled, EUR and USD enabled and no enabled quote currency gives EUR's
      ' id.
      Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)
      If ((Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0)) Then
        'Try to search for the quote currency in a first iteration
        For Each currentCurrency As Currency In allCurrencies
          If (Not currentCurrency Is Nothing) AndAlso (Not currentCurrency.Disabled) AndAlso currentCurrency.IsQuoteCurrency Then
            Return currentCurrency.CurrencyId
          End If
        Next

        'If did not find the quote currency, try to search for any currency valid 
        '(Requirement definitions changed to find the first code not disabled in an alphabethic order)
        allCurrencies.Sort("CurrencyCode", System.ComponentModel.ListSortDirection.Ascending)
        For Each currentCurrency As Currency In allCurrencies
          If (Not currentCurrency Is Nothing) AndAlso (Not currentCurrency.Disabled) Then
            Return currentCurrency.CurrencyId
          End If
        Next

        'If is not set to disallow disabled codes
        If allowDisabledCurrency Then
          'If we did not find the quote currency or any valid currency, just return the first in the list
          For Each currentCurrency As Currency In allCurrencies
            If Not currentCurrency Is Nothing Then
              Return currentCurrency.CurrencyId
            End If
          Next
        End If

      End If

      ' 0 means no currency qualified, including when LoadAll returns Nothing or an empty list.
      Return 0
    End Function

    'Search the currency code from its currencyId
    Public Shared Function GetCurrencyCodeById(provider As Provider, currencyId As Integer, allowDisabledCurrency As Boolean) As String
      Dim result As String

      ' A non-positive id returns empty before the provider is checked, so a Nothing provider is
      ' not reported in that case.
      If currencyId <= 0 Then
        result = String.Empty
      Else
        If (provider Is Nothing) Then
          Throw New ArgumentNullException("provider")
        End If

        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)

        If ((Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0)) Then
          For Each currentCurrency As Currency In allCurrencies
            If (Not currentCurrency Is Nothing) Then
              If currentCurrency.CurrencyId = currencyId Then
                ' The first entry with this id decides: its code if enabled or if disabled ones
                ' are allowed, otherwise empty without looking further.
                If (Not currentCurrency.Disabled) Or allowDisabledCurrency Then
                  Return currentCurrency.CurrencyCode
                Else
                  Return String.Empty
                End If
              End If
            End If
          Next
        End If

        result = String.Empty
      End If
      Return result
    End Function

    'Search the currency Id from its currencyCode
    Public Shared Function GetCurrencyIdByCode(provider As Provider, currencyCode As String, allowDisabledCurrency As Boolean) As Integer
      Dim result As Integer

      ' An empty or Nothing code gives 0 without touching the provider.
      If String.IsNullOrEmpty(currencyCode) Then
        result = 0
      Else
        If (provider Is Nothing) Then
          Throw New ArgumentNullException("provider")
        End If

        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)

        If ((Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0)) Then
          For Each currentCurrency As Currency In allCurrencies
            If (Not currentCurrency Is Nothing) Then
              If (currentCurrency.CurrencyCode.ToLower = currencyCode.ToLower) Then
                ' Not binds tighter than Or, so this reads (Not Disabled) Or
                ' allowDisabledCurrency; the first case-insensitive match decides the result.
                If Not currentCurrency.Disabled Or allowDisabledCurrency Then
                  Return currentCurrency.CurrencyId
                Else
                  Return 0
                End If
              End If
            End If
          Next
        End If

        result = 0
      End If

      Return result
    End Function

    'Search the currency from its currencyCode
    Public Shared Function GetCurrencyByCode(ByVal provider As Provider, ByVal currencyCode As String, ByVal allowDisabledCurrency As Boolean) As Currency
      Dim result As Currency

      ' Same search as GetCurrencyIdByCode, but returns the loaded object itself, or Nothing when
      ' the code is empty, unknown or disabled and not allowed.
      If String.IsNullOrEmpty(currencyCode) Then
        result = Nothing
      Else
        If (provider Is Nothing) Then
          Throw New ArgumentNullException("provider")
        End If

        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)

        If ((Not allCurrencies Is Nothing) AndAlso (allCurrencies.Count > 0)) Then
          For Each itemCurrency As Currency In allCurrencies
            If (Not itemCurrency Is Nothing) Then
              If (itemCurrency.CurrencyCode.ToLower = currencyCode.ToLower) Then
                If Not itemCurrency.Disabled Or allowDisabledCurrency Then
                  Return itemCurrency
                Else
                  Return Nothing
                End If
              End If
            End If
          Next
        End If

        result = Nothing
      End If

      Return result
    End Function

    ''' <summary>
    ''' Returns the input codes whose currency is disabled, or Nothing (never an empty list) when
    ''' the input is empty, nothing is loaded or no input code is disabled.
    ''' </summary>
    Public Shared Function GetFilteredDisabledCurrencyCodes(provider As Provider, currencyCodesList As Collections.Generic.List(Of String)) As Collections.Generic.List(Of String)
      Dim result As Collections.Generic.List(Of String)

      If ((currencyCodesList Is Nothing) OrElse (currencyCodesList.Count = 0)) Then
        result = Nothing
      Else
        If (provider Is Nothing) Then
          Throw New ArgumentNullException("provider")
        End If

        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)

        If ((allCurrencies Is Nothing) OrElse (allCurrencies.Count = 0)) Then
          result = Nothing
        Else
          ' Maps each code to its Disabled flag; when two currencies share a code, the first one
          ' loaded wins. Keys use the default case-sensitive comparison.
          Dim allCodes As New Collections.Generic.Dictionary(Of String, Boolean)

          For Each currentItem As Currency In allCurrencies
            If Not currentItem Is Nothing AndAlso
                    Not String.IsNullOrEmpty(currentItem.CurrencyCode) AndAlso
                    Not allCodes.ContainsKey(currentItem.CurrencyCode) Then

              allCodes.Add(currentItem.CurrencyCode, currentItem.Disabled)
            End If
          Next

          ' allCodes is never Nothing here; the count is 0 only when no loaded currency had a
          ' code.
          If ((allCodes Is Nothing) OrElse (allCodes.Count = 0)) Then
            Return Nothing
          End If

          Dim disabledCodes As Collections.Generic.List(Of String) = Nothing

          For Each currentCode As String In currencyCodesList
            ' Lookup is exact, so with EUR disabled the input ["EUR", "eur"] returns ["EUR"].
            ' Repeated input codes are added once for each occurrence.
            If (Not String.IsNullOrEmpty(currentCode)) AndAlso (allCodes.ContainsKey(currentCode)) AndAlso (allCodes(currentCode)) Then
              If (disabledCodes Is Nothing) Then
                disabledCodes = New Collections.Generic.List(Of String)
              End If

              disabledCodes.Add(currentCode)
            End If
          Next

          result = disabledCodes
        End If

      End If

      Return result
    End Function

    ''' <summary>
    ''' Same contract as the code variant, keyed by id: the disabled ids from the input, or Nothing
    ''' when there are none.
    ''' </summary>
    Public Shared Function GetFilteredDisabledCurrencyIds(provider As Provider, currencyIdsList As Collections.Generic.List(Of Integer)) As Collections.Generic.List(Of Integer)
      Dim result As Collections.Generic.List(Of Integer)

      If ((currencyIdsList Is Nothing) OrElse (currencyIdsList.Count = 0)) Then
        result = Nothing
      Else
        If (provider Is Nothing) Then
          Throw New ArgumentNullException("provider")
        End If

        Dim allCurrencies As GartaNiaObjectList(Of Currency) = LoadAll(provider)

        If ((allCurrencies Is Nothing) OrElse (allCurrencies.Count = 0)) Then
          result = Nothing
        Else
          Dim allCodes As New Collections.Generic.Dictionary(Of Integer, Boolean)

          For Each currentItem As Currency In allCurrencies
            ' Ids of 0 or below are left out of the map, and the loop below never reports them as
            ' disabled.
            If Not currentItem Is Nothing AndAlso currentItem.CurrencyId > 0 Then

              allCodes.Add(currentItem.CurrencyId, currentItem.Disabled)
            End If
          Next

          If ((allCodes Is Nothing) OrElse (allCodes.Count = 0)) Then
            Return Nothing
          End If

          Dim disabledIds As Collections.Generic.List(Of Integer) = Nothing

          For Each currentId As Integer In currencyIdsList
            If (currentId > 0) AndAlso (allCodes.ContainsKey(currentId)) AndAlso (allCodes(currentId)) Then
              If (disabledIds Is Nothing) Then
                disabledIds = New Collections.Generic.List(Of Integer)
              End If

              disabledIds.Add(currentId)
            End If
          Next

          result = disabledIds
        End If

      End If

      Return result
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Rate of one currency with its effective date and expiry time. Its currency, code and name are
  ''' read lazily from the Currency it points to.
  ''' </summary>
  Public Class CurrencyRate
    Inherits GartaNiaObject

#Region "Constructor"

    ''' <summary>
    ''' Friend, as for Currency; Create is the public way in and rejects a Nothing provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As CurrencyRate
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New CurrencyRate(provider)
    End Function

#End Region

#Region "Implementation of the IXmlSerialization interface"

    ''' <summary>
    ''' Writes the properties through their getters, including expireTimeUtc, which
    ''' CurrencyRateCache relies on after a reload.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim objXmlElement As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(objXmlElement, "currencyRateId", CurrencyRateId)
      SetAttribute(objXmlElement, "currencyId", CurrencyId)
      SetAttribute(objXmlElement, "rate", Rate)
      SetAttribute(objXmlElement, "effectiveDate", EffectiveDate)
      SetAttribute(objXmlElement, "disabled", Disabled)
      SetAttribute(objXmlElement, "synchronizeSource", SynchronizeSource)
      SetAttribute(objXmlElement, "synchronizeIdentifier", SynchronizeIdentifier)
      SetAttribute(objXmlElement, "expireTimeUtc", Me.ExpireTimeUTC)

      Return objXmlElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As CurrencyRate
      ' The element name must equal the type name "CurrencyRate", otherwise an ArgumentException
      ' is thrown before any attribute is read.
      If currentElement.Name <> GetType(CurrencyRate).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CurrencyRate).Name, currentElement.Name))
      End If

      Dim objRet As New CurrencyRate(provider)

      objRet.CurrencyRateId = GetInteger(currentElement, "currencyRateId")
      objRet.CurrencyId = GetInteger(currentElement, "currencyId")
      objRet.Rate = GetDecimal(currentElement, "rate")
      objRet.EffectiveDate = GetDate(currentElement, "effectiveDate")
      objRet.Disabled = GetBoolean(currentElement, "disabled")
      objRet.SynchronizeSource = GetInteger(currentElement, "synchronizeSource")
      objRet.SynchronizeIdentifier = GetString(currentElement, "synchronizeIdentifier")
      objRet.ExpireTimeUTC = GetDate(currentElement, "expireTimeUtc")

      Return (objRet)
    End Function

#End Region

#Region "Public properties and constants"

    'Property members of the business object
    Private _CurrencyRateId As Integer
    Private _CurrencyId As Integer
    Private _Rate As Decimal
    Private _EffectiveDate As Date
    Private _Disabled As Boolean
    Private _SynchronizeSource As Integer
    Private _SynchronizeIdentifier As String
    ''' <summary>
    ''' Filled on first access to the Currency property and then kept.
    ''' </summary>
    Private _Currency As Currency
    ''' <summary>
    ''' _CurrencyCode and _CurrencyName keep the last value copied from the Currency object, so they
    ''' are returned as they are when Currency is Nothing.
    ''' </summary>
    Private _CurrencyCode As String
    Private _CurrencyName As String
    Private _ExpireTimeUTC As Date

    Public Property CurrencyRateId As Integer
      Get
        Return _CurrencyRateId
      End Get
      Set(value As Integer)
        _CurrencyRateId = value
      End Set
    End Property

    Public Property CurrencyId As Integer
      Get
        Return _CurrencyId
      End Get
      Set(value As Integer)
        _CurrencyId = value
      End Set
    End Property

    Public Property Rate As Decimal
      Get
        Return _Rate
      End Get
      Set(value As Decimal)
        _Rate = value
      End Set
    End Property

    Public Property EffectiveDate As Date
      Get
        Return _EffectiveDate
      End Get
      Set(value As Date)
        _EffectiveDate = value
      End Set
    End Property

    Public Property Disabled As Boolean
      Get
        Return _Disabled
      End Get
      Set(value As Boolean)
        _Disabled = value
      End Set
    End Property

    Public Property SynchronizeSource As Integer
      Get
        Return _SynchronizeSource
      End Get
      Set(value As Integer)
        _SynchronizeSource = value
      End Set
    End Property

    Public Property SynchronizeIdentifier As String
      Get
        Return _SynchronizeIdentifier
      End Get
      Set(value As String)
        _SynchronizeIdentifier = value
      End Set
    End Property

    Public ReadOnly Property Currency As Currency
      Get
        ' Loaded once, and only when CurrencyId is positive; changing CurrencyId after the first
        ' access does not reload it.
        If ((_Currency Is Nothing) AndAlso (CurrencyId > 0)) Then _Currency = Currency.LoadById(Me.Provider, CurrencyId)

        Return (_Currency)
      End Get
    End Property

    Public ReadOnly Property CurrencyCode As String
      Get
        If Me.Currency IsNot Nothing Then
          _CurrencyCode = Me.Currency.CurrencyCode
        End If

        Return (_CurrencyCode)
      End Get
    End Property

    Public ReadOnly Property CurrencyName As String
      Get
        If Me.Currency IsNot Nothing Then
          _CurrencyName = Me.Currency.CurrencyName
        End If

        Return (_CurrencyName)
      End Get
    End Property

    ''' <summary>
    ''' Returns the same value as Rate, under the name Currency also uses for its rate.
    ''' </summary>
    Public ReadOnly Property ActualRate As Decimal
      Get
        Return Rate
      End Get
    End Property

    ''' <summary>
    ''' CurrencyRateCache compares the first cached rate's value with the current UTC time to decide
    ''' whether to reload.
    ''' </summary>
    Public Property ExpireTimeUTC As Date
      Get
        Return _ExpireTimeUTC
      End Get
      Set(value As Date)
        _ExpireTimeUTC = value
      End Set
    End Property

    ''' <summary>
    ''' The quote currency's rate against itself; CurrenciesRatesCache gives it to the quote
    ''' currency instead of looking up a rate.
    ''' </summary>
    Public Const RATE_FOR_ISQUOTE_CURRENCY As Decimal = 1D

#End Region

#Region "Public shared Methods"

    Public Shared Function LoadById(ByVal provider As Provider, ByVal currencyRateId As Integer) As CurrencyRate
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyRateId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyRateId", currencyRateId, "The parameter has the value of 0 or below")
      End If

      Return provider.CurrencyRate.LoadById(currencyRateId)
    End Function

    ''' <summary>
    ''' Both caches call this with Date.Now to get the rates in effect at the moment of the call.
    ''' </summary>
    Public Shared Function LoadByDate(ByVal provider As Provider, ByVal effectiveDate As Date) As GartaNiaObjectList(Of CurrencyRate)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.CurrencyRate.LoadByDate(effectiveDate)
    End Function

    Public Shared Function LoadByCurrencyIdAndDate(ByVal provider As Provider, ByVal currencyId As Integer, ByVal effectiveDate As Date) As CurrencyRate
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyId", currencyId, "The parameter has the value of 0 or below")
      End If

      Return provider.CurrencyRate.LoadByCurrencyIdAndDate(currencyId, effectiveDate)
    End Function

    ''' <summary>
    ''' Unlike the other loaders, neither currencyId nor recordCount is range-checked here; both are
    ''' passed to the provider as they are.
    ''' </summary>
    Public Shared Function LoadByCurrencyId(ByVal provider As Provider, ByVal currencyId As Integer, ByVal recordCount As Integer) As GartaNiaObjectList(Of CurrencyRate)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.CurrencyRate.LoadByCurrencyId(currencyId, recordCount)
    End Function

    ''' <summary>
    ''' An instance method that uses only its arguments, not the object's own fields or provider.
    ''' </summary>
    Public Sub Disable(ByVal provider As Provider, ByVal currencyRateId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyRateId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyRateId", currencyRateId, "The parameter has the value of 0 or below")
      End If

      provider.CurrencyRate.Disable(currencyRateId)
    End Sub

    Public Shared Sub Delete(ByVal provider As Provider, ByVal currencyRateId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If (currencyRateId <= 0) Then
        Throw New ArgumentOutOfRangeException("currencyRateId", currencyRateId, "The parameter has the value of 0 or below")
      End If

      provider.CurrencyRate.Delete(currencyRateId)
    End Sub
#End Region

#Region "Implementation of the IGartaNiaObject interface"

    ''' <summary>
    ''' The id the provider returns is written back first. The cleared CurrenciesRatesCache then
    ''' rebuilds its joined list with the saved rate on the next read.
    ''' </summary>
    Public Function Save() As Integer
      CurrencyRateId = Provider.CurrencyRate.Save(Me)

      CurrenciesRatesCache.Clear()

      Return CurrencyRateId
    End Function

#End Region

  End Class

  'This class will cache the CurrencyRate vor visibles CurrencyRate
  Public Class CurrencyRateCache

    'Fields of the class
    Private Shared CurrencyCache As GartaNiaObjectList(Of CurrencyRate)

#Region "Public static methods"

    ''' <summary>
    ''' Returns the cached rate for the currency, or Nothing. The shared list is loaded when it is
    ''' empty and reloaded, after a one-second pause, once the current UTC time is past the first
    ''' entry's ExpireTimeUTC. For example, if the first entry expired five seconds ago, the call
    ''' sleeps one second and then reloads.
    ''' </summary>
    Public Shared Function GetRateById(provider As Provider, currencyId As Integer) As CurrencyRate
      Dim webProvider As Model.Providers.WebService.Provider = Nothing

      ' For a web service provider a clone is used for the load and disposed in Finally, even when
      ' no load happens.
      If (TypeOf provider Is Model.Providers.WebService.Provider) Then
        webProvider = CType(provider, Model.Providers.WebService.Provider).Clone()
      End If

      Try
      ' An empty load result is not kept as a valid cache: the next call loads again.
      If ((CurrencyCache Is Nothing) OrElse (CurrencyCache.Count = 0)) Then
        If (TypeOf provider Is Model.Providers.WebService.Provider) Then
          CurrencyCache = CurrencyRate.LoadByDate(webProvider, Date.Now)
        Else
          CurrencyCache = CurrencyRate.LoadByDate(provider, Date.Now)
        End If
      Else
        If (Date.Now.ToUniversalTime > CurrencyCache(0).ExpireTimeUTC) Then
          Threading.Thread.Sleep(1000)

          If (TypeOf provider Is Model.Providers.WebService.Provider) Then
            CurrencyCache = CurrencyRate.LoadByDate(webProvider, Date.Now)
          Else
            CurrencyCache = CurrencyRate.LoadByDate(provider, Date.Now)
          End If

        End If
      End If

      Finally
        If (Not webProvider Is Nothing) Then webProvider.Dispose()
        webProvider = Nothing
      End Try

      ' Uses the first rate in the list whose CurrencyId matches.
      Return (CurrencyCache.FirstOrDefault(Function(ByVal x As CurrencyRate) x.CurrencyId = currencyId))
    End Function

#End Region

  End Class

End Namespace
