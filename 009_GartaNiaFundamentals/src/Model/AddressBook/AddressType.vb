
Namespace Model.AddressBook
    ''' <summary>
    ''' AddressType record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class AddressType
        Inherits GartaNiaObject

        Public Enum OutlookAddressType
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
            Home = 12
            Other = 13
            Work = 14
        End Enum

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property AddressTypeId As Integer
        Public Property Name As String
        Public Property ShowOnCompany As Boolean
        Public Property ShowOnPerson As Boolean
        Public Property ShowOnUser As Boolean
        Public Property Locked As Boolean
        Public Property OutlookType As OutlookAddressType

        ''' <summary>
        ''' The Outlook type whose name is name (any case, as a merge field's alias gives it); the
        ''' type numbered 0 when no type has that name.
        ''' </summary>
        Public Shared Function GetOutlookAddressTypeByName(ByVal name As String) As OutlookAddressType
            Dim result As OutlookAddressType
            If Not String.IsNullOrEmpty(name) AndAlso System.Enum.TryParse(name.Trim(), True, result) AndAlso System.Enum.IsDefined(GetType(OutlookAddressType), result) Then Return result
            Return OutlookAddressType.None
        End Function

        Public Shared Function Create(ByVal provider As Provider) As AddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New AddressType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "addressTypeId", AddressTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "showOnCompany", ShowOnCompany)
            SetAttribute(element, "showOnPerson", ShowOnPerson)
            SetAttribute(element, "showOnUser", ShowOnUser)
            SetAttribute(element, "locked", Locked)
            SetAttribute(element, "outlookType", CInt(OutlookType))
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As AddressType
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New AddressType(provider)
            result.AddressTypeId = GetInteger(currentElement, "addressTypeId")
            result.Name = GetString(currentElement, "name")
            result.ShowOnCompany = GetBoolean(currentElement, "showOnCompany")
            result.ShowOnPerson = GetBoolean(currentElement, "showOnPerson")
            result.ShowOnUser = GetBoolean(currentElement, "showOnUser")
            result.Locked = GetBoolean(currentElement, "locked")
            result.OutlookType = CType(GetInteger(currentElement, "outlookType"), OutlookAddressType)
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As AddressType
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As AddressType
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, addressTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.AddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.LoadById(addressTypeId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider, translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.LoadAll(translateLabels)
        End Function

        Public Shared Function LoadByTableId(ByVal provider As Provider, ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.AddressType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.LoadByTableId(tableId)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, addressTypeId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.AddressType.Delete(addressTypeId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, addressType As GartaNia.Fundamentals.Model.AddressBook.AddressType) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.Save(addressType)
        End Function

        Public Function Save() As Integer
            Return Provider.AddressType.Save(Me)
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, Id As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.CheckName(Id, name)
        End Function

        Public Shared Function CheckOutlookType(ByVal provider As Provider, id As Integer, type As Model.AddressBook.AddressType.OutlookAddressType, onShowBitMask As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.CheckOutlookType(id, type, onShowBitMask)
        End Function

        Public Shared Function InUse(ByVal provider As Provider, addressTypeId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.InUse(addressTypeId)
        End Function

        Public Shared Function LoadAddressTypeByOutlookAlias(ByVal provider As Provider, outlookAddressType As GartaNia.Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.AddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.AddressType.LoadAddressTypeByOutlookAlias(outlookAddressType, tableId)
        End Function

        Public Shared Sub SaveList(ByVal provider As Provider, addressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressType))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.AddressType.SaveList(addressTypeList)
        End Sub
    End Class
End Namespace
