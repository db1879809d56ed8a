' Stores Field objects in a DictionaryBase keyed by each field's Name. FromXml lets the base read
' the element and then builds one Field from each child element and adds it under that name. ToXml
' writes every stored Field as a child of the element the base creates.
Option Strict On
Option Explicit On

Namespace Objects.Designer
Public Class FieldHashTable
    Inherits DictionaryBase(Of String, Field)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(currentElement As System.Xml.XmlElement)
        Me.New()

        '---- de-serialization from XML
        FromXml(currentElement)

    End Sub

    ''' <summary>
    ''' The key for each entry comes from the Field's own "name" attribute, read by the Field
    ''' constructor.
    ''' </summary>
    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        '---- Wenn Knoten keine Kinder enthält, kann auch nichs gelesen werden
        If currentElement.HasChildNodes Then
            ' Each child node is cast to XmlElement, so the element must contain only element
            ' children.
            For Each childElement As System.Xml.XmlElement In currentElement.ChildNodes
                Dim item As New Field(childElement)
                Add(item.Name, item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Each Field writes its own element under currentElement, so FromXml can read them back as
    ''' children.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        For Each item As Field In Values
            item.ToXml(currentElement)
        Next

        Return currentElement

    End Function

End Class
End Namespace
