' Provides the saved-searches branch of the filter tree. LoadTreeRoot builds its virtual header,
' LoadTreeLevel loads the entries below a parent, and Create makes single nodes that show the
' filter image.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
Public Class SearchCriteriaNode
	Inherits NodeBase

#Region "Constructor"
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.SearchCriteria
	End Sub

#End Region

#Region "SharedFunctions"
	''' <summary>
	''' Creates a new Search-object
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As SearchCriteriaNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New SearchCriteriaNode(provider)
	End Function

	''' <summary>
	''' Loads the treelevel containing the nodes of type NodeType.SearchCriteria
	''' </summary>
	Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		' Unlike the other LoadTreeLevel methods here, this passes parentType as the node type to
		' load, so it returns children of the same type as the parent named by the caller. The
		' other arguments match theirs.
		Return provider.NodeBase.LoadTreeLevel(parentId, parentType, parentType, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
	End Function

	Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
		' Hangs under TreeRoot.Filter and sets IsOverrideExpanded. HasChildren is set before
		' anything is loaded.
		Dim node As New VirtualNode(provider, VirtualNodeType.SearchCriteria) With {
			.Name = Label.GetLabel("@General_SavedSearches"),
			.HasChildren = True,
			.Parent = TreeRoot.Filter,
			.IsOverrideExpanded = True
		}
		Return node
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
			Return Images.Filter
		End Get
	End Property

#End Region

End Class


End Namespace
