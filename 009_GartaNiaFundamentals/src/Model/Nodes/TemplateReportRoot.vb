' Node for the report templates root (Id -2), built by CreateReportRoot with HasChildren True and
' the ReportTemplate icon. REPORTROOT_ID is also a fixed argument in the template tree loaders,
' and IsReportFolderType accepts this node type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateReportRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateReportRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateReportRoot
            Return CreateReportRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.ReportTemplate
            End Get
        End Property
    End Class

End Namespace
