' Backs the document provider with SQL Server stored procedures: each public override opens a
' fresh SqlConnection from the provider's connection string, runs one procedure, and closes the
' connection in a Finally block, so no connection outlives a call. Many calls also pass
' DatabaseProvider.UserId, letting the procedure decide per user what is changed or returned. The
' list loaders share one pattern: a private *_DR function opens a reader with
' CommandBehavior.CloseConnection, a typed wrapper reads its columns, and the FillProperties
' overload matching that wrapper copies each row onto a new Model.Document. Two write methods log
' a context message before rethrowing.
Imports Microsoft.Data.SqlClient
Imports System.IO
Imports System.Drawing
Imports System.Linq
Imports GartaNia.Fundamentals.Model.Document_Extensions

Namespace Model.Providers.Database
Partial Public Class Document
  Inherits Model.Providers.Document

#Region "Methods"

  ''' <summary>
  ''' documentIds travels as one NVarChar with no size, so its format is whatever
  ''' Document_UnlockMultiple parses; the current user's id goes with it. Nothing is read back, so
  ''' the caller learns of failure only through an exception.
  ''' </summary>
  Public Overrides Function UnlockMultiple(documentIds As String) As GartaNiaDictionary(Of Integer, String)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_UnlockMultiple", cn)
    ' SqlCommand waits 30 seconds by default; here the call may run up to 600 seconds before a
    ' timeout exception, as one call can cover many documents.
    cm.CommandTimeout = 600

    cm.Parameters.Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
    ' No per-document result is read back, so the dictionary comes back empty.
    Return New GartaNiaDictionary(Of Integer, String)
  End Function

  Public Overrides Function LoadThumbnailsAndPreviews(documentId As Integer) As GartaNiaDictionary(Of String, Byte())
  End Function

  Public Overrides Function LoadThumbnails(documentId As Integer) As GartaNiaDictionary(Of String, Byte())
  End Function

  Public Overrides Function LoadPreviews(documentId As Integer) As GartaNiaDictionary(Of String, Byte())
  End Function

  ''' <summary>
  ''' Returns every DocumentId row the procedure yields for the file, in reader order; no rows gives
  ''' an empty list, not Nothing.
  ''' </summary>
  Public Overrides Function LoadIdByFileId(fileId As Integer) As GartaNiaObjectList(Of Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_LoadIdByFileId", cn)

    cm.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
    cm.CommandType = CommandType.StoredProcedure

    Dim ids As New GartaNiaObjectList(Of Integer)
    Dim dr As SqlDataReader

    Try
      cn.Open()
      ' CloseConnection ties the connection to the reader, and the Finally below closes the
      ' connection directly, which also ends the reader.
      dr = cm.ExecuteReader(CommandBehavior.CloseConnection)
      While dr.Read()
        ' The value goes through ToString before CInt, so a NULL DocumentId becomes an empty
        ' string and CInt throws InvalidCastException out of the loop.
        ids.Add(CInt(dr("DocumentId").ToString()))
      End While
    Finally
      ' The State check means the Finally only closes a connection that actually opened; if Open
      ' itself failed there is nothing to close.
      If Not cn Is Nothing Then
        If cn.State = ConnectionState.Open Then
          cn.Close()
        End If
      End If
    End Try

    Return ids
  End Function

  ''' <summary>
  ''' Only the document id is sent; unlike most calls here, no user id goes to the procedure.
  ''' </summary>
  Public Overrides Sub AddToNeededToConvertVideo(documentId As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)

    Dim store As New SqlCommand("Document_AddToNeededToConvertVideo", cn)

    store.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
    store.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      store.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  Public Overrides Sub CreateThumbnailFromUploadedFile(documentId As Integer, uploadFileName As String, pageNumber As Integer)
    Throw New NotImplementedException
  End Sub

  ''' <summary>
  ''' Stores both image paths for one page of a document. Parameters are added inside the Try, so
  ''' even a failure while building the command reaches the logging Catch.
  ''' </summary>
  Public Overrides Sub SaveUploadedByUserPreviewThumbnail(documentId As Integer, pathToPreview As String, pathToThumbnail As String, pageNumber As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_SaveUploadedByUserPreviewThumbnail", cn)

    Try
      cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      ' Size caps both paths at 255 characters for the NVarChar parameters.
      cm.Parameters.Add("@PathToPreview", SqlDbType.NVarChar, 255).Value = pathToPreview
      cm.Parameters.Add("@PathToThumbnail", SqlDbType.NVarChar, 255).Value = pathToThumbnail
      cm.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()
    Catch ex As Exception
      ' The message records document id and page, then one line per path, so the log shows which
      ' values were in play when the procedure failed.
      Dim message As String = String.Empty
      message = String.Format("SaveUploadedByUserPreviewThumbnail: documentId - {0}, pageNumber - {1}", documentId.ToString(), pageNumber.ToString())

      ' IsNullOrEmpty means an empty path is also reported as "is null".
      If Not String.IsNullOrEmpty(pathToPreview) Then
        message &= vbCrLf & String.Format("pathToPreview: {0}", pathToPreview)
      Else
        message &= vbCrLf & "pathToPreview is null"
      End If

      If Not String.IsNullOrEmpty(pathToThumbnail) Then
        message &= vbCrLf & String.Format("pathToThumbnail: {0}", pathToThumbnail)
      Else
        message &= vbCrLf & "pathToThumbnail is null"
      End If

      Dim exeption As New Exception(message, ex)
      ' Logs the message plus the full exception text as a Server-type exception before control
      ' leaves the method.
      GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, message & vbCrLf & ex.ToString, GartaNia.Fundamentals.Model.Log.ExceptionType.Server)

      ' A bare Throw rethrows the original exception with its stack trace intact, so callers see
      ' the SQL error, not a wrapper.
      Throw
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' ExecuteScalar yields the first column of the first row. No row gives Nothing, a NULL gives
  ''' DBNull, and a non-string value fails TryCast; each of these ends as String.Empty, so callers
  ''' test for an empty string rather than Nothing.
  ''' </summary>
  Public Overrides Function GetUploadedByUserThumbnailPath(documentId As Integer) As String
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_GetUploadedByUserThumbnailPath", cn)

    cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()

      Dim result As String = TryCast(cm.ExecuteScalar(), String)

      If result Is Nothing Then
        result = String.Empty
      End If

      Return result
    Finally
      cn.Close()
    End Try
  End Function

  ''' <summary>
  ''' Marks one page's thumbnail as the document's default; failures are logged with document id and
  ''' page and rethrown, the same way as the save method above.
  ''' </summary>
  Public Overrides Sub MakeThumbnailDefault(documentId As Integer, pageNumber As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_MakeThumbnailDefault", cn)

    Try
      cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      cm.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()
    Catch ex As Exception
      Dim message As String = String.Empty
      message = String.Format("MakeThumbnailDefault: documentId - {0}, pageNumber - {1}", documentId.ToString(), pageNumber.ToString())

      Dim exeption As New Exception(message, ex)
      GartaNia.Fundamentals.Model.Log.LogException.LogFromService(DatabaseProvider, message & vbCrLf & ex.ToString, GartaNia.Fundamentals.Model.Log.ExceptionType.Server)

      Throw
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Scoped to the current provider user, so it affects only that user's daily mail entry for the
  ''' document.
  ''' </summary>
  Public Overrides Sub RemoveFromDailyMail(documentId As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_RemoveFromDailyMail", cn)
    cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' CInt(Nothing) is 0, so a procedure that returns no row gives a count of 0; a NULL scalar
  ''' arrives as DBNull and CInt throws InvalidCastException.
  ''' </summary>
  Public Overrides Function GetDailyMailDocumentsCount() As Integer
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_GetDailyMailDocumentsCount", cn)
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      Dim count As Integer = CInt(cm.ExecuteScalar())
      Return count
    Finally
      cn.Close()
    End Try
  End Function

  ''' <summary>
  ''' Unlike its neighbours, this check takes the user id as an argument instead of the provider's
  ''' current user, so it can test any user's access.
  ''' </summary>
  Public Overrides Function CanViewDailyMailDocument(documentId As Integer, userId As Integer) As Boolean
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_CanViewDailyMailDocument", cn)
    With cm.Parameters
      .Add("@DocumentId", SqlDbType.Int).Value = documentId
      .Add("@UserId", SqlDbType.Int).Value = userId
      ' The answer comes from the procedure's RETURN value; with ReturnValue direction the
      ' parameter name is only a local key and is not sent to the server.
      .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
    End With
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try

    ' Return values are filled once ExecuteNonQuery completes, so reading after the connection
    ' closes is fine. CBool maps 0 to False and any nonzero value to True, e.g. RETURN 1 gives
    ' True.
    Return CBool(cm.Parameters("@ReturnId").Value)
  End Function

  ''' <summary>
  ''' The Bit parameter sends True as 1 and False as 0, together with the current user's id.
  ''' </summary>
  Public Overrides Sub EditConfidential(documentId As Integer, newValue As Boolean)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_EditConfidential", cn)
    cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
    cm.Parameters.Add("@Confidential", SqlDbType.Bit).Value = newValue
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Builds one Model.Document per row returned for the identity string; the wrapper's type picks
  ''' the matching FillProperties overload. No rows gives an empty list.
  ''' </summary>
  Public Overrides Function LoadByIdentity(identity As String) As GartaNiaObjectList(Of Model.Document)
    Dim list As New GartaNiaObjectList(Of Model.Document)
    Dim dr As Document_LoadDocumentByIdentity

    Try
      dr = New Document_LoadDocumentByIdentity(LoadDocumentByIdentity_DR(identity))
      While dr.Read()
        Dim temp As New Model.Document(DatabaseProvider)
        Me.FillProperties(temp, dr)
        list.Add(temp)
      End While
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return list
  End Function

  ''' <summary>
  ''' Fills the fullest set of fields of the loaders here, including checkout, audit and version
  ''' data.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document_LoadDocumentByIdentity)
    ObjectData.Id = dr.DocumentId
    ObjectData.ParentId = dr.RefNodeId
    ' CType to an enum does no range check, so an unknown stored number is kept as an unnamed enum
    ' value instead of failing.
    ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
    ObjectData.FileId = dr.FileId
    ObjectData.FileStatus = dr.FileStatus
    ObjectData.Title = dr.Title
    ObjectData.DocumentTypeId = dr.DocumentTypeId
    ObjectData.Guid = dr.GUID
    ObjectData.CheckOutPath = dr.CheckOutPath
    ObjectData.CheckOutToId = dr.CheckOutTo
    ObjectData.DocumentStoreId = dr.DocumentStoreId
    ObjectData.Deleted = dr.Deleted
    ObjectData.Name = dr.Name
    ObjectData.Extension = dr.Extension
    ObjectData.CustomData = dr.CustomData
    ObjectData.Summary = dr.Summary
    ObjectData.Number = dr.Number
    ObjectData.Created = dr.Created
    ObjectData.CreatedBy = dr.CreatedBy
    ObjectData.CreatedBy_Name = dr.CreatedBy_Name
    ' Each display name is a separate UserInformation.LoadById call per row; with three such
    ' fields here, a 20-row result makes 60 calls.
    ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
    ObjectData.LastEdited = dr.LastEdited
    ObjectData.LastEditedBy = dr.LastEditedBy
    ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
    ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
    ' LastUsed is set to the moment of loading, not to any stored value.
    ObjectData.LastUsed = DateTime.Now
    ObjectData.Published = dr.Published
    ObjectData.PublishedBy = dr.PublishedBy
    ObjectData.Type = CType(dr.Type, Enums.DocumentType)
    ObjectData.TemplateId = dr.TemplateId
    ObjectData.Properties_LastEdited = dr.Properties_LastEdited
    ObjectData.Properties_LastEditedBy = dr.Properties_LastEditedBy
    ObjectData.Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
    ObjectData.Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
    ObjectData.Link = dr.Link
    ObjectData.LinkType = CType(dr.LinkType, Enums.LinkType)
    ObjectData.MailListId = dr.MailListId
    ' ActiveVersion is a new DocumentVersion holding only major and minor numbers; its other
    ' members keep their defaults.
    ObjectData.ActiveVersion = New Model.DocumentVersion(DatabaseProvider)

    With ObjectData
      .ActiveVersion.MajorVersion = dr.MajorVersion
      .ActiveVersion.MinorVersion = dr.MinorVersion
    End With
  End Sub

  ''' <summary>
  ''' Open runs outside the Try: if it fails there is nothing to release. If ExecuteReader fails,
  ''' the Catch closes the connection and rethrows. On success, ownership passes to the reader
  ''' through CloseConnection, so the caller must close the reader.
  ''' </summary>
  Private Function LoadDocumentByIdentity_DR(identity As String) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_GetDocumentByIdentity", cn)

    ' Size limits the identity to 50 characters.
    cm.Parameters.Add("@identity", SqlDbType.NVarChar, 50).Value = identity
    cm.CommandType = CommandType.StoredProcedure

    cn.Open()

    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Loads every document tied to the file as the current user sees it, since the user id goes to
  ''' the procedure; rows are filled through the LoadAllByFileId overload.
  ''' </summary>
  Public Overrides Function LoadAllFromFile(fileId As Integer) As GartaNiaObjectList(Of Model.Document)
    Dim list As New GartaNiaObjectList(Of Model.Document)
    Dim dr As LoadAllByFileId

    Try
      dr = New LoadAllByFileId(LoadAllFromFileId_DR(fileId))
      While dr.Read()
        Dim temp As New Model.Document(DatabaseProvider)
        FillProperties(temp, dr)
        list.Add(temp)
      End While
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return list
  End Function

  Private Function LoadAllFromFileId_DR(fileId As Integer) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_LoadAllFromFile", cn)

    cm.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    cn.Open()

    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Fills a narrower set than the identity loader: no Guid, checkout, creation or edit fields and
  ''' no version. It adds mailing, public-access and direction fields, and makes no per-row user
  ''' lookups.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As LoadAllByFileId)
    ObjectData.Id = dr.DocumentId
    ObjectData.ParentId = dr.RefNodeId
    ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
    ObjectData.FileId = dr.FileId
    ObjectData.Title = dr.Title
    ObjectData.Number = dr.Number
    ObjectData.DocumentTypeId = dr.DocumentTypeId
    ObjectData.DocumentStoreId = dr.DocumentStoreId
    ObjectData.Deleted = dr.Deleted
    ObjectData.Name = dr.Name
    ObjectData.Extension = dr.Extension
    ObjectData.LastUsed = DateTime.Now
    ObjectData.Type = CType(dr.Type, Enums.DocumentType)
    ObjectData.TemplateId = dr.TemplateId
    ObjectData.Link = dr.Link
    ObjectData.LinkType = CType(dr.LinkType, Enums.LinkType)
    ObjectData.MailListId = dr.MailListId
    ObjectData.LetterMailingListId = dr.LetterMailingListId
    ObjectData.PACReferenceId = dr.PACReferenceId
    ObjectData.PublicAccess = CType(dr.PublicAccess, Enums.PublicAccess)
    ObjectData.DocumentDirection = CType(dr.DocumentDirection, Enums.DocumentDirection)
    ObjectData.PublicAccessStatus = CType(dr.PublicAccessStatus, Enums.PublicAccessStatus)
  End Sub

