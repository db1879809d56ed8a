' Runs SQL Server stored procedures for the document provider, and maps the rows that come back
' onto Model.Document objects. Most methods open their own SqlConnection from
' DatabaseProvider.ConnectionString, run one procedure, and close the connection in a Finally
' block, so no connection is shared between calls. Reads that return rows go through a private _DR
' helper, which hands back an open SqlDataReader. That reader is wrapped in a typed reader class,
' and a FillProperties overload chosen by that reader type copies its columns onto the model.
' Scalar answers come back through ReturnValue parameters, which are read after the connection has
' closed. The acting user comes from DatabaseProvider.UserId.
Imports Gartania.StringHelperFunctions
Imports System.IO
Imports System.IO.Compression
Imports System.Web.HttpUtility
Imports Microsoft.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Security
Imports System.Threading


Namespace Model.Providers.Database
Partial Public Class Document : Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region " GetPreviewPathList "

	''' <summary>
	''' Returns the first column of the first row from Document_GetPreviewPathList as a string. If
	''' the open or the query throws, the exception propagates and the connection is still closed.
	''' </summary>
	Public Overrides Function GetPreviewPathList(ByVal documentId As Integer) As String
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_GetPreviewPathList", connection)
		command.Parameters.Add("@DocumentId", SqlDbType.NVarChar, 255).Value = documentId
		command.CommandType = CommandType.StoredProcedure

		Dim result As String
		Try
			connection.Open()

			' A NULL first column or no row comes back as an empty string.
			result = System.Convert.ToString(command.ExecuteScalar())
		Finally
			connection.Close()
		End Try

		' result is only reached on success, because any exception in the Try leaves the function
		' before this line.
		Return result
	End Function

#End Region

#Region " SyncCheckInOut "

	Public Overrides Sub DeleteAllVersions(ByVal documentId As Integer, ByVal actionType As Enums.ActionType, ByVal keepDocumentCheckedOut As Boolean, ByVal encryptContractId As Integer, ByVal oldKey As String, ByVal newKey As String, ByVal homeDirectoryPath As String)
		Throw New NotImplementedException
	End Sub

#End Region

#Region " ChangeStatus "

	Public Overrides Function ChangeStatus(ByVal documentIds As String, ByVal newStatusId As Integer, ByVal changedOnDocumentFlow As Boolean, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As GartaNiaDictionary(Of Integer, String)
		Throw New NotImplementedException()
	End Function

#End Region

#Region " ChangeDocumentType "

	Public Overrides Function ChangeDocumentType(ByVal documentIds As String, ByVal newDocumentTypeId As Integer, ByVal Optional callerSource As Enums.CallerSource = Enums.CallerSource.General) As GartaNiaDictionary(Of Integer, String)
		Throw New NotImplementedException
	End Function

#End Region

#Region " CreateLetterMaergeDocumentFromTemplate "

	Public Overrides Function CreateLetterMergeDocumentFromTemplate(ByVal letterMailingListId As Integer, ByVal gartaNiaDocumentId As Integer, ByVal uploadDocumentPath As String, ByVal document As GartaNia.Fundamentals.Model.Document, ByVal actionType As Enums.ActionType, ByVal cultureName As String, ByVal comment As String, ByVal key As String) As Model.Document
		Throw New NotImplementedException("CreateLetterMaergeDocumentFromTemplate is not implemented in DatabaseProvider")
	End Function

#End Region

#Region " ShowActiveVersionForPictures "

	Public Overrides Function ShowActiveVersionForPictures(ByVal documentIds As String) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of String))
		Throw New NotImplementedException("ShowActiveVersionForPictures is not implemented in DatabaseProvider")
	End Function

#End Region

