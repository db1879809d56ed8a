' Holds process-wide, in-memory caches for lookups that would otherwise go back to the model
' layer: meta forms, nodes, document-name checks, documents per parent and parts per file. Each
' cache is a shared dictionary that is created lazily on first access and filled on a miss by
' calling the matching model loader. Entries are never refreshed on their own, so callers must
' call the matching clear method after data changes. MetaFormCache also seeds CustomFieldsCache
' with a form's custom fields when it first loads that form.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MetaForms

Public Class MetaFormCache
	Private Shared _MetaFormCache As Dictionary(Of Integer, Form)
	Private Shared ReadOnly _MetaFormCacheLock As New Object

	Private Shared ReadOnly Property MetaFormCache As Dictionary(Of Integer, Form)
		Get
			SyncLock (_MetaFormCacheLock)
				If (_MetaFormCache Is Nothing) Then _MetaFormCache = New Dictionary(Of Integer, Form)

				Return _MetaFormCache
			End SyncLock
		End Get
	End Property

	''' <summary>
	''' On a miss the form is loaded, its non-empty custom field dictionary is copied into
	''' CustomFieldsCache unless an entry already exists there, and the result is stored even when
	''' it is Nothing, so a missing form is not looked up again until ClearCache.
	''' </summary>
	Public Shared ReadOnly Property MetaForm(provider As Fundamentals.Model.Provider, formId As Integer) As Form
		Get
			SyncLock (_MetaFormCacheLock)
				If MetaFormCache.ContainsKey(formId) Then
					Return MetaFormCache.Item(formId)
				End If

				Dim newForm As Form = Form.LoadById(provider, formId)

				If (newForm Is Nothing = False _
					AndAlso newForm.CustomFieldsDictionaryWithoutLoad Is Nothing = False _
					AndAlso newForm.CustomFieldsDictionaryWithoutLoad.Count > 0 _
					AndAlso CustomFieldsCache.CustomFieldsWithoutLoad(formId) Is Nothing) Then

					CustomFieldsCache.CustomFieldsWithoutLoad(formId) = newForm.CustomFieldsDictionaryWithoutLoad
				End If

				Call MetaFormCache.Add(formId, newForm)

				Return newForm

			End SyncLock
		End Get
	End Property

	''' <summary>
	''' The getter never loads and returns Nothing when the id is absent; the setter ignores Nothing
	''' and never replaces an existing entry, so the first form stored for an id wins.
	''' </summary>
	Public Shared Property MetaFormWithoutLoad(formId As Integer) As Form
		Get
			If MetaFormCache.ContainsKey(formId) Then
				Return MetaFormCache.Item(formId)
			Else
				Return Nothing
			End If
		End Get

		Set(value As Form)
			If value Is Nothing Then
				Return
			End If

			SyncLock (_MetaFormCacheLock)
				If _MetaFormCache Is Nothing Then _MetaFormCache = New Dictionary(Of Integer, Form)
				If MetaFormCache.ContainsKey(formId) = False Then MetaFormCache.Add(formId, value)
			End SyncLock
		End Set
	End Property

	Public Shared Sub ClearCache()
		SyncLock (_MetaFormCacheLock)
			' Dropping the reference is enough, because the MetaFormCache property creates a new
			' empty dictionary on its next access.
			_MetaFormCache = Nothing
		End SyncLock
	End Sub
End Class

Public Class NodeCache
	Private Shared _NodeCache As Model.GartaNiaDictionary(Of String, Fundamentals.Model.Nodes.NodeBase)

	Private Shared ReadOnly Property NodeCache As Model.GartaNiaDictionary(Of String, Fundamentals.Model.Nodes.NodeBase)
		Get
			If (_NodeCache Is Nothing) Then _NodeCache = New Model.GartaNiaDictionary(Of String, Fundamentals.Model.Nodes.NodeBase)
			Return _NodeCache
		End Get
	End Property

	Public Shared Function LoadByIdAndType(provider As Model.Provider, id As Integer, [type] As NodeType) As Fundamentals.Model.Nodes.NodeBase
		' The key joins the id and the enum's integer value, for example id 42 with a type value
		' of 3 gives "42;3".
		Dim key As String = id.ToString + ";" + CInt([type]).ToString

		If NodeCache.ContainsKey(key) Then
			Return NodeCache(key)
		Else
			Dim newNode As Fundamentals.Model.Nodes.NodeBase
			newNode = Fundamentals.Model.Nodes.NodeBase.LoadByIdAndType(provider, id, [type], False)

			If newNode Is Nothing = False Then
				' Any exception from Add is swallowed and the loaded node is still returned;
				' Nothing results are never cached, so they are retried on each call.
				Try
					NodeCache.Add(key, newNode)
				Catch
				End Try

			End If

			Return newNode
		End If

	End Function

	Public Shared Sub Clear()
		Call NodeCache.Clear()
	End Sub
End Class

''' <summary>
''' Memoizes OrganizationalUnit.CheckName results per parent, name and extension, until ClearCache
''' is called.
''' </summary>
Public Class OrganizationalUnit_CheckDocumentName_Cache

	Private Shared _OrganizationalUnit_CheckDocumentNameCache As Dictionary(Of CheckNameKeyObject, Boolean)
	Private Shared ReadOnly Property OrganizationalUnit_CheckDocumentNameCache As Dictionary(Of CheckNameKeyObject, Boolean)
		Get
			If (_OrganizationalUnit_CheckDocumentNameCache Is Nothing) Then _OrganizationalUnit_CheckDocumentNameCache = New Dictionary(Of CheckNameKeyObject, Boolean)
			Return _OrganizationalUnit_CheckDocumentNameCache
		End Get
	End Property

	''' <summary>
	''' relativePath is not part of the key, so calls that differ only in relativePath get the
	''' result cached by the first of them; the error message from the model check is discarded.
	''' </summary>
	Public Shared Function CheckName(provider As Fundamentals.Model.Provider, parentId As Integer, parentType As NodeType, name As String, ByVal [extension] As String, Optional relativePath As String = "") As Boolean
		Dim keyToSearch As New CheckNameKeyObject(parentId, parentType, name, [extension])
		Dim retValue As Boolean = False
		Dim errorMessageDummy As String
		If OrganizationalUnit_CheckDocumentNameCache.ContainsKey(keyToSearch) Then
			retValue = OrganizationalUnit_CheckDocumentNameCache.Item(keyToSearch)
		Else
			' The check always runs for an organization document with id 0, and passes the
			' localized copy label of the current user.
			retValue = Fundamentals.Model.OrganizationalUnit.CheckName(provider, 0, parentId, NodeType.Organization_Document, parentType, name, [extension],
													 Fundamentals.Label.GetLabel("@General_CopyParamOf", provider.CurrentUser), errorMessageDummy, relativePath)

			OrganizationalUnit_CheckDocumentNameCache.Add(keyToSearch, retValue)
		End If

		Return retValue
	End Function

	Public Shared Sub ClearCache()
		_OrganizationalUnit_CheckDocumentNameCache = Nothing
	End Sub

	<System.Diagnostics.DebuggerDisplay("parentId-{parentId}; parentType-{parentType}; name-{name}; extension-{extension}")>
	Private Class CheckNameKeyObject
		Private parentId As Integer
		Private parentType As NodeType
		Private name As String
		Public Property Extension As String

		Public Sub New(parentId As Integer, parentType As NodeType, name As String, ByVal extension As String)
			Me.parentId = parentId
			Me.parentType = parentType
			Me.name = name
			Me.Extension = extension
		End Sub

		''' <summary>
		''' Two keys match when parent id and type are equal and both name and extension compare as
		''' 0 through CompareStrings.
		''' </summary>
		Public Shared Operator =(obj1 As CheckNameKeyObject, obj2 As CheckNameKeyObject) As Boolean
			Return obj1.parentId = obj2.parentId AndAlso obj1.parentType = obj2.parentType _
					AndAlso Fundamentals.Functions.[String].CompareStrings(obj1.name, obj2.name) = 0 _
					AndAlso Fundamentals.Functions.[String].CompareStrings(obj1.Extension, obj2.Extension) = 0
		End Operator

		Public Shared Operator <>(obj1 As CheckNameKeyObject, obj2 As CheckNameKeyObject) As Boolean
			Return Not (obj1 = obj2)
		End Operator

		Public Overrides Function Equals(obj As Object) As Boolean
			If TypeOf obj Is CheckNameKeyObject Then
				Return Me = CType(obj, CheckNameKeyObject)
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Only parentId and parentType feed the hash, so keys that differ just in name or
		''' extension share a bucket and are told apart by Equals; for example, parentId 10 with
		''' type value 2 and parentId 11 with type value 1 both hash to 12.
		''' </summary>
		Public Overrides Function GetHashCode() As Integer
			Return Me.parentId + CInt(Me.parentType)
		End Function

	End Class