#End Region

  Public Overrides Function ShowPdfPreview(documentId As Integer, updateRecentlyUsed As Boolean, Optional showPublishVersion As Boolean = False) As Model.Document
    Throw New NotImplementedException
  End Function

  Public Overrides Sub SavePdfPreview(documentId As Integer, previewPath As String, contentPath As String)
  End Sub

  Public Overrides Function SaveDocumentPdfPreview(documentId As Integer) As String
  End Function

  ''' <summary>
  ''' The sent date goes twice: as free text in sentDate (up to 444 characters) and as a DateTime in
  ''' sentDateD. SqlDbType.DateTime cannot hold Date's default value, so an unset sentDateD makes
  ''' the call fail when it runs.
  ''' </summary>
  Public Overrides Sub SaveEmailInfo(parentFolderId As Integer, documentId As Integer, subject As String, sender As String, recipient As String, sentDate As String, sentDateD As Date, isShortcut As Boolean)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_SaveEmailInfo", cn)
    Try
      cm.Parameters.Add("@parentId", SqlDbType.Int).Value = parentFolderId
      cm.Parameters.Add("@documentId", SqlDbType.Int).Value = documentId
      cm.Parameters.Add("@subject", SqlDbType.NVarChar, 255).Value = subject
      cm.Parameters.Add("@sender", SqlDbType.NVarChar, 444).Value = sender
      cm.Parameters.Add("@recipient", SqlDbType.NVarChar, 444).Value = recipient
      cm.Parameters.Add("@sentDate", SqlDbType.NVarChar, 444).Value = sentDate
      cm.Parameters.Add("@sentDateD", SqlDbType.DateTime).Value = sentDateD
      cm.Parameters.Add("@isShortcut", SqlDbType.Bit).Value = isShortcut
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Removes the record through the same key SaveEmailInfo writes with: parent folder id, document
  ''' id and the shortcut flag.
  ''' </summary>
  Public Overrides Sub DeleteEmailInfo(parentFolderId As Integer, documentId As Integer, isShortcut As Boolean)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_DeleteEmailInfo", cn)
    Try
      cm.Parameters.Add("@parentId", SqlDbType.Int).Value = parentFolderId
      cm.Parameters.Add("@documentId", SqlDbType.Int).Value = documentId
      cm.Parameters.Add("@isShortcut", SqlDbType.Bit).Value = isShortcut
      cm.CommandType = CommandType.StoredProcedure

      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  Public Overrides Function GetDocumentSize(documentId As Integer, key As String) As Long
    Throw New NotImplementedException("Not implemented here!")
  End Function

  ''' <summary>
  ''' CDate(Nothing) gives Date's default value, so a missing row returns that value; a NULL sent
  ''' date arrives as DBNull and CDate throws InvalidCastException.
  ''' </summary>
  Public Overrides Function GetSentDateFromEmailInfo(documentId As Integer) As Date
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_GetSentDateFromEmailInfo", cn)

    cm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
    cm.CommandType = CommandType.StoredProcedure

    Try
      cn.Open()
      Dim date_ As Date = CDate(cm.ExecuteScalar())
      Return date_
    Finally
      cn.Close()
    End Try
  End Function

#Region "WO permissions evaluation"

  ''' <summary>
  ''' Same loop, wrapper and FillProperties overload as LoadAllFromFile; the rows come from a
  ''' different procedure.
  ''' </summary>
  Public Overrides Function LoadAllFromFileWithoutPermissions(fileId As Integer) As GartaNiaObjectList(Of Model.Document)
    Dim list As New GartaNiaObjectList(Of Model.Document)
    Dim dr As LoadAllByFileId

    Try
      dr = New LoadAllByFileId(LoadAllFromFileWithoutPermissions_DR(fileId))
      While dr.Read()
        Dim temp As New Model.Document(DatabaseProvider)
        FillProperties(temp, dr)
        list.Add(temp)
      End While
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return list
  End Function

  ''' <summary>
  ''' The current user id is still passed here, even though a different procedure is called.
  ''' </summary>
  Private Function LoadAllFromFileWithoutPermissions_DR(fileId As Integer) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_LoadAllFromFileWithoutPermissions", cn)

    cm.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
    cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    cm.CommandType = CommandType.StoredProcedure

    cn.Open()

    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

