Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.AddressBook
    ''' <summary>
    ''' EmailAddressType record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class EmailAddressType
        Inherits GartaNiaObject

        Public Enum OutlookEmailAddressType
            None = 0
            Alternative1 = 1
            Alternative10 = 2
            Alternative2 = 3
            Alternative3 = 4
            Alternative4 = 5
            Alternative5 = 6
            Alternative6 = 7
            Alternative7 = 8
            Alternative8 = 9
            Alternative9 = 10
            Business = 11
            Other = 12
            Primary = 13
        End Enum

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property EmailAddressTypeId As Integer
        Public Property Name As String
        Public Property ShowOnCompany As Boolean
        Public Property ShowOnPerson As Boolean
        Public Property ShowOnUser As Boolean
        Public Property Locked As Boolean
        Public Property OutlookType As OutlookEmailAddressType

        Public Shared Function Create(ByVal provider As Provider) As EmailAddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New EmailAddressType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "emailAddressTypeId", EmailAddressTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "showOnCompany", ShowOnCompany)
            SetAttribute(element, "showOnPerson", ShowOnPerson)
            SetAttribute(element, "showOnUser", ShowOnUser)
            SetAttribute(element, "locked", Locked)
            SetAttribute(element, "outlookType", CInt(OutlookType))
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As EmailAddressType
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New EmailAddressType(provider)
            result.EmailAddressTypeId = GetInteger(currentElement, "emailAddressTypeId")
            result.Name = GetString(currentElement, "name")
            result.ShowOnCompany = GetBoolean(currentElement, "showOnCompany")
            result.ShowOnPerson = GetBoolean(currentElement, "showOnPerson")
            result.ShowOnUser = GetBoolean(currentElement, "showOnUser")
            result.Locked = GetBoolean(currentElement, "locked")
            result.OutlookType = CType(GetInteger(currentElement, "outlookType"), OutlookEmailAddressType)
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As EmailAddressType
            Dim element As XmlElement = TryCast(parentElement.SelectSingleNode(name), XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As EmailAddressType
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
