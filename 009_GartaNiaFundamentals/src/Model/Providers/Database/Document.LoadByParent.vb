Option Strict Off

Imports Microsoft.Data.SqlClient
Imports Gartania

#If TARGET_DB <> "INFORMIX" Then

Namespace Model.Providers.Database
    Partial Public Class Document
        Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region "CheckNumberOfReportTemplateAvailableForUser"
        ''' <summary>
        ''' Counts report templates of a file type for the current user by running the stored
        ''' procedure and reading its integer return value, not a result set. The ReturnValue
        ''' parameter is filled once ExecuteNonQuery completes, and it stays readable on the command
        ''' after the connection is closed in Finally, which is why the Return sits after the Try
        ''' block.
        ''' </summary>
        Public Overrides Function CheckNumberOfReportTemplateAvailableForUser(fileTypeId As Integer) As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_CheckNumberOfReportTemplateAvailableForUser", cn)

            Try
                cm.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
                ' UserId comes from the provider, not from the caller, so the count is always for
                ' the provider's current user.
                cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' Declared with ReturnValue direction, so nothing is sent; the procedure's RETURN
                ' code is written into it.
                cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                Dim cmret As Integer = cm.ExecuteNonQuery()
            Finally
                ' Runs on success and on failure; if Open or ExecuteNonQuery throws, the exception
                ' propagates after the close and the Return line is never reached.
                cn.Close()
            End Try

            Return CInt(cm.Parameters("@ReturnResult").Value)

        End Function
#End Region

#Region "LoadByTitle - 100% code-gen"

        ''' <summary>
        ''' Searches documents by title text and returns them fully populated, including display
        ''' names, tree paths and offline state. The template, docx-only, extension filter and node
        ''' arguments are passed unchanged to the stored procedure. No matching rows gives an empty
        ''' list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByTitle(searchFor As String,
                                              templateOnly As Boolean,
                                              loadOnlyDocx As Boolean,
                                              extensionFilterString As String,
                                              nodeId As Integer,
                                              nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Document)

            '******************************************
            'Search for the string
            searchFor = StringHelperFunctions.[String].FixSearchForString(searchFor)
            '******************************************

            Dim Documents As New GartaNiaObjectList(Of Model.Document)
            Dim nextDocument As Model.Document
            Dim dr As Document.DocumentLoadByTitle

            ' The reader is created inside Try so that Finally closes it, and with it the
            ' connection opened by DocumentLoadByTitle_DR, even when FillProperties throws partway
            ' through the rows. If the _DR call itself fails, dr stays Nothing and the check in
            ' Finally skips Close.
            Try
                dr = New Document.DocumentLoadByTitle(DocumentLoadByTitle_DR(searchFor, templateOnly, loadOnlyDocx, extensionFilterString, nodeId, nodeType))
                Do While dr.Read
                    nextDocument = New Model.Document(Me.DatabaseProvider)
                    ' The FillProperties overload is chosen by the typed reader class. This one
                    ' performs extra lookups for every row: three user display names and one or
                    ' two path strings. Its cost therefore grows with the number of matches.
                    FillProperties(nextDocument, dr)
                    Documents.Add(nextDocument)
                    Dim av As Model.DocumentVersion = nextDocument.ActiveVersion
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Documents
        End Function

        ''' <summary>
        ''' Opens a new connection and returns an open reader for Document_LoadByTitle. Ownership of
        ''' the connection passes to the reader: CommandBehavior.CloseConnection makes closing the
        ''' reader close the connection, so the caller must close the reader.
        ''' </summary>
        Private Function DocumentLoadByTitle_DR(searchFor As String,
                                                templateOnly As Boolean,
                                                loadOnlyDocx As Boolean,
                                                extensionFilterString As String,
                                                nodeId As Integer,
                                                nodeType As Enums.NodeType) As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadByTitle", cn)

            cm.Parameters.Add("@searchFor", SqlDbType.NVarChar, 255).Value = searchFor
            cm.Parameters.Add("@TemplateOnly", SqlDbType.Bit).Value = templateOnly
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.Parameters.Add("@LoadOnlyDocx", SqlDbType.Bit).Value = loadOnlyDocx
            ' Declared without a size, so SqlClient takes the length from the value being sent.
            cm.Parameters.Add("@ExtensionFilterString", SqlDbType.NVarChar).Value = extensionFilterString
            cm.Parameters.Add("@nodeId", SqlDbType.Int).Value = nodeId
            ' The enum is sent as its underlying integer value.
            cm.Parameters.Add("@nodeType", SqlDbType.Int).Value = nodeType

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
        ''' Copies one Document_LoadByTitle row into the document. Creator, last editor and
        ''' publisher display names are each resolved through UserInformation.LoadById, using the id
        ''' and account name from the row.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.DocumentLoadByTitle)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                ' The integer column is cast straight to the enum; a number without a named member
                ' still converts and is stored as that raw value.
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .FileId = dr.FileId
                .Title = dr.Title
                .Guid = dr.GUID
                .CheckOutPath = dr.CheckOutPath
                .CheckOutToId = dr.CheckOutTo
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = CBool(dr.Deleted)
                .Name = dr.Name
                .Extension = dr.Extension
                .CustomData = dr.CustomData
                .DocumentTypeId = dr.DocumentTypeId
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                ' Same lookup as for the creator, keyed on the last editor's id and name; the
                ' publisher lookup below works the same way.
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .Type = CType(dr.Type, Enums.DocumentType)
                .TemplateId = dr.TemplateId
                .Summary = dr.Summary
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = dr.PublishedBy_Name
                .PublishedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .Description = dr.Description
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                ' Only template documents get a TemplatePath, computed from the document id with
                ' NodeType.DocumentType. All other types get an empty string rather than Nothing.
                If .Type = Enums.DocumentType.TemplateDocument Then
                    .TemplatePath = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, dr.DocumentId, Enums.NodeType.DocumentType, False, False)
                Else
                    .TemplatePath = String.Empty
                End If
                ' TreePath is computed for every row, from the document id with NodeType.Document.
                .TreePath = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, dr.DocumentId, Enums.NodeType.Document, False, False)
                ' OfflineState is taken from the row's FullOffline column only when the object's
                ' IsOffline is True; otherwise it is set to NotSet. The result therefore depends
                ' on the value IsOffline has when this line runs.
                If (.IsOffline = True) Then
                    .OfflineState = dr.FullOffline
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If
                .DefaultNameFormat = dr.DefaultNameFormat
            End With
        End Sub

