' Gives the offline provider its note types. Save, Delete, InUse and CheckName go through the
' shared online provider, or throw NotImplementedException when none is attached. Reads come from
' noteType.xml under the cache storage. LoadAll takes the local XML when it exists and the online
' list otherwise, and LoadById searches that list. Save clears the cache before its online call,
' and Delete clears it after.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Offline

Namespace Model.Providers.Offline
	Public Class NoteType
		Inherits Model.Providers.NoteType

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' The cast throws InvalidCastException unless the base Provider is the offline provider
		''' type.
		''' </summary>
		Private ReadOnly Property OfflineProvider As Provider
			Get
				Return DirectCast(Provider, Providers.Offline.Provider)
			End Get
		End Property

		Public Overrides ReadOnly Property OfflineStoragePath As String
			Get
				Dim storagePath As String = IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "noteType.xml")
				Return storagePath
			End Get
		End Property

		Public Overrides Function Save(noteType As Model.NoteType) As Integer
			If SharedOnlineProvider IsNot Nothing Then
				' Cleared before the online Save, so a Save that throws still leaves the cache
				' emptied.
				ClearCashe()

				Return SharedOnlineProvider.NoteType.Save(noteType)
			Else
				Throw New NotImplementedException($"Offline provider shouldn't call Save method for this object type")
			End If
		End Function

		Public Overrides Sub Delete(noteTypeId As Integer)
			If SharedOnlineProvider IsNot Nothing Then
				SharedOnlineProvider.NoteType.Delete(noteTypeId)
				ClearCashe()
			Else
				Throw New NotImplementedException($"Offline provider shouldn't call Delete method for this object type")
			End If
		End Sub

		Public Overrides Function InUse(noteTypeId As Integer) As Boolean
			If SharedOnlineProvider IsNot Nothing Then
				Return SharedOnlineProvider.NoteType.InUse(noteTypeId)
			Else
				Throw New NotImplementedException($"Offline provider shouldn't call InUse method for this object type")
			End If
		End Function

		Public Overrides Function CheckName(noteTypeId As Integer, name As String) As Boolean
			If SharedOnlineProvider IsNot Nothing Then
				Return SharedOnlineProvider.NoteType.CheckName(noteTypeId, name)
			Else
				Throw New NotImplementedException($"Offline provider shouldn't call CheckName method for this object type")
			End If
		End Function

		Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.NoteType)
			' When the offline file exists but is empty, the result is Nothing. The online
			' provider is asked only when no offline file exists.
			If IsOfflineExists() Then
				Dim xmlString As String = LoadXmlString()

				If Not String.IsNullOrEmpty(xmlString) Then
					Return GartaNiaObjectList(Of Model.NoteType).FromXmlString(OfflineProvider.NoteType, xmlString)
				End If
			ElseIf SharedOnlineProvider IsNot Nothing Then
				Return SharedOnlineProvider.NoteType.LoadAll()
			End If
			Return Nothing
		End Function

		Public Overrides Function LoadById(noteTypeId As Integer) As Model.NoteType
			Dim list As GartaNiaObjectList(Of Model.NoteType) = LoadAll()
			If list IsNot Nothing Then
				' FirstOrDefault returns Nothing when no note type has this NoteTypeId, and the
				' first one when several do.
				Return list.FirstOrDefault(Function(t) t.NoteTypeId = noteTypeId)
			End If
			Return Nothing
		End Function

	End Class
End Namespace
