' Sends document check-ins to SQL Server through the Document_CheckIn stored procedure and reads
' documents back for the database-backed document provider. CheckIn wraps CheckInRetry in a loop
' that re-runs the whole call while the failure text mentions a deadlock. CheckInRetry normalizes
' the user id, builds the parameter set, runs the procedure, and copies its output values back
' through ByRef arguments and documentVersion.Id. InUse and the two IsTemplateUsed functions each
' run one procedure and turn its return value into a Boolean. LoadListFromIdList and
' LoadDocumentListWebPartDocumentsByParent open a data reader, map each row with the matching
' FillProperties overload, and close the reader before any output value is read.
Imports System.Text
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Mail
Imports System.IO
Imports GartaNia.Fundamentals.Model.Providers.Database.Helper
Imports GartaNia.Fundamentals.App_Code.Global_Classes
Imports GartaNia.Fundamentals.Model.BasicOperations
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions.DateTime
Imports GartaNia.Fundamentals.App_Code.Global_Classes.Data
Imports GartaNia.Fundamentals.Model.Values
Imports GartaNia.Fundamentals.Model.Providers.Database.Settings
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Log.Classes
Imports System.Data.common
Imports GartaNia.Fundamentals.Model.Crypto
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Functions.String
Imports System.Web.HttpUtility
Imports GartaNia.Fundamentals.Model.Orphans

