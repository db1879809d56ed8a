Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
''' <summary>
''' Implements a node which simply separates other nodes (Just a divider) 
''' </summary>
''' <remarks></remarks>
Public Class SeparatorNode
	Inherits NodeBase

#Region "Constructor"

	''' <summary>
	''' Creates a new separator node. Use Create to create a SeparatorNode
	''' </summary>
	''' <remarks></remarks>
	Friend Sub New(ByVal provider As Provider)
		' Friend so separators are built only through Create, which requires a provider.
		MyBase.New(provider)
		NodeType = NodeType.Separator
	End Sub

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' Creates a new Separator-object
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>SeparatorNode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As SeparatorNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New SeparatorNode(provider)
	End Function

#End Region

#Region "Properties"

	''' <summary>
	''' Empty image because there is no icon for a separator.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Image() As Images
		Get
			' Separators have no icon, so Images.None is returned.
			Return Images.None
		End Get
	End Property

#End Region

End Class

End Namespace
