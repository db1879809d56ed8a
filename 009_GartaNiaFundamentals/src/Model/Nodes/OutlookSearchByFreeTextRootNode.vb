' Runs free-text searches for an Outlook-style tree, over documents or over address-book contacts,
' and puts the hits under a single root node. Search and SearchForAB first check the text against
' each rule from DtSearchQueryValidationRule.LoadAll and stop at the first failure with a message.
' They then call SearchByFreeText or SearchByFreeTextForAB, convert each hit to a NodeBase, and
' attach it under a root from CreateSearchByNumberRoot or CreateSearchByContactRoot.
' SearchByFreeText also runs the static Validate and throws instead of returning a message. The
' node type itself only fixes its NodeType and shows no image.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DtSearch
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Preferences

Namespace Model.Nodes
	''' <summary>
	''' Node containing search by free text functionality
	''' </summary>
	''' <remarks></remarks>
Public Class OutlookSearchByFreeTextRootNode
	Inherits OutlookBase

#Region "Constructor"

	' ******************************************************************************
	'   Creating per reference is not allowed
	' ******************************************************************************
	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.OutlookSearchByFreeTextRoot
	End Sub

#End Region

#Region "Methods"
	''' <summary>
	''' Creates a new search node
	''' </summary>
	''' <param name="provider">Current provider</param>
	''' <returns>A new searchnode</returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As OutlookSearchByFreeTextRootNode
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New OutlookSearchByFreeTextRootNode(provider)
	End Function


	Public Shared Function SearchByFreeText(ByVal provider As Provider, searchFor As String) As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem)

		' A failed check surfaces as a plain Exception carrying the rule's message, not as a
		' return value, so a caller that wants the message must check the text beforehand, as
		' Search does.
		Dim validationResult As Model.DtSearch.DtSearchQueryValidationRuleResult = DtSearchQueryValidationRule.Validate(provider, searchFor)
		If Not validationResult.Validated Then
			Throw New Exception(validationResult.ErrorMessage)
		End If

		' Fresh preferences for this provider are changed only in SearchFiles and SearchText, and
		' Search.Create gets 0 and 0 for its last two arguments.
		Dim searchPreferences As SearchUserPreferences = SearchUserPreferences.Create(provider)
		searchPreferences.SearchFiles = True
		searchPreferences.SearchText = searchFor
		Dim searchQuery = GartaNia.Fundamentals.Model.Search.Create(provider, searchPreferences, 0, 0)

		' A new Document instance serves only to run PerformSearch, and the current thread
		' culture's name goes with the query.
		Return (New Model.HierachyItems.Organization.Document(provider)).PerformSearch(searchQuery, System.Globalization.CultureInfo.CurrentCulture.Name)
	End Function

	Public Shared Function SearchByFreeTextForAB(ByVal provider As Provider, searchFor As String) As GartaNiaObjectList(Of Model.AddressBook.Contact)
		' Only provider and searchFor vary with the call. The current culture's short date and
		' time patterns, its name, and the summer and winter local hour offsets are also passed
		' in. The rest is fixed, including SearchSource.All and TableId.Person. No query
		' validation happens on this path.
		Return Model.AddressBook.Contact.SimpleSearch(provider, searchFor, String.Empty, 0, 0, 0, 0, 0, -1, Model.AddressBook.Contact.SearchSource.All, 1, TableId.Person, False, 0, True, True, True, True, AB_ExplorerViewType.NotSet, False, False, 0, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursSummer, Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.GetLocalOffsetHoursWinter, System.Globalization.CultureInfo.CurrentCulture.Name, String.Empty, False, Model.AddressBook.Contact.SearchStrongTableIdFilter.None, False)
	End Function

	' ******************************************************************************
	'   Search
	' ******************************************************************************
	Public Shared Function Search(ByVal provider As Provider, searchText As String, ByRef errorMessage As String) As NodeBase

		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If

		' Rules are tried in list order, and the first one to reject the text sets errorMessage
		' and makes the method return Nothing, so callers must test for Nothing. A Nothing rule
		' list skips checking entirely.
		Dim validationRules As GartaNiaObjectList(Of DtSearchQueryValidationRule) = DtSearchQueryValidationRule.LoadAll(provider)
		If validationRules IsNot Nothing Then
			For Each rule As DtSearchQueryValidationRule In validationRules
				If Not rule.Validate(searchText) Then
					errorMessage = rule.ErrorMessage
					Return Nothing
				End If
			Next
		End If

		' This call validates again and can throw, even after the loop above passed.
		Dim hierarchyItems As GartaNiaObjectList(Of Model.HierachyItems.HierarchyItem) = SearchByFreeText(provider, searchText)
		' The list only ever holds the one root, so index 0 below is always that root.
		Dim resultList As New GartaNiaObjectList(Of NodeBase)
		resultList.Add(CreateSearchByNumberRoot(provider))
		' With no hits the root is still returned, just without children.
		If hierarchyItems IsNot Nothing Then
			For Each item As Model.HierachyItems.HierarchyItem In hierarchyItems
				Dim node As NodeBase = Model.HierachyItems.HierarchyItem.ConvertHierarchyItemToNodeBase(provider, item)
				resultList(0).ChildNodes.Add(node)
			Next
		End If
		' Visible and Expanded are set after filling so the root shows opened even when empty.
		resultList(0).Visible = True
		resultList(0).Expanded = True
		Return resultList(0)
	End Function


	''' <summary>
	''' Follows the same validate, search, convert and attach steps as Search, but for contacts. Its
	''' search step does no validation of its own, so only the loaded rules gate the text.
	''' </summary>
	Public Shared Function SearchForAB(ByVal provider As Provider, searchText As String, ByRef errorMessage As String) As NodeBase

		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If

		Dim validationRules As GartaNiaObjectList(Of DtSearchQueryValidationRule) = DtSearchQueryValidationRule.LoadAll(provider)
		If validationRules IsNot Nothing Then
			For Each rule As DtSearchQueryValidationRule In validationRules
				If Not rule.Validate(searchText) Then
					errorMessage = rule.ErrorMessage
					Return Nothing
				End If
			Next
		End If

		Dim contacts As GartaNiaObjectList(Of Model.AddressBook.Contact) = SearchByFreeTextForAB(provider, searchText)
		Dim resultList As New GartaNiaObjectList(Of NodeBase)
		resultList.Add(CreateSearchByContactRoot(provider))
		If contacts IsNot Nothing Then
			For Each foundContact As Model.AddressBook.Contact In contacts
				Dim node As NodeBase = Model.AddressBook.Contact.ConvertContactToNodeBase(provider, foundContact)
				resultList(0).ChildNodes.Add(node)
			Next
		End If
		resultList(0).Visible = True
		resultList(0).Expanded = True
		Return resultList(0)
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
