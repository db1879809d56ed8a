' Represents one country row and keeps a Shared cache of all countries keyed by CountryId. The
' first read of CountryesInCacheDictionary loads every country through the provider, sorts the
' list by CountryName and fills the dictionary. CountryesInCache and GetFirstCountryIdFromCache
' are both built on that dictionary. Because the cache is a Shared field, it is common to every
' provider, and only Create sets it back to Nothing.
Imports GartaNia.Fundamentals.Model

Namespace Model.LicenseManager
Public Class Country
    Inherits GartaNiaObject

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As Country
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim newCountry = New Country(provider)
        ' Dropping the shared cache here makes the next cache read reload all countries from the
        ' provider, even though the new object has not been saved.
        _CountryesInCacheDictionary = Nothing
        Return newCountry

    End Function

    Private _CountryId As Integer = 0
    Public Property CountryId() As Integer
        Get
            Return _CountryId
        End Get
        Set(ByVal value As Integer)
            _CountryId = value
        End Set
    End Property

    Public Const UserNameMaxLength As Integer = 255
    Private _CountryName As String
    Public Property CountryName As String
        Get
            Return _CountryName
        End Get
        Set(value As String)
            _CountryName = value
        End Set
    End Property

    ' Static "factory" load methods

    ''' <summary>
    ''' Generates a new list of all Countryes
    ''' </summary>
    ''' <param name="provider">The current provider for the LicenseManager database</param>

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Country)
        Return provider.LicenseManager_Country.LoadAll()
    End Function

    Public Overrides Sub Reload()

    End Sub

    Private Shared _CountryesInCacheDictionary As GartaNiaDictionary(Of Integer, Country)
    Public Shared ReadOnly Property CountryesInCacheDictionary(provider As Provider) As GartaNiaDictionary(Of Integer, Country)
        Get
            ' When the load returns Nothing or an empty list, the field stays Nothing, so every
            ' later read repeats the load and the property returns Nothing. Otherwise entries are
            ' added in CountryName ascending order, after the in-place sort.
            If _CountryesInCacheDictionary Is Nothing Then

                CheckProvider(provider, "CountryesInCacheDictionary")
                Dim CountryList = LoadAll(provider)
                If CountryList IsNot Nothing AndAlso CountryList.Count > 0 Then
                    CountryList.Sort("CountryName", System.ComponentModel.ListSortDirection.Ascending)
                    _CountryesInCacheDictionary = New GartaNiaDictionary(Of Integer, Country)
                    For Each _Country In CountryList
                        _CountryesInCacheDictionary.Add(_Country.CountryId, _Country)
                    Next
                End If
            End If
            Return _CountryesInCacheDictionary
        End Get
    End Property


    Public Shared ReadOnly Property CountryesInCache(provider As Provider) As GartaNiaObjectList(Of Country)
        Get
            ' Each read copies the dictionary's values into a new list, so adding to or removing
            ' from the returned list leaves the cache unchanged. The Country objects in that list
            ' are the cached instances themselves.
            Dim CountryDictionary = CountryesInCacheDictionary(provider)
            If CountryDictionary Is Nothing Then
                Return Nothing
            Else
                Dim CountryeList = New GartaNiaObjectList(Of Country)
                For Each _Country In CountryDictionary.Values
                    CountryeList.Add(_Country)
                Next
                Return CountryeList

            End If
        End Get
    End Property

    Public Shared ReadOnly Property GetFirstCountryIdFromCache(provider As Provider) As Integer
        Get
            Dim CountryId As Integer = 0
            ' CountryesInCache is read up to three times here, and each read builds a new list.
            ' The result is the CountryId of the first value the dictionary yields, or 0 when the
            ' cache is Nothing or empty. For example, countries with ids 4 and 2 yielded in that
            ' order give 4.
            If CountryesInCache(provider) IsNot Nothing AndAlso CountryesInCache(provider).Count > 0 Then
                CountryId = CountryesInCache(provider)(0).CountryId
            End If
            Return CountryId
        End Get
    End Property

    ''' <summary>
    ''' The caller's name is folded into the exception's parameter-name text, for example "provider
    ''' is empty in CountryesInCacheDictionary".
    ''' </summary>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
        If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub


End Class
End Namespace
