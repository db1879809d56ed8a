' Loads documents from SQL Server stored procedures for several callers: web-part lists,
' web-client checkouts, web comment attachments, explicit id lists and OneDrive ids. It also runs
' two scalar checks and a template move. Each load follows one pattern: a private _DR function
' opens a connection, builds the stored-procedure command and returns a reader opened with
' CommandBehavior.CloseConnection. The public method wraps that reader in a typed row class, calls
' the matching FillProperties overload once per row, and closes the reader in Finally, which also
' closes the connection. When a procedure returns an output value alongside its rows, the _DR
' function hands the command back by reference so the caller can read that output after closing
' the reader.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.Xml.Serialization
Imports System.Data.SqlTypes
Imports System.IO
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
Partial Public Class Document
    Inherits Providers.Document

#Region "Data Access"

#Region "LoadDocumentListWebPartDocumentsByParent"

    Private Function LoadDocumentListWebPartDocumentsByParent_DR(parentId As Integer, parentType As NodeType, loadDocumentContent As Boolean, numberOfEntries As Integer, startRowDocumentId As Integer, orderBy As Model.Web.DocumentListWebPartOrderBy, publishedDocumentsOnly As Boolean,
                                                                includeFileSubNodesDocuments As Boolean, ByRef currentSqlCommand As SqlCommand, sortOrder As Model.Web.DocumentListWebPartSortOrder) As SqlDataReader
        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadListWebPartDocumentsByParent", MySqlConnection)

        With MySqlCommand
            .Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            .Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
            .Parameters.Add("@LoadDocumentContent", SqlDbType.Bit).Value = loadDocumentContent
            .Parameters.Add("@NumberOfEntries", SqlDbType.Int).Value = numberOfEntries
            ' Paging is passed as a starting document id plus an entry count, not as a row offset.
            ' How the start row is located is left to the procedure.
            .Parameters.Add("@StartRowDocumentId", SqlDbType.Int).Value = startRowDocumentId
            ' The user id here comes from Provider.CurrentUser. The other loads in this file take
            ' DatabaseProvider.UserId or DatabaseProvider.CurrentUser instead.
            .Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            ' Enums are sent as their integer values, so renumbering NodeType,
            ' DocumentListWebPartOrderBy or DocumentListWebPartSortOrder changes what the
            ' procedure receives.
            .Parameters.Add("@OrderBy", SqlDbType.Int).Value = CInt(orderBy)
            .Parameters.Add("@SortOrder", SqlDbType.Int).Value = CInt(sortOrder)
            .Parameters.Add("@PublishedDocumentsOnly", SqlDbType.Bit).Value = publishedDocumentsOnly
            .Parameters.Add("@IncludeFileSubNodesDocuments", SqlDbType.Bit).Value = includeFileSubNodesDocuments
            ' Output-only parameter; it holds no value until the reader returned below has been
            ' closed.
            .Parameters.Add("@DocumentCountFromStartRow", SqlDbType.Int).Direction = ParameterDirection.Output
            .CommandType = CommandType.StoredProcedure
        End With

        MySqlConnection.Open()
        currentSqlCommand = MySqlCommand
        ' CloseConnection ties the connection's lifetime to the reader, so this function never
        ' closes the connection it opened. Whoever receives the reader must close it.
        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region ' LoadDocumentListWebPartDocumentsByParent

