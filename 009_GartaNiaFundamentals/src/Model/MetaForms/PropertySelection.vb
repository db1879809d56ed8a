' Pairs a designer PropertyType with a string value. ToXml writes the enum as its integer in a
' propertyId attribute and the value as text. FromXml reads both back onto an object made by the
' Friend constructor.
Option Strict On
Option Explicit On

Imports System.Xml

Namespace Model.MetaForms


Public Class PropertySelection
    Inherits GartaNiaObject


    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub


    Public Sub New(provider As Provider, type As Fundamentals.Enums.Designer.PropertyType, value As String)
        Me.New(provider)
        Me.PropertyId = type
        Me.Value = value
    End Sub


    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As PropertySelection
        ' CType accepts any integer for an enum. A propertyId number with no matching PropertyType
        ' member is kept as that raw number.
        Dim propertySelection As New PropertySelection(provider) With {
            .PropertyId = CType(GetInteger(currentElement, "propertyId"), Fundamentals.Enums.Designer.PropertyType),
            .Value = GetString(currentElement, "value")
        }
        Return propertySelection
    End Function


    ''' <summary>
    ''' Encodes the object as an XmlElement.
    ''' </summary>
    ''' <param name="parentElement">The parent element of the desired XmlElement.</param>
    ''' <returns>The XmlElement containing the serialized object.</returns>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim result = MyBase.ToXml(parentElement)
        ' The backing fields are written directly, so the stored values match the properties
        ' exactly.
        SetAttribute(result, "propertyId", CInt(_PropertyId))
        SetAttribute(result, "value", _Value)
        Return result
    End Function

#Region "Properties"


    Public Property PropertyId As Enums.Designer.PropertyType

    Public Property Value As String

#End Region

#Region "Methods"


    Public Overrides Sub Reload()

    End Sub

#End Region

End Class
End Namespace
