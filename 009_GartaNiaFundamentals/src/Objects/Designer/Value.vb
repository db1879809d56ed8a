' Represents one selectable entry made of an integer value, display text and an enabled flag,
' stored as the value, text and enabled attributes by FromXml and ToXml. The numeric value is
' exposed through the property cpm, and ValueList is the bindable collection of these entries,
' fillable from an XML element.
Imports System.Xml

Namespace Objects.Designer

    Public Class Value
        Inherits ObjectBase

        Private _Value As Integer
        Private _Text As String
        Private _Enabled As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets only value and text, so _Enabled keeps the Boolean default of False, unlike entries
        ''' read by FromXml, which fall back to True.
        ''' </summary>
        Public Sub New(ByVal value As Integer, ByVal text As String)
            Me.New()
            _Value = value
            _Text = text
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            _Value = GetAttributeValueInteger(currentElement, "value")
            _Text = GetAttributeValue(currentElement, "text")
            Try
                _Enabled = GetAttributeValueBoolean(currentElement, "enabled")
            Catch ex As Exception
                _Enabled = True 'by default the enabled is true (in case the enabled attribute does not exists)
            End Try

        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "value", _Value)
            SetAttributeValue(currentElement, "text", _Text)
            SetAttributeValue(currentElement, "enabled", _Enabled)
            Return currentElement
        End Function

        ''' <summary>
        ''' Reads and writes the same _Value field that is serialised as the value attribute.
        ''' </summary>
        Public Property cpm As Integer
            Get
                Return _Value
            End Get
            Set(ByVal value As Integer)
                _Value = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                _Enabled = value
            End Set
        End Property

    End Class

    Public Class ValueList
        Inherits BindingListBase(Of Value)

        ''' <summary>
        ''' No explicit MyBase.New() call here; Visual Basic calls the base parameterless
        ''' constructor implicitly.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

    End Class

End Namespace
