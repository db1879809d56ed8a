' Wraps one function identifier, stored as the Function enum, and stores it as the integer id
' attribute of its element.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Objects
Public Class SelectedFunction
    Inherits ObjectBase

    ''' <summary>
    ''' Function is bracketed because it is a VB keyword. The integer read from XML is converted
    ''' implicitly, with no range check.
    ''' </summary>
    Private _id As [Function]


    Public Sub New(ByVal xmlElement As XmlElement)
        MyBase.New()
        Me.FromXml(xmlElement)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _id = GetAttributeValueInteger(currentElement, "id")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "id", _id)
        Return currentElement
    End Function

    Public Property Id() As [Function]
        Get
            Return _id
        End Get
        Set(ByVal value As [Function])
            _id = value
        End Set
    End Property

End Class
End Namespace
