' Supplies ProfileFileType nodes for the document tree. LoadTreeRoot makes the virtual branch
' header, LoadTreeLevel fetches one level of children from the provider's node layer, and Create
' builds empty nodes. These nodes show the Office profile file type image and serialize as the
' base node does.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Asset
Imports GartaNia.Fundamentals.Model.DtSearch

Namespace Model.Nodes

	Public Class ProfileFileTypeNode
		Inherits NodeBase

#Region "Constructor"

		Friend Sub New(ByVal provider As Provider)
			MyBase.New(provider)
			NodeType = NodeType.ProfileFileType
		End Sub

		''' <summary>
		''' Initializes a new profile file type node.
		''' </summary>
		''' <remarks></remarks>
		Public Shared Function Create(provider As Provider) As ProfileFileTypeNode
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If
			Dim node As New ProfileFileTypeNode(provider)
			Return node
		End Function
#End Region

#Region "Properties"
		Public Overrides ReadOnly Property Image() As Images
			Get
            Return Images.MSOfficeProfileFileType
			End Get
		End Property
#End Region

#Region "Overrides"
		''' <summary>
		''' No attributes are added, so the XML equals the base node's output.
		''' </summary>
		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim myData As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        Return myData
    End Function

    ''' <summary>
    ''' Gets the childnodes of this node.
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <param name="parentId"></param>
    ''' <param name="parentType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadTreeLevel(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
			If provider Is Nothing Then
				Throw New ArgumentNullException("provider")
			End If

			' The node type to load is fixed to ProfileFileType, and parentId and parentType come
			' from the caller. The rest is the same constant argument list used by the other
			' LoadTreeLevel methods here.
			Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.ProfileFileType, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region

#Region "Shared Functions"
		''' <summary>
		''' Creates the root nopde for file tpyes
		''' </summary>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
			Dim node As New VirtualNode(provider, VirtualNodeType.ProfileFileType)
        ' This uses the same caption key as the document-type branch, so the two roots differ only
        ' in VirtualNodeType. The label is looked up without a provider.
        node.Name = Fundamentals.Label.GetLabel("@Document_MicrosoftOfficeProfiles")
        node.HasChildren = True
        node.Parent = TreeRoot.Document
        Return node
    End Function

#End Region

End Class
End Namespace
