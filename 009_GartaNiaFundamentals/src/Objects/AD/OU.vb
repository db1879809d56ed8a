' Holds one record with an integer Id and two strings, SId and Filter, and copies them to and from
' attributes of an XML element. The XML constructor chains to the default one and then calls
' FromXml. FromXml and ToXml both let ObjectBase handle the element first and then read or write
' the three attributes under the same names.
Option Strict On
Option Explicit On

Namespace Objects.AD
Public Class OU
    Inherits ObjectBase

    Private _Id As Integer
    Private _SId As String
    Private _Filter As String

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Builds the object and fills it at once from the element. The base part is read before Id,
    ''' SId and Filter.
    ''' </summary>
    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)

    End Sub

    ''' <summary>
    ''' The names "id", "sid" and "filter" must match those written in ToXml, or a round trip loses
    ''' the value.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _Id = GetAttributeValueInteger(currentElement, "id")
        _SId = GetAttributeValueString(currentElement, "sid")
        _Filter = GetAttributeValueString(currentElement, "filter")

    End Sub

    ''' <summary>
    ''' The element comes from MyBase.ToXml, so the attributes are added to whatever node the base
    ''' creates under parentElement.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "id", _Id)
        SetAttributeValue(currentElement, "sid", _SId)
        SetAttributeValue(currentElement, "filter", _Filter)

        Return currentElement

    End Function

    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property SId As String
        Get
            Return _SId
        End Get
        Set(ByVal value As String)
            _SId = value
        End Set
    End Property

    Public Property Filter As String
        Get
            Return _Filter
        End Get
        Set(ByVal value As String)
            _Filter = value
        End Set
    End Property

End Class
End Namespace
