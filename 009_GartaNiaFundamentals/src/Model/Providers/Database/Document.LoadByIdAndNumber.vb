' Loads document records from SQL Server through stored procedures and turns each row into a
' Document model object. Private helpers ending in _DR, or named after the procedure, open a
' connection, bind the parameters (usually including the current user's id from
' DatabaseProvider.UserId), and return a SqlDataReader opened with
' CommandBehavior.CloseConnection. The public loaders wrap that reader in a typed reader class,
' read one row or every row, and copy the columns into a new Document through the FillProperties
' overload matching the reader type. Closing the wrapper in each Finally block therefore also
' releases the connection. Single-row loaders return Nothing when no row comes back, and list
' loaders return an empty list. Filling a document is not a pure copy: it also runs further
' lookups for user display names, the tree path, a parent document, and on the by-id path a
' OneDrive record.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Conversions
Imports SigningEnums


Namespace Model.Providers.Database

    Partial Public Class Document
        Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "Constructor"

#End Region

#Region "Public Methods"
#End Region

#Region "Private and internal Methods"

        ''' <summary>
        ''' Runs the stored procedure only for its two output parameters and joins them with the
        ''' caller's delimiter. For example, a document path "D:\Docs", a delimiter ";" and an image
        ''' path "D:\Img" give "D:\Docs;D:\Img". If the procedure leaves an output unset, its Value
        ''' is DBNull, whose ToString is an empty string, so that side of the delimiter comes back
        ''' empty rather than Nothing.
        ''' </summary>
        Public Overrides Function GetDocumentImageDataPath(ByVal documentId As Integer, ByVal pathesDelimiter As String) As String
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_GetDocumentImageDataPath", con)
            cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
            ' A size of -1 declares the output as NVARCHAR(MAX), so long paths are not cut off on
            ' the way back.
            cmd.Parameters.Add("@DocumentDataPath", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output
            cmd.Parameters.Add("@ImageDataPath", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output
            cmd.CommandType = CommandType.StoredProcedure

            Try
                con.Open()
                cmd.ExecuteNonQuery()

                ' Output parameter values are only filled in after ExecuteNonQuery has finished,
                ' so they must be read after that call and before the connection is closed.
                Return String.Concat(cmd.Parameters("@DocumentDataPath").Value.ToString(), pathesDelimiter, cmd.Parameters("@ImageDataPath").Value.ToString())
            Finally
                ' If Open itself throws, the state is still Closed and nothing is closed;
                ' otherwise the connection is released whether or not the procedure or the
                ' concatenation failed.
                If con.State = ConnectionState.Open Then
                    con.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the SearchData column of the first row the reader yields, or Nothing when there
        ''' is no row; any further rows are ignored.
        ''' </summary>
        Public Overrides Function GetSearchDataCompleteById(ByVal id As Integer) As String
            Dim dr As Document_GetSearchDataCompleteById
            Try
                dr = New Document_GetSearchDataCompleteById(Document_GetSearchDataCompleteById_DR(id))
                If (dr.Read) Then
                    Return dr.SearchData
                End If
            Finally
                ' dr is still Nothing if creating the reader or its wrapper throws before
                ' assignment, and this check keeps the Finally block from raising a
                ' NullReferenceException that would hide that original error.
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Passes Integer.MaxValue as the user id, which the helper treats as "use
        ''' DatabaseProvider.UserId". This makes it the current-user form of LoadDocumentByNumber.
        ''' Only the first row is filled, even though the procedure may return several; the rest are
        ''' discarded when the reader closes.
        ''' </summary>
        Public Overrides Function LoadDocumentsByNumber(ByVal number As String, Optional ByVal loadAlways As Boolean = False) As GartaNia.Fundamentals.Model.Document
            Dim document As GartaNia.Fundamentals.Model.Document
            Dim dr As Document_LoadDocumentsBySequenceYear
            Try
                dr = New Document_LoadDocumentsBySequenceYear(Document_LoadDocumentsBySequenceYear_DR(number, loadAlways, Integer.MaxValue))
                If (dr.Read) Then
                    document = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(document, dr)
                    Return document
                End If
            Finally
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Same as LoadDocumentsByNumber but runs the lookup for an explicit user id. Passing
        ''' Integer.MaxValue here falls back to the current user, exactly like the other method.
        ''' </summary>
        Public Overrides Function LoadDocumentByNumber(ByVal number As String, ByVal loadAlways As Boolean, ByVal userId As Integer) As GartaNia.Fundamentals.Model.Document
            Dim document As GartaNia.Fundamentals.Model.Document
            Dim dr As Document_LoadDocumentsBySequenceYear
            Try
                dr = New Document_LoadDocumentsBySequenceYear(Document_LoadDocumentsBySequenceYear_DR(number, loadAlways, userId))
                If (dr.Read) Then
                    document = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(document, dr)
                    Return document
                End If
            Finally
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies a by-number row into the document and resolves extra data through separate calls:
        ''' one UserInformation.LoadById per creator, editor, publisher, deleter and properties
        ''' editor, one for the version creator, a tree path query, and possibly a parent document
        ''' load. Filling one document can therefore cost several round trips on top of the reader's
        ''' own query.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document_LoadDocumentsBySequenceYear)
            'this Subroutine adds all the properties to the document
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = dr.NodeType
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
                ' Each display name comes from its own UserInformation.LoadById call, given both
                ' the user id and the user name stored on the row.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                ' LastUsed is stamped with the local clock at load time, not read from the row, so
                ' each load of the same document yields a different value.
                .LastUsed = Date.Now
                .Type = dr.Type
                .TemplateId = dr.TemplateId
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .Responsible = dr.Responsible
                .Status = dr.Status
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .DeletedDate = dr.DeletedDate
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = dr.DeletedNodeType
                ' Unlike the other user fields, DeletedBy receives the whole UserInformation
                ' object rather than a display name, and it is looked up with an empty name.
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
                .Link = dr.Link
                .LinkType = dr.LinkType
                .MailListId = dr.MailListId
                ' The tree path is built by a separate query keyed on this document's id with
                ' NodeType.Document; the two False flags are passed as they stand.
                .TreePath = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, dr.DocumentId, NodeType.Document, False, False)

                ' A DocumentVersionId of 0 or less means the row carried no version, so
                ' LatestVersion is left as the constructor set it. Only a positive id creates and
                ' fills a DocumentVersion from the v-prefixed and version columns.
                If (dr.DocumentVersionId > 0) Then
                    .LatestVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)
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
                        .Description = dr.VersionDescription
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                        .PathToPdf = dr.PathToPdf
                        .PathToPdfA = dr.PathToPdfA
                        .CertifiedBySigning = dr.CertifiedBySigning
                    End With
                End If
                ' The document-level signing flag is set whether or not a version row exists,
                ' through the property's indexed form with False.
                .CertifiedBySigning(False) = dr.CertifiedBySigning
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .AutomaticDiscardedDate = dr.AutomaticDiscardedDate
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .HasShortcut = dr.HasShortcut

                ' A document with no file (FileId 0 or less) that is not a template and whose
                ' parent node is another document is checked as a possible attachment. For
                ' example, FileId 0, a normal type and ParentType Document with ParentId 42 loads
                ' document 42 with every optional load off. The flag is set only if that parent
                ' exists and reports IsNotJournalizedDailyMailDocument.
                If (.FileId <= 0 AndAlso .Type <> Enums.DocumentType.Template AndAlso .ParentType = NodeType.Document) Then
                    Dim parentDocument = GartaNia.Fundamentals.Model.Document.LoadById(DatabaseProvider, .ParentId, False, False, False, False, False, False, False)
                    If (parentDocument IsNot Nothing AndAlso parentDocument.IsNotJournalizedDailyMailDocument) Then
                        .IsAttachmentToNotJournalizedDailyMail = True
                    End If
                End If
                .AgendaItemId = dr.AgendaItemId

                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .Description = dr.Description
                .Summary = dr.Summary
                .IdentityType = dr.IdentityType
                .IdentityValue = dr.IdentityValue
                .IdentityContactId = dr.IdentityContactId
                .UseAsSource = dr.UseAsSource
            End With
        End Sub

        Private Function Document_LoadDocumentsBySequenceYear_DR(ByVal number As String, ByVal loadAlways As Boolean, Optional ByVal userId As Integer = Integer.MaxValue) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_GetDocumentsByNumber", con)
            cmd.Parameters.Add("@number", SqlDbType.NVarChar, 30).Value = number
            cmd.Parameters.Add("@LoadAlways", SqlDbType.Bit).Value = loadAlways
            ' Integer.MaxValue is the sentinel for "no explicit user". For example,
            ' LoadDocumentsByNumber sends DatabaseProvider.UserId, while LoadDocumentByNumber(...,
            ' 17) sends 17.
            If (userId = Integer.MaxValue) Then
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Else
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            End If

            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            ' CloseConnection ties the connection's lifetime to the reader, which is why the
            ' callers only close the reader.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads the same row as LoadById and fills it the same way, but runs none of LoadById's
        ''' follow-up steps. It writes no view log and skips parts, journal items, subjects, agenda
        ''' item, mail list and conversations.
        ''' </summary>
        Public Function LoadByIdForPMS(ByVal id As Integer) As GartaNia.Fundamentals.Model.Document

            Dim dr As DocumentLoadById
            Dim document As GartaNia.Fundamentals.Model.Document
            Try
                ' dr stays Nothing if the reader call throws, which the Finally block checks
                ' before closing.
                dr = New DocumentLoadById(DocumentLoadById_DR(id))
                If (dr.Read) Then
                    document = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(document, dr)
                    Return document
                End If
            Finally
                ' Close das DataReader
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Fills the document from the by-id row, then adds optional data according to the flags.
        ''' When both log flags are set, only the ViewProperties entry is written, because it is
        ''' tested first. Subjects are loaded on every successful call, and the agenda item is
        ''' loaded whenever AgendaItemId is positive, regardless of flags. All follow-up loads run
        ''' inside the Try block, so the reader and its connection stay open until they finish.
        ''' </summary>
        Public Overrides Function LoadById(ByVal id As Integer, ByVal isLoadParts As Boolean, Optional ByVal logViewProperties As Boolean = False, Optional ByVal logViewContent As Boolean = False, Optional ByVal loadAllProperties As Boolean = False, Optional ByVal loadMailList As Boolean = False, Optional ByVal loadKeyWords As Boolean = False, Optional ByVal loadConversations As Boolean = False) As GartaNia.Fundamentals.Model.Document

            Dim dr As DocumentLoadById
            Dim document As GartaNia.Fundamentals.Model.Document
            Try
                dr = New DocumentLoadById(DocumentLoadById_DR(id))
                If (dr.Read) Then
                    document = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(document, dr)
                    If document IsNot Nothing Then
                        If logViewProperties Then
                            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, id, document.TableIdForLogging, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewProperties, "", String.Empty, 0)
                        ElseIf logViewContent Then
                            ' The content-view entry records the latest version's ToString under
                            ' the label "Document Version", with the document's TableIdForLogging
                            ' as the table.
                            GartaNia.Fundamentals.Model.Log.LogEntry.Log(DatabaseProvider, id, document.TableIdForLogging, DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.ViewContent, "", GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString("Document Version", "", document.LatestVersion.ToString), 0)
                        End If
                    End If

                    ' Parts and journal items are both keyed on the document id with
                    ' TableId.Document and loaded only when isLoadParts is set.
                    If (isLoadParts) Then
                        document.PartList = Me.Provider.Part.LoadByParent(document.Id, TableId.Document, False, False)
                        ' JournalItems is assigned through its indexed form with True.
                        document.JournalItems(True) = Me.Provider.Item.LoadSelection(TableId.Document, document.Id)
                    End If

                    If loadAllProperties Then
                        document.ExternalPublishList = GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.LoadByRecordId(DatabaseProvider, document.Id, TableId.Document, True)
                        ' Excel references are loaded only when the license has the
                        ' ExcelDocumentReferences module and the document's extension is one that
                        ' IsExcelReferencedDocumentExtension accepts; both conditions must hold.
                        If (License.HasModule(LicenseType.ExcelDocumentReferences) AndAlso GartaNia.Fundamentals.Model.Document.IsExcelReferencedDocumentExtension(document.Extension)) Then
                            document.ReferencedExcelDocuments = document.LoadExcelReferences()
                        End If
                    End If

                    ' A MailListId of 0 or less means no mail list, so no load is attempted even
                    ' when loadMailList is set.
                    If loadMailList AndAlso document.MailListId > 0 Then
                        document.DocumentMailList = Global.GartaNia.Fundamentals.Model.MailList.DocumentMailList.LoadByDocumentId(Me.Provider, document.Id)
                    End If

                    ' Subjects are loaded on every path through this method, not only when
                    ' loadAllProperties is set.
                    document.Subjects = Me.Provider.Subject.LoadSubjectListForObject(document.Id, TableId.Document)
                    If (document.AgendaItemId > 0) Then
                        ' AgendaItem is assigned through its indexed form with False.
                        document.AgendaItem(False) = Me.Provider.AgendaItem.LoadById(document.AgendaItemId)
                    End If

                    If loadConversations Then
                        document.ConversationItems = Me.Provider.ConversationV2.LoadByParent(document.Id, TableId.Document)
                    End If

                    ' Returning from inside Try still runs the Finally block, so the reader and
                    ' its connection are closed after all the follow-up loads above.
                    Return document
                End If
            Finally
                ' Close das DataReader
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Fills a document from the by-id row, which carries more columns than the by-number row.
        ''' It adds email subject, store name, offline state, version approval, merge, signing,
        ''' identity and public-access fields, and a OneDrive lookup. It shares the same per-user
        ''' display name lookups, version guard and parent attachment check.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As DocumentLoadById)
            'this Subroutine adds all the properties to the document
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = dr.NodeType
                .FileId = dr.FileId
                .FileStatus = dr.FileStatus
                .Title = dr.Title
                .EmailSubject = dr.EmailTemplateSubject
                .DocumentTypeId = dr.DocumentTypeId
                .Guid = dr.GUID
                .CheckOutPath = dr.CheckOutPath
                .CheckOutToId = dr.CheckOutTo
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = dr.Deleted
                .Name = dr.Name
                .Extension = dr.Extension
                .NearestOUName = dr.NearestOUName
                .CustomData = dr.CustomData
                .HasNotes = dr.HasNotes
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastUsed = Date.Now
                .Type = dr.Type
                .TemplateId = dr.TemplateId
                .Summary = dr.Summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                ' The offline column is an integer, so any non-zero value means offline. For
                ' example, a value of 1 makes IsOffline True and takes OfflineState from
                ' FullOffline, while 0 forces OfflineState.NotSet whatever FullOffline holds.
                .IsOffline = (dr.IsOffline <> 0)
                If (.IsOffline) Then
                    .OfflineState = dr.FullOffline
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .Status = dr.Status
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .DeletedDate = dr.DeletedDate
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = dr.DeletedNodeType
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.DeletedBy, "")
                .Properties_LastEdited = dr.Properties_LastEdited
                .Properties_LastEditedBy = dr.Properties_LastEditedBy
                .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
                .Properties_LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
                .DocumentStoreName = dr.DocumentStoreName
                .Responsible = dr.Responsible

                ' As in the by-number fill, a version object is created only for a positive
                ' DocumentVersionId. This row additionally supplies the latest active version's
                ' approval flag.
                If (dr.DocumentVersionId > 0) Then
                    .LatestVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)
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
                        .Description = dr.VersionDescription
                        .FileSize = dr.FileSize
                        .ImageSize = dr.ImageSize
                        .PathToPdf = dr.PathToPdf
                        .PathToPdfA = dr.PathToPdfA
                        .Approved = dr.LatestActiveVersion_Approved
                        ' Inside the inner With block, this targets the same LatestVersion object
                        ' as the dotted assignments above it.
                        ObjectData.LatestVersion.CertifiedBySigning = dr.CertifiedBySigning
                    End With
                End If
                ' The document-level signing flag is set from the same column even when no version
                ' object was created.
                ObjectData.CertifiedBySigning(False) = dr.CertifiedBySigning

                .Link = dr.Link
                .LinkType = dr.LinkType
                .MailListId = dr.MailListId
                .Locked = dr.Locked
                .Description = dr.Description
                .DefaultNameFormat = dr.DefaultNameFormat
                .DisableMerge = dr.DisableMerge
                .DisabledMergeExtension = dr.DisabledMergeExtension
                .ExternalPublishSitePath = dr.ExternalPublishSitePath
                .CheckOutDate = dr.CheckOutDate
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .SubscriptionId = dr.SubscriptionId

                .LetterMailingListId = dr.LetterMailingListId
                .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
                .NumberSeriesDisplayName(False) = dr.NumberSeriesDisplayName
                .CreationPath = dr.CreationPath
                .OutlookItemKind = dr.OutlookItemKind
                .HasShortcut = dr.HasShortcut

                .ArchivingAction = dr.ArchivingAction
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .DeliveryType = dr.DeliveryType
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .TemplateVersion = dr.TemplateVersion
                ' CheckOutInWeb and Discussed arrive as integers and become True for any non-zero
                ' value.
                .CheckOutInWeb = (dr.CheckOutInWeb <> 0)
                .Confidential = dr.Confidential
                .IdentityType = dr.IdentityType
                .IdentityValue = dr.IdentityValue
                .IsDailyMail = dr.IsDailyMail
                .IdentityContactId = dr.IdentityContactId
                .Discussed = (dr.discussed <> 0)
                .DocumentDirection = dr.DocumentDirection
                .PublicAccess = dr.PublicAccess
                .UseAsSource = dr.UseAsSource
                .PACReferenceId = dr.PACReferenceId
                .PublicAccessStatus = dr.PublicAccessStatus
                .AgendaItemId = dr.AgendaItemId
                .IsWriteProtected = dr.IsWriteProtected
                .CurrencyId = dr.CurrencyId

                .Locked = dr.Locked
                .ParentFileIsLocked = dr.ParentFileIsLocked
                .PhraseMergeType = dr.PhraseMergeType
                .PhraseMergeCustomFieldId = dr.PhraseMergeCustomFieldId
                .HasAttachment = dr.HasAttachment
                .IsPDFProtected = dr.IsPDFProtected

                ' Same attachment check as in the by-number fill. It runs only after FileId, Type
                ' and ParentType have been assigned above, since it reads them back from the
                ' document.
                If (.FileId <= 0 AndAlso .Type <> Enums.DocumentType.Template AndAlso .ParentType = NodeType.Document) Then
                    Dim parentDocument = GartaNia.Fundamentals.Model.Document.LoadById(DatabaseProvider, .ParentId, False, False, False, False, False, False, False)
                    If (parentDocument IsNot Nothing AndAlso parentDocument.IsNotJournalizedDailyMailDocument) Then
                        .IsAttachmentToNotJournalizedDailyMail = True
                    End If
                End If
                ' SqlServerUtcDate holds the database server's UTC clock as returned with the row,
                ' unlike LastUsed, which uses the local clock.
                .SqlServerUtcDate = dr.SqlServerUtcDate

                .SigningRoleTypeId = dr.SigningRoleTypeId
                .SkipRequestSigningForm = dr.SkipRequestSigningForm
                .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor

                .PhraseMergePostAlias = dr.PhraseMergePostAlias
                .PhraseMergeCustomFieldValueString = dr.PhraseMergeCustomFieldString

                .SigningMessageId = dr.SigningMessageId
                .IsInProcessSigning = dr.IsInProcessSigning
                .DateTaken = dr.DateTaken

                ' The OneDrive record is looked up by document id and TableId.Document in a
                ' separate call for every document filled through this overload.
                .OneDriveItem = GartaNia.Fundamentals.Model.OneDrive.PublishedToOneDriveItem.LoadByRecord(DatabaseProvider, .Id, TableId.Document)
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
            End With

        End Sub

        ''' <summary>
        ''' Builds the by-id reader from the procedure variant without search data, filtered by the
        ''' current user's id. The caller must close the reader to release the connection.
        ''' </summary>
        Private Function DocumentLoadById_DR(ByVal Id As Integer) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_SelectById_WithoutSearchData", con)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Uses a separate reader type that carries search data and fills through that type's
        ''' FillProperties overload; it performs none of LoadById's optional loads.
        ''' </summary>
        Public Overrides Function LoadByIdWithSearchData(id As Integer) As GartaNia.Fundamentals.Model.Document
            Dim dr As DocumentLoadByIdWithSearchData
            Dim document As GartaNia.Fundamentals.Model.Document
            Try
                dr = New DocumentLoadByIdWithSearchData(DocumentLoadByIdWithSearchData_DR(id))
                If (dr.Read) Then
                    document = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(document, dr)
                    Return document
                End If
            Finally
                ' Close das DataReader falls noch nicht geschehen
                If (dr IsNot Nothing) Then
                    dr.Close()
                End If
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads every row for the parent id into a new Document each, so no rows yields an empty
        ''' list rather than Nothing. If a fill throws midway, the exception propagates and the
        ''' documents already read are lost.
        ''' </summary>
        Public Overrides Function LoadDocumentListByParentId(ByVal parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)

            Dim docList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim doc As GartaNia.Fundamentals.Model.Document
            Dim dr As Document_LoadDocumentListByParentId
            Try
                dr = New Document_LoadDocumentListByParentId(DocumentLoadDocumentListByParentId(parentId))

                While dr.Read

                    doc = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(doc, dr)
                    docList.Add(doc)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()

            End Try

            Return docList
        End Function

        ''' <summary>
        ''' Same pattern as LoadDocumentListByParentId, keyed on the file id and filled through the
        ''' online-documents reader's overload; an empty file gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAllOnlineDocumentsInFile(ByVal fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)

            Dim docList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim doc As GartaNia.Fundamentals.Model.Document
            Dim dr As Document_LoadAllOnlineDocumentsInFile
            Try
                dr = New Document_LoadAllOnlineDocumentsInFile(DocumentLoadAllOnlineDocumentsInFile(fileId))

                While dr.Read

                    doc = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(doc, dr)
                    docList.Add(doc)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()

            End Try

            Return docList
        End Function

        ''' <summary>
        ''' Same pattern for documents marked offline in the file, filled with the reduced overload
        ''' below; an empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAllMarkedOfflineInFile(ByVal fileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)

            Dim docList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Document)
            Dim doc As GartaNia.Fundamentals.Model.Document
            Dim dr As Document_LoadAllMarkedOfflineInFile
            Try
                dr = New Document_LoadAllMarkedOfflineInFile(DocumentLoadAllMarkedOfflineInFile(fileId))

                While dr.Read

                    doc = New GartaNia.Fundamentals.Model.Document(DatabaseProvider)
                    FillProperties(doc, dr)
                    docList.Add(doc)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()

            End Try

            Return docList
        End Function

        ''' <summary>
        ''' Fills only the subset of columns the offline listing returns. It does no user
        ''' display-name lookups, no tree path, no parent attachment check and no OneDrive lookup,
        ''' so each row costs no extra queries. The version object, when present, gets only id,
        ''' creation, version numbers, active flags and path.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Document, dr As Document_LoadAllMarkedOfflineInFile)
            'this Subroutine adds all the properties to the document
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = dr.NodeType
                .FileId = dr.FileId
                .Title = dr.Title
                .CheckOutPath = dr.CheckOutPath
                .CheckOutToId = dr.CheckOutTo
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = dr.Deleted
                .Name = dr.Name
                .Number = dr.Number
                .Extension = dr.Extension
                ' CBool turns any non-zero offline value into True, and OfflineState is taken from
                ' FullOffline only in that case.
                .IsOffline = CBool(dr.IsOffline)
                If (.IsOffline) Then
                    .OfflineState = dr.FullOffline
                Else
                    .OfflineState = OfflineState.NotSet
                End If
                .LastEdited = dr.LastEdited
                .LastUsed = Date.Now
                .IsOffline = CBool(dr.IsOffline)
                .Status = dr.Status
                ' As elsewhere, only a positive DocumentVersionId creates the version object;
                ' otherwise LatestVersion is left untouched.
                If (dr.DocumentVersionId > 0) Then
                    .LatestVersion = New GartaNia.Fundamentals.Model.DocumentVersion(DatabaseProvider)
                    With .LatestVersion
                        .Id = dr.DocumentVersionId
                        .Created = dr.vCreated
                        .CreatedById = dr.vCreatedBy
                        .MajorVersion = dr.MajorVersion
                        .MinorVersion = dr.MinorVersion
                        .Active = dr.Active
                        .ActiveDraft = dr.ActiveDraft
                        .Path = dr.Path
                    End With
                End If
                .Locked = dr.Locked
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .Type = dr.Type
                .Link = dr.Link
                .LinkType = dr.LinkType
                .IsLetterMergeSourceShortcut = dr.IsLetterMergeSourceShortCut
                .PermissionRootRecordId = dr.PermissionRootRecordId
                .PermissionRootTableId = dr.PermissionRootTableId
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With
        End Sub

        ''' <summary>
        ''' Builds the offline-documents reader for one file, filtered by the current user's id. As
        ''' with the other helpers, the connection closes only when the returned reader is closed.
        ''' </summary>
        Private Function DocumentLoadAllMarkedOfflineInFile(fileId As Integer) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Document_SelectAllMarkedOfflineInFile", con)
            cmd.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

    End Class

End Namespace
