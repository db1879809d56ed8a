' Turns GartaNia model objects into JSON webhook bodies and stores them as webhook events to be
' delivered later. Helper picks a JsonModel class by table id or by webhook event type, checks the
' sender's runtime type, builds the model and serializes it with Json.NET. WebHooksQueueManager
' drives the queuing. The id-based ExecuteWebHooksQueuing loads the matching webhooks and the
' sender and hands them to the object-based overload. That overload builds the library manager and
' passes it to SendFiredWebHooksToQueue, which saves one WebHookEvent per fired webhook whose
' model is approved. Exceptions in both ExecuteWebHooksQueuing overloads are logged and not
' rethrown.
Imports JSON_functions.JsonModel
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports Newtonsoft.Json
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Enums

Namespace Global.JSON_functions
	Public Class Helper

		''' <summary>
		''' Serializes with Json.NET default settings and does no null check of its own, so Nothing
		''' becomes the text null, unlike SerializeToJson.
		''' </summary>
		Public Shared Function ToJson(ByVal ob As Object) As String
			Dim jsonStr As String
			jsonStr = JsonConvert.SerializeObject(ob)
			Return jsonStr
		End Function

		''' <summary>
		''' Deserializes into the given runtime type; the caller has to cast the returned Object.
		''' </summary>
		Public Shared Function FromJson(ByVal jsoString As String, ByVal type As Type) As Object
			Dim ob = JsonConvert.DeserializeObject(jsoString, type)

			Return ob
		End Function

		''' <summary>
		''' Deserializes into an ExpandoObject so that members can be read late-bound, without a
		''' model class.
		''' </summary>
		Public Shared Function FromJson(ByVal jsonString As String) As Dynamic.ExpandoObject
			Return JsonConvert.DeserializeObject(Of Dynamic.ExpandoObject)(jsonString)
		End Function

		''' <summary>
		''' Returns an empty string rather than the text null for a missing model; an empty string
		''' is what both GenerateJsonBody overloads return when no body is built.
		''' </summary>
		Public Shared Function SerializeToJson(ByVal gartaNiaObject As JSON_functions.JsonModel.GartaNiaJsonModelObject) As String
			If gartaNiaObject Is Nothing Then Return String.Empty

			Return JsonConvert.SerializeObject(gartaNiaObject)
		End Function

		''' <summary>
		''' Builds a body from the webhook's table alone, with no event type and no before-state;
		''' manual queuing uses it. The sender must be the model class that matches the table id.
		''' For example, TableId.Person with a Company sender leaves jsonObject Nothing, and the
		''' result is an empty string. Tables other than File, Document, Person and Company also
		''' give an empty string.
		''' </summary>
		Public Shared Function GenerateJsonBody(ByVal provider As Provider, ByVal SenderObject As GartaNiaObject, tableId As TableId) As String
			Dim result As String = String.Empty
			Dim jsonObject As JSON_functions.JsonModel.GartaNiaJsonModelObject
			Select Case tableId
				Case Enums.TableId.File
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.File.CreateJsonModelObject(provider, currentFile, Nothing, 0)
					End If
				Case Enums.TableId.Document
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.Document Then
						Dim currentDocument = CType(SenderObject, GartaNia.Fundamentals.Model.Document)
						jsonObject = JSON_functions.JsonModel.Document.CreateJsonModelObject(provider, currentDocument, 0)
					End If
				Case Enums.TableId.Person
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Person Then
						Dim currentPerson = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Person)
						jsonObject = JSON_functions.JsonModel.Person.CreateJsonModelObject(provider, currentPerson, 0)
					End If
				Case Enums.TableId.Company
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Company Then
						Dim currentCompany = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Company)
						jsonObject = JSON_functions.JsonModel.Company.CreateJsonModelObject(provider, currentCompany, 0)
					End If
				Case Else

			End Select
			If jsonObject IsNot Nothing Then
				result = SerializeToJson(jsonObject)
			End If
			Return result
		End Function

		''' <summary>
		''' Builds the body for a fired event and reports through IsApprovedJsonModel whether the
		''' built model approved itself; SendFiredWebHooksToQueue saves an event only when that flag
		''' is True. Creation, conversation, version and check-out/in events need only the current
		''' object. Archive, unarchive and update events need SenderObject and
		''' SenderObjectBeforeEvent to be of the same type so a change model can be built.
		''' </summary>
		Public Shared Function GenerateJsonBody(provider As Provider, ByVal eventType As Model.WebHook.WebHookEventType, ByVal SenderObject As GartaNiaObject, Optional ByVal SenderObjectBeforeEvent As GartaNiaObject = Nothing, Optional ByRef IsApprovedJsonModel As Boolean = False, Optional conversationObject As Conversation = Nothing) As String
			Dim result As String = String.Empty
			Dim jsonObject As JSON_functions.JsonModel.GartaNiaJsonModelObject
			' Reset first so that a ByRef variable left True by an earlier call cannot carry over
			' to an event that builds no model.
			IsApprovedJsonModel = False
			Select Case eventType

			'--------------Files------------------
				Case Model.WebHook.WebHookEventType.OnCaseCreated '= 1
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.File.CreateJsonModelObject(provider, currentFile, Nothing, 0)
					End If

				Case Model.WebHook.WebHookEventType.OnCaseArchived, Model.WebHook.WebHookEventType.OnCaseUnarchived '= 4 ,= 5
					' Both objects must be Files; when SenderObjectBeforeEvent is Nothing the
					' TypeOf test is False and no body is produced.
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File AndAlso TypeOf SenderObjectBeforeEvent Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						Dim oldFile As GartaNia.Fundamentals.Model.File = CType(SenderObjectBeforeEvent, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.FileChange.CreateJsonModelObject(provider, currentFile, oldFile, 0)
					End If

			'--------------Posts------------------		
				Case Model.WebHook.WebHookEventType.OnCaseConversationCreated
					' The three conversation events take the same path: the file is the sender and
					' conversationObject is passed along with it.
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.File.CreateJsonModelObject(provider, currentFile, conversationObject, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnCaseConversationUpdated
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.File.CreateJsonModelObject(provider, currentFile, conversationObject, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnCaseConversationDeleted
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.File Then
						Dim currentFile = CType(SenderObject, GartaNia.Fundamentals.Model.File)
						jsonObject = JSON_functions.JsonModel.File.CreateJsonModelObject(provider, currentFile, conversationObject, 0)
					End If

			'--------------Document------------------		
				Case Model.WebHook.WebHookEventType.OnDocumentCreated '= 1005
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.Document Then
						Dim currentDocument = CType(SenderObject, GartaNia.Fundamentals.Model.Document)
						jsonObject = JSON_functions.JsonModel.Document.CreateJsonModelObject(provider, currentDocument, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnDocumentPropertiesUpdated, Model.WebHook.WebHookEventType.OnDocumentArchived, Model.WebHook.WebHookEventType.OnDocumentUnarchived '1002, 1009, 1010
					' These three events are built as a change model from the new and old
					' documents; the unlock in Envelope passes the document it loaded before
					' unlocking as the old one.
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.Document AndAlso TypeOf SenderObjectBeforeEvent Is GartaNia.Fundamentals.Model.Document Then
						Dim newDoc As GartaNia.Fundamentals.Model.Document = CType(SenderObject, GartaNia.Fundamentals.Model.Document)
						Dim oldDoc As GartaNia.Fundamentals.Model.Document = CType(SenderObjectBeforeEvent, GartaNia.Fundamentals.Model.Document)
						jsonObject = JSON_functions.JsonModel.DocumentChange.CreateJsonModelObject(provider, newDoc, oldDoc, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnDocumentVersionCreated, Model.WebHook.WebHookEventType.OnDocumentVersionModified '1011, 1012
					' Version events send the DocumentVersion itself, with no provider and no
					' before-state.
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.DocumentVersion Then
						jsonObject = JSON_functions.JsonModel.DocumentVersion.CreateJsonModelObject(CType(SenderObject, GartaNia.Fundamentals.Model.DocumentVersion))
					End If
				Case Model.WebHook.WebHookEventType.OnDocumentCheckedOut, Model.WebHook.WebHookEventType.OnDocumentCheckedIn '1013, 1014
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.Document Then
						Dim currentDocument = CType(SenderObject, GartaNia.Fundamentals.Model.Document)
						jsonObject = JSON_functions.JsonModel.Document.CreateJsonModelObject(provider, currentDocument, 0)
					End If

			'--------------Person------------------
				Case Model.WebHook.WebHookEventType.OnPersonCreated '= 2001
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Person Then
						Dim currentPerson = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Person)
						jsonObject = JSON_functions.JsonModel.Person.CreateJsonModelObject(provider, currentPerson, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnPersonUpdated '= 2002
					' For example, OnPersonUpdated with SenderObjectBeforeEvent Nothing fails this
					' test, so the result is an empty string and IsApprovedJsonModel stays False.
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Person AndAlso TypeOf SenderObjectBeforeEvent Is GartaNia.Fundamentals.Model.AddressBook.Person Then
						Dim newPerson = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Person)
						Dim oldPerson = CType(SenderObjectBeforeEvent, GartaNia.Fundamentals.Model.AddressBook.Person)
						jsonObject = JSON_functions.JsonModel.PersonChange.CreateJsonModelObject(provider, newPerson, oldPerson, 0)
					End If

			'--------------Company------------------
				Case Model.WebHook.WebHookEventType.OnCompanyCreated '= 3001
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Company Then
						Dim currentCompany = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Company)
						jsonObject = JSON_functions.JsonModel.Company.CreateJsonModelObject(provider, currentCompany, 0)
					End If
				Case Model.WebHook.WebHookEventType.OnCompanyUpdated '= 3002
					If TypeOf SenderObject Is GartaNia.Fundamentals.Model.AddressBook.Company AndAlso TypeOf SenderObjectBeforeEvent Is GartaNia.Fundamentals.Model.AddressBook.Company Then
						Dim newCompany = CType(SenderObject, GartaNia.Fundamentals.Model.AddressBook.Company)
						Dim oldCompany = CType(SenderObjectBeforeEvent, GartaNia.Fundamentals.Model.AddressBook.Company)
						jsonObject = JSON_functions.JsonModel.CompanyChange.CreateJsonModelObject(provider, newCompany, oldCompany, 0)
					End If

			End Select

			' The model's own ApproveModel value decides whether an event is queued. Event types
			' not listed above leave jsonObject Nothing and fall to the Else branch.
			If jsonObject IsNot Nothing Then
				result = SerializeToJson(jsonObject)
				IsApprovedJsonModel = jsonObject.ApproveModel
			Else
				IsApprovedJsonModel = False
			End If
			Return result
		End Function

	End Class

	''' <summary>
	''' It shares its name with the library's Model.WebHook.WebHooksQueueManager, which is why that
	''' library type is written with a qualified name in this class.
	''' </summary>
	Public Class WebHooksQueueManager
		''' <summary>
		''' Queues one event for a single webhook chosen by id, outside the event-firing path. The
		''' loaded webhook is handed back through the ByRef Webhook parameter, and it is Nothing
		''' when the id is not found. A disabled webhook is returned, but nothing is saved for it.
		''' The body comes from the table-id overload of GenerateJsonBody and no approval check is
		''' made, so a sender that does not match the webhook's table is saved with an empty body.
		''' </summary>
		Public Shared Sub ExecuteWebHookQueuingManually(provider As Provider, ByVal webHookId As Integer, ByVal SenderObject As GartaNiaObject, Optional ByRef Webhook As GartaNia.Fundamentals.Model.WebHook.WebHook = Nothing)
			Webhook = GartaNia.Fundamentals.Model.WebHook.WebHook.LoadById(provider, webHookId)
			If Webhook IsNot Nothing AndAlso Webhook.Enabled Then
				Dim currentWebHookEvent = GartaNia.Fundamentals.Model.WebHook.WebHookEvent.Create(provider)
				currentWebHookEvent.WebHookId = Webhook.WebHookId
				currentWebHookEvent.JsonBody = Helper.GenerateJsonBody(provider, SenderObject, Webhook.TableId)
				currentWebHookEvent.ObjectId = SenderObject.GetGartaNiaObjectId
				currentWebHookEvent.TableId = Webhook.TableId
				currentWebHookEvent.Save()
			End If
		End Sub

	#Region "For Bussiness Logic"

		''' <summary>
		''' Saves one WebHookEvent per webhook in manager.FiredWebHooks. The body and its approval
		''' are recomputed for each webhook from the same inputs, and a webhook is skipped when the
		''' model is not approved. Does nothing when the manager or its fired list is Nothing.
		''' </summary>
		Public Shared Sub SendFiredWebHooksToQueue(ByVal manager As GartaNia.Fundamentals.Model.WebHook.WebHooksQueueManager, Optional conversationObject As ConversationV2.Conversation = Nothing)
			If manager Is Nothing OrElse manager.FiredWebHooks Is Nothing Then Return

			For Each currentWebhook In manager.FiredWebHooks
				Dim CalculateIsApprovedJsonModel As Boolean = False
				Dim currentJsonBody As String = Helper.GenerateJsonBody(manager.Provider,
																		manager.EventType,
																		manager.SenderObject,
																		manager.SenderObjectBeforeEvent,
																		CalculateIsApprovedJsonModel, conversationObject)

				'------  Create new webhook event and save in database  ------
				If CalculateIsApprovedJsonModel Then
					Dim currentWebHookEvent = Model.WebHook.WebHookEvent.Create(manager.Provider)
					currentWebHookEvent.WebHookId = currentWebhook.WebHookId
					currentWebHookEvent.JsonBody = currentJsonBody
					' The object id comes from the manager, not from the webhook, so every event
					' saved in this loop points at the same sender.
					currentWebHookEvent.ObjectId = manager.SenderObjectId
					currentWebHookEvent.TableId = currentWebhook.TableId
					currentWebHookEvent.Save()
				End If
			Next
		End Sub

		''' <summary>
		''' Execute striclty Webhook queuing
		''' </summary>
		''' <param name="conversationObject">When post change with attachments send all attachments</param>
		Public Shared Sub ExecuteWebHooksQueuing(ByVal provider As Provider, tableId As TableId, eventType As Model.WebHook.WebHookEventType, typeId As Integer, SenderObject As GartaNiaObject, Optional ByVal SenderObjectBeforeEvent As GartaNiaObject = Nothing, Optional ByVal firedWebHooks As Model.GartaNiaObjectList(Of Model.WebHook.WebHook) = Nothing, Optional ByVal conversationObject As Conversation = Nothing)
			Try
				If tableId = Enums.TableId.Document Then
					If TypeOf SenderObject Is Model.Document Then
						Dim doc As Model.Document = CType(SenderObject, Model.Document)
						If doc IsNot Nothing AndAlso doc.Type = Enums.DocumentType.Draft Then
							Return
						End If
					End If
				End If
				Dim manager = Model.WebHook.WebHooksQueueManager.Create(provider, tableId, eventType, typeId, SenderObject, SenderObjectBeforeEvent, firedWebHooks)
				SendFiredWebHooksToQueue(manager, conversationObject)
			Catch ex As Exception
				' Failures go to the server log for a web service provider and to the client log
				' otherwise. They are not rethrown, so the caller's own operation continues.
				If TypeOf provider Is Model.Providers.WebService.Provider Then
					Model.Log.LogException.LogFromServer(provider, ex.ToString, True)
				Else
					Model.Log.LogException.LogFromClient(provider, ex.ToString, True)
				End If
			End Try
		End Sub

		''' <summary>
		''' Overload for callers that only have an id. It loads the webhooks registered for the
		''' table, event and type, then loads the sender itself, and delegates to the object
		''' overload with that list as firedWebHooks.
		''' </summary>
		Public Shared Sub ExecuteWebHooksQueuing(ByVal provider As Provider, ByVal tableId As TableId, ByVal eventType As Model.WebHook.WebHookEventType, ByVal typeId As Integer, ByVal SenderObjectId As Integer, Optional ByVal SenderObjectBeforeEvent As GartaNiaObject = Nothing)
			Try

				Dim webhooks As Model.GartaNiaObjectList(Of Model.WebHook.WebHook)
				webhooks = Model.WebHook.WebHook.LoadAllHomogeneous(provider, tableId, eventType, typeId)
				' Returning here when no webhook matches means the sender object is never loaded.
				If webhooks Is Nothing OrElse Not webhooks.Any Then Return
				''--------------   --------------   --------------   --------------   --------------   --------------   --------------   --------------    
				''the load should be done by tableid and select by id
				''--------------   --------------   --------------   --------------   --------------   --------------   --------------   --------------   
				Dim currentSenderObject As GartaNiaObject
				Select Case tableId
					Case Enums.TableId.File
						currentSenderObject = Model.File.LoadById(provider, SenderObjectId, False, False, True, True, False, False)
					Case Enums.TableId.Document
						' Version events need a DocumentVersion as sender, to match the
						' DocumentVersion case in GenerateJsonBody.
						If eventType = Model.WebHook.WebHookEventType.OnDocumentVersionCreated OrElse eventType = Model.WebHook.WebHookEventType.OnDocumentVersionModified Then
							currentSenderObject = Model.DocumentVersion.LoadById(provider, SenderObjectId)
						Else
							currentSenderObject = Model.Document.LoadById(provider, SenderObjectId, True, False, False, True, False, False, False)
						End If
					Case Enums.TableId.Person
						' Person and Company both load through Contact.LoadById; GenerateJsonBody
						' then tells them apart by runtime type.
						currentSenderObject = Model.AddressBook.Contact.LoadById(provider, SenderObjectId, True, False)
					Case Enums.TableId.Company
						currentSenderObject = Model.AddressBook.Contact.LoadById(provider, SenderObjectId, True, False)
					' Any other table leaves currentSenderObject Nothing, and GenerateJsonBody
					' builds no body for it.
					Case Else
				End Select

				ExecuteWebHooksQueuing(provider, tableId, eventType, typeId, currentSenderObject, SenderObjectBeforeEvent, webhooks)
			Catch ex As Exception
				If TypeOf provider Is Model.Providers.WebService.Provider Then
					Model.Log.LogException.LogFromServer(provider, ex.ToString, True)
				Else
					Model.Log.LogException.LogFromClient(provider, ex.ToString, True)
				End If
			End Try
		End Sub

#End Region

	End Class
End Namespace
