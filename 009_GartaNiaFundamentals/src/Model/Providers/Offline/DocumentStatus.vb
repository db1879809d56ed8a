' Serves document statuses to an offline provider. Reads come from documentStatus.xml in the
' provider's cache folder, and fall back to the shared online provider when that file is missing
' or fails to load. CheckName, Delete, InUse, Save and ResetUniqueStatus are forwarded to the
' shared online provider and throw NotImplementedException when none is set. The forwarded writes
' also call ClearCashe. LoadById and LoadAvailableStatusList both work over the list LoadAll
' returns, while the two LoadBy…TypeId methods always throw.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline
Public Class DocumentStatus
	Inherits Model.Providers.DocumentStatus

	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	''' <summary>
	''' Casts the inherited Provider to the offline Provider type so that CacheStorage and the
	''' sibling offline providers can be reached; a provider of any other type gives an
	''' InvalidCastException here.
	''' </summary>
	Private ReadOnly Property OfflineProvider As Provider
		Get
			Return CType(Provider, Provider)
		End Get
	End Property

	''' <summary>
	''' For a cache folder &lt;cache&gt; this yields &lt;cache&gt;\documentStatus.xml, the single
	''' file LoadAll reads the whole list from.
	''' </summary>
	Public Overrides ReadOnly Property OfflineStoragePath As String
		Get
			Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentStatus.xml")
		End Get
	End Property

	Public Overrides Function CheckName(documentStatusId As Integer, status As String) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatus.CheckName(documentStatusId, status)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
		End If
	End Function
	Public Overrides Sub Delete(documentStatusId As Integer)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatus.Delete(documentStatusId)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
		End If
	End Sub

	Public Overrides Function InUse(documentStatusId As Integer) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatus.InUse(documentStatusId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
		End If
	End Function

	''' <summary>
	''' ClearCashe runs before the forward here, not after it as in Delete, so it happens even when
	''' the online save throws; the returned integer is the online provider's.
	''' </summary>
	Public Overrides Function Save(documentStatus As Model.DocumentStatus) As Integer
		If SharedOnlineProvider IsNot Nothing Then
			ClearCashe()
			Return SharedOnlineProvider.DocumentStatus.Save(documentStatus)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
		End If
	End Function

	Public Overrides Sub ResetUniqueStatus(documentStatusPropertyId As Enums.DocumentStatusProperty)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentStatus.ResetUniqueStatus(documentStatusPropertyId)
			ClearCashe()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call ResetUniqueStatus method for this object type")
		End If
	End Sub

	''' <summary>
	''' An existing offline file wins. If reading or parsing it throws, the online list is used
	''' instead, or the error is rethrown when there is no online provider. An existing but empty
	''' file returns Nothing without asking the online provider, and so does having neither source.
	''' </summary>
	Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatus)
		If IsOfflineExists() Then
			Try
				Dim offlineContent As String = LoadXmlString()
				If Not String.IsNullOrEmpty(offlineContent) Then
					Return GartaNiaObjectList(Of Model.DocumentStatus).FromXmlString(OfflineProvider.DocumentStatus, offlineContent)
				End If
			Catch
				If SharedOnlineProvider Is Nothing Then Throw
				Return SharedOnlineProvider.DocumentStatus.LoadAll()
			End Try
		ElseIf SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentStatus.LoadAll()
		End If
		Return Nothing
	End Function

	Public Overrides Function LoadAvailableStatusList(document As Model.Document) As GartaNiaObjectList(Of Model.DocumentStatus)
		' The full LoadAll list, which may be Nothing, is handed to the shared
		' SelectAvailableStatuses to filter against the document.
		Dim list As GartaNiaObjectList(Of Model.DocumentStatus) = LoadAll()
		Return Model.DocumentStatus.SelectAvailableStatuses(OfflineProvider, document, list)
	End Function
	Public Overrides Function LoadById(documentStatusId As Integer) As Model.DocumentStatus
		Dim objectList As GartaNiaObjectList(Of Model.DocumentStatus) = LoadAll()
		' Returns the first status with a matching id, or Nothing when LoadAll gave Nothing or no
		' id matches.
		If objectList IsNot Nothing AndAlso objectList.Where(Function(t) t.DocumentStatusId = documentStatusId).Count > 0 Then
			Return objectList.Where(Function(t) t.DocumentStatusId = documentStatusId).First
		Else
			Return Nothing
		End If
	End Function

	Public Overrides Function LoadByDocumentTypeId(documentTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)
		Throw New NotImplementedException("LoadByDocumentTypeId")
	End Function

	Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentStatus)
		Throw New NotImplementedException("LoadByDocumentFlowTypeId")
	End Function

End Class
End Namespace