#End Region

#Region "LoadDocumentsByParentId"
        ''' <param name="parentId">Id of parent</param>
        ''' <param name="parentType">parent type</param>
        Public Overrides Function LoadDocumentsByParent(parentId As Integer,
                                                        parentType As Fundamentals.Enums.NodeType,
                                                        selectOnlyConvertibleToOffice2007 As Boolean,
                                                        startLastEditedDate As DateTime) As GartaNiaObjectList(Of Model.Document)

            ' parentType is passed through FixOuItemType before anything else. Both the Select
            ' below and the choice of stored procedure in LoadDocumentsByParentIdAndType_DR
            ' therefore see the adjusted value.
            parentType = Global.GartaNia.Fundamentals.Model.Providers.Database.OrganizationHierachy.FixOuItemType(parentType)

            ' Only OU, OU folder, file and file folder parents are handled; these are exactly the
            ' four cases the _DR helper maps to stored procedures.
            Select Case parentType
                Case Enums.NodeType.OU, Enums.NodeType.OUFolder, Enums.NodeType.File, Enums.NodeType.FileFolder
                    Dim alDocuments As New GartaNiaObjectList(Of Model.Document)
                    Dim nextDocument As Model.Document
                    Dim dr As Document.LoadDocumentsByParentIdAndType

                    Try
                        ' startLastEditedDate reaches the procedure as @MinLastEdited for every
                        ' one of the four parent types.
                        dr = New Document.LoadDocumentsByParentIdAndType(LoadDocumentsByParentIdAndType_DR(parentId, parentType, startLastEditedDate))
                        Do While dr.Read
                            nextDocument = New Model.Document(DatabaseProvider)
                            FillProperties(nextDocument, dr)
                            alDocuments.Add(nextDocument)
                        Loop
                    Finally
                        If dr IsNot Nothing Then dr.Close()
                    End Try

                    ' The Office 2007 filter is applied in memory after all rows are read, so the
                    ' procedure returns the unfiltered set either way.
                    If selectOnlyConvertibleToOffice2007 = True Then
                        ' Walks from the end so that RemoveAt never shifts an item not yet
                        ' visited. With three items where index 1 is removed, indices 2, 1 and 0
                        ' are still each checked exactly once.
                        For i As Integer = alDocuments.Count - 1 To 0 Step -1
                            If Model.Document.ConvertToOffice2007Allowed(alDocuments.Item(i).Extension) = False Then
                                alDocuments.RemoveAt(i)
                            End If
                        Next
                    End If

                    Return alDocuments

                Case Else
                    ' Any other parent type yields Nothing rather than an empty list, so callers
                    ' must test for Nothing before using the result.
                    Return Nothing
            End Select

        End Function

        ''' <summary>
        ''' A lighter mapping for parent listings: no user lookups and no path computation, only
        ''' ids, naming, type, link and mailing list fields.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadDocumentsByParentIdAndType)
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
            ' LastUsed is not read from the row; it is stamped with the local time at which the
            ' row was loaded.
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = CType(dr.Type, Enums.DocumentType)
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Link = dr.Link
            ObjectData.LinkType = CType(dr.LinkType, Enums.LinkType)
            ObjectData.MailListId = dr.MailListId
            ObjectData.LetterMailingListId = dr.LetterMailingListId
        End Sub

        ''' <summary>
        ''' Picks the stored procedure and the name of its id parameter from parentType. The user id
        ''' and minimum last-edited date are bound the same way for all four cases.
        ''' </summary>
        Private Function LoadDocumentsByParentIdAndType_DR(ByVal parentId As Integer,
                                                           ByVal parentType As Fundamentals.Enums.NodeType,
                                                           ByVal startLastEditedDate As DateTime) As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlCommand

            ' LoadDocumentsByParent calls this only after its own Select has limited parentType to
            ' these four values.
            Select Case parentType
                Case Enums.NodeType.OU
                    cm = New SqlCommand("Document_SelectByOUId", cn)
                    cm.Parameters.Add("@OUId", SqlDbType.NVarChar).Value = parentId
                Case Enums.NodeType.OUFolder
                    cm = New SqlCommand("Document_SelectByOUFolderId", cn)
                    cm.Parameters.Add("@OUFolderId", SqlDbType.NVarChar).Value = parentId
                Case Enums.NodeType.File
                    cm = New SqlCommand("Document_SelectByFileIdIncludingSubFiles", cn)
                    cm.Parameters.Add("@FileId", SqlDbType.NVarChar).Value = parentId
                Case Enums.NodeType.FileFolder
                    cm = New SqlCommand("Document_SelectByFileFolderId", cn)
                    cm.Parameters.Add("@FileFolderId", SqlDbType.NVarChar).Value = parentId
            End Select
            cm.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
            cm.Parameters.Add("@MinLastEdited", SqlDbType.DateTime).Value = startLastEditedDate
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

#Region "LoadNativeDocumentsByParentId"
        Public Overrides Function LoadNativeDocumentsByParent(parentId As Integer, parentType As Enums.NodeType, documentCount As Integer) As GartaNiaObjectList(Of Model.Document)
            Dim nextDocument As Model.Document
            Dim alDocuments As New GartaNiaObjectList(Of Model.Document)
            Dim dr As Document.LoadNativeDocumentsByParentIdAndType

            Try
                dr = New Document.LoadNativeDocumentsByParentIdAndType(LoadNativeDocumentsByParentIdAndType_DR(parentId, parentType, documentCount))
                Do While dr.Read
                    nextDocument = New Model.Document(DatabaseProvider)
                    FillProperties(nextDocument, dr)
                    alDocuments.Add(nextDocument)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return alDocuments
        End Function

        ''' <summary>
        ''' Maps a native-document row: identity, naming, creation and last-edit audit fields, and
        ''' the active version's web comment text. Only the creator's display name is looked up
        ''' through UserInformation.LoadById; LastEditedBy_DisplayName is not set by this overload.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadNativeDocumentsByParentIdAndType)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.Number = dr.Number
            ObjectData.Name = dr.Name

            ObjectData.Created = dr.Created

            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name

            ObjectData.ActiveVersionWebCommentText = dr.ActiveVersionWebCommentText
        End Sub

        ''' <summary>
        ''' Binds the parent id and type as integers along with the provider's current user. As in
        ''' the other _DR helpers, the returned reader owns the connection.
        ''' </summary>
        Private Function LoadNativeDocumentsByParentIdAndType_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal documentCount As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadNativeByParentId", cn)

            cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cm.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            cm.Parameters.Add("@documentCount", SqlDbType.Int).Value = documentCount
            cm.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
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

#Region "LoadDeletedNativeDocuments"
        ''' <summary>
        ''' Loads all deleted native documents. The procedure gets no parameters at all, not even
        ''' the user id, so this code does not narrow the result by user.
        ''' </summary>
        Public Overrides Function LoadDeletedNativeDocuments() As GartaNiaObjectList(Of Model.Document)
            Dim nextDocument As Model.Document
            Dim alDocuments As New GartaNiaObjectList(Of Model.Document)
            Dim dr As Document.LoadAllDeletedNativeDocuments

            Try
                dr = New Document.LoadAllDeletedNativeDocuments(LoadAllDeletedNativeDocuments_DR())
                Do While dr.Read
                    nextDocument = New Model.Document(DatabaseProvider)
                    FillProperties(nextDocument, dr)
                    alDocuments.Add(nextDocument)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return alDocuments
        End Function

        ''' <summary>
        ''' The same fields as the native mapping plus deletion data: the former parent's id and
        ''' node type, the Deleted flag and the extension.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadAllDeletedNativeDocuments)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.Number = dr.Number
            ObjectData.Name = dr.Name

            ObjectData.Created = dr.Created

            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name

            ObjectData.DeletedRefNodeId = dr.DeletedRefNodeId
            ObjectData.DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
            ObjectData.Deleted = dr.Deleted
            ObjectData.Extension = dr.Extension
        End Sub

        ''' <summary>
        ''' Runs Document_LoadDeletedNativeDocuments with no parameters.
        ''' </summary>
        Private Function LoadAllDeletedNativeDocuments_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadDeletedNativeDocuments", cn)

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

#Region "LoadDeletedAgendaItems"
        ''' <summary>
        ''' Follows the same flow as LoadDeletedNativeDocuments, but against
        ''' Document_LoadDeletedAgendaItems.
        ''' </summary>
        Public Overrides Function LoadDeletedAgendaItems() As GartaNiaObjectList(Of Model.Document)
            Dim nextDocument As Model.Document
            Dim alDocuments As New GartaNiaObjectList(Of Model.Document)
            Dim dr As Document.LoadAllDeletedAgendaItems

            Try
                dr = New Document.LoadAllDeletedAgendaItems(LoadAllDeletedAgendaItems_DR())
                Do While dr.Read
                    nextDocument = New Model.Document(DatabaseProvider)
                    FillProperties(nextDocument, dr)
                    alDocuments.Add(nextDocument)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return alDocuments
        End Function

        ''' <summary>
        ''' Identical to the deleted native document mapping, except that AgendaItemId is also
        ''' copied.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadAllDeletedAgendaItems)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.Number = dr.Number
            ObjectData.Name = dr.Name

            ObjectData.Created = dr.Created

            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name

            ObjectData.DeletedRefNodeId = dr.DeletedRefNodeId
            ObjectData.DeletedRefNodeType = CType(dr.DeletedNodeType, Enums.NodeType)
            ObjectData.Deleted = dr.Deleted
            ObjectData.Extension = dr.Extension
            ObjectData.AgendaItemId = dr.AgendaItemId
        End Sub

        Private Function LoadAllDeletedAgendaItems_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadDeletedAgendaItems", cn)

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

