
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

        ''' <summary>
        ''' The Outlook type whose name is name (any case, as a merge field's alias gives it); the
        ''' type numbered 0 when no type has that name.
        ''' </summary>
        Public Shared Function GetOutlookEmailAddressTypeByName(ByVal name As String) As OutlookEmailAddressType
            Dim result As OutlookEmailAddressType
            If Not String.IsNullOrEmpty(name) AndAlso System.Enum.TryParse(name.Trim(), True, result) AndAlso System.Enum.IsDefined(GetType(OutlookEmailAddressType), result) Then Return result
            Return OutlookEmailAddressType.None
        End Function

        Public Shared Function Create(ByVal provider As Provider) As EmailAddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New EmailAddressType(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "emailAddressTypeId", EmailAddressTypeId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "showOnCompany", ShowOnCompany)
            SetAttribute(element, "showOnPerson", ShowOnPerson)
            SetAttribute(element, "showOnUser", ShowOnUser)
            SetAttribute(element, "locked", Locked)
            SetAttribute(element, "outlookType", CInt(OutlookType))
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As EmailAddressType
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

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As EmailAddressType
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As EmailAddressType
            Return FromXml(provider, currentElement)
        End Function

        Public Shared Function LoadById(ByVal provider As Provider, EmailAddressTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.LoadById(EmailAddressTypeId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider, translateLabels As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.LoadAll(translateLabels)
        End Function

        Public Shared Function LoadByTableId(ByVal provider As Provider, ByVal tableId As TableId) As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.LoadByTableId(tableId)
        End Function

        Public Shared Sub Delete(ByVal provider As Provider, emailAddressTypeId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.EmailAddressType.Delete(emailAddressTypeId)
        End Sub

        Public Shared Function Save(ByVal provider As Provider, emailAddressType As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.Save(emailAddressType)
        End Function

        Public Function Save() As Integer
            Return Provider.EmailAddressType.Save(Me)
        End Function

        Public Shared Sub SaveList(ByVal provider As Provider, emailAddressTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.EmailAddressType))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.EmailAddressType.SaveList(emailAddressTypeList)
        End Sub

        Public Shared Function CheckName(ByVal provider As Provider, id As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.CheckName(id, name)
        End Function

        Public Shared Function CheckOutlookType(ByVal provider As Provider, id As Integer, type As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, onShowBitMask As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.CheckOutlookType(id, type, onShowBitMask)
        End Function

        Public Shared Function InUse(ByVal provider As Provider, emailAddressTypeId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.InUse(emailAddressTypeId)
        End Function

        Public Shared Function LoadEmailAddressTypeByOutlookAlias(ByVal provider As Provider, outlookEmailAddressType As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.OutlookEmailAddressType, tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.EmailAddressType.LoadEmailAddressTypeByOutlookAlias(outlookEmailAddressType, tableId)
        End Function
    End Class
End Namespace