#Region "LoadCheckedOutFromWebClient"

    ''' <summary>
    ''' Returns the documents checked out through the web client for userId, and sets
    ''' TotalCheckedOutDocumentsCount from the procedure's output parameter. When no rows match, the
    ''' list is empty but the count is still read from the output.
    ''' </summary>
    Public Overrides Function LoadCheckedOutFromWebClient(userId As Integer, ByRef TotalCheckedOutDocumentsCount As Integer) As GartaNiaObjectList(Of Model.Document)
        Dim oResult As New GartaNiaObjectList(Of Model.Document)

        Dim currentSqlCommand As SqlCommand
        Dim dr As Document_LoadCheckedOutFromWebClient

        Try

            ' The _DR call assigns currentSqlCommand by reference before it returns the reader,
            ' which is what lets the Finally block reach the output parameter.
            dr = New Document_LoadCheckedOutFromWebClient(LoadCheckedOutFromWebClient_DR(userId, currentSqlCommand))
            Do While dr.Read()
                Dim newDocument As New Model.Document(Me.DatabaseProvider)
                ' The FillProperties overload is chosen by the typed row class, so each
                ' procedure's column set maps through its own overload.
                Me.FillProperties(newDocument, dr)
                oResult.Add(newDocument)
            Loop

        Finally
            ' dr stays Nothing if the _DR call or the wrapper constructor throws, hence the check
            ' before closing.
            If Not (dr Is Nothing) Then
                dr.Close()
            End If
            ' This is read only after dr.Close, because output parameters of a command executed
            ' with a reader are populated once that reader is closed. Convert.ToInt32 turns the
            ' boxed value into the ByRef result.
            TotalCheckedOutDocumentsCount = System.Convert.ToInt32(currentSqlCommand.Parameters.Item("@TotalCheckedOutDocumentsCount").Value)
        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Copies one row of the web-client checkout load onto a document. It sets no display names and
    ''' no thumbnail or preview paths. The active version gets only its version numbers and file
    ''' paths.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.Document, dr As Document_LoadCheckedOutFromWebClient)
        With ObjectData
            .Id = CType(dr.DocumentId, Integer)
            .ParentId = CType(dr.RefNodeId, Integer)
            .ParentType = CType(dr.NodeType, NodeType)
            .FileId = CType(dr.FileId, Integer)
            .Title = CType(dr.Title, String)
            .Guid = CType(dr.GUID, String)
            .CheckOutPath = CType(dr.CheckOutPath, String)
            .CheckOutToId = CType(dr.CheckOutTo, Integer)
            .DocumentStoreId = CType(dr.DocumentStoreId, Integer)
            .Deleted = dr.Deleted
            .Name = CType(dr.Name, String)
            .Extension = CType(dr.Extension, String)
            .DocumentTypeId = CType(dr.DocumentTypeId, Integer)
            .Created = CType(dr.Created, DateTime)
            .CreatedBy = CType(dr.CreatedBy, Integer)
            .CreatedBy_Name = CType(dr.CreatedBy_Name, String)
            .LastEdited = CType(dr.LastEdited, DateTime)
            .LastEditedBy = CType(dr.LastEditedBy, Integer)
            .LastEditedBy_Name = CType(dr.LastEditedBy_Name, String)
            ' LastUsed is stamped with the local time of loading, not read from the row, so two
            ' loads of the same document give different values.
            .LastUsed = CType(System.DateTime.Now, DateTime)
            .Type = CType(dr.Type, Enums.DocumentType)
            .TemplateId = CType(dr.TemplateId, Integer)
            .Summary = CType(dr.Summary, String)
            .Number = CType(dr.Number, String)
            .Published = CType(dr.Published, DateTime)
            .PublishedBy = CType(dr.PublishedBy, Integer)
            .PublishedBy_Name = CType(dr.PublishedBy_Name, String)
            .Properties_LastEdited = CType(dr.Properties_LastEdited, DateTime)
            .Properties_LastEditedBy = CType(dr.Properties_LastEditedBy, Integer)
            .Properties_LastEditedBy_Name = CType(dr.Properties_LastEditedBy_Name, String)
            .Link = dr.Link
            .LinkType = CType(dr.LinkType, LinkType)
            .MailListId = dr.MailListId
            .PermissionRootRecordId = dr.PermissionRootRecordId
            .PermissionRootTableId = dr.PermissionRootTableId
            .PermissionsDisconnected = CType(dr.PermissionsDisconnected, Boolean)
            ' A new DocumentVersion is created for every row, so ActiveVersion never carries state
            ' from another document. Its paths are filled a few lines further down.
            .ActiveVersion = New Model.DocumentVersion(Me.DatabaseProvider)
            With .ActiveVersion
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
            End With
            .LetterMailingListId = dr.LetterMailingListId
            .Description = dr.Description
            .ActiveVersion.Path = dr.Path
            .ActiveVersion.PathToPdf = dr.PathToPdf
            .ActiveVersion.PathToPdfA = dr.PathToPdfA
            .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
            ' Among the overloads in this file, only this one reads the web-edit token and the
            ' is-being-edited flag.
            .WebEditedDocumentToken = CType(dr.WebEditedDocumentToken, String)
            .DocumentIsBeingEditedNow = CType(dr.DocumentIsBeingEditedNow, Boolean)
        End With

    End Sub

    Private Function LoadCheckedOutFromWebClient_DR(userId As Integer, ByRef currentSqlCommand As SqlCommand) As SqlDataReader

        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadCheckedOutFromWebClient", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            .Parameters.Add("@TotalCheckedOutDocumentsCount", SqlDbType.Int).Direction = ParameterDirection.Output
            .CommandType = CommandType.StoredProcedure

        End With
        MySqlConnection.Open()
        currentSqlCommand = MySqlCommand

        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region ' LoadCheckedOutFromWebClient

#Region "LoadByWebCommentAttachmentId"

    ''' <summary>
    ''' Returns the document linked to one web comment attachment, or Nothing when the procedure
    ''' returns no row.
    ''' </summary>
    Public Overrides Function LoadByWebCommentAttachmentId(webCommentAttachmentId As Integer) As Model.Document
        Dim oResult As Model.Document = Nothing

        Dim dr As DocumentLoadByWebCommentAttachmentId

        Try

            dr = New DocumentLoadByWebCommentAttachmentId(LoadByWebCommentAttachmentId_DR(webCommentAttachmentId))
            ' Each row replaces oResult, so if several rows come back the last one is kept. With
            ' zero rows oResult stays Nothing.
            Do While dr.Read()
                oResult = New Model.Document(Me.DatabaseProvider)
                Me.FillProperties(oResult, dr)
            Loop

        Finally
            If Not (dr Is Nothing) Then
                dr.Close()
            End If
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Maps one row of the attachment load. Besides raw ids and names, it resolves four display
    ''' names through UserInformation.LoadById, one call per user column. It also copies the active
    ''' version's creation date and image size.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.Document, dr As DocumentLoadByWebCommentAttachmentId)
        With ObjectData
            .Id = CType(dr.DocumentId, Integer)
            .ParentId = CType(dr.RefNodeId, Integer)
            .ParentType = CType(dr.NodeType, NodeType)
            .FileId = CType(dr.FileId, Integer)
            .Title = CType(dr.Title, String)
            .DocumentTypeId = CType(dr.DocumentTypeId, Integer)
            .Guid = CType(dr.GUID, String)
            .CheckOutPath = CType(dr.CheckOutPath, String)
            .CheckOutToId = CType(dr.CheckOutTo, Integer)
            .DocumentStoreId = CType(dr.DocumentStoreId, Integer)
            .Deleted = dr.Deleted
            .Name = CType(dr.Name, String)
            .Extension = CType(dr.Extension, String)
            .CustomData = CType(dr.CustomData, String)
            .Summary = dr.Summary
            .Created = CType(dr.Created, DateTime)
            .CreatedBy = CType(dr.CreatedBy, Integer)
            .CreatedBy_Name = CType(dr.CreatedBy_Name, String)
            ' LoadById receives both the user id and the stored name from the row. The display
            ' name it returns is kept alongside the raw name.
            .CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .LastEdited = CType(dr.LastEdited, DateTime)
            .LastEditedBy = CType(dr.LastEditedBy, Integer)
            .LastEditedBy_Name = CType(dr.LastEditedBy_Name, String)
            .LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastUsed = CType(System.DateTime.Now, DateTime)
            .Published = CType(dr.Published, DateTime)
            .PublishedBy = CType(dr.PublishedBy, Integer)
            .PublishedBy_Name = CType(dr.PublishedBy_Name, String)
            .PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            .Type = CType(dr.Type, Enums.DocumentType)
            .TemplateId = CType(dr.TemplateId, Integer)
            ' These columns are assigned without CType, so any conversion happens in the row class
            ' or through Visual Basic's implicit conversion.
            .Properties_LastEdited = dr.Properties_LastEdited
            .Properties_LastEditedBy = dr.Properties_LastEditedBy
            .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
            .Properties_LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
            .Link = dr.Link
            .LinkType = CType(dr.LinkType, LinkType)
            .MailListId = dr.MailListId
            .ActiveVersion = New Model.DocumentVersion(Me.DatabaseProvider)
            With .ActiveVersion
                .MajorVersion = CType(dr.MajorVersion, Integer)
                .MinorVersion = CType(dr.MinorVersion, Integer)
                ' Only this overload sets the active version's creation date, taken from the
                ' ActiveVersionCreated column.
                .Created = CType(dr.ActiveVersionCreated, DateTime)
            End With
            .LetterMailingListId = dr.LetterMailingListId
            .Description = CType(dr.Description, String)
            .ActiveVersion.Path = dr.Path
            .ActiveVersion.PathToPdf = dr.PathToPdf
            .ActiveVersion.PathToPdfA = dr.PathToPdfA

            ' Image size is stored on the active version here, whereas the id-list overload stores
            ' it on the document itself.
            .ActiveVersion.ImageSize = dr.ImageSize
            .PathToThumbnail = dr.PathToThumbnail
            .PathToPreview = dr.PathToPreview

            .Number = dr.Number
            .PermissionRootRecordId = CType(dr.PermissionRootRecordId, Integer)
            .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
            .PermissionsDisconnected = CType(dr.PermissionsDisconnected, Boolean)
            .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
        End With

    End Sub

    ''' <summary>
    ''' Runs Document_LoadByWebCommentAttachmentId with the provider's user id. No output parameter
    ''' is involved, so the command is not handed back.
    ''' </summary>
    Private Function LoadByWebCommentAttachmentId_DR(webCommentAttachmentId As Integer) As SqlDataReader

        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadByWebCommentAttachmentId", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@WebCommentAttachmentId", SqlDbType.Int).Value = webCommentAttachmentId
            .Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            .CommandType = CommandType.StoredProcedure

        End With
        MySqlConnection.Open()
        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region ' LoadByWebCommentAttachmentId

#Region "LoadListByDocumentIds"

    ''' <summary>
    ''' Loads the documents named in documentIds, which arrives as one NVarChar string. The
    ''' procedure parses that string, so its separator format is whatever
    ''' Document_LoadListByDocumentIds expects. Documents are added in the order the reader returns
    ''' them.
    ''' </summary>
    Public Overrides Function LoadDocumentListByDocumentIds(documentIds As String, loadDocumentContent As Boolean) As GartaNiaObjectList(Of Model.Document)
        Dim oResult As New GartaNiaObjectList(Of Model.Document)

        Dim dr As Document_LoadDocumentListByDocumentIds

        Try

            dr = New Document_LoadDocumentListByDocumentIds(LoadDocumentListByDocumentIds_DR(documentIds, loadDocumentContent))
            Do While dr.Read()
                Dim newDocument As New Model.Document(Me.DatabaseProvider)
                Me.FillProperties(newDocument, dr)
                oResult.Add(newDocument)
            Loop

        Finally
            If Not (dr Is Nothing) Then
                dr.Close()
            End If
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Maps one row of the id-list load. Compared with the attachment overload, it adds FileStatus,
    ''' Status, the teaser image fields and the active version's web comment text. It keeps
    ''' ImageSize on the document instead of the version.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.Document, dr As Document_LoadDocumentListByDocumentIds)
        With ObjectData
            .Id = CType(dr.DocumentId, Integer)
            .ParentId = CType(dr.RefNodeId, Integer)
            .ParentType = CType(dr.NodeType, NodeType)
            .FileId = CType(dr.FileId, Integer)
            .FileStatus = CType(dr.FileStatus, Integer)
            .Title = CType(dr.Title, String)
            .DocumentTypeId = dr.DocumentTypeId
            .Guid = CType(dr.GUID, String)
            .CheckOutPath = CType(dr.CheckOutPath, String)
            .CheckOutToId = CType(dr.CheckOutTo, Integer)
            .DocumentStoreId = CType(dr.DocumentStoreId, Integer)
            .Deleted = dr.Deleted
            .Name = CType(dr.Name, String)
            .Extension = CType(dr.Extension, String)
            .CustomData = dr.CustomData
            .Summary = dr.Summary
            .Created = CType(dr.Created, DateTime)
            .CreatedBy = CType(dr.CreatedBy, Integer)
            .CreatedBy_Name = CType(dr.CreatedBy_Name, String)
            ' Four LoadById calls are made per row, so a list of n documents makes 4n calls. For
            ' example, 50 ids give 200 calls.
            .CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            .LastEdited = CType(dr.LastEdited, DateTime)
            .LastEditedBy = CType(dr.LastEditedBy, Integer)
            .LastEditedBy_Name = CType(dr.LastEditedBy_Name, String)
            .LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            .LastUsed = CType(System.DateTime.Now, DateTime)
            .Published = CType(dr.Published, DateTime)
            ' PublishedBy_Name and its display name are not set in this overload, so they keep
            ' whatever a new Model.Document starts with.
            .PublishedBy = CType(dr.PublishedBy, Integer)
            .Type = CType(dr.Type, Enums.DocumentType)
            .TemplateId = dr.TemplateId
            .Properties_LastEdited = dr.Properties_LastEdited
            .Properties_LastEditedBy = dr.Properties_LastEditedBy
            .Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
            .Properties_LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(Me.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
            .Link = dr.Link
            .LinkType = CType(dr.LinkType, LinkType)
            .MailListId = dr.MailListId
            .ActiveVersion = New Model.DocumentVersion(Me.DatabaseProvider)
            With .ActiveVersion
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
            End With
            .LetterMailingListId = dr.LetterMailingListId
            .Description = dr.Description
            .ActiveVersion.Path = dr.Path
            .ActiveVersion.PathToPdf = dr.PathToPdf
            .ActiveVersion.PathToPdfA = dr.PathToPdfA

            .PathToThumbnail = dr.PathToThumbnail
            .PathToPreview = dr.PathToPreview

            .Number = dr.Number
            .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
            ' The teaser image id, its size and the web comment text belong to the active version
            ' but are set on the document, not on ActiveVersion.
            .ActiveVersionTeaserImageDocumentId = dr.ActiveVersionTeaserImageDocumentId
            .ActiveVersionTeaserImageSize = dr.ActiveVersionTeaserImageSize
            .ActiveVersionWebCommentText = dr.ActiveVersionWebCommentText
            .ImageSize = dr.ImageSize
            .Status = dr.Status
        End With

    End Sub

    ''' <summary>
    ''' Passes the id string and the content flag to Document_LoadListByDocumentIds. Unlike the
    ''' other loads here, it sends no user id.
    ''' </summary>
    Private Function LoadDocumentListByDocumentIds_DR(documentIds As String, loadDocumentContent As Boolean) As SqlDataReader
        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadListByDocumentIds", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
            .Parameters.Add("@LoadDocumentContent", SqlDbType.Bit).Value = loadDocumentContent
            .CommandType = CommandType.StoredProcedure
        End With
        MySqlConnection.Open()
        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region ' LoadListByDocumentIds

#Region "LoadByOneDriveIds"

    ''' <summary>
    ''' Loads the documents tied to the given OneDrive ids, passed as a single NVarChar string for
    ''' the procedure to parse. Documents are returned in reader order, and the list is empty when
    ''' nothing matches.
    ''' </summary>
    Public Overrides Function LoadByOneDriveIds(oneDriveIds As String) As GartaNiaObjectList(Of Model.Document)
        Dim oResult As New GartaNiaObjectList(Of Model.Document)

        Dim dr As Document_LoadByOneDriveIds

        Try

            dr = New Document_LoadByOneDriveIds(LoadByOneDriveIds_DR(oneDriveIds))
            Do While dr.Read()
                Dim newDocument As New Model.Document(Me.DatabaseProvider)
                Me.FillProperties(newDocument, dr)
                oResult.Add(newDocument)
            Loop

        Finally
            If Not (dr Is Nothing) Then
                dr.Close()
            End If
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' This is the fullest mapping in this file. Besides the common fields, it copies deletion
    ''' details, check-out date, public-access, signing, phrase-merge and identity columns. It then
    ''' loads the OneDrive publication record for each document.
    ''' </summary>
    Private Overloads Sub FillProperties(ObjectData As Model.Document, dr As Document_LoadByOneDriveIds)
        With ObjectData
            .Id = CType(dr.DocumentId, Integer)
            .ParentId = CType(dr.RefNodeId, Integer)
            .ParentType = CType(dr.NodeType, NodeType)
            .FileId = CType(dr.FileId, Integer)
            .Title = CType(dr.Title, String)
            .DocumentTypeId = CType(dr.DocumentTypeId, Integer)
            .Guid = CType(dr.GUID, String)
            .CheckOutPath = CType(dr.CheckOutPath, String)
            .CheckOutToId = CType(dr.CheckOutTo, Integer)
            .DocumentStoreId = CType(dr.DocumentStoreId, Integer)
            .Deleted = dr.Deleted
            .Name = CType(dr.Name, String)
            .Extension = CType(dr.Extension, String)
            .CustomData = dr.CustomData
            .Created = CType(dr.Created, DateTime)
            .CreatedBy = CType(dr.CreatedBy, Integer)
            .CreatedBy_Name = CType(dr.CreatedBy_Name, String)
            .LastEdited = CType(dr.LastEdited, DateTime)
            .LastEditedBy = CType(dr.LastEditedBy, Integer)
            .LastEditedBy_Name = CType(dr.LastEditedBy_Name, String)
            .LastUsed = CType(System.DateTime.Now, DateTime)
            .Type = CType(dr.Type, Enums.DocumentType)
            .TemplateId = CType(dr.TemplateId, Integer)
            .Summary = dr.Summary
            .Number = dr.Number

            .Published = CType(dr.Published, DateTime)
            .PublishedBy = CType(dr.PublishedBy, Integer)
            .PublishedBy_Name = CType(dr.PublishedBy_Name, String)

            .Status = CType(dr.Status, Integer)

            ' These values are cast to Nullable so that, when the row class yields no value, the
            ' property holds Nothing rather than a default date or id.
            .DeletedDate = CType(dr.DeletedDate, Nullable(Of DateTime))
            .DeletedById = CType(dr.DeletedBy, Integer)
            .DeletedRefNodeId = CType(dr.DeletedRefNodeId, Nullable(Of Integer))
            .DeletedRefNodeType = CType(dr.DeletedNodeType, NodeType)

            .Properties_LastEdited = CType(dr.Properties_LastEdited, DateTime)
            .Properties_LastEditedBy = CType(dr.Properties_LastEditedBy, Integer)
            .Properties_LastEditedBy_Name = CType(dr.Properties_LastEditedBy_Name, String)

            .Link = CType(dr.Link, String)
            .LinkType = CType(dr.LinkType, LinkType)
            .MailListId = CType(dr.MailListId, Integer)
            .Locked = CType(dr.Locked, Integer)
            .Description = CType(dr.Description, String)
            .DefaultNameFormat = CType(dr.DefaultNameFormat, String)
            .DisableMerge = CType(dr.DisableMerge, Boolean)
            .ExternalPublishSitePath = CType(dr.ExternalPublishSitePath, String)
            .CheckOutDate = CType(dr.CheckOutDate, Nullable(Of DateTime))
            .LetterMailingListId = CType(dr.LetterMailingListId, Integer)
            .OutlookItemKind = CType(dr.OutlookItemKind, OutlookItemKind)
            .HasShortcut = CType(dr.HasShortcut, Boolean)
            .ArchivingAction = CType(dr.ArchivingAction, String)
            .DeliveryType = CType(dr.DeliveryType, String)
            .PermissionRootRecordId = CType(dr.PermissionRootRecordId, Integer)
            .PermissionRootTableId = CType(dr.PermissionRootTableId, TableId)
            .PermissionsDisconnected = CType(dr.PermissionsDisconnected, Boolean)
            .TemplateVersion = CType(dr.TemplateVersion, String)
            .Confidential = CType(dr.Confidential, Boolean)
            .IdentityType = CType(dr.IdentityType, Integer)
            .IdentityValue = CType(dr.IdentityValue, String)
            .IsDailyMail = CType(dr.IsDailyMail, Boolean)
            .IdentityContactId = CType(dr.IdentityContactId, Nullable(Of Integer))
            .DocumentDirection = CType(dr.DocumentDirection, Enums.DocumentDirection)
            .PublicAccess = CType(dr.PublicAccess, PublicAccess)
            .UseAsSource = CType(dr.UseAsSource, Boolean)
            .PACReferenceId = CType(dr.PACReferenceId, Nullable(Of Integer))
            .PublicAccessStatus = CType(dr.PublicAccessStatus, PublicAccessStatus)
            .AgendaItemId = CType(dr.AgendaItemId, Nullable(Of Integer))
            .IsWriteProtected = CType(dr.IsWriteProtected, Boolean)
            .CurrencyId = CType(dr.CurrencyId, Integer)
            .Locked = CType(dr.Locked, Integer)
            .PhraseMergeType = CType(dr.PhraseMergeType, Model.Document.PhraseMergeTypeEnum)
            .PhraseMergeCustomFieldId = CType(dr.PhraseMergeCustomFieldId, Nullable(Of Integer))
            .HasAttachment = CType(dr.HasAttachment, Boolean)
            .IsPDFProtected = CType(dr.IsPDFProtected, Boolean)
            .SigningRoleTypeId = CType(dr.SigningRoleTypeId, Nullable(Of Integer))
            .SkipRequestSigningForm = CType(dr.SkipRequestSigningForm, Boolean)
            .SkipSigningMarkerEditor = CType(dr.SkipSigningMarkerEditor, Boolean)
            .PhraseMergePostAlias = CType(dr.PhraseMergePostAlias, String)
            .PhraseMergeCustomFieldValueString = CType(dr.PhraseMergeCustomFieldString, String)
            .SigningMessageId = CType(dr.SigningMessageId, Integer)
            .IsInProcessSigning = CType(dr.IsInProcessSigning, Boolean)
            .DateTaken = CType(dr.DateTaken, Nullable(Of Date))
            ' This line comes after .Id has been set earlier in the same With block, because
            ' LoadByRecord is keyed by that id together with TableId.Document. Placed earlier, it
            ' would query with the document's initial id. It adds one extra load for every row
            ' returned.
            .OneDriveItem = Model.OneDrive.PublishedToOneDriveItem.LoadByRecord(Me.DatabaseProvider, .Id, TableId.Document)
        End With

    End Sub

    ''' <summary>
    ''' Sends the OneDrive id string together with the provider's user id to
    ''' Document_LoadByOneDriveIds.
    ''' </summary>
    Private Function LoadByOneDriveIds_DR(oneDriveIds As String) As SqlDataReader

        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadByOneDriveIds", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@OneDriveIds", SqlDbType.NVarChar).Value = oneDriveIds
            .Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            .CommandType = CommandType.StoredProcedure
        End With
        MySqlConnection.Open()
        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region ' LoadByOneDriveIds

#Region "ExistsInDocumentStore"

    Public Overrides Function ExistsInDocumentStore(documentId As Integer) As Boolean
        Throw New Exception("Not exists function ExistsInDocumentStore for database provider")
    End Function

    Public Overrides Function ExistsInDocumentStore(documentStoreId As Integer, url As String) As Boolean
        Throw New Exception("Function ExistsInDocumentStore is not implemented for database provider")
    End Function

#End Region ' ExistsInDocumentStore

#Region "Document_LoadIdsByUserEntryIds"

    ''' <summary>
    ''' Returns the entry ids the procedure lists for the current user. When there are none it
    ''' returns Nothing, not an empty array, so callers must test for Nothing.
    ''' </summary>
    Public Overrides Function LoadUserEntryIds() As String()
        Dim myResult() As String
        Dim dr As Document_LoadUserEntryIds
        Try
            dr = New Document_LoadUserEntryIds(Document_LoadUserEntryIds_DR())
            Do While dr.Read
                ' The array grows by one slot per row. The first ReDim myResult(0) gives length 1.
                ' After that, ReDim Preserve myResult(myResult.Length) raises the upper bound to
                ' the old length while keeping existing entries, so length 1 becomes 2 and length
                ' 2 becomes 3.
                If myResult Is Nothing Then
                    ReDim myResult(0)
                Else
                    ReDim Preserve myResult(myResult.Length)
                End If
                ' Length - 1 is the slot just created, so entries keep the reader's order.
                myResult(myResult.Length - 1) = dr.EntryId
            Loop
        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try

        Return myResult

    End Function

    ''' <summary>
    ''' Runs Document_LoadUserEntryIds for the provider's user id and returns a reader that closes
    ''' its connection when it is closed.
    ''' </summary>
    Private Function Document_LoadUserEntryIds_DR() As SqlDataReader

        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_LoadUserEntryIds", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@userId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
            .CommandType = CommandType.StoredProcedure
        End With
        MySqlConnection.Open()
        Return MySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region 'Document_LoadIdsByUserEntryIds

#Region "Document_ExistsByEntryId"

    ''' <summary>
    ''' Returns the integer from the RETURN statement of Document_ExistDocumentByEntryId for
    ''' entryId. What that number means is fixed by the procedure. The entry id parameter is sized
    ''' at 255 characters.
    ''' </summary>
    Public Overrides Function ExistDocumentByEntryId(entryId As String) As Integer
        Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New SqlCommand("Document_ExistDocumentByEntryId", myConnection)
        Try
            With myCommand
                .Parameters.Add("@entryId", SqlDbType.NVarChar, 255).Value = entryId
                ' The ReturnValue direction captures the procedure's RETURN value; the parameter
                ' name serves only as a key in the collection.
                .Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                .CommandType = CommandType.StoredProcedure
            End With
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            ' The connection is closed whether or not the call throws. The return value remains in
            ' the parameter collection and is read after closing.
            myConnection.Close()
        End Try
        ' Value is an Object and is converted to Integer implicitly on return.
        Return myCommand.Parameters.Item("@ReturnResult").Value

    End Function

