' Serves document types to an offline provider. LoadAll reads documentType.xml from the cache
' folder, or uses the shared online list when that file is missing, and LoadAllAllowed,
' LoadByDocumentTypeId and LoadAgendaItemType filter that list locally. Checks, writes, archiving
' and registration lookups are forwarded to the shared online provider, and the writes also call
' ClearCashe. LoadWithMailList, LoadWithDailyMail and LoadByDocumentFlowTypeId always throw
' NotImplementedException.
Imports GartaNia.Fundamentals.Enums
Imports System.Linq

Namespace Model.Providers.Offline
Public Class DocumentType
	Inherits Model.Providers.DocumentType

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
			Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentType.xml")
		End Get
	End Property

	Public Overrides Function CheckName(id As Integer, name As String) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentType.CheckName(id, name)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
		End If
	End Function

	Public Overrides Sub Delete(documentTypeId As Integer)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentType.Delete(documentTypeId)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
		End If
	End Sub

	Public Overrides Function InUse(documentTypeId As Integer) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentType.InUse(documentTypeId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
		End If
	End Function

	''' <summary>
	''' ClearCashe runs before the online save, so it happens even if that save throws.
	''' </summary>
	Public Overrides Function Save(documentType As Model.DocumentType) As Integer
		If SharedOnlineProvider IsNot Nothing Then
			ClearCashe()
			Return SharedOnlineProvider.DocumentType.Save(documentType)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
		End If
	End Function

	''' <summary>
	''' An empty file returns Nothing without trying the online provider, and read or parse errors
	''' are not caught here.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentType)
		If IsOfflineExists() Then
			Dim offlineContent As String = LoadXmlString()
			If Not String.IsNullOrEmpty(offlineContent) Then
				Return GartaNiaObjectList(Of Model.DocumentType).FromXmlString(OfflineProvider.DocumentType, offlineContent)
			End If
		ElseIf SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentType.LoadAll()
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Makes two backward passes over the LoadAll list. First, and only when ArePermissionsAllowed,
	''' types without HasPermission are dropped; then every type whose usage is not Normal goes. For
	''' A (Normal, permitted), B (Normal, not permitted) and C (Agenda), the result is A with
	''' permissions on, and A and B with them off.
	''' </summary>
	Public Overrides Function LoadAllAllowed(Optional loadDocumentStatuses As Boolean = True) As GartaNiaObjectList(Of Model.DocumentType)
		Dim documentTypeList As GartaNiaObjectList(Of Model.DocumentType) = LoadAll()
		If documentTypeList IsNot Nothing Then
			If Model.DocumentType.ArePermissionsAllowed Then
				For i = documentTypeList.Count - 1 To 0 Step -1
					If Not documentTypeList(i).HasPermission Then
						documentTypeList.RemoveAt(i)
					End If
				Next
			End If
			For i = documentTypeList.Count - 1 To 0 Step -1
				If documentTypeList(i).DocumentTypeUsage <> DocumentTypeUsage.Normal Then
					documentTypeList.RemoveAt(i)
				End If
			Next
		End If
		Return documentTypeList
	End Function

	Public Overrides Function LoadByDocumentTypeId(documentTypeId As Integer, Optional loadRelatedStatuses As Boolean = True) As Model.DocumentType
		Dim objectList As GartaNiaObjectList(Of Model.DocumentType) = LoadAll()
		' Returns the first type with the id, or Nothing when there is no list or no match.
		If objectList IsNot Nothing AndAlso objectList.Where(Function(t) t.DocumentTypeId = documentTypeId).Count > 0 Then
			Return objectList.Where(Function(t) t.DocumentTypeId = documentTypeId).First
		Else
			Return Nothing
		End If
	End Function

	''' <summary>
	''' Throws whether or not an online provider is set, as LoadWithDailyMail and
	''' LoadByDocumentFlowTypeId do.
	''' </summary>
	Public Overrides Function LoadWithMailList() As GartaNiaObjectList(Of Model.DocumentType)
		Throw New NotImplementedException("LoadWithMailList")
	End Function
	Public Overrides Function LoadWithDailyMail() As GartaNiaObjectList(Of Model.DocumentType)
		Throw New NotImplementedException("LoadWithDailyMail")
	End Function

	''' <summary>
	''' Returns Nothing instead of throwing when no online provider is set, unlike the other
	''' forwards here.
	''' </summary>
	Public Overrides Function LoadAllForArchiving() As GartaNiaObjectList(Of Model.DocumentType)
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentType.LoadAllForArchiving()
		End If
		Return Nothing
	End Function

	Public Overrides Function LoadAgendaItemType() As Model.DocumentType
		Dim documentTypes As GartaNiaObjectList(Of Model.DocumentType) = LoadAll()
		If documentTypes IsNot Nothing Then
			' FirstOrDefault yields Nothing when no type has Agenda usage; if several do, the
			' first in list order wins.
			Return documentTypes.Where(Function(t) t.DocumentTypeUsage = DocumentTypeUsage.Agenda).FirstOrDefault
		Else
			Return Nothing
		End If
	End Function

	Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentType)
		Throw New NotImplementedException("LoadByDocumentFlowTypeId")
	End Function

	''' <summary>
	''' checkPermissions is passed on to the online provider, and nothing is filtered here.
	''' </summary>
	Public Overrides Function LoadDocumentRegistrationTypesByFileTypeId(fileTypeId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DocumentType)
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentType.LoadDocumentRegistrationTypesByFileTypeId(fileTypeId, checkPermissions)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadDocumentRegistrationTypesByFileTypeId method for this object type")
		End If
	End Function

End Class
End Namespace
