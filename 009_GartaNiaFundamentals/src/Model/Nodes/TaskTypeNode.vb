Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
Public Class TaskTypeNode
	Inherits NodeBase

#Region "Constructor"

	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.TaskType
	End Sub

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' Creates a new TaskType node
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As TaskTypeNode
		' Create is the only public way in, and it rejects a missing provider.
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New TaskTypeNode(provider)
	End Function

	''' <summary>
	''' Loads the treelevel containing the nodes of type NodeType.TaskType
	''' </summary>
	Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		' Loads the TaskType children of the parent with the same default argument set as the
		' other node types.
		Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.TaskType, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
	End Function

	''' <summary>
	''' Creates the root node for tasktypes
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
		' Task types are listed under the Settings root, not the Task root used for task lists.
		Dim node As New VirtualNode(provider, VirtualNodeType.TaskType) With {
			.Name = Label.GetLabel("@Task_TaskTypes"),
			.HasChildren = True,
			.Parent = TreeRoot.Settings
		}
		Return node
	End Function

#End Region

#Region "Properties"
	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.TaskType
		End Get
	End Property

#End Region

End Class
End Namespace
