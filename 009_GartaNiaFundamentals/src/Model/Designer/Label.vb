' Represents a plain label control in the designer that carries no settings of its own beyond
' those of XamlControl. ToXml writes only the base attributes, and FromXml rejects any element
' whose name is not the class name before letting BaseFromXml fill a new instance.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums.Designer
Imports StringHelperFunctions
Namespace Model.Designer
Public Class Label
    Inherits XamlControl

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xElement = MyBase.ToXml(parentElement)
        Me.BaseToXml(xElement)
        Return xElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Label

        ' The element name is compared with the type name using ordinary string equality, so it
        ' must read exactly "Label", including case.
        If currentElement.Name <> GetType(Label).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Label).Name, currentElement.Name))
        End If

        Dim item As New Label(provider)
        XamlControl.BaseFromXml(provider, currentElement, item)
        Return item
    End Function
    Public Overrides Sub Reload()
    End Sub
    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        Get
            Return BaseFieldType.Label
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return "no matter"
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return "Label"
        End Get
    End Property
End Class
End Namespace
