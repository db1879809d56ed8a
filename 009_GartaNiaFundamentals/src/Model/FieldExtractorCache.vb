' Memoizes lookups of files, document stores, document types and document statuses by integer id.
' Each is loaded through the shared Provider on first request, and results that are not Nothing
' are kept in per-type dictionaries. Parts are also indexed by table, record id and field name, so
' GetPartToString can build a display string from memory alone. InitializePartCache or
' MergePartCache must run before AddPartsToCache, because AddPartsToCache assumes the part
' dictionaries already exist.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.File
Imports GartaNia.Fundamentals.Model.Part

Namespace Model

	Public Class FieldExtractorCache


		''' <summary>
		''' Passed to every LoadById call made by the Get methods.
		''' </summary>
		Private Provider As Provider

		Private Files As New GartaNiaDictionary(Of Integer, File)

		Private DocumentStores As New GartaNiaDictionary(Of Integer, DocumentStore)

		Private DocumentTypes As New GartaNiaDictionary(Of Integer, DocumentType)

		Private DocumentStatuses As New GartaNiaDictionary(Of Integer, DocumentStatus)

		''' <summary>
		''' Maps record id, then field name, to that field's parts in the order they were added;
		''' only parts whose TableId is File go here.
		''' </summary>
		Private FileId2Parts as Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))

		''' <summary>
		''' Same shape as FileId2Parts, but for parts whose TableId is Document.
		''' </summary>
		Private DocumentId2Parts as Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))

		Private ContactId2Parts as Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))

		Public Sub New(provider As Provider)
			Me.Provider = provider
		End Sub


		''' <summary>
		''' Replaces any earlier part index with fresh dictionaries, then fills them from partList.
		''' </summary>
		Public Sub InitializePartCache(partList As GartaNiaObjectList(Of Part.Part))
			FileId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))
			DocumentId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))
			ContactId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))

			AddPartsToCache(partList)

		End Sub

		''' <summary>
		''' Unlike InitializePartCache, keeps existing entries and creates only the dictionaries
		''' that are still Nothing, so parts from several lists accumulate.
		''' </summary>
		Public Sub MergePartCache(partList As GartaNiaObjectList(Of Part.Part))
			if FileId2Parts Is Nothing Then
				FileId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))
			End If
			if DocumentId2Parts Is Nothing Then
				DocumentId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))
			End If
			if ContactId2Parts Is Nothing Then
				ContactId2Parts = new Dictionary(Of Integer, Dictionary(Of String, List(Of Part.Part)))
			End If
			AddPartsToCache(partList)
		End Sub

		Public Sub AddPartsToCache(partList as GartaNiaObjectList(Of Part.Part))

			' Parts with any other TableId are skipped. Lists are not deduplicated, so a part
			' added twice appears twice.
			For Each part as Part.Part in partList
				If part.TableId = TableId.File
					If FileId2Parts.ContainsKey(part.RecordId) Then
						If FileId2Parts(part.RecordId).ContainsKey(part.FieldName) Then
							FileId2Parts(part.RecordId)(part.FieldName).Add(part)
						Else
							FileId2Parts(part.RecordId).add(part.FieldName, new List(Of Part.Part))
							FileId2Parts(part.RecordId)(part.FieldName).Add(part)
						End If
					Else
						FileId2Parts.Add(part.RecordId, new Dictionary(Of String, List(Of Part.Part)))
						FileId2Parts(part.RecordId).Add(part.FieldName, new List(Of Part.Part))
						FileId2Parts(part.RecordId)(part.FieldName).Add(part)
					End If
				Else If part.TableId = TableId.Document
					If DocumentId2Parts.ContainsKey(part.RecordId) Then
						If DocumentId2Parts(part.RecordId).ContainsKey(part.FieldName) Then
							DocumentId2Parts(part.RecordId)(part.FieldName).Add(part)
						Else
							DocumentId2Parts(part.RecordId).add(part.FieldName, new List(Of Part.Part))
							DocumentId2Parts(part.RecordId)(part.FieldName).Add(part)
						End If
					Else
						DocumentId2Parts.Add(part.RecordId, new Dictionary(Of String, List(Of Part.Part)))
						DocumentId2Parts(part.RecordId).Add(part.FieldName, new List(Of Part.Part))
						DocumentId2Parts(part.RecordId)(part.FieldName).Add(part)
					End If
				End If
			Next

		End Sub

		''' <summary>
		''' Returns an empty string when the table, record or field has no entry.
		''' </summary>
		Public Function GetPartToString(recordId as Integer, tableId as TableId, fieldName As String) as String
			Dim displayName as String = ""
			If tableId = TableId.File
				If FileId2Parts IsNot Nothing AndAlso FileId2parts.ContainsKey(recordId) AndAlso FileId2Parts(recordId).ContainsKey(fieldName) Then
					dim parts = FileId2Parts(recordId)(fieldName)
					if parts IsNot Nothing Then
						for Each part as Part.Part in parts
							displayName &= part.DisplayName & "; "
						Next
					End If
				End If
			Else If tableId = TableId.Document
				If DocumentId2Parts IsNot Nothing AndAlso DocumentId2parts.ContainsKey(recordId) AndAlso DocumentId2Parts(recordId).ContainsKey(fieldName) Then
							dim parts = DocumentId2Parts(recordId)(fieldName)
							if parts IsNot Nothing Then
								for Each part as Part.Part in parts
									displayName &= part.DisplayName & "; "
								Next
							End If
						End If
			End If
			' Trim strips every leading and trailing ';' and space. For example, display names A
			' and B give "A; B; " and then "A; B". It also strips those characters from the outer
			' ends of the first and last display names.
			displayName = displayName.Trim("; ".ToCharArray())
			Return displayName
		End Function

		''' <summary>
		''' Only positive ids are loaded; zero or negative ids return Nothing. When LoadById returns
		''' Nothing, the function falls through and returns Nothing without caching it, so a later
		''' call tries the load again.
		''' </summary>
		Public Function GetFile(id as Integer) as file
			If Files.ContainsKey(id) Then
				Return Files(id)
			Else If id > 0
				Dim file as file = File.LoadById(Provider, id, false, false, true, true, false, false)
				If file IsNot Nothing Then
					Files.Add(id, file)
					Return file
				End If
			Else
				Return Nothing
			End If

		End Function

		''' <summary>
		''' Unlike GetFile, this loads for any id, including zero or negative ids. A Nothing result
		''' is returned but not cached.
		''' </summary>
		Public Function GetDocumentStatus(id as Integer) as DocumentStatus
			If DocumentStatuses.ContainsKey(id) Then
				Return DocumentStatuses(id)
			Else
				Dim documentStatus as DocumentStatus = documentStatus.LoadById(Provider, id)
				If documentStatus IsNot Nothing Then
					DocumentStatuses.Add(id, documentStatus)
					Return documentStatus
				End If
			End If

		End Function

		''' <summary>
		''' Follows the same pattern as GetDocumentStatus: the load is attempted for any id, and
		''' misses are retried on every call.
		''' </summary>
		Public Function GetDocumentStore(id as Integer) as DocumentStore
			If DocumentStores.ContainsKey(id) Then
				Return DocumentStores(id)
			Else
				Dim documentStore as DocumentStore = documentStore.LoadById(Provider, id)
				If documentStore IsNot Nothing Then
					DocumentStores.Add(id, documentStore)
					Return documentStore
				End If
			End If

		End Function

		''' <summary>
		''' Follows the same pattern as GetDocumentStatus, with the cache held in DocumentTypes.
		''' </summary>
		Public Function GetDocumentType(id as Integer) as DocumentType
			If DocumentTypes.ContainsKey(id) Then
				Return DocumentTypes(id)
			Else
				Dim documentType as documentType = documentType.LoadById(Provider, id)
				If documentType IsNot Nothing Then
					DocumentTypes.Add(id, documentType)
					Return documentType
				End If
			End If

		End Function

	End Class


End Namespace