#End Region 'Document_ExistsByEntryId

#Region "Move"

    ''' <summary>
    ''' Moves the document given by moveTemplateId under the node moveToId of type moveToNodeType
    ''' via Document_Move. It records the current user and passes the server-object offline state.
    ''' </summary>
    Public Overrides Sub MoveTemplate(moveTemplateId As Integer, moveToId As Integer, moveToNodeType As NodeType)
        Dim MySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim MySqlCommand As New SqlCommand("Document_Move", MySqlConnection)
        With MySqlCommand
            .Parameters.Add("@DocumentId", SqlDbType.Int).Value = moveTemplateId
            .Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
            .Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)
            .Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            ' The offline state is always ServerObject, sent as its integer value.
            .Parameters.Add("@OfflineState", SqlDbType.Int).Value = CInt(OfflineObjectState.ServerObject)
            .CommandType = CommandType.StoredProcedure
        End With
        MySqlConnection.Open()
        MySqlCommand.ExecuteNonQuery()
        MySqlConnection.Close()

    End Sub

#End Region 'Move

#Region "IsDeleted"
    ''' <summary>
    ''' Returns the RETURN value of Document_IsDeleted for documentId. As in ExistDocumentByEntryId,
    ''' it is read from the parameter collection after Finally has closed the connection.
    ''' </summary>
    Public Overrides Function IsDeleted(documentId As Integer) As Integer
        Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New SqlCommand("Document_IsDeleted", myConnection)
        Try
            With myCommand
                .Parameters.Add("@documentId", SqlDbType.Int).Value = documentId
                .Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                .CommandType = CommandType.StoredProcedure
            End With
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try
        Return myCommand.Parameters.Item("@ReturnResult").Value

    End Function

#End Region 'IsDeleted

#End Region ' Data Access

End Class
End Namespace
