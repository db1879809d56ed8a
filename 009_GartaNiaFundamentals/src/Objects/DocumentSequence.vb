' Holds a year, a sequence number and an active flag, and maps them to and from XML attributes
' named year, sequence and active. A binding list of such items is declared below it. FromXml and
' ToXml each run the base class step first and then handle these three attributes.
Imports System.Xml

Namespace Objects
Public Class DocumentSequence
    Inherits ObjectBase

    Private _Year As Integer
    Private _Sequence As Integer
    Private _Active As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' MyClass.New runs this class's own parameterless constructor first. The element's attributes
    ''' then overwrite the field defaults of 0 and False.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _Year = Me.GetAttributeValueInteger(currentElement, "year")
        _Sequence = Me.GetAttributeValueInteger(currentElement, "sequence")
        _Active = Me.GetAttributeValueBoolean(currentElement, "active")
    End Sub

    ''' <summary>
    ''' Takes the element returned by the base ToXml and adds the three attributes to it. That same
    ''' element is what FromXml reads back.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As XmlElement

        currentElement = MyBase.ToXml(parentElement)

        Me.SetAttributeValue(currentElement, "year", _Year)
        Me.SetAttributeValue(currentElement, "sequence", _Sequence)
        Me.SetAttributeValue(currentElement, "active", _Active)

        Return currentElement
    End Function

    Public Property Year() As Integer
        Get
            Return _Year
        End Get
        Set(ByVal value As Integer)
            _Year = value
        End Set
    End Property
    Public Property Sequence() As Integer
        Get
            Return _Sequence
        End Get
        Set(ByVal value As Integer)
            _Sequence = value
        End Set
    End Property
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property
End Class

Public Class DocumentSequenceArrayList
    Inherits BindingListBase(Of DocumentSequence)
    Public Sub New()

    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        MyClass.New()
        Me.FromXml(currentElement)
    End Sub
End Class
End Namespace
