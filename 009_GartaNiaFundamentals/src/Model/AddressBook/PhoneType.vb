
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

        ''' <summary>
        ''' The Outlook type whose name is name (any case, as a merge field's alias gives it); the
        ''' type numbered 0 when no type has that name.
        ''' </summary>
        Public Shared Function GetOutlookPhoneTypeByName(ByVal name As String) As OutlookPhoneType
            Dim result As OutlookPhoneType
            If Not String.IsNullOrEmpty(name) AndAlso System.Enum.TryParse(name.Trim(), True, result) AndAlso System.Enum.IsDefined(GetType(OutlookPhoneType), result) Then Return result
            Return OutlookPhoneType.None
        End Function

        Public Shared Function Create(ByVal provider As Provider) As PhoneType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New PhoneType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "phoneTypeId", PhoneTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "outlookType", CInt(OutlookType))
            SetAttribute(element, "showOnCompany", ShowOnCompany)
            SetAttribute(element, "showOnPerson", ShowOnPerson)
            SetAttribute(element, "showOnUser", ShowOnUser)
            SetAttribute(element, "locked", Locked)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PhoneType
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

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As PhoneType
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As PhoneType
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, PhoneTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.LoadById(PhoneTypeId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider, translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.PhoneType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.LoadAll(translateLabels)
        End Function

        Public Shared Function LoadByTableId(ByVal provider As Provider, ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.LoadByTableId(tableId)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, phoneTypeId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.PhoneType.Delete(phoneTypeId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, phoneType As GartaNia.Fundamentals.Model.AddressBook.PhoneType) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.Save(phoneType)
        End Function

        Public Function Save() As Integer
            Return Provider.PhoneType.Save(Me)
        End Function

        Public Shared Sub SaveList(ByVal provider As Provider, phoneTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.PhoneType))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.PhoneType.SaveList(phoneTypeList)
        End Sub

        Public Shared Function InUse(ByVal provider As Provider, phoneTypeId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.InUse(phoneTypeId)
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, phoneTypeId As Integer, Name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.CheckName(phoneTypeId, Name)
        End Function

        Public Shared Function CheckOutlookType(ByVal provider As Provider, id As Integer, type As Model.AddressBook.PhoneType.OutlookPhoneType, onShowBitMask As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.CheckOutlookType(id, type, onShowBitMask)
        End Function

        Public Shared Function LoadPhoneTypeByOutlookAlias(ByVal provider As Provider, outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.PhoneType.LoadPhoneTypeByOutlookAlias(outlookPhoneType, tableId)
        End Function
    End Class
End Namespace
