' A single designer field in the node tree, identified by a BaseFieldType. The field type is kept
' in its own backing field, written into XML as an integer string by ToXml, and mapped to an icon
' by Image. LoadTreeLevel fetches the DesignerField children of a parent through the provider's
' NodeBase loader, and LoadTreeRoot builds the labelled virtual root above them.
Namespace Model.Nodes
    Public Class DesignerFieldNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.DesignerField
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As DesignerFieldNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DesignerFieldNode(provider)
        End Function

        ''' <summary>
        ''' Reads _FieldType directly rather than through the property. The attribute is named
        ''' fieldtype in lowercase and holds the enum's number as text, so a field type whose value
        ''' is 4 is written as fieldtype="4".
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(xmlElement, "fieldtype", CInt(_FieldType).ToString())

            Return xmlElement
        End Function

        Private _FieldType As Enums.Designer.BaseFieldType
        Public Property FieldType() As Enums.Designer.BaseFieldType
            Get
                Return _FieldType
            End Get
            Set(ByVal value As Enums.Designer.BaseFieldType)
                _FieldType = value
            End Set
        End Property


        Public Overrides ReadOnly Property Image() As Enums.Images

            Get
                ' Starts at the enum's zero value, because Nothing assigned to a value type gives
                ' its default. Any field type not listed below falls through the Select and
                ' returns that zero value.
                Dim obj As Enums.Images = Nothing
                ' Each listed field type maps to exactly one icon, and several names differ
                ' between the two enums: InfoField shows FieldString, UserSelect shows FieldOrg,
                ' LinkField shows FieldMultiTextbox, FieldSet shows Summator and FieldTKUSet shows
                ' OveretidsControl. A new field type needs its own Case here, or it gets the
                ' zero-value icon.
                Select Case _FieldType
                    Case Enums.Designer.BaseFieldType.InfoField
                        obj = Enums.Images.FieldString
                    Case Enums.Designer.BaseFieldType.EmailField
                        obj = Enums.Images.FieldEmail
                    Case Enums.Designer.BaseFieldType.DateField
                        obj = Enums.Images.FieldDate
                    Case Enums.Designer.BaseFieldType.NumberField
                        obj = Enums.Images.FieldInteger
                    Case Enums.Designer.BaseFieldType.RichText
                        obj = Enums.Images.FieldRTF
                    Case Enums.Designer.BaseFieldType.UserSelect
                        obj = Enums.Images.FieldOrg
                    Case Enums.Designer.BaseFieldType.DropDownField
                        obj = Enums.Images.FieldDropDown
                    Case Enums.Designer.BaseFieldType.CheckboxField
                        obj = Enums.Images.FieldBoolean
                    Case Enums.Designer.BaseFieldType.YesNoField
                        obj = Enums.Images.FieldYesNo
                    Case Enums.Designer.BaseFieldType.PriceField
                        obj = Enums.Images.FieldPrice
                    Case Enums.Designer.BaseFieldType.OutlookImportField
                        obj = Enums.Images.FieldOutlook
                    Case Enums.Designer.BaseFieldType.LinkField
                        obj = Enums.Images.FieldMultiTextbox
                    Case Enums.Designer.BaseFieldType.WordText
                        obj = Enums.Images.DocText
                    Case Enums.Designer.BaseFieldType.WordList
                        obj = Enums.Images.DocList
                    Case Enums.Designer.BaseFieldType.WordTextHeader
                        obj = Enums.Images.DocText_Header
                    Case Enums.Designer.BaseFieldType.WordChecked_ListBox
                        obj = Enums.Images.CheckedListbox
                    Case Enums.Designer.BaseFieldType.OrganizationOrPerson
                        obj = Enums.Images.FieldOrgPerson
                    Case Enums.Designer.BaseFieldType.FieldSet
                        obj = Enums.Images.Summator
                    Case Enums.Designer.BaseFieldType.FieldTKUSet
                        obj = Enums.Images.OveretidsControl
                End Select
                Return obj
            End Get
        End Property
        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.DesignerField)
        End Function

        ''' <summary>
        ''' Parent is set to the same virtual type the node was created with, and HasChildren is
        ''' forced to True without asking whether any children exist.
        ''' </summary>
        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.DesignerField)
            node.Name = Label.GetLabel("@MetaForms_Fields", provider)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.DesignerField
            Return node
        End Function
    End Class
End Namespace