End Class

''' <summary>
''' Caches document lists per parent, keyed as "parentId;typeValue" in the same way as NodeCache.
''' </summary>
Public Class Organization_LoadDocumentsByParent_Cache
	Public Shared ReadOnly Property Organization_LoadDocumentsByParent_Cache As Dictionary(Of String, Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem))
		Get
			If (_Organization_LoadDocumentsByParent_Cache Is Nothing) Then _Organization_LoadDocumentsByParent_Cache = New Dictionary(Of String, Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem))
			Return _Organization_LoadDocumentsByParent_Cache
		End Get
	End Property

	Private Shared _Organization_LoadDocumentsByParent_Cache As Dictionary(Of String, Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem))

	Public Shared Sub ClearCache()
		_Organization_LoadDocumentsByParent_Cache = Nothing
	End Sub

	''' <summary>
	''' The True flag makes any call to this function a compile error.
	''' </summary>
	<Obsolete("This function works incorrectly, when [] are used in the name, like [Test]", True)>
	Public Shared Function LoadDuplicateNamesCountByParent(provider As Fundamentals.Model.Provider, parentId As Integer, parentType As NodeType,
															nameToCheck As String, ByVal extension As String) As Integer

		If provider Is Nothing Then Throw New ArgumentNullException("provider")
		Return Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadDuplicateDocumentNamesCountByParent(
			provider, parentId, parentType, nameToCheck, [extension])
	End Function

	Public Shared Function LoadDocumentsByParent(provider As Fundamentals.Model.Provider,
									parentId As Integer,
									parentType As NodeType) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
		' Nothing is returned without a provider, and a Nothing result from the loader is not
		' cached, so it is retried next time.
		If provider Is Nothing Then Return Nothing

		Dim key As String = parentId.ToString + ";" + CInt(parentType).ToString
		If Organization_LoadDocumentsByParent_Cache.ContainsKey(key) Then
			Return Organization_LoadDocumentsByParent_Cache(key)
		Else
			Dim loadedDocuments As Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
			loadedDocuments = Fundamentals.Model.HierachyItems.Organization.OrganizationItem.LoadDocumentsByParent(
				provider, parentId, parentType)

			If loadedDocuments Is Nothing = False Then
				Organization_LoadDocumentsByParent_Cache.Add(key, loadedDocuments)
			End If

			Return loadedDocuments
		End If

	End Function

	''' <summary>
	''' Appends to the cached list for the parent, or creates a one-item list when none is cached;
	''' after that, LoadDocumentsByParent returns that list without loading from the model.
	''' </summary>
	Public Shared Sub AddItem(provider As Fundamentals.Model.Provider, parentId As Integer, parentType As NodeType, dummyDocument As Fundamentals.Model.HierachyItems.HierarchyItem)
		If provider Is Nothing Then Return
		Dim key As String = parentId.ToString + ";" + CInt(parentType).ToString

		If Organization_LoadDocumentsByParent_Cache.ContainsKey(key) Then
			Organization_LoadDocumentsByParent_Cache(key).Add(dummyDocument)
		Else
			Dim newHierarchyItemList As New Model.GartaNiaObjectList(Of Fundamentals.Model.HierachyItems.HierarchyItem)
			newHierarchyItemList.Add(dummyDocument)
			Organization_LoadDocumentsByParent_Cache.Add(key, newHierarchyItemList)
		End If
	End Sub