#End Region

#Region "Paths for previews - #4775"

  ''' <summary>
  ''' pathToThumbnail comes before pathToPreview in the signature, the reverse of
  ''' SaveUploadedByUserPreviewThumbnail; the parameters are bound by name, so their order here does
  ''' not matter.
  ''' </summary>
  Public Overrides Sub SavePreviewThumbnailPathes(documentId As Integer, pathToThumbnail As String, pathToPreview As String, pageNumber As Integer, errorMessage As String)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Try
      Dim cm As New SqlCommand("Document_SavePreviewThumbnailPathes", cn) With {
        .CommandType = CommandType.StoredProcedure
      }
      ' AddWithValue infers each SQL type from the .NET value. A parameter whose value is Nothing,
      ' e.g. an absent errorMessage, is not sent at all, so the procedure's own default for it
      ' applies.
      cm.Parameters.AddWithValue("@DocumentId", documentId)
      cm.Parameters.AddWithValue("@PageNumber", pageNumber)
      cm.Parameters.AddWithValue("@PathToPreview", pathToPreview)
      cm.Parameters.AddWithValue("@PathToThumbnail", pathToThumbnail)
      cm.Parameters.AddWithValue("@ErrorMessage", errorMessage)
      ' NeedImageExtraction is always sent as 0, inferred as Int.
      cm.Parameters.AddWithValue("@NeedImageExtraction", 0)
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

#End Region

#Region "Create decision document from document"

  Public Overrides Function CreateDecisionDocumentFromTemplate(document As Model.Document, agendaItemId As Integer) As Model.Document

  End Function

  Public Overrides Function CreateDecisionDocumentFromFile(homeDirectoryPathToDocument As String, document As Model.Document, agendaItemId As Integer) As Model.Document
  End Function

#End Region

#Region "Folder to file"

  Public Overrides Sub UndoCheckOutOfAnotherUser(documentId As Integer)
  End Sub

#End Region

#Region "Phrases"

  ''' <summary>
  ''' idList is passed whole as one NVarChar string; rows are filled through the phrase overload of
  ''' FillProperties.
  ''' </summary>
  Public Overrides Function LoadPhrasesByIdList(idList As String) As GartaNiaObjectList(Of Model.Document)
    Dim list As New GartaNiaObjectList(Of Model.Document)
    Dim dr As LoadPhrasesByIdListDR_Wrapper
    Dim temp As Model.Document

    Try
      dr = New LoadPhrasesByIdListDR_Wrapper(LoadPhrasesByIdListDR(idList))
      While dr.Read()
        ' temp is declared outside the loop but given a new instance on each pass, so every list
        ' entry is its own object.
        temp = New Model.Document(DatabaseProvider)
        FillProperties(temp, dr)
        list.Add(temp)
      End While
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return list
  End Function

  ''' <summary>
  ''' Adds published-by data and phrase merge settings on top of the usual fields. It makes four
  ''' user lookups per row, one more than the identity overload.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As LoadPhrasesByIdListDR_Wrapper)
    ObjectData.Id = dr.DocumentId
    ObjectData.ParentId = dr.RefNodeId
    ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
    ObjectData.FileId = dr.FileId
    ObjectData.Title = dr.Title
    ObjectData.DocumentTypeId = dr.DocumentTypeId
    ObjectData.Guid = dr.GUID
    ObjectData.CheckOutPath = dr.CheckOutPath
    ObjectData.CheckOutToId = dr.CheckOutTo
    ObjectData.DocumentStoreId = dr.DocumentStoreId
    ObjectData.Deleted = dr.Deleted
    ObjectData.Name = dr.Name
    ObjectData.Extension = dr.Extension
    ObjectData.CustomData = dr.CustomData
    ObjectData.Created = dr.Created
    ObjectData.CreatedBy = dr.CreatedBy
    ObjectData.CreatedBy_Name = dr.CreatedBy_Name
    ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
    ObjectData.LastEdited = dr.LastEdited
    ObjectData.LastEditedBy = dr.LastEditedBy
    ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
    ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
    ObjectData.LastUsed = DateTime.Now
    ObjectData.Type = CType(dr.Type, Enums.DocumentType)
    ObjectData.TemplateId = dr.TemplateId
    ObjectData.Summary = dr.Summary
    ObjectData.Number = dr.Number
    ObjectData.Published = dr.Published
    ObjectData.PublishedBy = dr.PublishedBy
    ObjectData.PublishedBy_Name = dr.PublishedBy_Name
    ObjectData.PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

    ObjectData.DefaultNameFormat = dr.DefaultNameFormat
    ObjectData.DisableMerge = dr.DisableMerge
    ObjectData.PhraseMergeType = dr.PhraseMergeType
    ObjectData.PhraseMergeCustomFieldId = dr.PhraseMergeCustomFieldId
    ObjectData.PhraseMergeCustomFieldValueString = dr.PhraseMergeCustomFieldValueString

  End Sub

  ''' <summary>
  ''' Follows the same open, ExecuteReader and close-on-failure rules as the other *_DR functions;
  ''' the caller owns the returned reader.
  ''' </summary>
  Private Function LoadPhrasesByIdListDR(idList As String) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("Document_LoadPhrasesByIdList", cn)

    cm.Parameters.Add("@idList", SqlDbType.NVarChar).Value = idList
    cm.CommandType = CommandType.StoredProcedure

    cn.Open()

    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Despite its name, idList is handed to the custom-field-name reader function. Rows go through
  ''' the same read, fill and close-in-Finally loop as LoadPhrasesByIdList.
  ''' </summary>
  Public Overrides Function LoadPhrasesByCustomFieldNameList(idList As String) As GartaNiaObjectList(Of Model.Document)
    Dim list As New GartaNiaObjectList(Of Model.Document)
    Dim dr As LoadPhrasesByCustomFieldNameListDR_Wrapper
    Dim temp As Model.Document

    Try
      dr = New LoadPhrasesByCustomFieldNameListDR_Wrapper(LoadPhrasesByCustomFieldNameListDR(idList))
      While dr.Read()
        temp = New Model.Document(DatabaseProvider)
        FillProperties(temp, dr)
        list.Add(temp)
      End While
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try

    Return list
  End Function

#End Region

End Class
End Namespace
