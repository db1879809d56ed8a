' Declares the abstract provider for zip codes, keyed by a zip code string together with a
' country. Subclasses supply lookup, loading all codes, single and list saves, deletion and a name
' check, and this class reports a fixed node type and parses XML through the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class ZipCode
    Inherits ProviderBase(Of Model.AddressBook.ZipCode)
    ''' <summary>
    ''' A zip code is found by the pair of zip code and country, both strings, not by an integer id.
    ''' </summary>
    Public MustOverride Function LoadByZipCode(zipCode As String, country As String) As GartaNia.Fundamentals.Model.AddressBook.ZipCode
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ZipCode)
    Public MustOverride Function Save(ZipCode As GartaNia.Fundamentals.Model.AddressBook.ZipCode, ignoreStreet As Boolean) As Integer
    ''' <summary>
    ''' One ignoreStreet value applies to every zip code in the list.
    ''' </summary>
    Public MustOverride Sub SaveList(zipCodes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ZipCode), ignoreStreet As Boolean)
    Public MustOverride Sub Delete(zipCode As String, country As String)
    ''' <summary>
    ''' Takes an integer id in addition to the zip code and country pair used by LoadByZipCode and
    ''' Delete.
    ''' </summary>
    Public MustOverride Function CheckName(zipCodeId As Integer, zipCode As String, country As String) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Always ZipCodeData for this provider.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.ZipCodeData
        End Get
    End Property
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.ZipCode
        Return Model.AddressBook.ZipCode.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
