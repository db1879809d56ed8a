' Serves the links between document status properties and document statuses to an offline
' provider. LoadAll reads documentStatusPropertyDocumentStatus.xml from the cache folder, or uses
' the shared online list when the file is missing, and the two LoadBy methods narrow that list in
' place. Checks and writes are forwarded to the shared online provider, with each write followed
' by ClearCashe, and they throw NotImplementedException when no online provider is set.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline
Public Class DocumentStatusPropertyDocumentStatus
	Inherits Model.Providers.DocumentStatusPropertyDocumentStatus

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
			Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentStatusPropertyDocumentStatus.xml")
		End Get
	End Property

	''' <summary>
	''' The property id arrives here as the DocumentStatusProperty enum and is passed on unchanged,
	''' while Delete and Save take it as a plain Integer.
	''' </summary>
	Public Overrides Function InUseByOtherDocumentStatus(documentStatusPropertyId As Enums.DocumentStatusProperty, documentStatusId As Integer) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatusPropertyDocumentStatus.InUseByOtherDocumentStatus(documentStatusPropertyId, documentStatusId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call InUseByOtherFileStatus method for this object type")
		End If
	End Function

	Public Overrides Sub Delete(documentStatusPropertyId As Integer, documentStatusId As Integer)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatusPropertyDocumentStatus.Delete(documentStatusPropertyId, documentStatusId)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
		End If
	End Sub

	Public Overrides Sub Save(documentStatusPropertyId As Integer, documentStatusId As Integer)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatusPropertyDocumentStatus.Save(documentStatusPropertyId, documentStatusId)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
		End If
	End Sub

	''' <summary>
	''' Hands the whole list for one status to the online provider in a single call, then calls
	''' ClearCashe once.
	''' </summary>
	Public Overrides Sub SaveListByDocumentStatus(documentStatusId As Integer, documentStatusPropertyDocumentStatusList As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus))
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatusPropertyDocumentStatus.SaveListByDocumentStatus(documentStatusId, documentStatusPropertyDocumentStatusList)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call SaveListByFileStatus method for this object type")
		End If
	End Sub

	''' <summary>
	''' There is no Try here, so a read or parse failure propagates; an empty file, or having no
	''' source at all, returns Nothing.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
		If IsOfflineExists() Then
			Dim offlineContent As String = LoadXmlString()
			If Not String.IsNullOrEmpty(offlineContent) Then
				Return GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus).FromXmlString(OfflineProvider.DocumentStatusPropertyDocumentStatus, offlineContent)
			End If
		ElseIf SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatusPropertyDocumentStatus.LoadAll()
		End If
		Return Nothing
	End Function

	Public Overrides Function LoadByDocumentStatusPropertyId(documentStatusPropertyId As Enums.DocumentStatusProperty) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
		Dim list As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus) = LoadAll()
		If list IsNot Nothing Then
			' Walks backwards so that RemoveAt never shifts an entry that has not been checked
			' yet; with three entries, removing index 2 and then 1 leaves index 0 in place. The
			' enum is cast to Integer to compare it with the stored id.
			For i = list.Count - 1 To 0 Step -1
				If list(i).DocumentStatusProperty.DocumentStatusPropertyId <> CInt(documentStatusPropertyId) Then
					list.RemoveAt(i)
				End If
			Next
		End If
		Return list
	End Function

	Public Overrides Function LoadByDocumentStatus(documentStatus As Model.DocumentStatus) As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus)
		Dim list As GartaNiaObjectList(Of Model.DocumentStatusPropertyDocumentStatus) = LoadAll()
		If list IsNot Nothing Then
			For i = list.Count - 1 To 0 Step -1
				' Once LoadAll has returned a list, documentStatus must not be Nothing and each
				' entry needs a DocumentStatus, or this comparison throws a
				' NullReferenceException.
				If list(i).DocumentStatus.DocumentStatusId <> documentStatus.DocumentStatusId Then
					list.RemoveAt(i)
				End If
			Next
		End If
		Return list
	End Function

End Class
End Namespace
