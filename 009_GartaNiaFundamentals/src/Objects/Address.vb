' Holds one postal address, with its owning record given as a TableId plus RecordId, a type id and
' a Primary flag, and maps it to and from attributes of one XML element. FromXml and ToXml first
' let ObjectBase handle the element and then read or write ten attributes. The attribute names are
' the property names, except AddressTypeId, which is stored as "Type". Company.PrimaryAddress
' picks an entry from its AddressList by the Primary flag.
Option Strict On
Option Explicit On

Namespace Objects
Public Class Address
    Inherits ObjectBase

    Private _AddressId As Integer
    Private _Street As String
    Private _ZipCode As String
    Private _City As String
    Private _Region As String
    Private _Country As String
    Private _RecordId As Integer
    ''' <summary>
    ''' Kept as the Enums.TableId type in memory, but stored in XML as its integer value. CInt
    ''' converts it on the way out and CType converts it back on the way in.
    ''' </summary>
    Private _TableId As Enums.TableId
    Private _AddressTypeId As Integer
    ''' <summary>
    ''' Company.PrimaryAddress returns the first address in its list whose flag is True.
    ''' </summary>
    Private _Primary As Boolean

    Public Sub New()
        MyBase.New()

    End Sub

    Public Property AddressId As Integer
        Get
            Return _AddressId
        End Get
        Set(ByVal value As Integer)
            _AddressId = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the default constructor and then FromXml, so the base state is set up before any
    ''' attribute is read.
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        FromXml(currentElement)

    End Sub

    ''' <summary>
    ''' Attributes are looked up by name, so it does not matter that this reads TableId before
    ''' RecordId while ToXml writes them the other way round.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _AddressId = GetAttributeValueInteger(currentElement, "AddressId")
        _Street = GetAttributeValueString(currentElement, "Street")
        _ZipCode = GetAttributeValueString(currentElement, "ZipCode")
        _City = GetAttributeValueString(currentElement, "City")
        _Region = GetAttributeValueString(currentElement, "Region")
        _Country = GetAttributeValueString(currentElement, "Country")
        ' The integer is cast to the enum without a range check. A number with no matching enum
        ' member still becomes a TableId value.
        _TableId = CType(GetAttributeValueInteger(currentElement, "TableId"), Enums.TableId)
        _RecordId = GetAttributeValueInteger(currentElement, "RecordId")
        _Primary = GetAttributeValueBoolean(currentElement, "Primary")
        ' The attribute is named "Type" and not "AddressTypeId". Renaming it on one side only
        ' breaks the round trip with ToXml.
        _AddressTypeId = GetAttributeValueInteger(currentElement, "Type")

    End Sub

    ''' <summary>
    ''' Writes the same ten attribute names that FromXml reads, onto the element that MyBase.ToXml
    ''' returns.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "AddressId", _AddressId)
        SetAttributeValue(currentElement, "Street", _Street)
        SetAttributeValue(currentElement, "ZipCode", _ZipCode)
        SetAttributeValue(currentElement, "City", _City)
        SetAttributeValue(currentElement, "Region", _Region)
        SetAttributeValue(currentElement, "Country", _Country)
        SetAttributeValue(currentElement, "RecordId", _RecordId)
        SetAttributeValue(currentElement, "TableId", CInt(_TableId))
        SetAttributeValue(currentElement, "Primary", _Primary)
        SetAttributeValue(currentElement, "Type", _AddressTypeId)

        Return currentElement

    End Function

    Public Property Street As String
        Get
            Return _Street
        End Get
        Set(ByVal value As String)
            _Street = value
        End Set
    End Property

    Public Property ZipCode As String
        Get
            Return _ZipCode
        End Get
        Set(ByVal value As String)
            _ZipCode = value
        End Set
    End Property

    Public Property City As String
        Get
            Return _City
        End Get
        Set(ByVal value As String)
            _City = value
        End Set
    End Property

    Public Property Region As String
        Get
            Return _Region
        End Get
        Set(ByVal value As String)
            _Region = value
        End Set
    End Property

    Public Property Country As String
        Get
            Return _Country
        End Get
        Set(ByVal value As String)
            _Country = value
        End Set
    End Property

    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal value As Integer)
            _RecordId = value
        End Set
    End Property

    Public Property TableId As Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal value As Enums.TableId)
            _TableId = value
        End Set
    End Property

    Public Property AddressTypeId As Integer
        Get
            Return _AddressTypeId
        End Get
        Set(ByVal value As Integer)
            _AddressTypeId = value
        End Set
    End Property

    Public Property Primary As Boolean
        Get
            Return _Primary
        End Get
        Set(ByVal value As Boolean)
            _Primary = value
        End Set
    End Property

End Class
End Namespace
