' Holds a text with an optional alias, stored as the XML attributes "alias" and "text". The
' ToString overloads treat Text as a composite format string for String.Format.
Namespace Objects

    Public Class Label
        Inherits Objects.ObjectBase

        Private _LabelAlias As String
        Private _Text As String

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            ' Me.New without parentheses is the same call as Me.New().
            Me.New
            FromXml(currentElement)
        End Sub

        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            _LabelAlias = GetAttributeValue(currentElement, "alias")
            _Text = GetAttributeValue(currentElement, "text")
        End Sub
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeElement As System.Xml.XmlElement
            nodeElement = MyBase.ToXml(parentElement)
            SetAttributeValue(nodeElement, "alias", _LabelAlias)
            SetAttributeValue(nodeElement, "text", _Text)
            Return nodeElement
        End Function

        ''' <summary>
        ''' The ByRef parameters are only read, so the caller's variables are left unchanged.
        ''' </summary>
        Protected Friend Sub New(ByRef LabelAlias As String, ByRef LabelText As String)
            _LabelAlias = LabelAlias
            _Text = LabelText
        End Sub

        Public Sub New(ByVal LabelText As String)
            _Text = LabelText
        End Sub
        Public Property LabelAlias() As String
            Get
                Return _LabelAlias
            End Get
            Set(ByVal Value As String)
                _LabelAlias = Value
            End Set
        End Property
        Public Property Text() As String
            Get
                Return _Text
            End Get
            Set(ByVal Value As String)
                _Text = Value
            End Set
        End Property
        ''' <summary>
        ''' Text is a format pattern: with Text "{0} of {1}" and args {"2","5"}, the result is "2 of
        ''' 5". A placeholder index beyond the given arguments makes String.Format throw a
        ''' FormatException.
        ''' </summary>
        Public Shadows Function ToString(ByVal args() As String) As String
            Return String.Format(_Text, args)
        End Function
        Public Shadows Function ToString(ByVal arg0 As String) As String
            Return String.Format(_Text, arg0)
        End Function
        ''' <summary>
        ''' Shadows, not Overrides: a call through an Object or ObjectBase reference uses the base
        ''' ToString and does not return Text.
        ''' </summary>
        Public Shadows Function ToString() As String
            Return _Text
        End Function
    End Class

End Namespace
