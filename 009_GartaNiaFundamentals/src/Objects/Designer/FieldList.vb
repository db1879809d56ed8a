' Provides a list of Field objects whose XML reading and writing come from BindingListBase(Of
' Field).
Option Strict On
Option Explicit On
Option Infer Off

Namespace Objects.Designer
''' <summary>
''' Liste aller Felder
''' </summary>
Public Class FieldList
    Inherits BindingListBase(Of Field)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()

        '---- de-serialization from XML
        FromXml(currentElement)

    End Sub

End Class


End Namespace