#Region "LoadByParentId"
        ''' <summary>
        ''' Loads one page of documents under a parent. numberOfEntries and the document id to start
        ''' from are sent to the procedure. documentCountFromStartRow receives the procedure's
        ''' output count through ByRef. fileFolderId defaults to 0 when omitted and is forwarded as
        ''' is.
        ''' </summary>
        Public Overrides Function LoadStreamDocumentsByParent(parentId As Integer, parentType As Enums.NodeType, numberOfEntries As Integer,
                                                    startRowDocumntId As Integer, ByRef documentCountFromStartRow As Integer,
                                                    Optional fileFolderId As Integer = 0) As GartaNiaObjectList(Of Model.Document)

            ' Left Nothing here and filled by the _DR helper through its ByRef parameter, so that
            ' the output parameter can be read from it after the reader is closed.
            Dim cm As SqlCommand
            Dim nextDocument As Model.Document
            Dim alDocuments As New GartaNiaObjectList(Of Model.Document)

            Dim dr As Document.LoadStreamDocumentsByParentIdAndType
            Try
                dr = New Document.LoadStreamDocumentsByParentIdAndType(
                    LoadStreamDocumentsByParentIdAndType_DR(parentId,
                                                            parentType,
                                                            numberOfEntries,
                                                            startRowDocumntId,
                                                            fileFolderId,
                                                            cm))
                Do While dr.Read
                    nextDocument = New Model.Document(DatabaseProvider)
                    FillProperties(nextDocument, dr)
                    alDocuments.Add(nextDocument)
                Loop
            Finally
                ' The order matters. SqlClient fills output parameters only once the reader is
                ' closed, so @DocumentCountFromStartRow must be read after this line, not before.
                If dr IsNot Nothing Then dr.Close()
                ' If the helper failed before handing back the command (for example when cn.Open
                ' throws), cm is still Nothing and documentCountFromStartRow keeps the caller's
                ' value. Convert.ToInt32 turns a Nothing value into 0 but throws on DBNull.
                If cm IsNot Nothing Then documentCountFromStartRow = System.Convert.ToInt32(cm.Parameters("@DocumentCountFromStartRow").Value)
            End Try

            Return alDocuments
        End Function

        ''' <summary>
        ''' The richest per-row mapping, covering comment counts, summary, permission root, server
        ''' UTC date, status, subscription and visit state, and lock flags. The creator's display
        ''' name is resolved through UserInformation.LoadById.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadStreamDocumentsByParentIdAndType)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = CType(dr.NodeType, Enums.NodeType)
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.Number = dr.Number
            ObjectData.Name = dr.Name

            ObjectData.Created = dr.Created

            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name

            ObjectData.ActiveVersionWebCommentText = dr.ActiveVersionWebCommentText
            ObjectData.WebCommentCountWithoutDeleted = dr.WebCommentCountWithoutDeleted
            ObjectData.WebCommentCountWithDeleted = dr.WebCommentCountWithDeleted
            ObjectData.Summary = dr.Summary

            ObjectData.PermissionRootRecordId = dr.PermissionRootRecordId
            ObjectData.PermissionRootTableId = dr.PermissionRootTableId
            ObjectData.PermissionsDisconnected = dr.PermissionsDisconnected
            ObjectData.SqlServerUtcDate = dr.SqlServerUtcDate
            ObjectData.Status = dr.Status
            ObjectData.FileStatus = dr.FileStatus
            ObjectData.UserSubscribed = dr.UserSubscribed
            ObjectData.NotAskUserToSubscribeWhenContribute = dr.NotAskUserToSubscribeWhenContribute
            ObjectData.VisitStatus = dr.VisitStatus
            ObjectData.CommentsVisitStatus = dr.CommentsVisitStatus

            ObjectData.Locked = dr.Locked
            ObjectData.ParentFileIsLocked = dr.ParentFileIsLocked
        End Sub

        Private Function LoadStreamDocumentsByParentIdAndType_DR(ByVal parentId As Integer,
                                                               ByVal parentType As Enums.NodeType,
                                                               ByVal numberOfEntries As Integer,
                                                               ByVal startRowDocumntId As Integer,
                                                               ByVal fileFolderId As Integer,
                                                               ByRef currentSqlCommand As SqlCommand) As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadStreamDocumentsByParent", cn)

            cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cm.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            cm.Parameters.Add("@NumberOfEntries", SqlDbType.Int).Value = numberOfEntries
            cm.Parameters.Add("@StartRowDocumntId", SqlDbType.Int).Value = startRowDocumntId
            cm.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId

            cm.Parameters.Add("@FileFolderId", SqlDbType.NVarChar).Value = fileFolderId

            ' Output only: the procedure sets it, and its value becomes readable once the reader
            ' has been closed.
            cm.Parameters.Add("@DocumentCountFromStartRow", SqlDbType.Int).Direction = ParameterDirection.Output

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            'return command as out-parameter
            currentSqlCommand = cm

            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
