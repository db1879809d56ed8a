' Declares the abstract provider for country aliases. Subclasses supply saving, deleting and
' loading the aliases of one country, and XML parsing delegates to the model type.
Imports System.Xml

Namespace Model.Providers.AddressBook
Public MustInherit Class CountryAlias
    Inherits ProviderBase(Of Model.AddressBook.CountryAlias)

    Public MustOverride Sub Save(countryAlias As GartaNia.Fundamentals.Model.AddressBook.CountryAlias)
    ''' <summary>
    ''' Delete takes the whole alias object rather than an id, the same as Save.
    ''' </summary>
    Public MustOverride Sub Delete(countryAlias As GartaNia.Fundamentals.Model.AddressBook.CountryAlias)
    Public MustOverride Function LoadByCountryId(countryId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.CountryAlias)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Delegates to the alias model's shared FromXml with this provider's Provider.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.CountryAlias
        Return Model.AddressBook.CountryAlias.FromXml(Provider, currentElement)
    End Function

End Class

End Namespace
