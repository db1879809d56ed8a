' Supplies ProfileDocumentType nodes under the document root. LoadTreeRoot builds the virtual
' branch header, LoadTreeLevel asks the provider's node layer for the children of a given parent,
' and Create makes single empty nodes. These nodes show the profile image and serialize exactly as
' the base node does.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Asset
Imports GartaNia.Fundamentals.Model.DtSearch

Namespace Model.Nodes

	Public Class ProfileDocumentTypeNode
		Inherits NodeBase

#Region "Constructor"

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
			NodeType = NodeType.ProfileDocumentType
		End Sub

		''' <summary>
		''' Initializes a new profile document type node.
		''' </summary>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
        Public Shared Function Create(provider As Provider) As ProfileDocumentTypeNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Dim node As New ProfileDocumentTypeNode(provider)
        Return node
    End Function
#End Region

#Region "Properties"
		Public Overrides ReadOnly Property Image() As Images
			Get
            Return Images.Profile
			End Get
		End Property


#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Adds no attributes, so the element is the base serialization unchanged.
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

        ' Only parentId and parentType come from the caller. The node type is fixed to
        ' ProfileDocumentType, and the other arguments match the other LoadTreeLevel methods here.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.ProfileDocumentType, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
    End Function


#End Region

#Region "Shared Functions"

		''' <summary>
		'''  Creates the roor node for profiledocumenttypes
		''' </summary>
		''' <param name="provider"></param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function LoadTreeRoot(provider As Provider) As VirtualNode
			Dim node As New VirtualNode(provider, VirtualNodeType.ProfileDocumentType)
        ' The caption lookup passes the provider, while ProfileFileTypeNode looks up the same key
        ' without it.
        node.Name = Fundamentals.Label.GetLabel("@Document_MicrosoftOfficeProfiles", provider)
        ' The root is marked as having children before any level is loaded, and its parent is the
        ' document tree root.
        node.HasChildren = True
        node.Parent = TreeRoot.Document
        Return node
    End Function

#End Region

End Class
End Namespace