#End Region

#Region "LoadForConvertToPdf"
        ''' <summary>
        ''' Loads documents for PDF conversion, selecting Word, Excel and PowerPoint documents
        ''' through three flags. skipIds is passed to the procedure as a single string.
        ''' </summary>
        Public Overrides Function LoadDocumentsForConvertToPdf(loadWord As Boolean, loadExcel As Boolean, loadPowerPoint As Boolean, skipIds As String) As GartaNiaObjectList(Of Model.Document)
            Dim nextDocument As Model.Document
            Dim alDocuments As New GartaNiaObjectList(Of Model.Document)
            Dim dr As Document.LoadForConvertToPdf

            Try
                dr = New Document.LoadForConvertToPdf(LoadForConvertToPdf_DR(loadWord, loadExcel, loadPowerPoint, skipIds))
                Do While dr.Read
                    nextDocument = New Model.Document(DatabaseProvider)
                    FillProperties(nextDocument, dr)
                    alDocuments.Add(nextDocument)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return alDocuments
        End Function

        ''' <summary>
        ''' Maps the document fields and, from the av-prefixed columns of the same row, its active
        ''' version, so no second query is needed per document.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As Document.LoadForConvertToPdf)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, Enums.NodeType)
                .FileId = dr.FileId
                .Title = dr.Title
                .DocumentStoreId = dr.DocumentStoreId
                .Deleted = CBool(dr.Deleted)
                .Name = dr.Name
                .Extension = dr.Extension
                .Number = dr.Number
                ' The version is built only when avDocumentVersionId is greater than 0. For 0 or a
                ' negative id, ActiveVersion is left as the new document has it.
                If dr.avDocumentVersionId > 0 Then
                    .ActiveVersion = New Model.DocumentVersion(DatabaseProvider)
                    ' Inside this inner With block, the leading-dot names refer to the new
                    ' DocumentVersion, not to the document.
                    With .ActiveVersion
                        .Id = dr.avDocumentVersionId
                        .Guid = dr.avGUID
                        .DocumentStoreId = dr.avDocumentStoreId
                        .Created = dr.avCreated
                        .CreatedById = dr.avCreatedBy
                        .CreatedByName = dr.avCreatedBy_Name
                        .DocumentId = dr.avRefDocumentId
                        .MajorVersion = dr.avMajorVersion
                        .MinorVersion = dr.avMinorVersion
                        .Active = dr.avActive
                        .ActiveDraft = dr.avActiveDraft
                        .Path = dr.avPath
                        .Description = dr.avDescription
                        .FileSize = dr.avFileSize
                        .PathToPdf = dr.avPathToPdf
                        .PathToPdfA = dr.avPathToPdfA
                        .ImageErrorMessage = dr.avImageErrorMessage
                        .ImageLastError = dr.avImageLastError
                        .ImageSize = dr.avImageSize
                        .IndexErrorMessage = dr.avIndexErrorMessage
                        .IndexLastError = dr.avIndexLastError
                    End With
                End If
            End With

        End Sub

        ''' <summary>
        ''' Binds the three type flags as bits and skipIds as NVarChar with no size.
        ''' </summary>
        Private Function LoadForConvertToPdf_DR(ByVal loadWord As Boolean,
                                                loadExcel As Boolean,
                                                loadPowerPoint As Boolean,
                                                skipIds As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_LoadForConvertToPdf", cn)

            cm.Parameters.Add("@loadWord", SqlDbType.Bit).Value = loadWord
            cm.Parameters.Add("@loadExcel", SqlDbType.Bit).Value = loadExcel
            cm.Parameters.Add("@loadPowerPoint", SqlDbType.Bit).Value = loadPowerPoint
            cm.Parameters.Add("@skipIds", SqlDbType.NVarChar).Value = skipIds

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

        ''' <summary>
        ''' Returns a document's thumbnail path list as one string, taken from the first column of
        ''' the first row the procedure returns.
        ''' </summary>
        Public Overrides Function GetThumbnailPathList(documentId As Integer) As String
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Document_GetThumbnailPathList", cn)
            Dim result As String

            cm.Parameters.Add("@DocumentId", SqlDbType.NVarChar, 255).Value = documentId
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Try
                ' Convert.ToString turns both a missing row (Nothing) and a DBNull into an empty
                ' string, so the result is never Nothing.
                result = System.Convert.ToString(cm.ExecuteScalar())
            Finally
                ' Runs whether or not ExecuteScalar succeeds; on failure the exception propagates
                ' after the connection is closed.
                cn.Close()
            End Try

            Return result
        End Function

    End Class
End Namespace
#End If
