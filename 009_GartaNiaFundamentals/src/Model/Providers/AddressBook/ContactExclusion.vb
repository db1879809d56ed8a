' Declares the abstract provider for contact exclusions. Subclasses supply loading one exclusion
' or all of them, saving, deleting and a name check. XML parsing delegates to the model type.
Imports System.Xml

Namespace Model.Providers.AddressBook
Public MustInherit Class ContactExclusion
    Inherits ProviderBase(Of Model.AddressBook.ContactExclusion)
    Public MustOverride Function LoadById(contactExclusionId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactExclusion)
    Public MustOverride Sub Delete(contactExclusionId As Integer)
    Public MustOverride Function Save(contactExclusion As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion) As Integer
    ''' <summary>
    ''' The exclusion's id is passed together with the name, so the implementation knows which
    ''' record the check is for.
    ''' </summary>
    Public MustOverride Function CheckName(contactExclusionId As Integer, name As String) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Delegates to the exclusion model's shared FromXml with this provider's Provider.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.ContactExclusion
        Return Model.AddressBook.ContactExclusion.FromXml(Provider, currentElement)
    End Function

End Class

End Namespace
