' Stands for a group of designer forms. The form type is stored in the inherited Id, while
' FormKind has its own field and is the one extra attribute ToXml adds to the base element. The
' group always shows the Group icon.
Namespace Model.Nodes
    Public Class DesignerFormGroupNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.DesignerFormGroup
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As DesignerFormGroupNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DesignerFormGroupNode(provider)
        End Function

        ''' <summary>
        ''' FormType is a view of Id: assigning a FormType sets Id to its integer value, and reading
        ''' it converts Id back, so the two always agree.
        ''' </summary>
        Public Property FormType() As Enums.Designer.FormType
            Get
                Return Id
            End Get
            Set(ByVal value As Enums.Designer.FormType)
                Id = value
            End Set
        End Property

        Private _FormKind As Enums.Designer.FormKind
        Public Property FormKind() As Enums.Designer.FormKind
            Get
                Return _FormKind
            End Get
            Set(ByVal value As Enums.Designer.FormKind)
                _FormKind = value
            End Set
        End Property

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                Return Enums.Images.Group
            End Get
        End Property


        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim el As System.Xml.XmlElement = MyBase.ToXml(parentElement)


            SetAttribute(el, "formKind", CInt(Me.FormKind))

            Return el
        End Function
    End Class
End Namespace
