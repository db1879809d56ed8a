' Declares the abstract provider for contact positions. Subclasses supply load, save, delete, a
' name check and an in-use check. The class itself reports a fixed node type and parses XML by
' delegating to the model type.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.AddressBook
Public MustInherit Class ContactPosition
    Inherits ProviderBase(Of Model.AddressBook.ContactPosition)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactPosition)
    Public MustOverride Function LoadById(contactPositionId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactPosition
    Public MustOverride Function Save(contactPosition As GartaNia.Fundamentals.Model.AddressBook.ContactPosition) As Integer
    Public MustOverride Sub Delete(contactPositionId As Integer)
    ''' <summary>
    ''' Here the text being checked is the position itself, passed with the record id.
    ''' </summary>
    Public MustOverride Function CheckName(contactPositionId As Integer, position As String) As Boolean
    Public MustOverride Function InUse(contactPositionId As Integer) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' A fixed value for every instance, so positions always identify as ContactPositionData.
    ''' </summary>
    Public Overrides ReadOnly Property NodeType As NodeType
        Get
            Return NodeType.ContactPositionData
        End Get
    End Property
    ''' <summary>
    ''' Delegates parsing to the position model's FromXml, passing this provider's Provider.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AddressBook.ContactPosition
        Return Model.AddressBook.ContactPosition.FromXml(Provider, currentElement)
    End Function
End Class

End Namespace
