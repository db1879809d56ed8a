' Orders hierarchy items for display and collects the metadata of an explorer view for the
' database organization hierarchy provider. GetExplorerViewInformation loads a view by id and
' takes its columns. It separates out the columns that carry a sort mode and gathers the field
' names used by the columns and their cell formatting rules. It then resolves those names to meta
' fields and built-in fields, with a lowercase name-to-type map. SortEmailList sorts items by one
' sort column or by display name, then may sort again by the whole sorting column list.
Imports CommonClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Explorers

Namespace Model.Providers.Database
	Partial Public Class OrganizationHierachy
		Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy


		''' <summary>
		''' The second stage, when it sorts, replaces the order produced by the first.
		''' </summary>
		Private Sub SortEmailList(ByRef itemsList As GartaNiaObjectList(Of HierachyItems.HierarchyItem), explorerViewId As Integer, cultureName As String, sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor))
			Dim sortColumn = GetSortingColumn(sortingColumns)
			Dim sortDirection = System.ComponentModel.ListSortDirection.Ascending
			If sortColumn IsNot Nothing Then
				' Sortiert wird in einem Explorer
				Dim direction As System.ComponentModel.ListSortDirection
				If sortColumn.Sorting = SortMode.Asc Then
					direction = System.ComponentModel.ListSortDirection.Ascending
				Else
					direction = System.ComponentModel.ListSortDirection.Descending
				End If
				' The sorting type is set before the SortingHash sort runs: the name column takes
				' the provider's SortingType, and every other column uses alphabetic logic.
				If sortColumn.ValuePattern = "[ExplorerView_Name]" Then
					itemsList.SortingType = SortingType
				Else
					itemsList.SortingType = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.OrganizationSortingLogic_Alphabetic
				End If
				itemsList.Sort("SortingHash", direction)
			Else
				' Default sortieren
				itemsList.Sort("DisplayName", sortDirection)
			End If

			Dim applySorting As Boolean = False

			applySorting = sortingColumns.IsSimpleColumnViewSorting

			' With a saved view, more than one sorting column means a full multi-column sort. For
			' example, the node type column plus one user-sorted column gives a count of 2.
			If explorerViewId > 0 AndAlso sortingColumns IsNot Nothing AndAlso sortingColumns.Count > 1 Then
				itemsList.SortingType = SortingType
				itemsList.Sort(sortingColumns, False, cultureName)
			Else
				' With no view (id 0) and no simple sorting, only SortingType is set, so the
				' first-stage order remains.
				If explorerViewId = 0 OrElse applySorting Then
					sortDirection = System.ComponentModel.ListSortDirection.Ascending
					itemsList.SortingType = SortingType
					If applySorting Then
						itemsList.Sort(sortingColumns, False, cultureName)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' sortingColumns is always replaced. The other ByRef outputs change only when columns
		''' exist. fieldNameTypeDictionary must already be non-null if any field names are found.
		''' </summary>
		Public Shared Sub GetExplorerViewInformation(provider As Provider, explorerViewId As Integer, ByRef columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), ByRef sortingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), ByRef fieldNameTypeDictionary As Dictionary(Of String, Enums.Designer.BaseFieldType), ByRef onlyBuiltInFieldsPresent As Boolean, ByRef rowCount As Integer, ByRef metaFieldsList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), ByRef builtInFieldList As GartaNiaObjectList(Of Enums.Designer.BuiltInField), Optional skipSortingByNodeType As Boolean = False)
			sortingColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
			Dim loadedView As ExplorerView
			Dim fieldNameList As List(Of String)

			If explorerViewId > 0 Then
				' If no view comes back, columns and rowCount keep the values the caller passed
				' in.
				loadedView = provider.ExplorerView.LoadById(explorerViewId, True)
				If loadedView IsNot Nothing Then
					rowCount = loadedView.RowCount
					columns = loadedView.Columns
				End If
				If columns IsNot Nothing Then
					If Not skipSortingByNodeType Then
						' Prepended with ascending sorting, the node type column becomes the first
						' entry in sortingColumns.
						columns.Insert(0, ExplorerColumnDescriptor.CreateNodeTypeSortingColumn(provider, SortMode.Asc))
					End If
					' Felder identifizieren
					fieldNameList = New List(Of String)
					For Each column In columns
						If column.Sorting <> SortMode.Undefined Then
							sortingColumns.Add(column)
						End If
						' Column fields are added as given. Only the formatting-rule names below
						' are lowercased and checked for duplicates.
						fieldNameList.AddRange(column.Fields)
						If column.CellFormattings(True) IsNot Nothing AndAlso column.CellFormattings(True).Count > 0 Then
							For Each cellFormattingRule In column.CellFormattings(True)
								For Each fieldName In cellFormattingRule.FieldNames
									If Not fieldNameList.Contains(fieldName.ToLower) Then
										fieldNameList.Add(fieldName.ToLower)
									End If
								Next
							Next
						End If
					Next
					If fieldNameList.Count > 0 Then
						' All names go to a single lookup as one semicolon-joined string.
						metaFieldsList = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByNameList(provider, String.Join(";", fieldNameList.ToArray), Nothing)
						If metaFieldsList IsNot Nothing Then
							For Each metaField In metaFieldsList
								For Each column In columns
									' Each loaded meta field is attached to every column that
									' lacks that FieldId, so all columns end up holding all of the
									' view's meta fields.
									If column.CutomFields.Where(Function(x) x.FieldId = metaField.FieldId).Count = 0 Then
										column.CutomFields.Add(metaField)
									End If
								Next
								' The first type recorded for a lowercase name wins.
								If Not fieldNameTypeDictionary.ContainsKey(metaField.Name.ToLower) Then
									fieldNameTypeDictionary.Add(metaField.Name.ToLower, metaField.Type)
								End If
							Next
						Else
							' A Nothing result marks the view as built-in only. The flag is never
							' set back to False here.
							onlyBuiltInFieldsPresent = True
						End If
						If builtInFieldList Is Nothing Then
							builtInFieldList = New GartaNiaObjectList(Of Enums.Designer.BuiltInField)
						End If
						For Each fieldName In fieldNameList
							Dim biField = Global.GartaNia.Fundamentals.Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(fieldName)
							If biField <> GartaNia.Fundamentals.Enums.Designer.BuiltInField.Undefined Then
								If Not builtInFieldList.Contains(biField) Then
									builtInFieldList.Add(biField)
								End If
								' A built-in name maps to BuiltIn unless a meta field already
								' claimed that name.
								If Not fieldNameTypeDictionary.ContainsKey(fieldName.ToLower) Then
									fieldNameTypeDictionary.Add(fieldName.ToLower, Enums.Designer.BaseFieldType.BuiltIn)
								End If
							End If
						Next
					End If

					' Once columns exist, both lists are non-null, even when no fields were found.
					If metaFieldsList Is Nothing Then
						metaFieldsList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
					End If
					If builtInFieldList Is Nothing Then
						builtInFieldList = New GartaNiaObjectList(Of Enums.Designer.BuiltInField)
					End If

				End If
			End If
		End Sub

	End Class
End Namespace
