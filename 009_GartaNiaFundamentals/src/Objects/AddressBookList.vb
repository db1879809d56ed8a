' Defines AddressBook, a record with an id, a parent id and a name, plus AddressBookList, a list
' of these records. The list's XML constructor hands the element to its inherited FromXml.
' AddressBook reads and writes its three values as the attributes "addressBookId", "parentId" and
' "name", after ObjectBase has handled the element.
Option Strict On
Option Explicit On

Namespace Objects
Public Class AddressBook
    Inherits ObjectBase

    Private _AddressBookId As Integer
    ''' <summary>
    ''' Stored and written as a plain integer. Nothing here checks that it names another
    ''' AddressBook.
    ''' </summary>
    Private _ParentId As Integer
    Private _Name As String

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub

    ''' <summary>
    ''' The attribute names here start with a lowercase letter, unlike those in Address. FromXml
    ''' must use the same spelling.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "addressBookId", _AddressBookId)
        SetAttributeValue(currentElement, "parentId", _ParentId)
        SetAttributeValue(currentElement, "name", _Name)

        Return currentElement

    End Function

    ''' <summary>
    ''' Calls the base first and then reads the three attributes that ToXml writes.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _AddressBookId = GetAttributeValueInteger(currentElement, "addressBookId")
        _ParentId = GetAttributeValueInteger(currentElement, "parentId")
        _Name = GetAttributeValueString(currentElement, "name")

    End Sub

    Public Property AddressBookId As Integer
        Get
            Return _AddressBookId
        End Get
        Set(value As Integer)
            _AddressBookId = value
        End Set
    End Property


    Public Property ParentId As Integer
        Get
            Return _ParentId
        End Get
        Set(value As Integer)
            _ParentId = value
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

End Class
''' <summary>
''' Liste aller Adressbücher.
''' </summary>
Public Class AddressBookList
    Inherits BindingListBase(Of AddressBook)

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Filling from XML is done entirely by the inherited FromXml of BindingListBase(Of
    ''' AddressBook).
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub

End Class

End Namespace
