' Maps SQL Server stored-procedure results onto the document model and sends document changes
' (check-out, delete, move, conversion status) back through stored procedures. Reads go one way: a
' private `_DR` helper opens a connection and returns a `SqlDataReader` tied to it. That reader is
' wrapped in a typed row reader, and a matching `FillProperties` overload copies each row into a
' `Model.Document`. While copying, each overload calls `UserInformation.LoadById` to turn user ids
' into display names. Writes each open their own connection, run one procedure and close it, so no
' connection or transaction is shared between calls.
Imports System.Net.Mail
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Partial Public Class Document
        Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "FillProperties"
        ''' <summary>
        ''' Fills a document from one row of the search-data reader. Unlike the list overloads, it
        ''' also sets the document's own `Description` and `DateTaken`, and it never builds
        ''' `LatestVersion`.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document.DocumentLoadByIdWithSearchData)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ' `CType` turns the stored integer straight into the enum without a range check, so an
            ' unknown number stays as that number instead of failing.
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

            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each user column costs one `UserInformation.LoadById` call, so one row triggers five
            ' user lookups here. The name read from the row is passed along with the id.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ' Set from the clock at load time, not from the row. Loading the same document twice
            ' gives two different values.
            ObjectData.LastUsed = Date.Now

            ObjectData.Type = CType(dr.Type, Enums.DocumentType)
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy,
                    dr.PublishedBy_Name).DisplayName
            ' The column is numeric and any non-zero value counts as offline. For example, 0 gives
            ' False, while 1 or 2 give True.
            ObjectData.IsOffline = dr.IsOffline <> 0
            ObjectData.Status = dr.Status
            ObjectData.ReadOnlyExtension = dr.ReadOnlyExtension
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedById = dr.DeletedBy
            ObjectData.DeletedRefNodeId = dr.DeletedRefNodeId
            ObjectData.DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
            ' This keeps the whole user object, not just a display name, and passes an empty name
            ' because the row has no deleted-by name column.
            ObjectData.DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

            ObjectData.Properties_LastEdited = dr.Properties_LastEdited
            ObjectData.Properties_LastEditedBy = dr.Properties_LastEditedBy
            ObjectData.Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
            ObjectData.Properties_LastEditedBy_DisplayName =
                GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName

            ObjectData.Link = dr.Link
            ObjectData.LinkType = CType(dr.LinkType, LinkType)
            ObjectData.MailListId = dr.MailListId

            ObjectData.Description = dr.Description
            ObjectData.ParentFileIsLocked = dr.ParentFileIsLocked
            ObjectData.DateTaken = dr.DateTaken
        End Sub

        ''' <summary>
        ''' Fills a document from one row of the list-by-parent reader. The row also carries the
        ''' latest version's columns, prefixed with `v` where they clash with document columns.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document.Document_LoadDocumentListByParentId)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .FileId = dr.FileId
                .FileStatus = dr.FileStatus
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

                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_DisplayName =
                    GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName =
                    GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastUsed = Date.Now

                .Type = CType(dr.Type, Enums.DocumentType)
                .TemplateId = dr.TemplateId
                .Summary = dr.Summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName =
                    GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                ' Same rule as the other overloads: a non-zero stored value means offline.
                .IsOffline = dr.IsOffline <> 0
                .Status = dr.Status
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .DeletedDate = dr.DeletedDate
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName

                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)
                .MailListId = dr.MailListId

                ' A version id of 0 or less means the row has no version, so `LatestVersion` is
                ' not assigned. Callers must expect it to keep whatever value it held before.
                If (dr.DocumentVersionId > 0) Then
                    .LatestVersion = New Model.DocumentVersion(Me.DatabaseProvider)
                    With .LatestVersion
                        .Id = dr.DocumentVersionId
                        .Guid = dr.vGUID
                        .DocumentStoreId = dr.vDocumentStoreId
                        .Created = dr.vCreated
                        .CreatedById = dr.vCreatedBy
                        .CreatedByName = dr.vCreatedBy_Name
                        ' The version's `CreatedBy` holds the full user object. `CreatedById` and
                        ' `CreatedByName` keep the raw row values next to it.
                        .CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.vCreatedBy, dr.vCreatedBy_Name)
                        .DocumentId = dr.RefDocumentId
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .Active = dr.Active
                        .ActiveDraft = dr.ActiveDraft
                        .Path = dr.Path
                        ' Inside the nested `With`, this sets the version's `Description`, not the
                        ' document's. This overload never assigns a document description.
                        .Description = dr.Description
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                    End With
                End If

                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail

                ' Only this overload copies `LetterMailingListId`. Documents loaded through the
                ' other readers leave it unassigned.
                .LetterMailingListId = dr.LetterMailingListId
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With
        End Sub

        ''' <summary>
        ''' Fills a document from one row of the all-online-documents-in-file reader. Unlike the
        ''' parent-id overload, it also sets `DocumentStoreName` and does not copy
        ''' `LetterMailingListId`.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document.Document_LoadAllOnlineDocumentsInFile)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .FileId = dr.FileId
                .FileStatus = dr.FileStatus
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

                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastUsed = Date.Now

                .Type = CType(dr.Type, Enums.DocumentType)
                .TemplateId = dr.TemplateId
                .Summary = dr.Summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .IsOffline = dr.IsOffline <> 0
                .Status = dr.Status
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .DeletedDate = dr.DeletedDate
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")

                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName

                .DocumentStoreName = dr.DocumentStoreName
                ' Same version rule as the parent-id overload: a `DocumentVersionId` above 0 is
                ' needed before a `DocumentVersion` is created and filled from the `v`-prefixed
                ' columns.
                If (dr.DocumentVersionId > 0) Then
                    .LatestVersion = New Model.DocumentVersion(Me.DatabaseProvider)
                    With .LatestVersion
                        .Id = dr.DocumentVersionId
                        .Guid = dr.vGUID
                        .DocumentStoreId = dr.vDocumentStoreId
                        .Created = dr.vCreated
                        .CreatedById = dr.vCreatedBy
                        .CreatedByName = dr.vCreatedBy_Name
                        .CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.vCreatedBy, dr.vCreatedBy_Name)
                        .DocumentId = dr.RefDocumentId
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .Active = dr.Active
                        .ActiveDraft = dr.ActiveDraft
                        .Path = dr.Path
                        ' This `Description` also belongs to `LatestVersion` because of the
                        ' enclosing `With`.
                        .Description = dr.Description
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                    End With
                End If

                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)
                .MailListId = dr.MailListId

                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With

        End Sub
#End Region

#Region "Load"
        ''' <summary>
        ''' Returns one lightweight document per row that `Document_GetWordDocuments` yields for the
        ''' given store. If the procedure yields no rows, the list comes back empty rather than
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadWordDocuments(documentStoreId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim collection As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim dr As Document_LoadWordDocument
            Try
                ' The raw reader already owns its connection through
                ' `CommandBehavior.CloseConnection`, so closing the typed wrapper in `Finally`
                ' also releases the connection.
                dr = New Document_LoadWordDocument(Document_LoadWordDocument_DR(documentStoreId))
                While (dr.Read)
                    ' A new model object is made for every row, so the list never shares instances
                    ' between rows.
                    Dim ObjectData = New GartaNia.Fundamentals.Model.Document(Me.DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    collection.Add(ObjectData)
                End While
            Finally
                ' `dr` stays Nothing if the helper or the wrapper constructor throws, and this
                ' check stops `Close` from being called on Nothing in that case.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return collection
        End Function

        ''' <summary>
        ''' Copies only the id, title and the properties-last-edited columns. Every other field of
        ''' these documents keeps its default, so callers of `LoadWordDocuments` should not read
        ''' them.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document.Document_LoadWordDocument)
            With ObjectData
                .Id = dr.DocumentId
                .Title = dr.Title
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                ' One user lookup per row, resolving the editor id and row name into a display
                ' name.
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
            End With

        End Sub

#End Region

#Region "SavedHtml"
        ''' <summary>
        ''' Reports the result of an HTML conversion for one document version to
        ''' `Document_SavedHtml`. The `Using` block disposes the connection even when
        ''' `ExecuteNonQuery` throws, and the exception then reaches the caller.
        ''' </summary>
        Public Overrides Sub SavedHtml(documentVersionId As Integer, errorMessage As String)

            Using cn = New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
                Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("Document_SavedHtml", cn)
                Dim param As Microsoft.Data.SqlClient.SqlParameter

                param = cmd.Parameters.Add("@documentVersionId", SqlDbType.Int)
                param.Value = documentVersionId
                ' Sent as `VarChar` with no explicit size, so the parameter size comes from the
                ' string passed in.
                param = cmd.Parameters.Add("@errorMessage", SqlDbType.VarChar)
                param.Value = errorMessage
                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub
#End Region

#Region "SavedPdf"
        ''' <summary>
        ''' Same call shape as `SavedHtml` but against `Document_SavedPdf`: the version id plus an
        ''' error message, one connection, disposed by `Using`.
        ''' </summary>
        Public Overrides Sub SavedPdf(documentVersionId As Integer, errorMessage As String)

            Using cn = New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
                Dim cmd As Microsoft.Data.SqlClient.SqlCommand = New Microsoft.Data.SqlClient.SqlCommand("Document_SavedPdf", cn)
                Dim param As Microsoft.Data.SqlClient.SqlParameter

                param = cmd.Parameters.Add("@documentVersionId", SqlDbType.Int)
                param.Value = documentVersionId
                param = cmd.Parameters.Add("@errorMessage", SqlDbType.VarChar)
                param.Value = errorMessage
                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub

#End Region

#Region "IsCreatedInDocumentStore"
        ''' <summary>
        ''' Only Word and Html documents can return False. Any other type returns True without
        ''' looking at versions.
        ''' </summary>
        Public Overrides Function IsCreatedInDocumentStore(documentId As Integer) As Boolean
            ' Loads the document first to read its `Type`. The result is used without a Nothing
            ' check, so an id that loads nothing fails on the next line.
            Dim doc = Me.DatabaseProvider.Document.LoadById(documentId, False, False, False, False, False, False, False)
            If (doc.Type = Enums.DocumentType.Word OrElse doc.Type = Enums.DocumentType.Html) Then
                Dim docVersion = Me.DatabaseProvider.DocumentVersion.LoadLatest(documentId)
                ' False when no latest version exists or it is numbered 0.0. For example, a Word
                ' document at 0.0 gives False, at 0.1 or 1.0 gives True, and an Html document with
                ' no version row gives False.
                If docVersion Is Nothing OrElse (docVersion.MajorVersion = 0 AndAlso docVersion.MinorVersion = 0) Then
                    Return False
                End If
            End If
            Return True
        End Function
#End Region

#Region "Move"

        ''' <summary>
        ''' Moves a document to another node through `Document_Move`, acting as the current user. It
        ''' then records the target in the most-recently-used list.
        ''' </summary>
        Public Overrides Sub Move(moveDocumentId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType, mergeActionType As Enums.ActionType, cultureName As String, offlineState As Enums.OfflineState, emailGroupType As EmailGroupType)
            ' Uses the provider's `ConnectionStringWithDecupleTimeOut` instead of the normal
            ' connection string used elsewhere in this class.
            Dim connection As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim command As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            ' `CommandTimeout` is in seconds, so 600 lets the procedure run for up to ten minutes
            ' before the client gives up.
            command = New Microsoft.Data.SqlClient.SqlCommand("Document_Move", connection) With {
                .CommandTimeout = 600
            }

            param = command.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = moveDocumentId
            param = command.Parameters.Add("@Move2Id", SqlDbType.Int)
            param.Value = moveToId
            param = command.Parameters.Add("@NodeType", SqlDbType.Int)
            ' Enums are sent as their integer values, so the procedure sees the same numbers the
            ' model stores.
            param.Value = CInt(moveToNodeType)
            param = command.Parameters.Add("@UserId", SqlDbType.Int)
            ' Takes the user from `CurrentUser.UserId`, whereas the other procedures in this class
            ' read `DatabaseProvider.UserId`.
            param.Value = Me.DatabaseProvider.CurrentUser.UserId
            param = command.Parameters.Add("@OfflineState", SqlDbType.Int)
            param.Value = CInt(offlineState)
            command.CommandType = CommandType.StoredProcedure

            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                ' `Close` runs whether or not the procedure throws. An exception still propagates,
                ' so the usage log below only runs after a successful move.
                connection.Close()
            End Try

            ' Logs usage of the destination node and type, not the moved document.
            Fundamentals.Model.UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(Me.DatabaseProvider, moveToNodeType, moveToId)

        End Sub

#End Region

#Region "GetAttachmentCount"
        ''' <summary>
        ''' Returns the value of `Document_GetChildCountById` for the document as an integer.
        ''' </summary>
        Public Overrides Function GetAttachmentCount(documentId As Integer) As Integer

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter
            Dim attachmentCount As Integer
            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_GetChildCountById", cn)
            param = cmd.Parameters.Add("@Id", SqlDbType.Int)
            param.Value = documentId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' `CInt` of Nothing is 0 in Visual Basic, so a procedure that returns no rows
                ' yields 0. A `DBNull` result would fail the conversion.
                attachmentCount = CInt(cmd.ExecuteScalar)
            Finally
                cn.Close()
            End Try
            Return attachmentCount
        End Function
#End Region

#Region "datareaders"
        ''' <summary>
        ''' Every `_DR` helper in this region follows the same contract. It opens its own
        ''' connection, runs one procedure and returns a reader that closes that connection when the
        ''' reader is closed. The caller owns the reader and must close it.
        ''' </summary>
        Private Function Document_GetSearchDataById_DR(id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_GetSearchDataById", cn)
            param = cmd.Parameters.Add("@Id", SqlDbType.Int)
            param.Value = id
            cmd.CommandType = CommandType.StoredProcedure

            ' `Open` sits outside the `Try` because if it fails there is no open connection to
            ' clean up, and the exception goes straight to the caller.
            cn.Open()
            Try
                ' `CommandBehavior.CloseConnection` moves ownership of the connection to the
                ' returned reader, which is why the connection is not closed here on success.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' On failure no reader exists to close the connection, so it is closed here before
                ' the exception is rethrown unchanged.
                cn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Same pattern as the helper above, against `Document_GetSearchDataCompleteById`.
        ''' </summary>
        Private Function Document_GetSearchDataCompleteById_DR(id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_GetSearchDataCompleteById", cn)
            param = cmd.Parameters.Add("@Id", SqlDbType.Int)
            param.Value = id
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Feeds `LoadWordDocuments`. The reader it returns is closed in that method's `Finally`.
        ''' </summary>
        Private Function Document_LoadWordDocument_DR(DocumentStoreId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_GetWordDocuments", cn)
            param = cmd.Parameters.Add("@DocumentStoreId", SqlDbType.Int)
            param.Value = DocumentStoreId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Passes the provider's current user id with the document id, so the rows can depend on
        ''' who is asking.
        ''' </summary>
        Private Function DocumentLoadByIdWithSearchData_DR(Id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_SelectById_WithSearchData", cn)
            param = cmd.Parameters.Add("@Id", SqlDbType.Int)
            param.Value = Id
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = Me.DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
        Private Function DocumentLoadAllOnlineDocumentsInFile(fileId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_SelectAllInFile", cn)
            param = cmd.Parameters.Add("@FileId", SqlDbType.Int)
            param.Value = fileId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = Me.DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
        Private Function DocumentLoadDocumentListByParentId(parentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_LoadByParentId", cn)
            param = cmd.Parameters.Add("@ParentId", SqlDbType.Int)
            param.Value = parentId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = Me.DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

#End Region

#Region "Check Out"
        ''' <summary>
        ''' Runs the same Document_CheckOut call as SaveCheckOutInfo, with the same three
        ''' parameters, and returns the document as loaded after it.
        ''' </summary>
        Public Overrides Function CheckOut(documentId As Integer, userId As Integer, checkOutPath As String, cultureInfo As String, entryData As String, homeDirectoryPath As String) As Fundamentals.Model.Document

            ' The document id, user id and path are sent to the procedure. The procedure runs and
            ' the connection is closed before the reload starts.
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter
            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_CheckOut", cn)
            param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = documentId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = userId
            ' The check-out path is declared as `NVarChar` with a size of 255 characters.
            param = cmd.Parameters.Add("@CheckOutPath", SqlDbType.NVarChar, 255)
            param.Value = checkOutPath
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
                cn.Dispose()
            End Try
            ' Reloads the document so the returned object reflects the check-out values the
            ' procedure has just written.
            Return LoadById(documentId, False)
        End Function
        ''' <summary>
        ''' Records who has the document checked out and where, without returning anything. It is
        ''' the same procedure as `CheckOut` without the reload afterwards.
        ''' </summary>
        Public Overrides Sub SaveCheckOutInfo(documentId As Integer, userId As Integer, checkOutPath As String)
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_CheckOut", cn)
            param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = documentId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = userId
            param = cmd.Parameters.Add("@CheckOutPath", SqlDbType.NVarChar, 255)
            param.Value = checkOutPath
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
                cn.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Updates only the stored check-out path through `Document_SaveCheckOutPath`. The
        ''' check-out user is not sent.
        ''' </summary>
        Public Overrides Sub SaveCheckOutPath(documentId As Integer, checkOutPath As String)
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_SaveCheckOutPath", cn)
            param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = documentId
            param = cmd.Parameters.Add("@CheckOutPath", SqlDbType.NVarChar, 255)
            param.Value = checkOutPath
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
                cn.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Clears the check-out of a document through `Document_UndoCheckOut`.
        ''' </summary>
        Public Overrides Sub UndoCheckOut(id As Integer, document As Fundamentals.Model.Document, Optional isSilentUndoCheckOut As Boolean = False)
            Try
                Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
                Dim cmd As Microsoft.Data.SqlClient.SqlCommand
                Dim param As Microsoft.Data.SqlClient.SqlParameter
                cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_UndoCheckOut", cn)
                param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
                ' The procedure receives the id taken from the `document` object, so `document`
                ' must not be Nothing.
                param.Value = document.Id
                cmd.CommandType = CommandType.StoredProcedure
                Try
                    cn.Open()
                    cmd.ExecuteNonQuery()
                Finally
                    cn.Close()
                    cn.Dispose()
                End Try
            Catch ex As Exception
                ' Any failure is rethrown as a plain `Exception` with the same message, and the
                ' original is kept as `InnerException`.
                Throw New Exception(ex.Message, ex)
            End Try
        End Sub

#End Region

#Region "Delete"
        ''' <summary>
        ''' Returns True when `Document_Delete` runs without an exception and False on any
        ''' exception. The caller gets a flag instead of the error itself.
        ''' </summary>
        Public Overrides Function Delete(documentId As Integer, Optional logAction As Boolean = True) As Boolean

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_Delete", cn)
            param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = documentId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = Me.DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' The reader is requested with `CloseConnection`, but its rows are not read.
                ' Success depends only on the call not throwing.
                cmd.ExecuteReader(CommandBehavior.CloseConnection)
                Return True
            Catch
                ' The exception is swallowed here, so its details are not available to the caller.
                Return False
            Finally
                ' The state check makes the close happen only when the connection is still open,
                ' for example after a failed procedure call.
                If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End Try
        End Function
#End Region

#Region "Delete_Permanently"
        ''' <summary>
        ''' Deletes a document permanently and appends one entry to `pathListForMove` for each row
        ''' that `Document_DeletePermanently` returns. Returns True on success and False on any
        ''' exception.
        ''' </summary>
        Public Overrides Function Delete_Permanently(documentId As Integer, ByRef pathListForMove As GartaNiaObjectList(Of String), Optional logAction As Boolean = True) As Boolean
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As Microsoft.Data.SqlClient.SqlCommand
            Dim param As Microsoft.Data.SqlClient.SqlParameter

            cmd = New Microsoft.Data.SqlClient.SqlCommand("Document_DeletePermanently", cn)
            param = cmd.Parameters.Add("@DocumentId", SqlDbType.Int)
            param.Value = documentId
            param = cmd.Parameters.Add("@UserId", SqlDbType.Int)
            param.Value = Me.DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' Unlike `Delete`, the returned rows are read here. Each row describes a path pair
                ' that the caller receives through the `ByRef` list.
                Dim dataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                While (dataReader.Read())
                    ' Joins two columns with a semicolon. For example, a row with `PathAndAlias`
                    ' "x" and `DocPath` "y" adds "x;y". `pathListForMove` must already exist.
                    pathListForMove.Add($"{dataReader("PathAndAlias").ToString()};{dataReader("DocPath").ToString()}")
                End While
                Return True
            Catch
                ' Any failure, including one part way through reading rows, returns False. Entries
                ' already added to `pathListForMove` stay in the list.
                Return False
            Finally
                If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
            End Try
        End Function
#End Region

    End Class
End Namespace
