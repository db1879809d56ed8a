' Template tree node with NodeType TemplatePersonal and the Person icon. Like TemplateOU it has no
' Create factory or reserved Id, and none of the folder predicates accepts its type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplatePersonal
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplatePersonal
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.Person
            End Get
        End Property
    End Class

End Namespace
