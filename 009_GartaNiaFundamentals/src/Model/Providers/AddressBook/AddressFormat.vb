' Declares two abstract providers, one for address formats and one for the countries attached to a
' format. Each leaves loading, saving, deleting and checks to subclasses and parses XML by
' delegating to its model type. LoadByAddressFormat links the two by taking an address format id
' and returning that format's country entries.
Imports System.Xml

Namespace Model.Providers.AddressBook
Public MustInherit Class AddressFormat
    Inherits ProviderBase(Of Model.AddressBook.AddressFormat)
    Public MustOverride Function LoadById(addressFormatId As Integer) As GartaNia.Fundamentals.Model.AddressBook.AddressFormat
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressFormat)
    Public MustOverride Sub Delete(addressFormatId As Integer)
    Public MustOverride Function Save(addressFormat As GartaNia.Fundamentals.Model.AddressBook.AddressFormat) As Integer
    ''' <summary>
    ''' The record id is passed along with the name, so the implementation knows which record the
    ''' name is being checked for.
    ''' </summary>
    Public MustOverride Function CheckName(id As Integer, name As String) As Boolean
    Public MustOverride Function InUse(addressFormatId As Integer) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.AddressFormat
        Return Model.AddressBook.AddressFormat.FromXml(Provider, currentElement)
    End Function
End Class


''' <summary>
''' The country provider has no name or in-use checks. Its operations are saving, deleting, loading
''' one entry by id and loading every entry of one address format.
''' </summary>
Public MustInherit Class AddressFormatCountry
    Inherits ProviderBase(Of Model.AddressBook.AddressFormatCountry)

    Public MustOverride Function Save(addressFormatCountry As GartaNia.Fundamentals.Model.AddressBook.AddressFormatCountry) As Integer
    Public MustOverride Sub Delete(addressFormatCountryId As Integer)
    Public MustOverride Function LoadById(addressFormatCountryId As Integer) As GartaNia.Fundamentals.Model.AddressBook.AddressFormatCountry
    ''' <summary>
    ''' This is the link between the two providers: the id given here is an address format id, not a
    ''' country entry id.
    ''' </summary>
    Public MustOverride Function LoadByAddressFormat(addressFormatId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressFormatCountry)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Parsing goes through the country model's own FromXml, not the address format's.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.AddressFormatCountry
        Return Model.AddressBook.AddressFormatCountry.FromXml(Provider, currentElement)
    End Function

End Class

End Namespace
