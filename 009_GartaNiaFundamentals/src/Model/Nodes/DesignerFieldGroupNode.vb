' Stands for a designer field group whose field type lives in the inherited Id rather than in a
' field of its own. It also holds an OutlookFields tab value, which ToXml writes as an integer
' beside the base attributes.
Namespace Model.Nodes
    Public Class DesignerFieldGroupNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.DesignerFieldGroup
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As DesignerFieldGroupNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DesignerFieldGroupNode(provider)
        End Function

        ''' <summary>
        ''' FieldType is a view of Id: setting FieldType changes Id to the enum's integer value, and
        ''' any change to Id changes what FieldType reports.
        ''' </summary>
        Public Property FieldType() As Enums.Designer.BaseFieldType
            Get
                Return Id
            End Get
            Set(ByVal value As Enums.Designer.BaseFieldType)
                Id = value
            End Set
        End Property


        Private _OutlookFields As Model.MetaForms.DesignerTab
        Public Property OutlookFields() As Model.MetaForms.DesignerTab
            Get
                Return _OutlookFields
            End Get
            Set(ByVal v As Model.MetaForms.DesignerTab)
                _OutlookFields = v
            End Set
        End Property

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.Group
            End Get
        End Property

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim el As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' OutlookFields is written in its integer form under the name outlookFields.
            SetAttribute(el, "outlookFields", CInt(OutlookFields))
            Return el
        End Function

    End Class
End Namespace
