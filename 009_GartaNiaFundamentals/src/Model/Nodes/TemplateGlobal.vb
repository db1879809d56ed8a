' Node for the global templates root (Id 0), made by CreateGlobalRoot. It reuses NodeType
' TemplateFolder, so type-based checks see it as an ordinary folder, while Image returns
' TemplateRoot.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateGlobal
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateFolder
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.TemplateRoot
            End Get
        End Property
    End Class

End Namespace
