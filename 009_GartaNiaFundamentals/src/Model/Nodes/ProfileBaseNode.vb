Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DtSearch

Namespace Model.Nodes
	''' <summary>
	''' Class to hold the profile names
	''' </summary>
	''' <remarks></remarks>
Public Class ProfileBaseNode
	Inherits NodeBase

#Region "Constructor"
	''' <summary>
	''' Creates a new ProfileBaseNode
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>A new ProfileBaseNode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As ProfileBaseNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New ProfileBaseNode(provider)
	End Function

	''' <summary>
	''' Friend so outside code must go through Create and its provider check.
	''' </summary>
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.ProfileBase
	End Sub

#End Region

#Region "Properties"
	''' <summary>
	''' Image used for representing nodes of this type
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.None
		End Get
	End Property

	''' <summary>
	''' Returns the ProfileObjects under the node type ProfileBase
	''' </summary>
	Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)

		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If

		' Loads the ProfileBase children of the given parent with the shared default argument set
		' used by the other node types.
		Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.ProfileBase, TreeType.None, 0, 0, NodeType.Separator, False, "", -2, 0, NodeType.Separator, 0, True, True, False, False, "", False, False, False)
	End Function

#End Region

#Region "SharedMethods"
	''' <summary>
	''' Load Tree root for profiles
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
		' Shares its label and Document parent with the profile document type and file type roots.
		' Only VirtualNodeType tells them apart.
		Dim node As New VirtualNode(provider, VirtualNodeType.ProfileBase) With {
		   .Name = Label.GetLabel("@Document_MicrosoftOfficeProfiles"),
		   .HasChildren = True,
		   .Parent = TreeRoot.Document
		}
		Return node
	End Function

#End Region

End Class

End Namespace
