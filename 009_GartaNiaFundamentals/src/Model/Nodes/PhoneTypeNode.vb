Imports GartaNia.Fundamentals.Enums
Namespace Model.Nodes
	''' <summary>
	''' Nodeclass for phonetypes
	''' </summary>
	''' <remarks></remarks>
Public Class PhoneTypeNode
	Inherits NodeBase

#Region "Constructor"

	' ******************************************************************************
	'   Creating per reference is not allowed
	' ******************************************************************************
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.PhoneType
	End Sub

	''' <summary>
	''' Creates a new PhoneType Node
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>A new PhoneTypeNode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As PhoneTypeNode
		' Create is the only public way in. The Friend constructor keeps callers from skipping the
		' provider check.
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New PhoneTypeNode(provider)
	End Function
#End Region

#Region "Properties"

	''' <summary>
	''' Image used for representing nodes of this type
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.PhoneType
		End Get
	End Property

#End Region

#Region "PublicMethods"

	''' <summary>
	''' Loads the treelevel containing the nodes of type NodeType.PhoneType
	''' </summary>
	Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		' Uses the same fixed argument set as the other simple node types here; only the child
		' node type differs. The arguments are positional, so a signature change in LoadTreeLevel
		' shifts them silently.
		Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.PhoneType, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
	End Function

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' Creates the treeroot for the Phonetype-treebranch
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
		' A virtual grouping node under the address book root. HasChildren is set up front without
		' loading anything, so the branch shows as expandable even when no phone types exist.
		Dim node As New VirtualNode(provider, VirtualNodeType.PhoneTypes) With {
			.Name = Label.GetLabel("@AddressBook_PhoneTypes"),
			.HasChildren = True,
			.Parent = TreeRoot.AddressBook
		}
		Return node
	End Function

#End Region

End Class

End Namespace
