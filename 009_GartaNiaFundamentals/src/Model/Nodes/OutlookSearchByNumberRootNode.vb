' Checks search text against each loaded query validation rule and then hands the number search to
' the provider's node layer, returning the node it builds. When a rule fails, its message goes to
' errorMessage and Nothing is returned. Otherwise errorMessage is left as the caller passed it.
' Beyond that, the node only fixes its NodeType and shows no image.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DtSearch

Namespace Model.Nodes
	''' <summary>
	''' Node containing search by number functionality
	''' </summary>
	''' <remarks></remarks>
Public Class OutlookSearchByNumberRootNode
	Inherits OutlookBase

#Region "Constructor"

	' ******************************************************************************
	'   Creating per reference is not allowed
	' ******************************************************************************
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.OutlookSearchByNumberRoot
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Creates a new search node
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>A new searchnode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As OutlookSearchByNumberRootNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New OutlookSearchByNumberRootNode(provider)
	End Function

	Public Shared Function Search(ByVal provider As Provider, searchText As String, freeTextSearch As Boolean, ByRef errorMessage As String) As NodeBase

		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If

		' The first rejecting rule ends the loop, and a Nothing list means no checks at all.
		Dim validationRules As GartaNiaObjectList(Of DtSearchQueryValidationRule) = DtSearchQueryValidationRule.LoadAll(provider)
		If validationRules IsNot Nothing Then
			For Each rule As DtSearchQueryValidationRule In validationRules
				If Not rule.Validate(searchText) Then
					errorMessage = rule.ErrorMessage
					Return Nothing
				End If
			Next
		End If

		' freeTextSearch is passed through unchanged, with an empty string as the last argument.
		Return provider.NodeBase.OutlookSearchByNumber(searchText, freeTextSearch, "")
	End Function

#End Region

#Region "Properties"
	Public Overrides ReadOnly Property Image() As Images
		Get
			Return Images.None
		End Get
	End Property

#End Region

End Class

End Namespace
