' Binding list of selected functions, filled from an XML element through the base FromXml when one
' is passed.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Objects
Public Class SelectedFunctionList
    Inherits BindingListBase(Of SelectedFunction)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

End Class
End Namespace
