' Models a designer field whose value is computed from a math expression, keeping that expression
' and a display pattern. ToXml writes both as attributes after the base control attributes.
' FromXml checks the tag name, builds the control through the base loader and reads both
' attributes back. Reload does nothing, and there is no other state.
Namespace Model.Designer
Public Class Formula
    Inherits XamlControl

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.Formula
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_formula")
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return GetType(Formula).Name
        End Get
    End Property

    Private _MathExpression As String
    Public Property MathExpression As String
        Get
            ' An expression that was never set reads as an empty string, so ToXml and other
            ' callers never get Nothing from this property.
            If _MathExpression Is Nothing Then Return String.Empty
            Return _MathExpression
        End Get
        Set(ByVal value As String)
            _MathExpression = value
        End Set
    End Property

    Private _Pattern As String = String.Empty
    Public Property Pattern As String
        Get
            Return _Pattern
        End Get
        Set(value As String)
            _Pattern = value
        End Set
    End Property

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        BaseToXml(element)
        SetAttribute(element, "mathExpression", MathExpression)
        SetAttribute(element, "pattern", Pattern)
        Return element
    End Function

    ''' <summary>
    ''' Elements whose tag is not "Formula" are rejected with an ArgumentException. Both attributes
    ''' are read without a HasAttribute check.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Formula
        If (currentElement.Name <> GetType(Formula).Name) Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Formula).Name, currentElement.Name))
        End If

        Dim formula As New Formula(provider)
        BaseFromXml(provider, currentElement, formula)

        formula.MathExpression = GetString(currentElement, "mathExpression")
        formula.Pattern = GetString(currentElement, "pattern")
        Return formula
    End Function
    Public Overrides Sub Reload()
        'NOP
    End Sub

End Class
End Namespace
