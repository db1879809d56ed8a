' Serves document status properties to an offline provider. LoadAll reads
' documentStatusProperty.xml from the cache folder, or asks the shared online provider when that
' file is missing, and LoadById searches that list. Save goes only to the online provider and is
' followed by ClearCashe.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline
Public Class DocumentStatusProperty
	Inherits Model.Providers.DocumentStatusProperty

	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	Private ReadOnly Property OfflineProvider As Provider
		Get
			Return CType(Provider, Provider)
		End Get
	End Property

	Public Overrides ReadOnly Property OfflineStoragePath As String
		Get
			Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentStatusProperty.xml")
		End Get
	End Property

	Public Overrides Sub Save(documentStatusProperty As Model.DocumentStatusProperty)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatusProperty.Save(documentStatusProperty)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
		End If
	End Sub

	''' <summary>
	''' No Try guards the read here, unlike the status loader, so a read or parse error reaches the
	''' caller even when an online provider exists; an empty file returns Nothing.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusProperty)
		If IsOfflineExists() Then
			Dim offlineContent As String = LoadXmlString()
			If Not String.IsNullOrEmpty(offlineContent) Then
				Return GartaNiaObjectList(Of Model.DocumentStatusProperty).FromXmlString(OfflineProvider.DocumentStatusProperty, offlineContent)
			End If
		ElseIf SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatusProperty.LoadAll()
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Takes the first entry whose id matches, or Nothing when there is no list or no match.
	''' </summary>
	Public Overrides Function LoadById(documentStatusPropertyId As Integer) As Model.DocumentStatusProperty
		Dim objectList As GartaNiaObjectList(Of Model.DocumentStatusProperty) = LoadAll()
		If objectList IsNot Nothing AndAlso objectList.Where(Function(t) t.DocumentStatusPropertyId = documentStatusPropertyId).Count > 0 Then
			Return objectList.Where(Function(t) t.DocumentStatusPropertyId = documentStatusPropertyId).First
		Else
			Return Nothing
		End If
	End Function

End Class
End Namespace