Namespace Model.Providers.Database
    Partial Public Class Document
        Inherits Providers.Document

        'Includes the @DocsOpenSave and @UseCreated fields
        Public Overrides Function CheckIn(documentVersion As GartaNia.Fundamentals.Model.DocumentVersion, documentId As Integer, comment As String, actionType As ActionType, keepDocumentCheckedOut As Boolean, cultureInfo As String, logAction As DocumentVersionLogAction, docsOpen As Boolean, userId As Integer, logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType, setlastEditedDate As Boolean, pathToThumbnail As String, setCurrentPublished As Boolean, lastEditedDate As Date, publishedDate As Date, skipChangingLastEditedPublished As Boolean, newStatusId As Integer, homeDirectoryPath As String, ByRef feedBackMessages As String, Optional contentPath As String = "", Optional isSilentCheckin As Boolean = False, Optional ByRef prev_pathToThumbnail As String = "") As Integer
            ' Runs CheckInRetry up to DeadLockRetryCount times. Only deadlock failures are
            ' retried, each after a one-second pause. Any other exception is wrapped and rethrown
            ' at once. Example: with 20 allowed attempts, 20 deadlocks in a row spend about 20
            ' seconds sleeping and then end in the exception thrown after the loop.
            Dim documentVersionId As Integer
            Dim isRunOK As Boolean = False
            Dim DeadLockRetryCount As Integer = 20
            Dim DeadLockRetryProcessed As Integer = 0

            While isRunOK = False And DeadLockRetryProcessed < DeadLockRetryCount
                Try
                    ' Each attempt is a complete new call with its own connection and command, so
                    ' nothing from a failed attempt is reused. The ByRef feedBackMessages and
                    ' prev_pathToThumbnail are written only by an attempt that gets past
                    ' ExecuteNonQuery.
                    documentVersionId = CheckInRetry(documentVersion, documentId, actionType, docsOpen, userId, logActionType, setlastEditedDate, pathToThumbnail, setCurrentPublished, lastEditedDate, publishedDate, skipChangingLastEditedPublished, feedBackMessages, prev_pathToThumbnail)
                    isRunOK = True
                Catch ex As Exception
                    ' ex.ToString includes the message, inner exceptions and stack trace, so a
                    ' deadlock reported in an inner exception still matches, in any letter case.
                    If ex.ToString.ToLowerInvariant().Contains("deadlock") Then
                        DeadLockRetryProcessed = DeadLockRetryProcessed + 1
                        isRunOK = False
                        Threading.Thread.Sleep(1000)
                    Else
                        Throw New Exception("Error checking in the document", ex)
                    End If
                End Try
            End While
            ' Reached only when every allowed attempt deadlocked. This exception carries no inner
            ' exception, so the deadlock details are not passed on.
            If Not isRunOK Then
                Throw New Exception("Error checking in the document")
            End If
            Return documentVersionId

        End Function


        ''' <summary>
        ''' Performs one check-in against Document_CheckIn and returns the new version id taken from
        ''' the procedure's return value. Several parameters are added only when their condition
        ''' holds; otherwise they are left off the call entirely.
        ''' </summary>
        Private Function CheckInRetry(documentVersion As GartaNia.Fundamentals.Model.DocumentVersion, documentId As Integer, actionType As ActionType, docsOpen As Boolean, userId As Integer, logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType, setlastEditedDate As Boolean, pathToThumbnail As String, setCurrentPublished As Boolean, lastEditedDate As Date, publishedDate As Date, skipChangingLastEditedPublished As Boolean, ByRef feedBackMessages As String, ByRef prev_pathToThumbnail As String) As Integer
            ' Debug trace, active only when the flag is set. The description is logged only when
            ' non-empty, and each enum is written as its name followed by its number in brackets.
            If Global.GartaNia.Fundamentals.Model.General.DEBUG_74439 Then
                Dim stringBuilder As New StringBuilder()
                If Not String.IsNullOrEmpty(documentVersion.Description) Then stringBuilder.AppendLine($"documentVersion.Description: {documentVersion.Description}")
                stringBuilder.AppendLine($"actionType (@ActionType): {actionType.ToString()} ({CType(actionType, Integer).ToString()})")
                stringBuilder.AppendLine($"logActionType (@logActionType): {logActionType.ToString()} ({CType(logActionType, Integer).ToString()})")
                stringBuilder.AppendLine($"documentVersion.ActionId (@ActionId): {documentVersion.ActionId.ToString()} ({CType(documentVersion.ActionId, Integer).ToString()})")
                Global.GartaNia.Fundamentals.Model.General.Track(stringBuilder.ToString())
            End If

            ' User id normalization: -1 means the provider's current user, and both 0 and -7
            ' become -2. Example: userId 0 is sent as -2 for @CreatedBy. In the non-DocsOpen
            ' branch, -2 is the only id that gets GartaniaTaskRunnerUserName as its name.
            If userId = -1 Then
                userId = DatabaseProvider.UserId
            End If
            If userId = 0 Then
                userId = -2
            End If
            If userId = -7 Then
                userId = -2
            End If

            ' The connection is opened only in the Try below and closed in its Finally, so
            ' building the parameters never holds an open connection.
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_CheckIn", conn)
            command.Parameters.Add("@RefDocumentId", SqlDbType.Int).Value = documentId
            command.Parameters.Add("@DocumentStoreId", SqlDbType.Int).Value = documentVersion.DocumentStoreId
            command.Parameters.Add("@Active", SqlDbType.Bit).Value = documentVersion.Active
            command.Parameters.Add("@Path", SqlDbType.NVarChar, 255).Value = documentVersion.Path
            command.Parameters.Add("@Description", SqlDbType.NText).Value = documentVersion.Description
            command.Parameters.Add("@FileSize", SqlDbType.BigInt).Value = documentVersion.FileSize
            command.Parameters.Add("@ActionType", SqlDbType.Int).Value = actionType
            ' @EncryptContractId is fixed at 0 for every check-in made through this method.
            command.Parameters.Add("@EncryptContractId", SqlDbType.Int).Value = 0
            command.Parameters.Add("@ImageSize", SqlDbType.NVarChar, 50).Value = documentVersion.ImageSize
            ' Cast to Integer so the Int parameter gets the numeric value of ActionId.
            command.Parameters.Add("@ActionId", SqlDbType.Int).Value = CType(documentVersion.ActionId, Integer)
            command.Parameters.Add("@BaseId", SqlDbType.NVarChar, 255).Value = documentVersion.BaseId
            command.Parameters.Add("@logActionType", SqlDbType.Int).Value = logActionType
            command.Parameters.Add("@MajorVersionFrom", SqlDbType.Int).Value = documentVersion.MajorVersion
            command.Parameters.Add("@MinorVersionFrom", SqlDbType.Int).Value = documentVersion.MinorVersion

            ' The thumbnail path is sent only when it is non-empty. An empty path or Nothing
            ' leaves the parameter off the call.
            If Not String.IsNullOrEmpty(pathToThumbnail) Then
                command.Parameters.Add("@pathToThumbnail", SqlDbType.NVarChar, 255).Value = pathToThumbnail
            End If

            ' With docsOpen, the caller's metadata is kept. The creator is
            ' documentVersion.CreatedById when positive, else the normalized userId. @Created is
            ' publishedDate in UTC when setCurrentPublished, else documentVersion.Created. Without
            ' docsOpen, the creator is always the normalized userId and @Created is the current
            ' UTC time.
            If docsOpen = True Then
                command.Parameters.Add("@DocsOpenSave", SqlDbType.Bit).Value = 1
                If documentVersion.CreatedById > 0 Then
                    command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = documentVersion.CreatedById
                Else
                    command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = userId
                End If
                command.Parameters.Add("@Created", SqlDbType.DateTime).Value = If(setCurrentPublished, CorrectDateForSql(publishedDate.ToUniversalTime), CorrectDateForSql(documentVersion.Created))
                ' The name is looked up from the same id chosen for @CreatedBy through
                ' UserInformation.LoadById, so this branch costs one user lookup per check-in.
                If documentVersion.CreatedById > 0 Then
                    command.Parameters.Add("@CreatedBy_Name", SqlDbType.NVarChar, 50).Value = DatabaseProvider.UserInformation.LoadById(documentVersion.CreatedById).DisplayName
                Else
                    command.Parameters.Add("@CreatedBy_Name", SqlDbType.NVarChar, 50).Value = DatabaseProvider.UserInformation.LoadById(userId).DisplayName
                End If
                ' @LastEdited is sent only when setlastEditedDate is set. With setCurrentPublished
                ' it is the caller's lastEditedDate in UTC; otherwise it is
                ' documentVersion.Created as stored.
                If setlastEditedDate Then
                    command.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = If(setCurrentPublished, lastEditedDate.ToUniversalTime, documentVersion.Created)
                End If
                ' A Date left at its default is earlier than the smallest SQL datetime, so the
                ' comparison fails and @Published is not sent. This also keeps the value inside
                ' the datetime range.
                If publishedDate > System.Data.SqlTypes.SqlDateTime.MinValue.Value Then
                    command.Parameters.Add("@Published", SqlDbType.DateTime).Value = publishedDate.ToUniversalTime()
                End If
            Else
                command.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = userId
                command.Parameters.Add("@Created", SqlDbType.DateTime).Value = DateTime.Now.ToUniversalTime
                ' -2 is also where ids 0 and -7 end up after the normalization above.
                If userId = -2 Then
                    command.Parameters.Add("@CreatedBy_Name", SqlDbType.NVarChar, 50).Value = GartaniaTaskRunnerUserName
                Else
                    command.Parameters.Add("@CreatedBy_Name", SqlDbType.NVarChar, 50).Value = String.Empty
                End If
            End If

            ' @UseCreated reuses setCurrentPublished. The same flag both picks the dates above and
            ' is sent to the procedure.
            command.Parameters.Add("@UseCreated", SqlDbType.Bit).Value = setCurrentPublished

            If Not documentVersion Is Nothing Then
                ' A version numbered 0.0 also sends @UpdateOffline = True. Any other version
                ' number leaves the parameter off.
                If documentVersion.MinorVersion = 0 AndAlso documentVersion.MajorVersion = 0 Then
                    command.Parameters.Add("@UpdateOffline", SqlDbType.Bit).Value = True
                End If
            End If

            If Not documentVersion Is Nothing Then
                command.Parameters.Add("@PathToPdf", SqlDbType.NVarChar, 255).Value = documentVersion.PathToPdf
                command.Parameters.Add("@PathToPdfA", SqlDbType.NVarChar, 255).Value = documentVersion.PathToPdfA
            End If

            command.Parameters.Add("@SkipChangingLastEditedPublished", SqlDbType.Bit).Value = skipChangingLastEditedPublished

            ' Sent as InputOutput: the provider's limit goes in, and the value the procedure
            ' leaves in it is parsed after the call. TryParse leaves limitOfCounts at 0 when that
            ' value is null or not a number.
            command.Parameters.Add("@LimitOfCountDocumentVersions", SqlDbType.Int).Value = Me.LimitOfCountDocumentVersions
            command.Parameters("@LimitOfCountDocumentVersions").Direction = ParameterDirection.InputOutput

            ' This trace runs before the output and return parameters are added, so it lists only
            ' the values being sent.
            If Global.GartaNia.Fundamentals.Model.General.DEBUG_74439 Then Global.GartaNia.Fundamentals.Model.General.SQLCommand_TrackParameters(command)

            command.Parameters.Add("@FeedBackMessages", SqlDbType.NVarChar, 2000).Direction = ParameterDirection.Output
            ' Size -1 makes this nvarchar(max), so a previous thumbnail path of any length comes
            ' back whole.
            command.Parameters.Add("@prev_pathToThumbnail", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output
            ' The procedure's RETURN value is the id of the new document version.
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' feedBackMessages is overwritten only when the procedure set a value; otherwise the
            ' caller's text stays. Nothing is then replaced by an empty string, so callers always
            ' get a string back.
            If command.Parameters("@FeedBackMessages").Value IsNot DBNull.Value Then
                feedBackMessages = command.Parameters("@FeedBackMessages").Value.ToString()
            End If
            If feedBackMessages Is Nothing Then
                feedBackMessages = String.Empty
            End If

            ' Unlike feedBackMessages, prev_pathToThumbnail keeps the caller's value, including
            ' Nothing, when the procedure returns null.
            If command.Parameters("@prev_pathToThumbnail").Value IsNot DBNull.Value Then
                prev_pathToThumbnail = command.Parameters("@prev_pathToThumbnail").Value.ToString()
            End If

            Dim limitOfCounts As Integer = 0
            Integer.TryParse((command.Parameters("@LimitOfCountDocumentVersions").Value).ToString(), limitOfCounts)

            ' The id is written into documentVersion as well as returned, so the caller's object
            ' carries the new version id after a successful check-in.
            documentVersion.Id = command.Parameters("@ReturnId").Value
            Return documentVersion.Id
        End Function

        ''' <summary>
        ''' Returns True when Template_CheckDependence returns a nonzero value and False for 0. The
        ''' Integer return value is converted to Boolean on return.
        ''' </summary>
        Public Overrides Function InUse(documentId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Template_CheckDependence", conn)
            Try
                command.Parameters.Add("@templateId", SqlDbType.Int).Value = documentId
                command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                conn.Open()
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            Return command.Parameters("@ReturnResult").Value
        End Function

        ''' <summary>
        ''' Same pattern as InUse, with Template_IsUsedInFileType: one call, and a nonzero return
        ''' value means True.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInFileTypes(documentId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Template_IsUsedInFileType", conn)
            Try
                command.Parameters.Add("@TemplateId", SqlDbType.Int).Value = documentId
                command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                conn.Open()
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            Return command.Parameters("@ReturnResult").Value
        End Function

        ''' <summary>
        ''' Same pattern with Template_IsUsedInAgendaCommittee: a nonzero return value means the
        ''' template is used.
        ''' </summary>
        Public Overrides Function IsTemplateUsedInAgendaCommittee(documentId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Template_IsUsedInAgendaCommittee", conn)
            Try
                command.Parameters.Add("@TemplateId", SqlDbType.Int).Value = documentId
                command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                conn.Open()
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            Return command.Parameters("@ReturnResult").Value
        End Function

        ''' <summary>
        ''' Loads the documents named in a comma-separated id list. It returns them in the order the
        ''' ids appear in the list, not the order the procedure returns rows.
        ''' </summary>
        Public Overrides Function LoadListFromIdList(idList As String, Optional logViewContent As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim ObjectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim data As Document_LoadListFromListId
            Try
                ' The reader from Document_LoadListFromListId_DR closes its connection when it is
                ' closed. The Finally below therefore releases both, even if mapping a row throws.
                data = New Document_LoadListFromListId(Document_LoadListFromListId_DR(idList))
                While data.Read
                    Dim ObjectData As GartaNia.Fundamentals.Model.Document = New GartaNia.Fundamentals.Model.Document(Me.DatabaseProvider)
                    FillProperties(ObjectData, data)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If Not data Is Nothing Then
                    data.Close()
                End If
            End Try

            ' Reorders by scanning all loaded documents for each id in idList. Example: idList
            ' "7,3,5" with rows returned as 3,5,7 gives 7,3,5. An id listed twice adds the same
            ' Document object twice, and an id with no row is skipped. The work grows with the
            ' number of ids times the number of rows.
            Dim idArray() As String = idList.Split(",".ToCharArray())
            Dim ObjectListSorted As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)

            For i As Integer = 0 To (idArray.Count - 1)
                For Each objectdata As GartaNia.Fundamentals.Model.Document In ObjectList
                    ' System.Convert.ToInt32 throws on an entry that is not a number, including the empty
                    ' entry after a trailing comma.
                    If System.Convert.ToInt32(idArray(i)) = objectdata.Id Then
                        ObjectListSorted.Add(objectdata)
                    End If
                Next
            Next

            Return ObjectListSorted
        End Function

        ''' <summary>
        ''' Copies one Document_LoadListFromListId row into a Document. Each display name and
        ''' DeletedBy comes from a separate UserInformation.LoadById call, which also receives the
        ''' name stored in the row. A single row can therefore trigger several user lookups.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document_LoadListFromListId)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .AttachmentCount = dr.AttachmentCount
                .HasAttachment = dr.HasAttachment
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
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                ' LastUsed is the local time of loading, not a value read from the row.
                .LastUsed = DateTime.Now
                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .Type = CType(dr.Type, Enums.DocumentType)
                .TemplateId = dr.TemplateId
                .Summary = dr.Summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                ' IsOffline is True for any nonzero value in the column.
                .IsOffline = Not dr.IsOffline = 0
                .Status = dr.Status
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .DeletedDate = dr.DeletedDate
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, NodeType)
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)
                .MailListId = dr.MailListId
                ' LatestVersion is built only when the row has a version id above 0; otherwise it
                ' stays as the new Document has it. Its CertifiedBySigning is cast to SigningType,
                ' while the document's own CertifiedBySigning below is assigned as read.
                If dr.DocumentVersionId > 0 Then
                    .LatestVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)
                    With .LatestVersion
                        .Id = dr.DocumentVersionId
                        .Guid = dr.vGUID
                        .DocumentStoreId = dr.vDocumentStoreId
                        .Created = dr.vCreated
                        .CreatedById = dr.vCreatedBy
                        .CreatedByName = dr.vCreatedBy_Name
                        .CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.vCreatedBy, dr.vCreatedBy_Name)
                        .DocumentId = dr.RefDocumentId
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .Active = dr.Active
                        .ActiveDraft = dr.ActiveDraft
                        .Path = dr.Path
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                        .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)
                    End With
                End If

                .CertifiedBySigning = dr.CertifiedBySigning

                .Description = dr.Description
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                Dim test As GartaNia.Fundamentals.Model.DocumentVersion = .ActiveVersion

                ' A document with no file id that is not a template and sits under a mail-list
                ' folder loads its parent by ParentId as a Document. That costs one extra database
                ' load per such row. If the parent reports IsNotJournalizedDailyMailDocument, the
                ' row is flagged as its attachment. A missing parent leaves the flag unchanged.
                If .FileId <= 0 AndAlso .Type <> Enums.DocumentType.Template AndAlso .ParentType = NodeType.MailListFolder Then
                    Dim myDoc As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(DatabaseProvider, .ParentId, False, False, False, False, False, False, False)
                    If (myDoc IsNot Nothing) Then
                        If myDoc.IsNotJournalizedDailyMailDocument Then
                            .IsAttachmentToNotJournalizedDailyMail = True
                        End If
                    End If
                End If

                'For different signing providers
                .IdentityType = dr.IdentityType
                .IdentityValue = dr.IdentityValue
                .IdentityContactId = dr.IdentityContactId

                .SigningRoleTypeId = dr.SigningRoleTypeId
                .SigningMessageId = dr.SigningMessageId
                .UseAsSource = dr.UseAsSource

                .PACReferenceId = dr.PACReferenceId
            End With

        End Sub

        ''' <summary>
        ''' Opens the connection and returns a reader created with CloseConnection, so the caller
        ''' owns the reader and closing it closes the connection. If ExecuteReader throws, the
        ''' connection is closed here before rethrowing, because no reader exists to close it.
        ''' </summary>
        Private Function Document_LoadListFromListId_DR(idList As String) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadListFromListId", conn)
            ' @param carries the raw comma-separated id list, and @userId carries the provider's
            ' current user, sent as text.
            command.Parameters.Add("@param", SqlDbType.NVarChar).Value = idList
            command.Parameters.Add("@userId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId

            command.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads a page of documents under one parent for the document-list web part. Through
        ''' documentCountFromStartRow it reports the count the procedure gives from the start row
        ''' onward.
        ''' </summary>
        Public Overrides Function LoadDocumentListWebPartDocumentsByParent(parentId As Integer, parentType As GartaNia.Fundamentals.Enums.NodeType, loadDocumentContent As Boolean, numberOfEntries As Integer, startRowDocumentId As Integer, orderBy As GartaNia.Fundamentals.Model.Web.DocumentListWebPartOrderBy, ByRef documentCountFromStartRow As Integer, publishedDocumentsOnly As Boolean, includeFileSubNodesDocuments As Boolean, sortOrder As DocumentListWebPartSortOrder) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim objectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)

            ' Passed to LoadDocumentListWebPartDocumentsByParent_DR and read in the Finally for
            ' its @DocumentCountFromStartRow parameter.
            Dim _DocumentCountFromStartRow As SqlCommand

            Dim dr As Document_LoadDocumentListWebPartDocumentsByParent
            Try
                dr = New Document_LoadDocumentListWebPartDocumentsByParent(LoadDocumentListWebPartDocumentsByParent_DR(parentId, parentType, loadDocumentContent, numberOfEntries, startRowDocumentId, orderBy, publishedDocumentsOnly, includeFileSubNodesDocuments, _DocumentCountFromStartRow, sortOrder))
                While dr.Read
                    Dim objectData As New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
                ' Read only after dr.Close, because an ADO.NET command's output parameters are
                ' filled when its data reader is closed. System.Convert.ToInt32 throws on a DBNull
                ' value here rather than returning 0.
                documentCountFromStartRow = System.Convert.ToInt32(_DocumentCountFromStartRow.Parameters("@DocumentCountFromStartRow").Value)
            End Try

            Return objectList
        End Function

        ''' <summary>
        ''' Maps a web-part row. Unlike the other overload, it always creates a new ActiveVersion
        ''' holding only the version numbers, path and PDF paths, with no version id. It also fills
        ''' per-user flags such as Discussed and Viewed, and the permission-root fields.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document_LoadDocumentListWebPartDocumentsByParent)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = CType(dr.NodeType, NodeType)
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
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.Type = CType(dr.Type, Enums.DocumentType)
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Properties_LastEdited = dr.Properties_LastEdited
            ObjectData.Properties_LastEditedBy = dr.Properties_LastEditedBy
            ObjectData.Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
            ObjectData.Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
            ObjectData.Link = dr.Link
            ObjectData.LinkType = CType(dr.LinkType, LinkType)
            ObjectData.MailListId = dr.MailListId
            ' The fresh DocumentVersion replaces any ActiveVersion the Document had, so only the
            ' fields set below are present on it.
            ObjectData.ActiveVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)
            With ObjectData
                .ActiveVersion.MajorVersion = dr.MajorVersion
                .ActiveVersion.MinorVersion = dr.MinorVersion
                .LetterMailingListId = dr.LetterMailingListId
                .Description = dr.Description

                .ActiveVersion.Path = dr.Path

                .ActiveVersion.PathToPdf = dr.PathToPdf
                .ActiveVersion.PathToPdfA = dr.PathToPdfA
                .PathToThumbnail = dr.PathToThumbnail
                .PathToPreview = dr.PathToPreview
                .Number = dr.Number
                .OutlookItemKind = dr.OutlookItemKind

                .ActiveVersionTeaserImageDocumentId = dr.ActiveVersionTeaserImageDocumentId
                .ActiveVersionTeaserImageSize = dr.ActiveVersionTeaserImageSize
                .ActiveVersionWebCommentText = dr.ActiveVersionWebCommentText
                .HasNotes = dr.HasNotes
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .IsShortcut = dr.IsShortCut
                .ShortcutId = dr.ShortcutId
                'To flag viewed, read, discussed
                .Discussed = dr.Discussed

                .ImageSize = dr.ImageSize
                .Status = dr.Status
                .Viewed = dr.Viewed
                .Locked = dr.Locked
                .HasAttachment = dr.HasAttachment
                .ParentFileIsLocked = dr.ParentFileIsLocked

            End With
        End Sub

    End Class
End Namespace
