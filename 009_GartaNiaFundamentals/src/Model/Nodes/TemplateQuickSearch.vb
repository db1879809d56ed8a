' Declares a TemplateQuickSearch tree node that has no data of its own and uses the profile image.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes
''' <summary>
''' A searchui should be displayed when this node is selected.
''' </summary>
''' <remarks></remarks>
Public Class TemplateQuickSearch
	Inherits NodeBase

	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.Profile
		End Get
	End Property

#Region "Constructor"

	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.TemplateQuickSearch
	End Sub

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' The Friend constructor leaves this as the public way to create the node, and a null provider
	''' is rejected here.
	''' </summary>
	Public Shared Function Create(ByVal provider As Provider) As TemplateQuickSearch
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New TemplateQuickSearch(provider)
	End Function

#End Region

End Class
End Namespace
