' Writes documents to SQL Server through stored procedures and reads a few document views back.
' Save maps the document's properties onto Document_Save and collects the returned id and the
' output entry-data and log-entry ids. When the id is positive, it saves the dependent data under
' those ids, then reloads the document number. The single-purpose methods (extension, email
' subject, status, recently-used and viewed marks) each open their own connection and run one
' procedure. SaveExtension, SaveEmailTemplateSubject and SaveStatus turn failures into a False
' result instead of throwing. The read paths wrap a SqlDataReader in a typed reader and close it
' in a Finally block, which also closes the connection it owns.
Imports Microsoft.Data

Namespace Model.Providers.Database

	Partial Public Class Document
		Inherits Providers.Document

		''' <summary>
		''' Returns the id produced by the stored procedure and also overwrites document.Id and
		''' document.Number on the ByRef argument. The Boolean flags choose which dependent
		''' collections are written after the main row.
		''' </summary>
		Public Overrides Function Save(ByRef document As Model.Document, isPartSave As Boolean, isTaxonomySave As Boolean, isKeywordSave As Boolean, discardAnotherUserChanges As Boolean,
																	 Optional docsOpenSave As Boolean = False, Optional skipCheckOut As Boolean = False, Optional logAction As Boolean = True, Optional userId As Integer = Integer.MinValue, Optional runOnDocumentUpdatedWorkflow As Boolean = True, Optional logActionDocumentWasCreatedFromTemplate As Boolean = False, Optional isDailyMailSave As Boolean = False, Optional copyPartsToParentFile As Model.Part.Part.CopyPartsFromDocumentToParentFile = Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, Optional callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("Document_Save", con)
			Dim logEntryId As Integer
			Dim entryDataId As Integer

			' Integer.MinValue means no user was supplied, so the provider's user is used instead.
			' The resolved userId becomes the creator and editor in the normal path and is
			' forwarded to the parts save.
			If userId = Integer.MinValue Then
				userId = DatabaseProvider.UserId
			End If

			With cmd.Parameters
				.Add("@Id", SqlDbType.Int).Value = document.Id
				.Add("@ParentId", SqlDbType.Int).Value = document.ParentId
				.Add("@ParentType", SqlDbType.Int).Value = document.ParentType
				.Add("@PathToThumbnail", SqlDbType.NVarChar, 255).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.PathToThumbnail)
				.Add("@FileId", SqlDbType.Int).Value = document.FileId
				.Add("@Title", SqlDbType.NVarChar, 255).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.Title)
				.Add("@DocumentTypeId", SqlDbType.Int).Value = document.DocumentTypeId
				.Add("@CheckOutPath", SqlDbType.NVarChar, 255).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.CheckOutPath)
				.Add("@CheckOutTo", SqlDbType.Int).Value = document.CheckOutToId
				.Add("@DocumentStoreId", SqlDbType.Int).Value = document.DocumentStoreId
				.Add("@Deleted", SqlDbType.Bit).Value = document.Deleted
				.Add("@Name", SqlDbType.NVarChar, 255).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.Name)
				.Add("@Extension", SqlDbType.NVarChar, 50).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.Extension)
				' CustomData is bound as an Xml parameter, so characters that SQL Server would
				' reject in XML are stripped first.
				.Add("@CustomData", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(document.CustomData)
				' The entry-data id written by the procedure is read after execution and passed to
				' every dependent save, so they attach to the same entry.
				.Add("@EntryDataId", SqlDbType.Int).Direction = ParameterDirection.Output
				.Add("@LogAction", SqlDbType.Bit).Value = logAction
				.Add("@logActionDocumentWasCreatedFromTemplate", SqlDbType.Bit).Value = logActionDocumentWasCreatedFromTemplate
				' A Nothing CreationPath is sent as an empty string.
				.Add("@CreationPath", SqlDbType.NVarChar, 1000).Value = If(document.CreationPath IsNot Nothing, document.CreationPath, "")

				' In this branch the audit columns come from the document itself, including both
				' dates, and the DocsOpenSave flag is set to 1. Otherwise the resolved userId is
				' recorded as both creator and editor, and no dates are sent.
				If docsOpenSave Then
					'Handle the control over from Docus
					.Add("@CreatedBy", SqlDbType.Int).Value = document.CreatedBy
					.Add("@LastEditedBy", SqlDbType.Int).Value = document.LastEditedBy
					.Add("@LastEdited", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(document.LastEdited)
					.Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(document.Created)
					.Add("@DocsOpenSave", SqlDbType.Bit).Value = 1
					.Add("@Properties_LastEditedBy", SqlDbType.Int).Value = document.LastEditedBy
				Else
					.Add("@CreatedBy", SqlDbType.Int).Value = userId
					.Add("@LastEditedBy", SqlDbType.Int).Value = userId
					.Add("@Properties_LastEditedBy", SqlDbType.Int).Value = userId
				End If

				.Add("@Type", SqlDbType.Int).Value = document.Type
				.Add("@TemplateId", SqlDbType.Int).Value = document.TemplateId
				.Add("@Number", SqlDbType.NVarChar, 30).Value = document.Number
				.Add("@EncryptContractId", SqlDbType.Int).Value = 0
				.Add("@Responsible", SqlDbType.Int).Value = document.Responsible
				.Add("@Status", SqlDbType.Int).Value = document.Status
				.Add("@EntryId", SqlDbType.NVarChar, 255).Value = document.EntryId
				' Only existing documents outside the docsOpenSave path send their
				' Properties_LastEdited, alongside @discardAnotherUserChanges. Because the
				' docsOpenSave branch already adds @LastEdited, the two paths never both add it.
				If document.Id > 0 AndAlso Not docsOpenSave Then
					.Add("@lastEdited", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(document.Properties_LastEdited)
				End If
				.Add("@discardAnotherUserChanges", SqlDbType.Bit).Value = discardAnotherUserChanges
				.Add("@Link", SqlDbType.NVarChar, 255).Value = document.Link
				.Add("@LinkType", SqlDbType.Int).Value = document.LinkType
				' Without a mail list, 0 is sent as the mail list id.
				If document.DocumentMailList IsNot Nothing Then
					.Add("@MailListId", SqlDbType.Int).Value = document.DocumentMailList.MailListTypeId
				Else
					.Add("@MailListId", SqlDbType.Int).Value = 0
				End If

				cmd.Parameters.Add("@Summary", SqlDbType.NVarChar, 300).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.Summary)
				cmd.Parameters.Add("@Description", SqlDbType.NVarChar, 300).Value = Gartania.StringHelperFunctions.String.RemoveTrailingZero(document.Description)

				.Add("@SkipCheckOut", SqlDbType.Bit).Value = skipCheckOut

				.Add("@DefaultNameFormat", SqlDbType.NVarChar).Value = document.DefaultNameFormat
				.Add("@DisableMerge", SqlDbType.Bit).Value = document.DisableMerge

				.Add("@ExternalPublishSitePath", SqlDbType.NVarChar, 500).Value = document.ExternalPublishSitePath

				.Add("@LetterMailingListId", SqlDbType.Int).Value = document.LetterMailingListId

				' Enum-typed properties are converted to Integer to match the Int parameters.
				.Add("@OutlookItemKind", SqlDbType.Int).Value = CType(document.OutlookItemKind, Integer)
				.Add("@ArchivingAction", SqlDbType.Int).Value = document.ArchivingAction

				.Add("@deliveryType", SqlDbType.Int).Value = document.DeliveryType

				.Add("@TemplateVersion", SqlDbType.NVarChar, 255).Value = document.TemplateVersion
				.Add("@Confidential", SqlDbType.Bit).Value = document.Confidential
				.Add("@IdentityType", SqlDbType.Int).Value = document.IdentityType
				.Add("@IdentityValue", SqlDbType.NVarChar, 50).Value = document.IdentityValue
				.Add("@IdentityContactId", SqlDbType.Int).Value = document.IdentityContactId
				.Add("@DocumentDirection", SqlDbType.Int).Value = document.DocumentDirection
				.Add("@PublicAccess", SqlDbType.Int).Value = document.PublicAccess
				.Add("@PACReferenceId", SqlDbType.Int).Value = document.PACReferenceId
				.Add("@PublicAccessStatus", SqlDbType.Int).Value = CType(document.PublicAccessStatus, Integer)
				.Add("@AgendaItemId", SqlDbType.Int).Value = document.AgendaItemId
				.Add("@IsWriteProtected", SqlDbType.Bit).Value = document.IsWriteProtected
				.Add("@CurrencyId", SqlDbType.Int).Value = document.CurrencyId
				.Add("@Locked", SqlDbType.Bit).Value = document.Locked
				.Add("@PhraseMergeType", SqlDbType.Int).Value = document.PhraseMergeType
				.Add("@PhraseMergeCustomFieldId", SqlDbType.Int).Value = document.PhraseMergeCustomFieldId
				.Add("@PhraseMergePostAlias", SqlDbType.NVarChar, 100).Value = document.PhraseMergePostAlias
				.Add("@PhraseMergeCustomFieldValueString", SqlDbType.NVarChar, 2000).Value = document.PhraseMergeCustomFieldValueString
				.Add("@HasAttachment", SqlDbType.Bit).Value = document.HasAttachment
				.Add("@IsPDFProtected", SqlDbType.Bit).Value = document.IsPDFProtected

				' SigningRoleTypeId, SigningMessageId, ApplicationName and SourceId are added only
				' when positive or non-empty. Otherwise the parameter is omitted entirely rather
				' than sent as 0 or empty.
				If document.SigningRoleTypeId > 0 Then
					.Add("@SigningRoleTypeId", SqlDbType.Int).Value = document.SigningRoleTypeId
				End If

				If document.SigningMessageId > 0 Then
					.Add("@SigningMessageId", SqlDbType.Int).Value = document.SigningMessageId
				End If

				' A Nothing DateTaken is sent as DBNull; a value goes through the same SQL date
				' correction as the other dates.
				If document.DateTaken IsNot Nothing Then
					.Add("@DateTaken", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(document.DateTaken.Value)
				Else
					.Add("@DateTaken", SqlDbType.DateTime).Value = DBNull.Value
				End If

				If Not String.IsNullOrEmpty(document.ApplicationName) Then
					.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = document.ApplicationName
				End If

				If document.SourceId > 0 Then
					.Add("@SourceId", SqlDbType.Int).Value = document.SourceId
				End If

				.Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = document.AutomaticDiscardingCodeId


				' LogEntryId is an output that may come back DBNull. ReturnId receives the
				' procedure's RETURN value, which becomes the document id.
				.Add("@LogEntryId", SqlDbType.Int).Direction = ParameterDirection.Output
				.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			End With
			cmd.CommandType = CommandType.StoredProcedure


			' The output values are read inside the Try, right after execution. Any failure is
			' rethrown as a new Exception that wraps the original, and the connection is closed in
			' every case.
			Try
				con.Open()
				cmd.ExecuteNonQuery()
				' The procedure must set @EntryDataId: Convert.ToInt32 throws on DBNull, and that
				' failure is then wrapped by the Catch.
				entryDataId = System.Convert.ToInt32(cmd.Parameters("@EntryDataId").Value)

				' When no log entry id is returned, logEntryId stays 0 for the conversation save
				' below.
				If Not cmd.Parameters("@LogEntryId").Value Is DBNull.Value Then
					logEntryId = System.Convert.ToInt32(cmd.Parameters("@LogEntryId").Value)
				End If
			Catch ex As Exception
				Throw New Exception(ex.Message, ex)
			Finally
				con.Close()
				con.Dispose()
			End Try

			' The return value stays on the parameter after the connection closes. Example: a new
			' document with Id 0 comes back with 57, so document.Id becomes 57 and the block below
			' runs with it. A result of 0 or less skips every dependent save.
			document.Id = CInt(cmd.Parameters("@ReturnId").Value)

			If document.Id > 0 Then

				' This runs on every successful save. Its failures are logged inside
				' SaveEmailTemplateSubject and come back as False, which is not checked here.
				SaveEmailTemplateSubject(document.Id, document.EmailSubject, True)

				' Save assigned NodeTexts
				If isTaxonomySave Then
					CType(DatabaseProvider.Item, Global.GartaNia.Fundamentals.Model.Providers.Database.Taxonomy.Item).SaveList(document, entryDataId)
				End If

				' Save parts
				If isPartSave Then
					' The copy mode, logAction and the resolved userId are forwarded, so the parts
					' are attributed to the same user as the document.
					CType(DatabaseProvider.Part, Global.GartaNia.Fundamentals.Model.Providers.Database.Part).SaveList(document, entryDataId, 0, copyPartsToParentFile, logAction, True, userId)
				End If

				' Save maillist or letterlist 
				If document.DocumentMailList IsNot Nothing Then
					' The document id is stamped on the mail list before saving, so a brand-new
					' document's list points at the id just assigned.
					document.DocumentMailList.DocumentId = document.Id
					CType(DatabaseProvider.DocumentMailList, Global.GartaNia.Fundamentals.Model.Providers.Database.MailList.DocumentMailList).Save(document.DocumentMailList, entryDataId, 0)
				End If

				' Save daily mail parts and check for differences
				If isDailyMailSave Then
					SaveDailyMailParts(document, entryDataId, 0)
				End If

				'Use new methods for saving subjects for document and for saving conversation items
				If document.Subjects IsNot Nothing Then
					' The subject list is always saved when the id is positive. A Nothing list is
					' replaced by an empty list so the call always receives one.
					Model.Subject.SaveSubjectListForObject(DatabaseProvider, document.Id, Enums.TableId.Document, document.Subjects)
				Else
					Model.Subject.SaveSubjectListForObject(DatabaseProvider, document.Id, Enums.TableId.Document, New GartaNiaObjectList(Of Model.Subject))
				End If

				' Conversation items are saved with both the log-entry id and the entry-data id
				' from the main save.
				Model.ConversationV2.Conversation.SaveListForObject(DatabaseProvider, document.Id, Enums.TableId.Document, document.ConversationItems, logEntryId, entryDataId)

			End If

			' This runs even when the save returned no positive id. GetDocumentNumber falls back
			' to the in-memory number when the document cannot be loaded.
			document.Number = GetDocumentNumber(document.Id, document.Number)

			Return document.Id

		End Function

		''' <summary>
		''' Synchronises the stored daily-mail part rows with document.DailyMailParts. It compares
		''' the two lists, deletes rows that are gone and inserts new ones, then logs a text summary
		''' of the differences against the document.
		''' </summary>
		Public Overrides Sub SaveDailyMailParts(document As Model.Document, Optional entryDataId As Integer = 0, Optional logEntryId As Integer = 0)

			'save part - letter mailling list combinations
			For Each instance In document.DailyMailParts
				instance.DocumentId = document.Id
			Next

			' These are the rows as stored before this call. They are kept unchanged below, so the
			' logged differences describe this save's change.
			Dim dbParts = DatabaseProvider.DocumentMailListPart.LoadDailyMailByDocumentId(document.Id)
			Dim guiParts = document.DailyMailParts
			Dim partsToBeDeleted As New GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)
			Dim partsToBeUpdated As New GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)
			Dim partsToBeInserted As New GartaNiaObjectList(Of Model.MailList.DocumentMailListPart)

			' CompareLists fills the three buckets. Note the argument order is delete, insert,
			' update, unlike the order of the declarations above.
			Model.GartaNiaObjectList(Of Model.MailList.DocumentMailListPart).CompareLists(dbParts, guiParts, partsToBeDeleted, partsToBeInserted, partsToBeUpdated)

			If partsToBeDeleted.Count > 0 Then
				For Each part In partsToBeDeleted
					' A row is deleted by its full key: document id, mail list type, table id and
					' record id.
					DatabaseProvider.DocumentMailListPart.Delete(part.DocumentId, part.PartMailListType, part.PartTableId, part.PartRecordId)
				Next
			End If

			If partsToBeInserted.Count > 0 Then
				For Each part In partsToBeInserted
					DatabaseProvider.DocumentMailListPart.Save(part)
				Next
			End If

			' The differences are computed against the pre-write rows, not against a reload.
			Dim differences As String = Model.MailList.DocumentMailListPart.GetDifferencesFromMailParts(dbParts, document.DailyMailParts)

			' The change is logged as EditProperties on the document table and uses the entry-data
			' id supplied by Save.
			Model.MailList.DocumentMailListPart.LogDailyMailChanges(DatabaseProvider, differences, entryDataId, document.Id, Enums.TableId.Document, Model.Log.LogEntry.ActionType.EditProperties, logEntryId)

		End Sub

		''' <summary>
		''' Reloads the document to get the number the database holds. If nothing loads, for example
		''' when the id is 0, it returns the number it was given.
		''' </summary>
		Private Function GetDocumentNumber(documentId As Integer, number As String) As String

			Dim doc As Model.Document = LoadById(documentId, False, False, False, False, False, False, False)

			If doc IsNot Nothing Then
				Return doc.Number
			Else
				Return number
			End If

		End Function

		''' <summary>
		''' Returns True unless opening the connection or executing the procedure throws. Exceptions
		''' are logged and never propagate from this method.
		''' </summary>
		Public Overrides Function SaveExtension(documentId As Integer, newExtension As String, logAction As Boolean) As Boolean

			Dim success As Boolean = True

			Try
				Using con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
					Dim cmd As New SqlClient.SqlCommand("Document_SaveExtension", con)
					With cmd.Parameters
						.Add("@documentId", SqlDbType.Int).Value = documentId
						.Add("@NewExtension", SqlDbType.NVarChar, 50).Value = newExtension
						.Add("@LogAction", SqlDbType.Bit).Value = logAction
						.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
					End With
					cmd.CommandType = CommandType.StoredProcedure
					con.Open()
					cmd.ExecuteNonQuery()
					con.Close()
					con.Dispose()
				End Using
			Catch ex As Exception

				Try
					Dim message = "Error in SaveExtension:"
					' The log message records the extension attempted, or notes that it was empty.
					If (Not String.IsNullOrEmpty(newExtension)) Then
						message += vbCrLf + String.Format("newExtension: {0}", newExtension)
					Else
						message += vbCrLf + "argument newExtension is null"
					End If

					' Exceptions whose stack trace mentions DocumentProcessor go to the service
					' log with the SigningService type; all others go to the client log.
					If (Not ex Is Nothing AndAlso Not String.IsNullOrEmpty(ex.StackTrace) AndAlso ex.StackTrace.Contains("DocumentProcessor")) Then
						Model.Log.LogException.LogFromService(DatabaseProvider, message + vbCrLf + ex.ToString(), Model.Log.ExceptionType.SigningService)
					Else
						Model.Log.LogException.LogFromClient(DatabaseProvider, message + vbCrLf + ex.ToString(), True)
					End If
				Catch
					'Do nothing
				End Try

				success = False

			End Try

			Return success

		End Function

		''' <summary>
		''' Follows the same pattern as SaveExtension: one procedure call, and on failure the
		''' subject is logged, routed by stack trace, and False is returned.
		''' </summary>
		Public Function SaveEmailTemplateSubject(documentId As Integer, templateSubject As String, Optional logAction As Boolean = True) As Boolean

			Dim success As Boolean = True

			Try
				Using con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
					Dim cmd As New SqlClient.SqlCommand("Document_SaveEmailTemplateSubject", con)
					With cmd.Parameters
						.Add("@documentId", SqlDbType.Int).Value = documentId
						.Add("@EmailSubject", SqlDbType.NVarChar, 255).Value = templateSubject
						.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
					End With
					cmd.CommandType = CommandType.StoredProcedure
					con.Open()
					cmd.ExecuteNonQuery()
					con.Close()
					con.Dispose()
				End Using
			Catch ex As Exception

				Try
					Dim message = "Error in SaveEmailTemplateSubject:"
					If (Not String.IsNullOrEmpty(templateSubject)) Then
						message += vbCrLf + String.Format("EmailTemplateSubject: {0}", templateSubject)
					Else
						message += vbCrLf + "argument EmailTemplateSubject is null"
					End If

					If (Not ex Is Nothing AndAlso Not String.IsNullOrEmpty(ex.StackTrace) AndAlso ex.StackTrace.Contains("DocumentProcessor")) Then
						Model.Log.LogException.LogFromService(DatabaseProvider, message + vbCrLf + ex.ToString(), Model.Log.ExceptionType.SigningService)
					Else
						Model.Log.LogException.LogFromClient(DatabaseProvider, message + vbCrLf + ex.ToString(), True)
					End If
				Catch
					'Do nothing
				End Try

				success = False

			End Try

			Return success

		End Function

		''' <summary>
		''' Returns False on any failure, without logging it; the connection is closed either way.
		''' </summary>
		Public Overrides Function SaveStatus(documentId As Integer, newStatus As Integer, changedOnDocumentFlow As Boolean, Optional callerSource As Enums.CallerSource = Enums.CallerSource.General) As Boolean

			Dim success As Boolean = True
			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Try
				Dim cmd As New SqlClient.SqlCommand("Document_SaveStatus", con)
				With cmd.Parameters
					.Add("@documentId", SqlDbType.Int).Value = documentId
					.Add("@NewStatus", SqlDbType.Int).Value = newStatus
					' A status change made by the document flow is recorded with the fixed user id
					' -2 instead of the current user.
					If changedOnDocumentFlow Then
						.Add("@UserId", SqlDbType.Int).Value = -2
					Else
						.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
					End If
				End With
				cmd.CommandType = CommandType.StoredProcedure
				con.Open()
				cmd.ExecuteNonQuery()
			Catch
				success = False
			Finally
				con.Close()
				con.Dispose()
			End Try
			Return success
		End Function

		''' <summary>
		''' Builds a new Document for each returned row, so the last row wins. If no row comes back,
		''' the result is Nothing.
		''' </summary>
		Public Overrides Function VerifyPhraseMergeOptions(documentId As Integer, phraseMergeOptions As Model.PhraseMergeOptions) As Model.Document
			Dim doc As Model.Document = Nothing
			Dim dr As Document_VerifyPhraseMergeOptions = Nothing
			Try
				dr = New Document_VerifyPhraseMergeOptions(VerifyPhraseMergeOptions_DR(documentId, phraseMergeOptions))
				Do While dr.Read
					doc = New Model.Document(DatabaseProvider)
					FillProperties(doc, dr)
				Loop
			Finally
				' The reader was opened with CloseConnection, so closing it here also releases the
				' connection.
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return doc
		End Function

		''' <summary>
		''' Maps the verification result's columns onto a document. LastUsed is set to the current
		''' local time rather than read from the result.
		''' </summary>
		Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document_VerifyPhraseMergeOptions)

			With ObjectData

				.Id = dr.DocumentId
				.ParentId = dr.RefNodeId
				.ParentType = dr.NodeType
				.FileId = dr.FileId
				.Title = dr.Title
				.DocumentTypeId = dr.DocumentTypeId
				.Guid = dr.GUID
				.CheckOutPath = dr.CheckOutPath
				.CheckOutToId = dr.CheckOutTo
				.DocumentStoreId = dr.DocumentStoreId
				.Deleted = dr.Deleted
				.Name = dr.Name
				.Extension = dr.Extension
				.CustomData = dr.CustomData
				.Summary = dr.Summary
				.Number = dr.Number
				.Created = dr.Created
				.CreatedBy = dr.CreatedBy
				.CreatedBy_Name = dr.CreatedBy_Name
				.LastEdited = dr.LastEdited
				.LastEditedBy = dr.LastEditedBy
				.LastEditedBy_Name = dr.LastEditedBy_Name

				.LastUsed = DateTime.Now

				.Published = dr.Published
				.PublishedBy = dr.PublishedBy

				.Type = CType(dr.Type, Enums.DocumentType)

				.TemplateId = dr.TemplateId

				.Properties_LastEdited = dr.Properties_LastEdited
				.Properties_LastEditedBy = dr.Properties_LastEditedBy
				.Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name

				.Link = dr.Link
				.LinkType = CType(dr.LinkType, Enums.LinkType)

				.MailListId = dr.MailListId

			End With

		End Sub

		''' <summary>
		''' The caller receives an open reader that owns the connection and must close it. If
		''' ExecuteReader throws, the connection is closed here before rethrowing.
		''' </summary>
		Private Function VerifyPhraseMergeOptions_DR(documentId As Integer, phraseMergeOptions As Model.PhraseMergeOptions) As SqlClient.SqlDataReader
			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("Document_VerifyPhraseMergeOptions", con)
			With cmd.Parameters
				.Add("@DocumentId", SqlDbType.Int).Value = documentId
				.Add("@PhraseMergeCustomFieldId", SqlDbType.Int).Value = phraseMergeOptions.PhraseMergeCustomFieldId
				.Add("@PhraseMergePostAlias", SqlDbType.NVarChar, 100).Value = phraseMergeOptions.PhrasePostAlias
				.Add("@PhraseMergeCustomFieldValueString", SqlDbType.NVarChar, 2000).Value = phraseMergeOptions.PhraseCustomFieldValueString
			End With
			cmd.CommandType = CommandType.StoredProcedure
			con.Open()
			Try
				Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
			Catch
				con.Close()
				Throw
			End Try
		End Function

		''' <summary>
		''' Records a recently-used entry for the given user and record with the fixed list id 1.
		''' The timestamp is taken in UTC, and PDF condition checking is turned off.
		''' </summary>
		Public Overrides Sub UpdateMRU(userId As Integer, recordId As Integer)
			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("MostRecentlyUsed_Update", con)
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
			cmd.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = 1
			cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
			cmd.Parameters.Add("@LastUsed", SqlDbType.DateTime).Value = DateTime.Now.ToUniversalTime
			cmd.Parameters.Add("@CheckConditionsForPDF", SqlDbType.Bit).Value = 0
			cmd.CommandType = CommandType.StoredProcedure
			Try
				con.Open()
				cmd.ExecuteNonQuery()
			Finally
				con.Close()
			End Try
		End Sub

		''' <summary>
		''' Marks the document as viewed by the provider's current user.
		''' </summary>
		Public Overrides Sub MarkDocumentAsViewed(documentId As Integer)

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("DocumentViewedByUser_Save", con)
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
			cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
			cmd.CommandType = CommandType.StoredProcedure
			Try
				con.Open()
				cmd.ExecuteNonQuery()
			Finally
				con.Close()
			End Try

		End Sub

		''' <summary>
		''' Marks the document as viewed by an explicit user, using the same procedure as
		''' MarkDocumentAsViewed.
		''' </summary>
		Public Overrides Sub MarkDocumentAsViewedByUser(documentId As Integer, userId As Integer)

			Dim con As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlClient.SqlCommand("DocumentViewedByUser_Save", con)
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
			cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
			cmd.CommandType = CommandType.StoredProcedure
			Try
				con.Open()
				cmd.ExecuteNonQuery()
			Finally
				con.Close()
			End Try

		End Sub

		''' <summary>
		''' Returns the SearchData column of the first row, or Nothing when no row is found. The
		''' reader is closed in every case.
		''' </summary>
		Public Overrides Function GetSearchDataById(id As Integer, logAction As Boolean) As String

			Dim searchData As String = Nothing
			Dim dr As Document_GetSearchDataById = Nothing
			Try
				dr = New Document_GetSearchDataById(Document_GetSearchDataById_DR(id))
				If dr.Read Then
					searchData = dr.SearchData
				End If
			Finally
				If dr IsNot Nothing Then
					dr.Close()
				End If
			End Try
			Return searchData

		End Function

	End Class

End Namespace
