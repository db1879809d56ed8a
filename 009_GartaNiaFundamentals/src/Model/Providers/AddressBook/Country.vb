' Declares what a country data store must supply to check, save, delete and load countries, fixes
' the XML node kind, and hands single-element parsing to the country model's own shared FromXml.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
''' <summary>
''' Abstract provider for countries. LoadAll can include aliases, which CountryAlias saves and
''' deletes separately.
''' </summary>
Public MustInherit Class Country
    Inherits ProviderBase(Of Model.AddressBook.Country)

    Public MustOverride Function InUse(countryId As Integer) As Boolean
    Public MustOverride Function Save(country As GartaNia.Fundamentals.Model.AddressBook.Country) As Integer

    Public MustOverride Sub Delete(countryId As Integer)
    Public MustOverride Function LoadById(countryId As Integer) As GartaNia.Fundamentals.Model.AddressBook.Country
    Public MustOverride Function LoadAll(loadAliases As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Country)
    Public MustOverride Function CheckName(countryId As Integer, name As String) As Boolean

    ''' <summary>
    ''' The provider given here is passed unchanged to the base class constructor.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Fixed node kind for country data.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.CountryData
        End Get
    End Property
    ''' <summary>
    ''' Parsing is left to the model's shared FromXml, which gets this object's Provider along with
    ''' the element, so subclasses need not override this method.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.Country
        Return Model.AddressBook.Country.FromXml(Provider, currentElement)
    End Function
End Class

End Namespace
