' Passes document version operations through to the shared online provider. It overrides no
' storage path, reads nothing locally and never calls ClearCashe. With no online provider set,
' every method throws NotImplementedException, and DeleteAll, SaveCertifiedBySigning,
' VerifyDocumentVersion and LoadLatestPublishFromLog throw even when one is set. Results, whether
' ids, strings or Nothing, are whatever the online provider returns.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline
Public Class DocumentVersion
	Inherits Model.Providers.DocumentVersion


	Public Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	Private ReadOnly Property OfflineProvider As Provider
		Get
			Return CType(Provider, Provider)
		End Get
	End Property


	''' <summary>
	''' This overload takes the version object; the id-based overload below also carries the log
	''' action and a merge flag, all passed on unchanged.
	''' </summary>
	Public Overrides Sub MakeDraft(documentVersion As Model.DocumentVersion)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.MakeDraft(documentVersion)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call MakeDraft method for this object type")
		End If
	End Sub

	Public Overrides Sub MakeDraft(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.MakeDraft(documentVersionId, actionId, mergeRequired)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call MakeDraft method for this object type")
		End If
	End Sub

	''' <summary>
	''' Returns the online provider's integer unchanged; all four arguments are forwarded as given.
	''' </summary>
	Public Overrides Function Publish(documentVersionId As Integer, actionId As DocumentVersionLogAction, mergeRequired As Boolean, changedOnDocumentFlow As Boolean) As Integer
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.Publish(documentVersionId, actionId, mergeRequired, changedOnDocumentFlow)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Publish method for this object type")
		End If
	End Function

	''' <summary>
	''' Returns the string produced by the online rollback; actionType and description are forwarded
	''' untouched.
	''' </summary>
	Public Overrides Function Rollback(documentVersionId As Integer, actionType As ActionType, description As String) As String
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.Rollback(documentVersionId, actionType, description)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Rollback method for this object type")
		End If
	End Function

	''' <summary>
	''' documentId and version go to the online provider as given, and the Boolean result is its
	''' answer.
	''' </summary>
	Public Overrides Function DocumentVersion_MakeActive(documentId As Integer, version As Integer) As Boolean
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.DocumentVersion_MakeActive(documentId, version)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call DocumentVersion_MakeActive method for this object type")
		End If
	End Function

	''' <summary>
	''' No local lookup happens, so even fetching a single version by id needs the online provider.
	''' </summary>
	Public Overrides Function LoadById(id As Integer) As Model.DocumentVersion
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadById(id)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadById method for this object type")
		End If
	End Function

	''' <summary>
	''' LoadActive, LoadLatest and LoadDraft each ask the online provider for one version of a
	''' document, so each needs it to be set.
	''' </summary>
	Public Overrides Function LoadActive(documentId As Integer) As Model.DocumentVersion
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadActive(documentId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadActive method for this object type")
		End If
	End Function
	Public Overrides Function LoadLatest(documentId As Integer) As Model.DocumentVersion
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadLatest(documentId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadLatest method for this object type")
		End If
	End Function

	''' <summary>
	''' majorVersion and minorVersion are ByRef and passed straight on, so after the call the
	''' caller's variables hold whatever they contain once the online call returns.
	''' </summary>
	Public Overrides Sub GetNextVersion(documentId As Integer, ByRef majorVersion As Integer, ByRef minorVersion As Integer, actionType As ActionType)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.GetNextVersion(documentId, majorVersion, minorVersion, actionType)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call GetNextVersion method for this object type")
		End If
	End Sub

	Public Overrides Function LoadDraft(documentId As Integer) As Model.DocumentVersion
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadDraft(documentId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadDraft method for this object type")
		End If
	End Function

	''' <summary>
	''' Unlike the other offline LoadAll methods, this one takes a document id and has no cache file
	''' to fall back on.
	''' </summary>
	Public Overrides Function LoadAll(documentId As Integer) As GartaNiaObjectList(Of Model.DocumentVersion)
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadAll(documentId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadAll method for this object type")
		End If
	End Function

	''' <summary>
	''' Loads the move list for all documents at once from the online provider, with no per-document
	''' filter here.
	''' </summary>
	Public Overrides Function LoadAllForDocumentDataMove() As GartaNiaObjectList(Of Model.DocumentVersionForDocumentDataMove)
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.LoadAllForDocumentDataMove()
		Else
			Throw New NotImplementedException("Offline provider shouldn't call LoadAllForDocumentDataMove method for this object type")
		End If
	End Function

	''' <summary>
	''' The id list string is passed on unparsed, and nothing here checks its format.
	''' </summary>
	Public Overrides Sub UpdateDocumentData(idListDividedByComma As String)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.UpdateDocumentData(idListDividedByComma)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call UpdateDocumentData method for this object type")
		End If
	End Sub

	''' <summary>
	''' Both the version id and queueEntryId are forwarded, and no cache is cleared afterwards.
	''' </summary>
	Public Overrides Sub Delete(documentVersionId As Integer, queueEntryId As Integer)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.Delete(documentVersionId, queueEntryId)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
		End If
	End Sub

	''' <summary>
	''' size is a Long, so sizes above the Integer range pass through here without narrowing.
	''' </summary>
	Public Overrides Sub SaveLatestVersionSize(documentId As Integer, size As Long)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.SaveLatestVersionSize(documentId, size)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call SaveLatestVersionSize method for this object type")
		End If
	End Sub

	''' <summary>
	''' Returns the integer the online save produces; as with the other writes in this file,
	''' ClearCashe is not called.
	''' </summary>
	Public Overrides Function Save(documentVersion As Model.DocumentVersion) As Integer
		If SharedOnlineProvider IsNot Nothing Then
			Return SharedOnlineProvider.DocumentVersion.Save(documentVersion)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
		End If
	End Function
	''' <summary>
	''' Always throws, even when an online provider is set, unlike Delete above.
	''' </summary>
	Public Overrides Sub DeleteAll(documentId As Integer)
		Throw New NotImplementedException("Offline provider shouldn't call DeleteAll method for this object type")
	End Sub

	''' <summary>
	''' replaceAllDescription defaults to False and is passed on explicitly, so the online provider
	''' sees either the caller's choice or False.
	''' </summary>
	Public Overrides Sub SaveDescription(documentVersionId As Integer, description As String, Optional replaceAllDescription As Boolean = False)
		If SharedOnlineProvider IsNot Nothing Then
			SharedOnlineProvider.DocumentVersion.SaveDescription(documentVersionId, description, replaceAllDescription)
		Else
			Throw New NotImplementedException("Offline provider shouldn't call SaveDescription method for this object type")
		End If
	End Sub

	''' <summary>
	''' This method and the two below always throw, whatever provider is set.
	''' </summary>
	Public Overrides Function SaveCertifiedBySigning(documentVersionId As Integer, signingType As SigningEnums.SigningType) As Integer
		Throw New NotImplementedException("Offline provider shouldn't call SaveCertifiedBySigning method for this object type")
	End Function

	Public Overrides Function VerifyDocumentVersion(documentVersionId As Integer) As Boolean
		Throw New NotImplementedException("Not implemented")
	End Function

	Public Overrides Function LoadLatestPublishFromLog(documentId As Integer) As Model.DocumentVersion
		Throw New NotImplementedException("Not implemented")
	End Function
End Class
End Namespace
