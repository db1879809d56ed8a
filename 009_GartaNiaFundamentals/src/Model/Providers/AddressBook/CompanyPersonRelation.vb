' Declares the abstract provider for company–person relations. Subclasses load relations from
' either side, by person id or by company id, and look up the name of a person's primary company
' relation. XML parsing delegates to the model type.
Imports System.Xml

Namespace Model.Providers.AddressBook
Public MustInherit Class CompanyPersonRelation
    Inherits ProviderBase(Of Model.AddressBook.CompanyPersonRelation)

    Public MustOverride Function LoadCompanyPersonRelationsByPersonId(personId As Integer) As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
    Public MustOverride Function LoadCompanyPersonRelationsByCompanyId(companyId As Integer) As GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation)
    Public MustOverride Function GetPrimaryCompanyRelationName(personId As Integer) As String

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Delegates to the relation model's shared FromXml with this provider's Provider.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.CompanyPersonRelation
        Return Model.AddressBook.CompanyPersonRelation.FromXml(Provider, currentElement)
    End Function
End Class

End Namespace
