' Supplies currency data to code that may be working offline. Reads come from a cached XML file
' when it exists and otherwise fall back to the shared online provider. Every change and every
' code check goes to that online provider, and a NotImplementedException is thrown when it is
' absent. Parsing goes through GartaNiaObjectList.FromXmlString, which is handed the offline
' provider's Currency member.
Imports System.IO

Namespace Model.Providers.Offline
    ''' <summary>
    ''' Currencies for offline use. Loads may use the local XML file, while all changes and code
    ''' checks need the shared online provider.
    ''' </summary>
    Public Class Currency

        Inherits Fundamentals.Model.Providers.Currency

        ''' <summary>
        ''' The typed parameter matches the cast in OfflineProvider, which would throw
        ''' InvalidCastException if Provider held any other provider type.
        ''' </summary>
        Public Sub New(ByVal provider As Offline.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private Properties"
        Private ReadOnly Property OfflineProvider As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Function"
        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                ' The file sits directly in the offline provider's cache directory, so a cache
                ' folder of C:\cache gives C:\cache\currency.xml.
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "currency.xml")
            End Get
        End Property

        ''' <summary>
        ''' Unlike the other offline providers, Delete, Disable and Save here make no ClearCashe
        ''' call.
        ''' </summary>
        Public Overrides Sub Delete(ByVal currencyId As Integer)
            ' The local XML file is never edited here; without an online provider the request is
            ' refused rather than applied to the cache.
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Currency.Delete(currencyId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Sub Disable(ByVal CurrencyId As Integer)
            ' The parameter is passed unchanged, so enabling or disabling follows the online
            ' provider's rules alone.
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.Currency.Disable(CurrencyId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Disable method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Currency.Currency)
            ' The local file takes priority even when an online provider is available, so cached
            ' data can hide newer online records.
            If IsOfflineExists() Then
                Dim _AllString As String = LoadXmlString()
                ' A file that exists but reads as empty yields Nothing rather than falling through
                ' to the online provider.
                If Not String.IsNullOrEmpty(_AllString) Then
                    ' Items are parsed with the offline provider's Currency member as their owner,
                    ' not the online one.
                    Return GartaNiaObjectList(Of Model.Currency.Currency).FromXmlString(OfflineProvider.Currency, _AllString)
                Else
                    Return Nothing
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Currency.LoadAll()
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Each call parses the whole local file and returns the first matching id. An empty file
        ''' returns Nothing without asking the online provider.
        ''' </summary>
        Public Overrides Function LoadById(ByVal currencyId As Integer) As Model.Currency.Currency
            If IsOfflineExists() Then
                Dim _AllString As String = LoadXmlString()
                If Not String.IsNullOrEmpty(_AllString) Then
                    Dim _AllList As GartaNiaObjectList(Of Model.Currency.Currency) = GartaNiaObjectList(Of Model.Currency.Currency).FromXmlString(OfflineProvider.Currency, _AllString)
                    ' This is a linear scan over the freshly parsed list, so its cost grows with
                    ' the size of the file on every lookup.
                    For Each _Item As Model.Currency.Currency In _AllList
                        If _Item.CurrencyId = currencyId Then
                            Return _Item
                        End If
                    Next
                    ' An id missing from a readable local file also returns Nothing, with no
                    ' online fallback.
                    Return Nothing
                Else
                    Return Nothing
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Currency.LoadById(currencyId)
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function Save(ByVal currency As Model.Currency.Currency) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' The returned integer is whatever the online Save returns; nothing is written to
                ' the local file.
                Return SharedOnlineProvider.Currency.Save(currency)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function CodeExists(ByVal currencyCode As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                ' Code uniqueness is checked only online, never against the cached XML, so it
                ' cannot be answered while disconnected.
                Return SharedOnlineProvider.Currency.CodeExists(currencyCode)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CodeExists method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Forwards both the id and the code unchanged; the result comes entirely from the online
        ''' provider.
        ''' </summary>
        Public Overrides Function CheckCode(ByVal currencyId As Integer, ByVal currencyCode As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.Currency.CheckCode(currencyId, currencyCode)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckCode method for this object type")
            End If
        End Function

#End Region

    End Class
End Namespace
