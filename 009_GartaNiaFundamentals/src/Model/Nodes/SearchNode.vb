Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
	''' <summary>
	''' Node containing methods to perform and handle the searches and to handle the searchresults
	''' </summary>
	''' <remarks></remarks>
Public Class SearchNode
	Inherits NodeBase

#Region "Constructor"
	''' <summary>
	''' Creates a new SearchNode. User Create to create a SearchNode
	''' </summary>
	''' <remarks></remarks>
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.Search
	End Sub



#End Region

#Region "SharedFunctions"
	''' <summary>
	''' Creates a new Search-object
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As SearchNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New SearchNode(provider)
	End Function

	''' <summary>
	''' Creates the search treeroot
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
		' Parent is left at its default, unlike the other tree roots, which each name a fixed root
		' section.
		Dim node As New VirtualNode(provider, VirtualNodeType.SearchResult) With {
			.Name = Label.GetLabel("@General_SearchResult"),
			.HasChildren = True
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
			' Uses the same Filter image as saved-search nodes.
			Return Images.Filter
		End Get
	End Property

#End Region

End Class

End Namespace
