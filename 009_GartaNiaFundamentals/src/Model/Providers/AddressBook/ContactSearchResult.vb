' Declares a provider for contact search results that adds no data operations. It only converts
' regular and user-friendly XML into result objects through the model type.
Imports System.Xml

Namespace Model.Providers.AddressBook
''' <summary>
''' This class is not MustInherit and declares no abstract members, so it can be created directly.
''' </summary>
Public Class ContactSearchResult
    Inherits ProviderBase(Of Model.AddressBook.ContactSearchResult)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.ContactSearchResult
        Return Model.AddressBook.ContactSearchResult.FromXml(Provider, currentElement)
    End Function
    Public Overrides Overloads Function FromUserFriendlyXml(currentElement As XmlElement, version As String) As GartaNia.Fundamentals.Model.AddressBook.ContactSearchResult
        Return Model.AddressBook.ContactSearchResult.FromUserFriendlyXml(Provider, currentElement, version)
    End Function

End Class

End Namespace
