' Unlocks the documents of a signing envelope that ended without completing, but only when the
' unlock-on-failure setting is Yes, and records each step in a text log. The public
' ProcessUnlockDocuments first checks the envelope and its sub-status. It then passes each locked
' document to the private overload, which unlocks it through the library and queues an
' OnDocumentPropertiesUpdated webhook. Both overloads append to the log message, which is handed
' back through a ByRef string.
Imports JSON_functions.JsonModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals

Namespace Global.JSON_functions
	Public Class Envelope
		''' <summary>
		''' Returns False when the envelope has no documents, when an entry or its Document is
		''' Nothing, or when an unlock step fails. An envelope that is not eligible returns True and
		''' leaves msgForOperationLog untouched. Eligible means a sub-status of Canceled, Rejected,
		''' Expired or GoneLive_Incomplete, together with the setting at Yes.
		''' </summary>
		Public Shared Function ProcessUnlockDocuments(ByVal provider As Provider, ByVal envelope As GartaNia.Fundamentals.Model.Signing.Envelope, ByVal setting_UnlockDocumentsOnFailed_619_R1_14 As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew, ByVal userId As Integer, ByRef msgForOperationLog As String) As Boolean
			''Unlock documents
			Dim result = True
			If envelope Is Nothing OrElse envelope.EnvelopeDocuments Is Nothing OrElse envelope.EnvelopeDocuments.Count = 0 Then
				Dim envelopeDebugStr = String.Empty
				If envelope IsNot Nothing Then envelopeDebugStr = envelope.DebugGetString
				msgForOperationLog = "ProcessUnlockDocuments: envelope: no EnvelopeDocuments"
				If Not String.IsNullOrEmpty(envelopeDebugStr) Then
					msgForOperationLog &= vbNewLine & envelopeDebugStr
				End If
				result = False
				Return result
			End If

			Dim canUnLock As Boolean = False
			If envelope.SubStatus = SigningEnums.EnvelopeSubStatus.Canceled OrElse envelope.SubStatus = SigningEnums.EnvelopeSubStatus.Rejected OrElse envelope.SubStatus = SigningEnums.EnvelopeSubStatus.Expired OrElse envelope.SubStatus = SigningEnums.EnvelopeSubStatus.GoneLive_Incomplete Then
				If setting_UnlockDocumentsOnFailed_619_R1_14 = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes Then
					canUnLock = True
				End If
			End If
			If Not canUnLock Then Return result

			'---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   
			msgForOperationLog = String.Format("ProcessUnlockDocuments: envelope: InternalEnvelopeId - {0}, status - {1}, substatus - {2}", envelope.InternalEnvelopeId, envelope.Status.ToString(), envelope.SubStatus.ToString())

			'---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   
			'Unlock
			'---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   ---------   
			For Each currentEnvelopeDocument In envelope.EnvelopeDocuments
				If currentEnvelopeDocument Is Nothing OrElse currentEnvelopeDocument.Document Is Nothing Then
					msgForOperationLog = msgForOperationLog & vbNewLine & String.Format("ProcessUnlockDocuments: envelope: InternalEnvelopeId - {0} CurrentEnvelopeDocument or CurrentEnvelopeDocument.Document is nothing", envelope.InternalEnvelopeId)
					result = False
					Continue For
				End If
				If currentEnvelopeDocument.Document.Locked Then
					Dim currentDocument = currentEnvelopeDocument.Document
					' VB And evaluates both sides, so every locked document is still unlocked
					' after an earlier one failed; result only records that some step failed.
					result = result And ProcessUnlockDocuments(provider, currentDocument, userId, msgForOperationLog)
				End If
			Next
			Return result
		End Function

		''' <summary>
		''' Returns False only for a missing provider or document; a document that is not locked is
		''' left as it is and counts as success.
		''' </summary>
		Private Shared Function ProcessUnlockDocuments(ByVal provider As Provider, ByVal currDocument As GartaNia.Fundamentals.Model.Document, ByVal userId As Integer, ByRef msgForTellMe As String) As Boolean
			If provider Is Nothing OrElse currDocument Is Nothing Then Return False
			Dim loadedCurrDocument As GartaNia.Fundamentals.Model.Document
			If currDocument.Locked Then
				' A failed load is ignored and loadedCurrDocument stays Nothing. The unlock still
				' happens, the type id falls back to currDocument, and GenerateJsonBody, lacking a
				' before document, builds no body for the event.
				Try
					' The document is loaded before Unlock runs, so this copy reflects the locked
					' state. It is passed below as SenderObjectBeforeEvent, while the id-based
					' queuing reloads the document after the unlock as the new state.
					loadedCurrDocument = GartaNia.Fundamentals.Model.Document.LoadById(provider, currDocument.Id, True, False, False, True, False, False, False)
					If loadedCurrDocument IsNot Nothing Then
						If loadedCurrDocument.PartsAreLoaded = False Then
							' Parts are filled in when the load left them out, so the before
							' snapshot includes them.
							loadedCurrDocument.Parts(False, False, False) = provider.Part.LoadByParent(currDocument.Id, GartaNia.Fundamentals.Enums.TableId.Document, False, False)
						End If
					End If
				Catch ex As Exception
				End Try

				GartaNia.Fundamentals.Model.Document.Unlock(provider, currDocument.Id, userId)
				msgForTellMe = msgForTellMe & vbNewLine & String.Format("UnLocked document {0} (number {1})", currDocument.Id, currDocument.Number)
				' Passing currDocument.Id as an Integer selects the id-based
				' ExecuteWebHooksQueuing overload.
				WebHooksQueueManager.ExecuteWebHooksQueuing(provider, GartaNia.Fundamentals.Enums.TableId.Document, Model.WebHook.WebHookEventType.OnDocumentPropertiesUpdated, If(loadedCurrDocument Is Nothing, currDocument.DocumentTypeId, loadedCurrDocument.DocumentTypeId), currDocument.Id, loadedCurrDocument)
			Else
				''its ok - the doc isn't locked..
			End If

			Return True
		End Function
	End Class
End Namespace
