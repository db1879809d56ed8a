' Holds a shared, lazily created index from string keys to collections of languages. Assigning
' Nothing to IndexTable also clears the companion per-key loaded flags, so the next access starts
' from an empty table with no stale flags.
Imports GartaNia.Fundamentals.Model.I18N
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log


Public Class LangDevNameIndex
	Private Shared CacheLastCleared As DateTime
	Private Shared _IndexTable As GartaNiaDictionary(Of String, ObjectModel.Collection(Of Localization.Language))

	Public Shared Property IndexTable() As GartaNiaDictionary(Of String, ObjectModel.Collection(Of Localization.Language))
		Get
			If _IndexTable Is Nothing Then
				_IndexTable = New GartaNiaDictionary(Of String, ObjectModel.Collection(Of Localization.Language))
			End If
			Return _IndexTable
		End Get
		Set(value As GartaNiaDictionary(Of String, ObjectModel.Collection(Of Localization.Language)))
			_IndexTable = value
			' Only Nothing triggers the flag reset; assigning a new non-empty table keeps the
			' existing flags.
			If value Is Nothing Then
				_AllLanguagesLoaded.Clear()
			End If
		End Set
	End Property

	Private Shared _AllLanguagesLoaded As New GartaNiaDictionary(Of String, Boolean)
End Class
