' Holds an organisation record with an id, a name and an address book id, plus three child lists:
' addresses, phone numbers and email addresses. The default constructor creates the three lists,
' and ToXml and FromXml depend on them being present. ToXml writes the scalar values as attributes
' and then lets each list write itself under the company element. FromXml reads the attributes and
' hands each child element to the list whose type name matches the element name. The Primary
' properties scan a list and return the first item whose Primary flag is set.
Option Strict On
Option Explicit On

Namespace Objects
''' <summary>
''' Logische Entität für eine Organisationseinheit wie einen Kunden, Lieferanten oder Vertriebsbeauftragten, eine 
''' Standortbeschreibung, oder auch behandelnder Kliniken. 
''' </summary>
Public Class Company
    Inherits ObjectBase

    ''' <summary>
    ''' Written as "addressBookId", the same attribute name AddressBook uses for its own id.
    ''' </summary>
    Private _AddressBookId As Integer
    Private _CompanyId As Integer
    Private _Name As String
    Private _PhoneNumbers As PhoneList
    Private _EmailAddresses As EmailAddressList
    Private _Addresses As AddressList

    ''' <summary>
    ''' All three lists are created here, so ToXml, FromXml and the Primary properties can use them
    ''' without a Nothing check. A setter that assigns Nothing removes that guarantee.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        _Addresses = New AddressList()
        _PhoneNumbers = New PhoneList()
        _EmailAddresses = New EmailAddressList()

    End Sub

    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub

    Public Property AddressBookId As Integer
        Get
            Return _AddressBookId
        End Get
        Set(value As Integer)
            _AddressBookId = value
        End Set
    End Property

    Public Property CompanyId As Integer
        Get
            Return _CompanyId
        End Get
        Set(value As Integer)
            _CompanyId = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the whole list. The new list is what ToXml and PrimaryPhoneNumber will
    ''' use from then on.
    ''' </summary>
    Public Property PhoneNumbers As PhoneList
        Get
            Return _PhoneNumbers
        End Get
        Set(value As PhoneList)
            _PhoneNumbers = value
        End Set
    End Property

    Public Property EmailAddresses As EmailAddressList
        Get
            Return _EmailAddresses
        End Get
        Set(value As EmailAddressList)
            _EmailAddresses = value
        End Set
    End Property

    Public Property Addresses As AddressList
        Get
            Return _Addresses
        End Get
        Set(value As AddressList)
            _Addresses = value
        End Set
    End Property

    ''' <summary>
    ''' Walks the list in order and returns the first address with Primary = True. For flags False,
    ''' True, True it returns the second address, and it returns Nothing when no address is flagged
    ''' or the list is empty.
    ''' </summary>
    Public ReadOnly Property PrimaryAddress As Address
        Get
            For Each address As Address In _Addresses
                If address.Primary Then
                    Return address
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property PrimaryPhoneNumber As Phone
        Get
            For Each item As Phone In _PhoneNumbers
                If item.Primary Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property PrimaryEmailAddress As EmailAddress
        Get
            For Each item As EmailAddress In _EmailAddresses
                If item.Primary Then
                    Return item
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Writes the child lists in the order email, addresses, phones. FromXml matches them by name,
    ''' so their order in the XML does not matter.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        ' The id is written as "id", while the property is called CompanyId.
        SetAttributeValue(currentElement, "id", _CompanyId)
        SetAttributeValue(currentElement, "name", _Name)
        SetAttributeValue(currentElement, "addressBookId", _AddressBookId)

        _EmailAddresses.ToXml(currentElement)
        _Addresses.ToXml(currentElement)
        _PhoneNumbers.ToXml(currentElement)

        Return currentElement

    End Function

    ''' <summary>
    ''' The lists are those created by the constructor. Whether existing items survive a second call
    ''' depends on each list's own FromXml.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _CompanyId = GetAttributeValueInteger(currentElement, "id")
        _Name = GetAttributeValueString(currentElement, "name")
        _AddressBookId = GetAttributeValueInteger(currentElement, "addressBookId")

        ' Each child node is cast to XmlElement, so the element must contain only element
        ' children. A text or comment node would fail the cast.
        For Each childElement As System.Xml.XmlElement In currentElement.ChildNodes

            ' A child is recognised only when its name equals the list's type name. For example,
            ' an element named "AddressList" goes to _Addresses, and any other name is skipped.
            Select Case childElement.Name

                Case GetType(EmailAddressList).Name
                    _EmailAddresses.FromXml(childElement)

                Case GetType(AddressList).Name
                    _Addresses.FromXml(childElement)

                Case GetType(PhoneList).Name
                    _PhoneNumbers.FromXml(childElement)

            End Select

        Next

    End Sub

End Class
End Namespace