#Region " LoadLetterMergeSource "

	''' <summary>
	''' Reads at most one row. When the procedure returns no rows, ObjectData is never assigned and
	''' the function returns Nothing, so callers must handle a missing document.
	''' </summary>
	Public Overrides Function LoadLetterMergeSource(ByVal documentId As Integer) As Model.Document
		Dim ObjectData As GartaNia.Fundamentals.Model.Document
		Dim dr As Document_LoadLetterMergeSource
		Try
			' If the helper throws, dr stays Nothing, and the guarded Close in Finally skips it
			' instead of raising a second error.
			dr = New Document_LoadLetterMergeSource(Document_LoadLetterMergeSource_DR(documentId))
			If dr.Read Then
				ObjectData = New Model.Document(Provider)
				FillProperties(ObjectData, dr)
			End If
		Finally
			' The reader was opened with CommandBehavior.CloseConnection, so closing it here also
			' closes the connection that the helper opened.
			If dr IsNot Nothing Then dr.Close()
		End Try

		Return ObjectData
	End Function

	''' <summary>
	''' Picked over the other overload by the typed reader it receives. It copies the merge-source
	''' columns one for one, and casts the integer NodeType, Type and LinkType columns onto their
	''' enums.
	''' </summary>
	Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document_LoadLetterMergeSource)
		With ObjectData
			.Id = dr.DocumentId
			.ParentId = dr.RefNodeId
			.ParentType = CType(dr.NodeType, Enums.NodeType)
			.FileId = dr.FileId
			.Title = dr.Title
			.DocumentTypeId = dr.DocumentTypeId
			.CheckOutPath = dr.CheckOutPath
			.CheckOutToId = dr.CheckOutTo
			.DocumentStoreId = dr.DocumentStoreId
			.Deleted = dr.Deleted
			.Name = dr.Name
			.Extension = dr.Extension
			.CustomData = dr.CustomData
			.Type = CType(dr.Type, Global.GartaNia.Fundamentals.Enums.DocumentType)
			.TemplateId = dr.TemplateId
			.Number = dr.Number
			.Status = dr.Status
			.Properties_LastEdited = dr.Properties_LastEdited
			.Properties_LastEditedBy = dr.Properties_LastEditedBy
			.Link = dr.Link
			.LinkType = CType(dr.LinkType, Global.GartaNia.Fundamentals.Enums.LinkType)
			.LastEdited = dr.LastEdited
			.LastEditedBy = dr.LastEditedBy
			.LetterMailingListId = dr.LetterMailingListId
		End With
	End Sub

	Private Function Document_LoadLetterMergeSource_DR(ByVal documentId As Integer) As SqlDataReader
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_LoadMergeSource", connection)
		command.Parameters.Add("@ParentId", SqlDbType.Int).Value = documentId
		command.CommandType = CommandType.StoredProcedure

		connection.Open()
		Try
			Return command.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			connection.Close()
			Throw
		End Try
	End Function

#End Region

#Region " UpdateLetterMergeSource "

	Public Overrides Function UpdateLetterMergeSource(ByVal documentId As Integer) As String
		Throw New NotImplementedException("UpdateLetterMergeSource is not implemented in DatabaseProvider")
	End Function

#End Region

#Region " CheckInParameters "

	''' <summary>
	''' Writes one check-in through Document_CheckInParameters. Version fields come from
	''' checkInParameters.DocumentVersion, document-level edit and publish fields come from
	''' checkInParameters itself, and the procedure's return value becomes the new version id.
	''' </summary>
	Public Overrides Function CheckIn(ByVal checkInParameters As GartaNia.Fundamentals.Model.DocumentProcess.CheckInParameters) As Integer
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_CheckInParameters", connection)

		command.Parameters.Add("@DocumentVersionRefDocumentId", SqlDbType.Int).Value = checkInParameters.DocumentId
		command.Parameters.Add("@DocumentVersionActive", SqlDbType.Bit).Value = checkInParameters.DocumentVersion.Active
		' The version path and the PDF, PDF/A and thumbnail paths below all pass through
		' RemoveTrailingZero before they are sent.
		command.Parameters.Add("@DocumentVersionPath", SqlDbType.NVarChar, 255).Value = Global.GartaNia.Fundamentals.Functions.String.RemoveTrailingZero(checkInParameters.DocumentVersion.Path)
		command.Parameters.Add("@DocumentVersionDescription", SqlDbType.NText).Value = checkInParameters.DocumentVersion.Description
		command.Parameters.Add("@DocumentVersionDocumentStoreId", SqlDbType.Int).Value = checkInParameters.DocumentVersion.DocumentStoreId
		command.Parameters.Add("@DocumentVersionCreated", SqlDbType.DateTime).Value = checkInParameters.DocumentVersion.Created
		command.Parameters.Add("@DocumentVersionCreatedBy", SqlDbType.Int).Value = checkInParameters.DocumentVersion.CreatedById
		' Runs a separate user lookup before this command's connection is opened, so the creator's
		' user name is sent next to the creator's id.
		command.Parameters.Add("@DocumentVersionCreatedBy_Name", SqlDbType.NVarChar, 50).Value = DatabaseProvider.User.LoadById(checkInParameters.DocumentVersion.CreatedById, False, False).UserName
		command.Parameters.Add("@DocumentVersionFileSize", SqlDbType.BigInt).Value = checkInParameters.DocumentVersion.FileSize
		' The encrypt-contract id is always sent as 0 from this method, whatever the parameters
		' object holds.
		command.Parameters.Add("@DocumentVersionEncryptContractId", SqlDbType.Int).Value = 0
		command.Parameters.Add("@DocumentVersionImageSize", SqlDbType.NVarChar, 50).Value = checkInParameters.DocumentVersion.ImageSize
		command.Parameters.Add("@DocumentLastEdited", SqlDbType.DateTime).Value = checkInParameters.LastEdited
		command.Parameters.Add("@DocumentLastEditedBy", SqlDbType.Int).Value = checkInParameters.LastEditedBy
		command.Parameters.Add("@DocumentPublished", SqlDbType.DateTime).Value = checkInParameters.Published
		command.Parameters.Add("@DocumentPublishedBy", SqlDbType.Int).Value = checkInParameters.PublishedBy
		command.Parameters.Add("@ActionType", SqlDbType.Int).Value = checkInParameters.ActionType
		command.Parameters.Add("@LogActionType", SqlDbType.Int).Value = checkInParameters.LogActionId
		' True only for a version numbered 0.0. For example, MajorVersion 0 and MinorVersion 0
		' give True, while 1.0 or 0.3 give False.
		command.Parameters.Add("@UpdateOffline", SqlDbType.Bit).Value = checkInParameters.DocumentVersion IsNot Nothing AndAlso checkInParameters.DocumentVersion.MinorVersion = 0 AndAlso checkInParameters.DocumentVersion.MajorVersion = 0
		command.Parameters.Add("@DocumentVersionMajorVersionFrom", SqlDbType.Int).Value = checkInParameters.DocumentVersion.MajorVersion
		command.Parameters.Add("@DocumentVersionMinorVersionFrom", SqlDbType.Int).Value = checkInParameters.DocumentVersion.MinorVersion
		command.Parameters.Add("@DocumentVersionPathToPdf", SqlDbType.NVarChar, 255).Value = Global.GartaNia.Fundamentals.Functions.String.RemoveTrailingZero(checkInParameters.DocumentVersion.PathToPdf)
		command.Parameters.Add("@DocumentVersionPathToPdfA", SqlDbType.NVarChar, 255).Value = Global.GartaNia.Fundamentals.Functions.String.RemoveTrailingZero(checkInParameters.DocumentVersion.PathToPdfA)
		command.Parameters.Add("@ActionId", SqlDbType.Int).Value = CInt(checkInParameters.DocumentVersion.ActionId)
		command.Parameters.Add("@BaseId", SqlDbType.NVarChar, 255).Value = checkInParameters.DocumentVersion.BaseId
		' The thumbnail path is taken from checkInParameters itself, not from DocumentVersion like
		' the other paths.
		command.Parameters.Add("@DocumentVersionPathToThumbnail", SqlDbType.NVarChar, 255).Value = Global.GartaNia.Fundamentals.Functions.String.RemoveTrailingZero(checkInParameters.PathToThumbnail)

		command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
		command.CommandType = CommandType.StoredProcedure

		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		' ADO.NET fills ReturnValue parameters once ExecuteNonQuery completes, so the value is
		' still readable after Close. It is stored back on the version object as well as returned.
		checkInParameters.DocumentVersion.Id = CInt(command.Parameters("@ReturnId").Value)
		Return checkInParameters.DocumentVersion.Id
	End Function

