' Runs SQL Server stored procedures for documents and turns their results into Document objects,
' booleans or a DocumentVersionUpdateInfo. Reader-based loads follow one pattern: a private
' function opens a connection and returns a reader with CommandBehavior.CloseConnection, the
' public method wraps it in a typed wrapper, reads each row and maps it with the FillProperties
' overload that matches the wrapper type, then closes the wrapper in Finally. Scalar calls open a
' connection for that one call, read the procedure's RETURN code where there is one, and close the
' connection in Finally. The check-in lock methods only call procedures, so pairing CheckInLock
' with CheckInUnLock is left to callers.
Option Strict On
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentImport
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "Variables"

#End Region


#Region "Generic Functions And Subs"

#End Region

#Region "Generate Functions And Subs"

    ''' <summary>
    ''' Maps one row of the custom-field-name-list phrase result onto the Document. Three display
    ''' names are resolved through UserInformation.LoadById for each row, so every row costs those
    ''' lookups on top of the reader. NodeType and Type arrive as integers and are cast with CType,
    ''' which keeps any integer, even one outside the enum's defined values.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Document, ByVal dr As LoadPhrasesByCustomFieldNameListDR_Wrapper)
        ObjectData.Id = dr.DocumentId
        ObjectData.ParentId = dr.RefNodeId
        ObjectData.ParentType = CType(dr.NodeType, NodeType)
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
        ' LoadById receives both the id and the stored user name from the row; only the
        ' DisplayName of its result is kept.
        ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        ' LastUsed is the local clock time at mapping, not a value read from the row.
        ObjectData.LastUsed = DateTime.Now
        ObjectData.Type = CType(dr.Type, Enums.DocumentType)
        ObjectData.TemplateId = dr.TemplateId
        ObjectData.Summary = dr.Summary
        ObjectData.Number = dr.Number
        ObjectData.Published = dr.Published
        ObjectData.PublishedBy = dr.PublishedBy
        ObjectData.PublishedBy_Name = dr.PublishedBy_Name
        ObjectData.PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        ObjectData.DefaultNameFormat = dr.DefaultNameFormat
        ObjectData.DisableMerge = dr.DisableMerge
        ObjectData.PhraseMergeType = dr.PhraseMergeType
        ObjectData.PhraseMergeCustomFieldId = dr.PhraseMergeCustomFieldId
        ObjectData.PhraseMergePostAlias = dr.PhraseMergePostAlias
        ObjectData.PhraseMergeCustomFieldValueString = dr.PhraseMergeCustomFieldValueString
    End Sub

    ''' <summary>
    ''' Returns an open reader whose connection closes only when the caller closes the reader,
    ''' because of CommandBehavior.CloseConnection. The whole id list goes to the procedure as one
    ''' string, so any splitting happens there.
    ''' </summary>
    Private Function LoadPhrasesByCustomFieldNameListDR(ByVal idList As String) As SqlClient.SqlDataReader
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_LoadPhrasesByCustomFieldNameList", sqlConnection)


        ' No size is given, so SqlClient takes the parameter length from the string that is
        ' passed.
        command.Parameters.Add("@CustomFieldNameList", SqlDbType.NVarChar).Value = idList

        command.CommandType = CommandType.StoredProcedure
        ' Open is outside the Try, so if it throws there is no reader and the exception propagates
        ' as is.
        sqlConnection.Open()
        Try
            ' If ExecuteReader throws, the Catch closes the connection here and rethrows, because
            ' no reader exists to close it later.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            sqlConnection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns one Document per row the procedure yields; no rows gives an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadPhrasesByMergeType(mergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum) As GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim returnList As New GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim document As Fundamentals.Model.Document
        ' Starting as Nothing lets Finally tell whether the reader was ever created; if
        ' LoadPhrasesByMergeTypeDR throws, there is nothing to close.
        Dim dr As LoadPhrasesByMergeTypeDR_Wrapper = Nothing
        Try
            ' The wrapper's static type selects which FillProperties overload runs, so a new
            ' wrapper type needs its own overload.
            dr = New LoadPhrasesByMergeTypeDR_Wrapper(LoadPhrasesByMergeTypeDR(mergeType))
            While dr.Read()
                document = New Fundamentals.Model.Document(DatabaseProvider)
                FillProperties(document, dr)
                returnList.Add(document)
            End While
        Finally
            If dr IsNot Nothing Then
                ' Runs whether the loop ends normally or a mapping step throws.
                dr.Close()
            End If
        End Try
        Return returnList
    End Function


    ''' <summary>
    ''' Same mapping as the custom-field-name-list overload except that PhraseMergePostAlias is not
    ''' set, so documents loaded by merge type keep whatever that property holds after the Document
    ''' constructor. The same three per-row user lookups are made.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Document, ByVal dr As LoadPhrasesByMergeTypeDR_Wrapper)
        ObjectData.Id = dr.DocumentId
        ObjectData.ParentId = dr.RefNodeId
        ObjectData.ParentType = CType(dr.NodeType, NodeType)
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
        ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        ObjectData.LastUsed = DateTime.Now
        ObjectData.Type = CType(dr.Type, Enums.DocumentType)
        ObjectData.TemplateId = dr.TemplateId
        ObjectData.Summary = dr.Summary
        ObjectData.Number = dr.Number
        ObjectData.Published = dr.Published
        ObjectData.PublishedBy = dr.PublishedBy
        ObjectData.PublishedBy_Name = dr.PublishedBy_Name
        ObjectData.PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
        ObjectData.DefaultNameFormat = dr.DefaultNameFormat
        ObjectData.DisableMerge = dr.DisableMerge
        ObjectData.PhraseMergeType = dr.PhraseMergeType
        ObjectData.PhraseMergeCustomFieldId = dr.PhraseMergeCustomFieldId
        ObjectData.PhraseMergeCustomFieldValueString = dr.PhraseMergeCustomFieldValueString
    End Sub

    Private Function LoadPhrasesByMergeTypeDR(mergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum) As SqlClient.SqlDataReader
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_LoadPhrasesByMergeType", sqlConnection)

        ' The enum is sent as its integer value in an Int parameter.
        command.Parameters.Add("@mergeType", SqlDbType.Int).Value = mergeType

        command.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Try
            ' Same Catch-close-rethrow rule as the other reader functions: the returned reader
            ' owns the connection, and the Catch only covers a failed ExecuteReader.
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            sqlConnection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only the first row is read; any further rows are ignored. When the procedure returns no row
    ''' the result is Nothing, so callers must check for it before use.
    ''' </summary>
    Public Overrides Function GetDocumentsInformationByName(documentName As String, extension As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As DocumentVersionUpdateInfo
        Dim objectToFill As DocumentVersionUpdateInfo = Nothing
        Dim fullDr As DocumentVersionUpdateInfo_Load = Nothing
        Try
            fullDr = New DocumentVersionUpdateInfo_Load(DocumentVersionUpdateInfo_Load_DR(documentName, extension, fileId, parentNodeId, parentType, relativePath))
            If (fullDr.Read()) Then
                objectToFill = New DocumentVersionUpdateInfo(DatabaseProvider)
                FillDocumentVersionUpdateInfoProperties(objectToFill, fullDr)
            End If
        Finally
            If fullDr IsNot Nothing Then
                fullDr.Close()
            End If
        End Try
        Return objectToFill
    End Function

    ''' <summary>
    ''' Copies the match count, version numbers, type description, the three permission flags,
    ''' checked-out and locked state, and the identifying ids from the row.
    ''' </summary>
    Private Sub FillDocumentVersionUpdateInfoProperties(objectData As DocumentVersionUpdateInfo, dr As DocumentVersionUpdateInfo_Load)
        objectData.MatchingDocumentsCount = dr.MatchingDocumentsCount
        objectData.MajorVersion = dr.MajorVersion
        objectData.MinorVersion = dr.MinorVersion
        objectData.DocumentTypeDescription = dr.DocumentTypeDescription
        objectData.CreateDocumentPermission = dr.CreateDocumentPermission
        objectData.PublishDocumentPermission = dr.PublishDocumentPermission
        objectData.DraftDocumentPermission = dr.DraftDocumentPermission
        objectData.DocumentCheckedOut = dr.DocumentCheckedOut
        objectData.Locked = dr.Locked
        objectData.DocumentId = dr.DocumentId
        objectData.RefNodeId = dr.RefNodeId
        objectData.NodeType = dr.NodeType
    End Sub

    ''' <summary>
    ''' Sends the provider's current UserId together with the name, extension, file, parent and
    ''' relative path that identify the document.
    ''' </summary>
    Private Function DocumentVersionUpdateInfo_Load_DR(documentName As String, extension As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As SqlClient.SqlDataReader
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_GetDocumentsInformationByName", sqlConnection)

        command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        command.Parameters.Add("@documentName", SqlDbType.NVarChar).Value = documentName
        command.Parameters.Add("@extension", SqlDbType.NVarChar).Value = extension
        command.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
        command.Parameters.Add("@parentNodeId", SqlDbType.Int).Value = parentNodeId
        ' CInt converts the NodeType enum to its integer value for the Int parameter.
        command.Parameters.Add("@parentType", SqlDbType.Int).Value = CInt(parentType)
        command.Parameters.Add("@RelativePath", SqlDbType.NVarChar).Value = relativePath

        command.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()

        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            sqlConnection.Close()
            Throw
        End Try
    End Function

    Public Overrides Sub SaveSigningRoleTypeId(ByVal documentId As Integer, ByVal newSigningRoleTypeId As Integer, Optional UserId As Integer = 0)
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_Save_SigningRoleTypeId", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            command.Parameters.AddWithValue("@SigningRoleTypeId", newSigningRoleTypeId)
            ' Zero serves as the marker for a missing user, so an explicit user id of 0 cannot be
            ' passed through.
            If UserId <> 0 Then
                command.Parameters.Add("@UserId", SqlDbType.Int).Value = UserId
            Else
                command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            End If
            sqlConnection.Open()
            command.ExecuteNonQuery()
        Finally
            ' Close runs even when Open or ExecuteNonQuery throws; closing a connection that never
            ' opened has no effect.
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Takes a comma-separated id list and returns True once any id is in an active envelope. Null
    ''' or empty input returns False without any database call. For "12,abc, 15": 12 is checked
    ''' first; if it returns True, OrElse skips the call for 15. "abc" fails TryParse and is
    ''' skipped, and " 15" parses because TryParse allows surrounding white space by default.
    ''' </summary>
    Public Overrides Function AreUsedInActiveEnvelope(documentIds As String) As Boolean
        Dim returnValue As Boolean = False
        If Not String.IsNullOrEmpty(documentIds) Then
            Dim documentIdsArray As String() = documentIds.Split(",".ToCharArray())
            If documentIdsArray IsNot Nothing AndAlso documentIdsArray.Length > 0 Then
                Dim intDocumentId As Integer
                For Each documentId In documentIdsArray
                    If Integer.TryParse(documentId, intDocumentId) Then
                        ' OrElse short-circuits, so after the first True no further procedure
                        ' calls are made for the remaining ids.
                        returnValue = returnValue OrElse IsUsedInActiveEnvelope(intDocumentId)
                    End If
                Next
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Opens its own connection for each call, so AreUsedInActiveEnvelope costs one round trip per
    ''' id it checks.
    ''' </summary>
    Public Overrides Function IsUsedInActiveEnvelope(ByVal documentId As Integer) As Boolean
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_IsUsedInActiveEnvelope", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            ' The result comes from the procedure's RETURN code, read through a ReturnValue
            ' parameter rather than a result set.
            command.Parameters.Add("@IsUsedInActiveEnvelope", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlConnection.Open()
            command.ExecuteNonQuery()
            ' Zero gives False and any other value gives True. A SQL Server procedure that ends
            ' without an explicit RETURN yields 0, so it reads as False. The Return inside Try
            ' still runs Finally, and the value is read before the connection closes.
            Return CBool(command.Parameters("@IsUsedInActiveEnvelope").Value)
        Finally
            sqlConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Set a lock on a document checkin. This lock states that a checkin is executed for a document. Only one check-in may be executed at a time.
    ''' </summary>
    ''' <param name="documentId">The DocumentId to lock</param>
    ''' <returns>True or False</returns>
    Public Overrides Function CheckInLock(ByVal documentId As Integer) As Boolean
        ' Each call opens and closes its own connection, so the lock is held only in the database,
        ' not by this object or its connection.
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_CheckInLock", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlConnection.Open()
            command.ExecuteNonQuery()
            ' The procedure's return code becomes the Boolean: 0 gives False, any other value
            ' gives True.
            Return CBool(command.Parameters("@ReturnId").Value)
        Finally
            sqlConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' No result is read, so this layer cannot tell whether a lock existed; a failure in the
    ''' procedure surfaces only as an exception.
    ''' </summary>
    Public Overrides Sub CheckInUnLock(documentId As Integer)
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_CheckInUnLock", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            sqlConnection.Open()
            command.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Gets the state of the checkin lock. True means that there is a lock. False means that the document is available for a checkin.
    ''' </summary>
    ''' <param name="documentId">The DocumentId to check the lock for</param>
    ''' <returns>True or False</returns>
    Public Overrides Function GetCheckInLock(ByVal documentId As Integer) As Boolean
        ' Uses the same ReturnValue-to-Boolean conversion as CheckInLock.
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_GetCheckInLock", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlConnection.Open()
            command.ExecuteNonQuery()
            Return CBool(command.Parameters("@ReturnId").Value)
        Finally
            sqlConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Sets a document as PDFProtected.
    ''' </summary>
    ''' <param name="documentId">The DocumentId to mark as PDFProtected</param>
    Public Sub MarkDocumentAsPDFProtected(documentId As Integer)
        ' Calls the same procedure as MarkDocumentAsPDFDecrypted but omits @MarkAsDecrypted, so
        ' which operation runs depends on how the procedure treats that parameter when it is
        ' absent.
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            Dim command As New SqlClient.SqlCommand("Document_MarkAsPDFProtected", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            sqlConnection.Open()
            command.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sets a document as unProtected (PDFProtected=0/False).
    ''' </summary>
    ''' <param name="documentId">The DocumentId to uncheck the PDFProtected property for</param>
    Public Sub MarkDocumentAsPDFDecrypted(documentId As Integer)
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Try
            ' Reuses Document_MarkAsPDFProtected; the only difference from
            ' MarkDocumentAsPDFProtected is @MarkAsDecrypted, so changing that procedure affects
            ' both methods.
            Dim command As New SqlClient.SqlCommand("Document_MarkAsPDFProtected", sqlConnection)
            command.CommandType = CommandType.StoredProcedure
            command.Parameters.AddWithValue("@DocumentId", documentId)
            ' AddWithValue with the integer 1 creates an Int parameter.
            command.Parameters.AddWithValue("@MarkAsDecrypted", 1)
            sqlConnection.Open()
            command.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(documentId As Integer, Optional parentId As Integer = 0, Optional parentType As NodeType = Nothing) As Boolean
        Dim sqlconnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_RestoreFromAutomaticDiscardingRecycleBin", sqlconnection)
        command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
        ' CInt on the zero enum value gives 0, so a missing parent type is sent as 0 rather than
        ' NULL.
        command.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
        command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            sqlconnection.Open()
            command.ExecuteNonQuery()
        Finally
            sqlconnection.Close()
        End Try
        ' The ReturnValue is filled by ExecuteNonQuery, so reading it after Finally has closed the
        ' connection works. If ExecuteNonQuery throws, this line is never reached and the
        ' exception propagates after the connection closes.
        Return CBool(command.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Same pattern as RestoreFromAutomaticDiscardingRecycleBin: the command is built before the
    ''' Try and the RETURN code is read after the connection closes, with 0 giving False and any
    ''' other value True.
    ''' </summary>
    Public Overrides Function IsNativeDocument(documentId As Integer) As Boolean
        Dim sqlconnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_IsNativeDocument", sqlconnection)
        command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        command.CommandType = CommandType.StoredProcedure
        Try
            sqlconnection.Open()
            command.ExecuteNonQuery()
        Finally
            sqlconnection.Close()
        End Try
        Return CBool(command.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Lightweight list load for one parent: each Document gets only identifying fields, title,
    ''' type id, name and extension.
    ''' </summary>
    Public Overrides Function LoadTitlesByParent(parentNodeType As NodeType, parentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim returnList As New GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim document As Fundamentals.Model.Document
        Dim dr As Document_LoadLoadTitlesByParent = Nothing
        Try
            dr = New Document_LoadLoadTitlesByParent(DocumentLoadTitlesByParent(parentNodeType, parentId))
            While dr.Read()
                document = New Fundamentals.Model.Document(DatabaseProvider)
                FillProperties(document, dr)
                returnList.Add(document)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return returnList
    End Function

    ''' <summary>
    ''' Sets only eight properties, so properties such as CustomData, Created or Deleted keep their
    ''' defaults on documents from LoadTitlesByParent and must not be relied on.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Document, ByVal dr As Document_LoadLoadTitlesByParent)
        ObjectData.Id = dr.DocumentId
        ObjectData.ParentId = dr.RefNodeId
        ObjectData.ParentType = CType(dr.NodeType, NodeType)
        ObjectData.FileId = dr.FileId
        ObjectData.Title = dr.Title
        ObjectData.DocumentTypeId = dr.DocumentTypeId
        ObjectData.Name = dr.Name
        ObjectData.Extension = dr.Extension
    End Sub

    Private Function DocumentLoadTitlesByParent(parentType As NodeType, parentId As Integer) As SqlClient.SqlDataReader
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_LoadTitlesByParent", sqlConnection)

        command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
        ' The NodeType enum is assigned without CInt, unlike the other methods in this class.
        command.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType

        command.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            sqlConnection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' All five arguments are passed on, so the optional defaults of LoadByNodeId_DR never apply on
    ''' this path. A userId of Integer.MaxValue stands for the provider's current user.
    ''' </summary>
    Public Overrides Function LoadByNodeId(fileId As Integer, nodeTypeId As Integer, userId As Integer, statusId As Integer, loadCustomData As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim returnList As New GartaNiaObjectList(Of Fundamentals.Model.Document)
        Dim dr As LoadByNodeIdClass = Nothing
        Try
            dr = New LoadByNodeIdClass(LoadByNodeId_DR(fileId, nodeTypeId, userId, statusId, loadCustomData))
            While dr.Read()
                Dim document As New Fundamentals.Model.Document(DatabaseProvider)
                FillProperties(document, dr)
                returnList.Add(document)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return returnList
    End Function

    Private Function LoadByNodeId_DR(fileId As Integer, nodeTypeId As Integer, userid As Integer, Optional statusId As Integer = -1, Optional loadCustomData As Boolean = False) As SqlClient.SqlDataReader
        Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlClient.SqlCommand("Document_LoadByNodeId", sqlConnection)

        command.Parameters.Add("@NodeId", SqlDbType.Int).Value = fileId
        command.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeTypeId
        command.Parameters.Add("@StatusId", SqlDbType.Int).Value = statusId
        command.Parameters.Add("@LoadCustomData", SqlDbType.Bit).Value = loadCustomData
        ' Integer.MaxValue is the marker for the current user; any other value, including 0, is
        ' sent as is. This differs from SaveSigningRoleTypeId, where 0 is the marker.
        If userid = Integer.MaxValue Then
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Else
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = userid
        End If

        command.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            sqlConnection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the phrase overloads, this one makes no UserInformation lookups, so display names
    ''' stay unset and no extra query runs per row. In exchange it fills the link, description,
    ''' status, identity and locked fields. Name, Guid and CheckOutPath are not set.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Document, ByVal dr As LoadByNodeIdClass)
        ObjectData.Id = dr.DocumentId
        ObjectData.ParentId = dr.RefNodeId
        ObjectData.ParentType = CType(dr.NodeType, NodeType)
        ObjectData.FileId = dr.FileId
        ObjectData.Title = dr.Title
        ObjectData.Number = dr.Number
        ObjectData.DocumentTypeId = dr.DocumentTypeId
        ObjectData.Deleted = dr.Deleted
        ObjectData.Extension = dr.Extension
        ObjectData.CustomData = dr.CustomData
        ObjectData.LastUsed = DateTime.Now
        ObjectData.Type = CType(dr.Type, Enums.DocumentType)
        ObjectData.TemplateId = dr.TemplateId
        ObjectData.Link = dr.Link
        ' LinkType arrives as an integer and is cast to the LinkType enum without a range check.
        ObjectData.LinkType = CType(dr.LinkType, LinkType)
        ObjectData.Description = dr.Description
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.CreatedBy_Name = dr.CreatedBy_Name
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
        ObjectData.Summary = dr.Summary
        ObjectData.Published = dr.Published
        ObjectData.PublishedBy = dr.PublishedBy
        ObjectData.PublishedBy_Name = dr.PublishedBy_Name
        ObjectData.Status = dr.Status
        ObjectData.IdentityType = dr.IdentityType
        ObjectData.IdentityValue = dr.IdentityValue
        ObjectData.IdentityContactId = dr.IdentityContactId
        ObjectData.Locked = dr.Locked
    End Sub


#End Region

#Region "Load Functions And Subs"

#End Region

    Partial Private Class Document_VerifyPhraseMergeOptions
        Inherits Database.Provider.StoredProcedureWrapperBase

        ''' <summary>
        ''' Every field is an Integer, including those named after text and date columns such as
        ''' Title and Created, so none of them can hold the column value itself.
        ''' </summary>
        Private _DocumentId As Integer
        Private _RefNodeId As Integer
        Private _NodeType As Integer
        Private _FileId As Integer
        Private _Title As Integer
        Private _GUID As Integer
        Private _CheckOutPath As Integer
        Private _CheckOutTo As Integer
        Private _DocumentStoreId As Integer
        Private _Deleted As Integer
        Private _Name As Integer
        Private _Extension As Integer
        Private _DocumentTypeId As Integer
        Private _CustomData As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _CreatedBy_Name As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _LastEditedBy_Name As Integer
        Private _Type As Integer
        Private _TemplateId As Integer
        Private _Summary As Integer
        Private _Number As Integer
        Private _Published As Integer
        Private _PublishedBy As Integer
        Private _PublishedBy_Name As Integer
        Private _Properties_LastEdited As Integer
        Private _Properties_LastEditedBy As Integer
        Private _Properties_LastEditedBy_Name As Integer
        Private _Link As Integer
        Private _LinkType As Integer

        Private _MailListId As Integer


        ''' <summary>
        ''' Hands the reader to StoredProcedureWrapperBase, which owns how rows are read from it.
        ''' </summary>
        Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

    End Class
End Class
End Namespace