End Class

''' <summary>
''' Caches the parts attached to each file, keyed by file id, until the key or the whole cache is
''' cleared.
''' </summary>
Public Class ParentPartsCache

	Public Shared ReadOnly Property ParentPartsCache As Model.GartaNiaDictionary(Of Integer, Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part))
		Get
			If _ParentPartsCache Is Nothing Then _ParentPartsCache = New Model.GartaNiaDictionary(Of Integer, Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part))
			Return _ParentPartsCache
		End Get
	End Property

	Private Shared _ParentPartsCache As Model.GartaNiaDictionary(Of Integer, Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part))

	Public Shared Function ParentPartsCache_GetAllByFileId(provider As Fundamentals.Model.Provider, fileId As Integer) As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
		If ParentPartsCache.ContainsKey(fileId) Then
			Return ParentPartsCache(fileId)
		Else
			Dim partList As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
			' Parts are loaded with the file as parent, and the result is stored even when it is
			' Nothing, so that file is not loaded again until it is cleared.
			partList = Fundamentals.Model.AddressBook.Contact.LoadPartsByParent(provider, fileId, TableId.Files, False)

			Call ParentPartsCache.Add(fileId, partList)
			Return partList
		End If
	End Function

	Public Shared Function ParentPartsCache_GetPersonsByFileId(provider As Fundamentals.Model.Provider, fileId As Integer) As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
		' The result is a new list on every call, empty when nothing matches, so changing it
		' leaves the cached list unchanged.
		Dim partListOfNeededTypes As New Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
		Dim partsFromCache As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)

		If ParentPartsCache.ContainsKey(fileId) Then
			partsFromCache = ParentPartsCache(fileId)
		Else
			partsFromCache = Fundamentals.Model.AddressBook.Contact.LoadPartsByParent(provider, fileId, TableId.Files, False)
			ParentPartsCache.Add(fileId, partsFromCache)
		End If


		' Only parts from the persons table are kept; the companies variant below applies the same
		' filter for companies.
		If partsFromCache Is Nothing = False AndAlso partsFromCache.Count > 0 Then
			For Each part As Fundamentals.Model.Part.Part In partsFromCache
				If part.PartTableId = TableId.AddressBook_Persons Then partListOfNeededTypes.Add(part)
			Next
		End If

		Return partListOfNeededTypes
	End Function

	Public Shared Function ParentPartsCache_GetCompaniesByFileId(provider As Fundamentals.Model.Provider, fileId As Integer) As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
		Dim partListOfNeededTypes As New Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
		Dim partsFromCache As Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)

		If ParentPartsCache.ContainsKey(fileId) Then
			partsFromCache = ParentPartsCache(fileId)
		Else
			partsFromCache = Fundamentals.Model.AddressBook.Contact.LoadPartsByParent(provider, fileId, TableId.Files, False)
			ParentPartsCache.Add(fileId, partsFromCache)
		End If


		If partsFromCache Is Nothing = False AndAlso partsFromCache.Count > 0 Then
			For Each part As Fundamentals.Model.Part.Part In partsFromCache
				If part.PartTableId = TableId.AddressBook_Companies Then partListOfNeededTypes.Add(part)
			Next
		End If

		Return partListOfNeededTypes
	End Function

	Public Shared Sub ParentPartsCache_ClearKey(fileId As Integer)
		' Removing one file's entry makes the next lookup for that file load its parts again.
		ParentPartsCache.Remove(fileId)
	End Sub

	Public Shared Sub ParentPartsCache_Clear()
		ParentPartsCache.Clear()
	End Sub

End Class