#End Region

#Region " Implement MSOP properties "

	Public Overrides Function ImplementMSOPproperties(ByVal documentId As Integer, ByVal actionType As GartaNia.Fundamentals.Enums.ActionType, ByVal comment As String) As String
		Throw New NotImplementedException("ImplementMSOPproperties is not implemented in DatabaseProvider")
	End Function

	Public Overrides Function ImplementMSOPpropertiesMultiple(ByVal documentIds As String, ByVal actionType As GartaNia.Fundamentals.Enums.ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
		Throw New NotImplementedException("ImplementMSOPpropertiesMultiple is not implemented in DatabaseProvider")
	End Function

	Public Overrides Function ImplementMSOPpropertiesFromFile(ByVal documentId As Integer, ByVal projectProfleId As Integer, ByVal actionType As GartaNia.Fundamentals.Enums.ActionType, ByVal comment As String) As String
		Throw New NotImplementedException("ImplementMSOPpropertiesFromFile is not implemented in DatabaseProvider")
	End Function

	Public Overrides Function ImplementMSOPpropertiesFromFileMultiple(ByVal documentIds As String, ByVal projectProfleId As Integer, ByVal actionType As GartaNia.Fundamentals.Enums.ActionType, ByVal comment As String) As GartaNiaDictionary(Of Integer, String)
		Throw New NotImplementedException("ImplementMSOPpropertiesFromFileMultiple is not implemented in DatabaseProvider")
	End Function

#End Region

#Region " ReExtract "

	''' <summary>
	''' Sends an extension id and a start date to Document_ReExtract and reads nothing back; the
	''' work happens in the procedure.
	''' </summary>
	Public Overrides Sub ReExtract(ByVal extension As Integer, ByVal dateFrom As Date)
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_ReExtract", connection)

		command.Parameters.Add("@extensionId", SqlDbType.Int).Value = extension
		command.Parameters.Add("@dateFrom", SqlDbType.DateTime).Value = dateFrom
		command.CommandType = CommandType.StoredProcedure

		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " ReExtractById "

	''' <summary>
	''' Single-document form of ReExtract: only the document id is sent, and nothing is read back.
	''' </summary>
	Public Overrides Sub ReExtractById(ByVal documentId As Integer)
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_ReExtractById", connection)

		command.Parameters.Add("@documentId", SqlDbType.Int).Value = documentId
		command.CommandType = CommandType.StoredProcedure

		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " CheckNameUsingCreationPath "

	''' <summary>
	''' Asks Document_CheckNameUsingCreationPath about a candidate name and extension under a parent
	''' and creation path. The procedure's integer return value is converted to Boolean, so 0 gives
	''' False and any non-zero value gives True.
	''' </summary>
	Public Overrides Function CheckNameUsingCreationPath(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType, ByVal candidateName As String, ByVal extension As String, ByVal creationPath As String) As Boolean
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_CheckNameUsingCreationPath", connection)

		' Parameters are built inside the Try, so the Finally also runs if building them fails;
		' SqlConnection.Close on a connection that never opened does nothing.
		Try
			command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
			command.Parameters.Add("@ParentType", SqlDbType.Int).Value = CType(parentType, Integer)
			command.Parameters.Add("@CandidateName", SqlDbType.NVarChar, 255).Value = candidateName
			command.Parameters.Add("@extension", SqlDbType.NVarChar, 255).Value = extension
			command.Parameters.Add("@CreationPath", SqlDbType.NVarChar, 1000).Value = creationPath
			command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		Return CType(command.Parameters("@ReturnResult").Value, Boolean)
	End Function

#End Region

#Region " CheckPictureFoldersInCreationPath "

	''' <summary>
	''' Same pattern as CheckNameUsingCreationPath, with only the parent and creation path sent. The
	''' integer return value is read as Boolean, so 0 is False and any other value is True.
	''' </summary>
	Public Overrides Function CheckPictureFoldersInCreationPath(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType, ByVal creationPath As String) As Boolean
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_CheckPictureFoldersInCreationPath", connection)

		Try
			command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
			command.Parameters.Add("@ParentType", SqlDbType.Int).Value = CType(parentType, Integer)
			command.Parameters.Add("@CreationPath", SqlDbType.NVarChar, 1000).Value = creationPath
			command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		Return CType(command.Parameters("@ReturnResult").Value, Boolean)
	End Function

#End Region

#Region " LoadExcelReferences "

	''' <summary>
	''' Sends a document's full set of referenced ids to DocumentReference_UpdateReferences as one
	''' comma-separated string.
	''' </summary>
	Public Overrides Sub UpdateExcelReferences(ByVal documentId As Integer, ByVal referencedIds As GartaNiaObjectList(Of Integer))
		' A Nothing list is treated as empty, so the procedure still runs and receives an empty
		' string rather than NULL.
		If referencedIds Is Nothing Then
			referencedIds = New GartaNiaObjectList(Of Integer)
		End If
		' For example, ids 12, 7 and 30 become "12,7,30", while an empty list gives "". Order and
		' duplicates are kept as they are in the list.
		Dim referencedIdsString As String = String.Join(",", referencedIds.Select(Function(o As Integer) CStr(o)).ToArray())

		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("DocumentReference_UpdateReferences", connection)
		Try
			command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
			' No size is given, so SqlClient sizes the NVarChar parameter from the joined string.
			command.Parameters.Add("@ReferencedIds", SqlDbType.NVarChar).Value = referencedIdsString
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

	''' <summary>
	''' Builds one Model.Document per row returned by Document_LoadExcelReferences. No rows give an
	''' empty list, never Nothing.
	''' </summary>
	Public Overrides Function LoadExcelReferences(ByVal documentId As Integer) As GartaNiaObjectList(Of Model.Document)
		Dim referencedDocuments As New GartaNiaObjectList(Of Model.Document)
		Dim dr As Document_LoadExcelReferences
		Dim referencedDocument As GartaNia.Fundamentals.Model.Document
		Try
			' If the reader cannot be created, dr stays Nothing and the Finally skips Close;
			' otherwise closing the reader also closes its connection.
			dr = New Document_LoadExcelReferences(Document_LoadExcelReferences_DR(documentId))
			Do While dr.Read
				referencedDocument = New Model.Document(Provider)
				FillProperties(referencedDocument, dr)
				referencedDocuments.Add(referencedDocument)
			Loop
		Finally
			If dr IsNot Nothing Then dr.Close()
		End Try
		Return referencedDocuments
	End Function

	Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document_LoadExcelReferences)
		With ObjectData
			.Id = dr.ToDocumentId
			.ParentId = dr.RefNodeId
			.ParentType = CType(dr.NodeType, Enums.NodeType)
			.FileId = dr.FileId
			.Title = dr.Title
			.DocumentTypeId = dr.DocumentTypeId
			.CheckOutPath = dr.CheckOutPath
			.CheckOutToId = dr.CheckOutTo
			.DocumentStoreId = dr.DocumentStoreId
			' Either flag marks the document deleted. For example, Deleted False and
			' CompletelyDeleted True still give Deleted True.
			.Deleted = dr.Deleted Or dr.CompletelyDeleted
			.CanViewDocument = dr.CanViewDocument
			.Name = dr.Name
			.Extension = dr.Extension
			.Type = CType(dr.Type, Global.GartaNia.Fundamentals.Enums.DocumentType)
			.TemplateId = dr.TemplateId
			.Number = dr.Number
			.Status = dr.Status
			.Properties_LastEdited = dr.Properties_LastEdited
			.Properties_LastEditedBy = dr.Properties_LastEditedBy
			.Link = dr.Link
			.LinkType = CType(dr.LinkType, Global.GartaNia.Fundamentals.Enums.LinkType)
			.LetterMailingListId = dr.LetterMailingListId
			.Extension = dr.Extension
			.Created = dr.Created
			.CreatedBy = dr.CreatedBy
			.CreatedBy_Name = dr.CreatedBy_Name
			' Display names cost one UserInformation.LoadById call each for the creator and the
			' last editor, so every row adds two user lookups while the reader is still open.
			.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
			.LastEdited = dr.LastEdited
			.LastEditedBy = dr.LastEditedBy
			.LastEditedBy_Name = dr.LastEditedBy_Name
			.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName

			' A version is attached only when the row has a positive DocumentVersionId. Otherwise
			' LatestVersion is left as the new document set it.
			If dr.DocumentVersionId > 0 Then
				.LatestVersion = New Model.DocumentVersion(DatabaseProvider)
				With .LatestVersion
					.Id = dr.DocumentVersionId
					' The version's store id comes from the separate vDocumentStoreId column, not
					' from the document's DocumentStoreId.
					.DocumentStoreId = dr.vDocumentStoreId
					.DocumentId = dr.RefDocumentId
					.MajorVersion = dr.MajorVersion
					.MinorVersion = dr.MinorVersion
					.Active = dr.Active
					.ActiveDraft = dr.ActiveDraft
					.Path = dr.Path
					.Description = dr.VersionDescription
					.FileSize = dr.FileSize
				End With
			End If
		End With
	End Sub

	''' <summary>
	''' Same connection-ownership pattern as the merge-source helper. The current
	''' DatabaseProvider.UserId is sent with the document id.
	''' </summary>
	Private Function Document_LoadExcelReferences_DR(ByVal documentId As Integer) As SqlDataReader
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_LoadExcelReferences", connection)

		With command.Parameters
			.Add("@DocumentId", SqlDbType.Int).Value = documentId
			.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		End With

		command.CommandType = CommandType.StoredProcedure
		connection.Open()
		Try
			Return command.ExecuteReader(CommandBehavior.CloseConnection)
		Catch
			connection.Close()
			Throw
		End Try
	End Function

