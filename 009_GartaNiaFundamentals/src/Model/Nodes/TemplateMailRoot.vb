' Node for the mail templates root (Id -1), created through CreateMailRoot so its reserved Id,
' localized name and HasChildren True are set. Image is always TemplateMailRoot, and its node type
' counts as both a mail folder and an Outlook-licensed folder.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateMailRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateMailRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateMailRoot
            Return CreateMailRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.TemplateMailRoot
            End Get
        End Property
    End Class

End Namespace
