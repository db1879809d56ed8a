' Defines two small selection records and their bindable lists. PropertySelection pairs a designer
' PropertyType with a text value, and ValidatorSelection pairs a numeric validator id with a text
' value. Each class reads its pair in FromXml from the propertyid or validatorid attribute plus
' the value attribute, and writes the same attribute names in ToXml, so the pair round-trips
' through these attributes. The list classes are BindingListBase collections that can be filled
' from an XML element.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Xml

Namespace Objects.Designer
    Public Class PropertySelection
        Inherits ObjectBase

        Private _PropertyId As PropertyType
        Private _Value As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' Assigns through the public properties. Me.Value is required because the parameter named
        ''' value hides the property of the same name.
        ''' </summary>
        Public Sub New(ByVal type As PropertyType, ByVal value As String)
            Me.New()
            PropertyId = type
            Me.Value = value
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            ' The stored integer is converted implicitly to PropertyType, so an unknown number is
            ' kept as is rather than rejected.
            _PropertyId = GetAttributeValueInteger(currentElement, "propertyid")
            _Value = GetAttributeValue(currentElement, "value")
        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "propertyid", _PropertyId)
            SetAttributeValue(currentElement, "value", _Value)
            Return currentElement
        End Function

        Public Property PropertyId As PropertyType
            Get
                Return _PropertyId
            End Get
            Set(ByVal value As PropertyType)
                _PropertyId = value
            End Set
        End Property

        Public Property Value As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                _Value = value
            End Set
        End Property
    End Class

    Public Class PropertySelectionList
        Inherits BindingListBase(Of PropertySelection)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Base list setup happens in the parameterless constructor before the inherited FromXml
        ''' reads the element's contents.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class


    Public Class ValidatorSelection
        Inherits ObjectBase

        Private _ValidatorId As Integer
        Private _Value As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            ' ValidatorId is a plain Integer, unlike PropertySelection's enum, so any number read
            ' here needs no cast.
            _ValidatorId = GetAttributeValueInteger(currentElement, "validatorid")
            _Value = GetAttributeValue(currentElement, "value")
        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "validatorid", _ValidatorId)
            SetAttributeValue(currentElement, "value", _Value)
            Return currentElement
        End Function

        Public Property ValidatorId As Integer
            Get
                Return _ValidatorId
            End Get
            Set(ByVal value As Integer)
                _ValidatorId = value
            End Set
        End Property

        Public Property Value As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                _Value = value
            End Set
        End Property
    End Class

    Public Class ValidatorSelectionList
        Inherits BindingListBase(Of ValidatorSelection)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Same construction order as the other lists: initialise first, then fill from the element
        ''' through the inherited FromXml.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class
End Namespace