#End Region

#Region " GetDocumentCountOfParent "

	''' <summary>
	''' Returns the integer return value of Document_CountByParent for a parent id and node type. No
	''' user id is sent, unlike GetDocumentCountByParent.
	''' </summary>
	Public Overrides Function GetDocumentCountOfParent(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As Integer
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_CountByParent", connection)

		Try
			command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
			command.Parameters.Add("@parentNodeType", SqlDbType.Int).Value = CType(parentType, Integer)
			command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		Return CType(command.Parameters("@ReturnResult").Value, Integer)
	End Function

#End Region

#Region " GetDocumentCountByParent "

	''' <summary>
	''' Same as GetDocumentCountOfParent but calls Document_GetDocumentCountByParent, and also sends
	''' the current user's id.
	''' </summary>
	Public Overrides Function GetDocumentCountByParent(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As Integer
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_GetDocumentCountByParent", connection)

		Try
			command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
			command.Parameters.Add("@parentNodeType", SqlDbType.Int).Value = CType(parentType, Integer)
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
			command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		Return CType(command.Parameters("@ReturnResult").Value, Integer)
	End Function

#End Region

#Region " GetDocumentCountByParentIds "

	''' <summary>
	''' parentIds is passed through unparsed as an unsized NVarChar, so its format is whatever
	''' Document_GetDocumentCountByParentIds expects. The count comes back as the return value.
	''' </summary>
	Public Overrides Function GetDocumentCountByParentIds(ByVal parentIds As String, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As Integer
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_GetDocumentCountByParentIds", connection)

		Try
			command.Parameters.Add("@parentIds", SqlDbType.NVarChar).Value = parentIds
			command.Parameters.Add("@parentNodeType", SqlDbType.Int).Value = CType(parentType, Integer)
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
			command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
			command.CommandType = CommandType.StoredProcedure

			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try

		Return CType(command.Parameters("@ReturnResult").Value, Integer)
    End Function

#End Region

#Region " Create document created in offline "
    Public Overrides Function CreateDocumentCreatedInOffline(document As Model.Document, uploadFileName As String, cultureName As String, createType As Enums.CreateDocumentType, comment As String) As Model.Document

    End Function
#End Region

#Region " ChangeDocumentType "

	Public Overrides Sub ChangeDocumentType(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal documentId As Integer, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General)
		ChangeDocumentTypInternal(currentTypeId, newTypeId, documentId, "", 0)
	End Sub

	Public Sub ChangeDocumentTypInternal(ByVal currentTypeId As Integer, ByVal newTypeId As Integer, ByVal documentId As Integer, ByVal applicationName As String, ByVal sourceId As Integer)
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_ChangeDocumentType", connection)

		command.Parameters.Add("@CurrentTypeId", SqlDbType.Int).Value = currentTypeId
		command.Parameters.Add("@NewTypeId", SqlDbType.Int).Value = newTypeId
		command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
		command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
		command.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
		' An empty or Nothing application name leaves the parameter off entirely rather than
		' sending an empty string.
		If Not String.IsNullOrEmpty(applicationName) Then
			command.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = applicationName
		End If
		' Only positive source ids are sent; 0 or a negative value omits @SourceId.
		If sourceId > 0 Then
			command.Parameters.Add("@SourceId", SqlDbType.Int).Value = sourceId
		End If
		command.CommandType = CommandType.StoredProcedure

		Try
			connection.Open()

			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " ChangeUseAsSource "

	''' <summary>
	''' Sends the document id and the Boolean flag to Document_ChangeUseAsSource; nothing is read
	''' back.
	''' </summary>
	Public Overrides Sub Change_UseAsSource(ByVal documentId As Integer, ByVal useAsSource As Boolean)
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_ChangeUseAsSource", connection)

		command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
		command.Parameters.Add("@UseAsSource", SqlDbType.Int).Value = useAsSource
		command.CommandType = CommandType.StoredProcedure

		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " Lock "

	''' <summary>
	''' Rewrites userId before the call: -1 becomes the current DatabaseProvider.UserId and -7
	''' becomes -2. When changedOnDocumentFlow is True, -2 is sent no matter what userId became. For
	''' example, userId 15 with the flow flag False sends 15, and the same call with the flag True
	''' sends -2.
	''' </summary>
	Public Overrides Sub Lock(ByVal documentId As Integer, ByVal changedOnDocumentFlow As Boolean, ByVal userId As Integer)
		If userId = -1 Then
			userId = DatabaseProvider.UserId
		End If
		If userId = -7 Then
			userId = -2
		End If

		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_Lock", connection)

		command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
		If changedOnDocumentFlow Then
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = -2
		Else
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
		End If

		' This path always reports that the lock was not made by a file.
		command.Parameters.Add("@LockedByFile", SqlDbType.Bit).Value = False
		command.CommandType = CommandType.StoredProcedure
		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " Unlock "

	''' <summary>
	''' Applies the same -1 and -7 rewrites as Lock but has no flow override, so userId -7 sends -2
	''' and userId 15 sends 15.
	''' </summary>
	Public Overrides Sub Unlock(ByVal documentId As Integer, ByVal userId As Integer)
		If userId = -1 Then
			userId = DatabaseProvider.UserId
		End If
		If userId = -7 Then
			userId = -2
		End If

		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_Unlock", connection)

		command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
		command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
		' Always reports that the unlock was not made by a file.
		command.Parameters.Add("@UnlockedByFile", SqlDbType.Bit).Value = False
		command.CommandType = CommandType.StoredProcedure
		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
	End Sub

#End Region

#Region " LockMultiple "

	''' <summary>
	''' Locks every id in documentIds with one procedure call. The user id is -2 for a flow change
	''' and the current DatabaseProvider.UserId otherwise; there is no per-call user argument, so
	''' Lock's -1 and -7 rewrites do not apply.
	''' </summary>
	Public Overrides Function LockMultiple(ByVal documentIds As String, ByVal changedOnDocumentFlow As Boolean) As GartaNiaDictionary(Of Integer, String)
		Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
		Dim command As New SqlCommand("Document_LockMultiple", connection)
		command.CommandTimeout = 600 '10 minutes
		' The id list is sent unparsed as an unsized NVarChar; the procedure decides how to split
		' it.
		command.Parameters.Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
		If changedOnDocumentFlow Then
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = -2
		Else
			command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
		End If
		command.CommandType = CommandType.StoredProcedure
		Try
			connection.Open()
			command.ExecuteNonQuery()
		Finally
			connection.Close()
		End Try
		' No per-document result is read back, so the dictionary comes back empty.
		Return New GartaNiaDictionary(Of Integer, String)
	End Function

#End Region

End Class
End Namespace
