Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.AddressBook
    ''' <summary>
    ''' PhoneType record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class PhoneType
        Inherits GartaNiaObject

        Public Enum OutlookPhoneType
            None = 0
            Assistant = 1
            Business = 2
            BusinessFax = 3
            CallBack = 4
            Car = 5
            Company = 6
            Home = 7
            HomeFax = 8
            ISDN = 9
            Mobile = 10
            Other = 11
            OtherFax = 12
            Pager = 13
            Primary = 14
            Radio = 15
            TTYTDD = 16
            Telex = 17
        End Enum

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property PhoneTypeId As Integer
        Public Property Name As String
        Public Property OutlookType As OutlookPhoneType
        Public Property ShowOnCompany As Boolean
        Public Property ShowOnPerson As Boolean
        Public Property ShowOnUser As Boolean
        Public Property Locked As Boolean

        Public Shared Function Create(ByVal provider As Provider) As PhoneType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New PhoneType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "phoneTypeId", PhoneTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "outlookType", CInt(OutlookType))
            SetAttribute(element, "showOnCompany", ShowOnCompany)
            SetAttribute(element, "showOnPerson", ShowOnPerson)
            SetAttribute(element, "showOnUser", ShowOnUser)
            SetAttribute(element, "locked", Locked)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As PhoneType
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New PhoneType(provider)
            result.PhoneTypeId = GetInteger(currentElement, "phoneTypeId")
            result.Name = GetString(currentElement, "name")
            result.OutlookType = CType(GetInteger(currentElement, "outlookType"), OutlookPhoneType)
            result.ShowOnCompany = GetBoolean(currentElement, "showOnCompany")
            result.ShowOnPerson = GetBoolean(currentElement, "showOnPerson")
            result.ShowOnUser = GetBoolean(currentElement, "showOnUser")
            result.Locked = GetBoolean(currentElement, "locked")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As XmlElement, ByVal name As String) As PhoneType
            Dim element As XmlElement = TryCast(parentElement.SelectSingleNode(name), XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As XmlElement, ByVal version As String) As PhoneType
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
