' Moves a validator's identity and settings between an object and an XML element. Each field maps
' to an attribute with the same lower-case name in both directions. FromXml lets the base read its
' part of the element first, then fills the four fields from attributes. ToXml lets the base
' produce the element, then writes the fields onto it and returns it. ValidatorList holds these
' validators in a BindingListBase and can be built straight from an element.
Imports System.Xml

Namespace Objects.Designer
    ''' <summary>
    ''' A validator with an id, name, description and a value string. It reads and writes the
    ''' attributes id, name, description and value under the same names in both directions.
    ''' </summary>
    Public Class Validator
        Inherits ObjectBase

        ''' <summary>
        ''' Starts at zero when the element has not been read and the property has not been set.
        ''' </summary>
        Private _id As Integer
        Private _name As String
        Private _description As String
        Private _value As String


        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Runs the empty constructor before FromXml, so base setup is complete before any
        ''' attribute is read.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            ' The base helpers read each attribute, so the result for a missing or non-numeric
            ' attribute depends on those helpers, not on this class.
            _id = GetAttributeValueInteger(currentElement, "id")
            _name = GetAttributeValueString(currentElement, "name")
            _description = GetAttributeValueString(currentElement, "description")
            _value = GetAttributeValueString(currentElement, "value")
        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' The base call must come first because it supplies the element that the attributes
            ' are written onto and that is returned to the caller.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "id", _id)
            SetAttributeValue(currentElement, "name", _name)
            SetAttributeValue(currentElement, "description", _description)
            ' Written as stored text, so whatever the validator means by it survives the round
            ' trip without interpretation.
            SetAttributeValue(currentElement, "value", _value)
            Return currentElement
        End Function

        Public Property Id As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text; its meaning depends on the validator, and it is not checked here.
        ''' </summary>
        Public Property Value As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property
    End Class

    Public Class ValidatorList
        Inherits BindingListBase(Of Validator)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Builds the list straight from an element through the FromXml that BindingListBase
        ''' supplies.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class
End Namespace
