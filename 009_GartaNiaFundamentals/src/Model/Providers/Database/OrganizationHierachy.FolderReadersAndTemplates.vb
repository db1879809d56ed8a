' Reads organization-hierarchy data from SQL Server and, for templates, turns the rows into
' Document items. Each private _DR function opens its own SqlConnection, runs one stored procedure
' and returns a reader opened with CommandBehavior.CloseConnection, so the connection is released
' only when that reader is closed. The public template loaders wrap such a reader in a typed
' reader class, call Read in a loop, and fill a new Document per row through the FillProperties
' overload picked by the reader's type. Each loader closes its reader in a Finally block.
' LoadAllAgendaTemplates repeats LoadTemplatesByParent over a fixed set of root node ids and
' concatenates the results.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.PermissionValues
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Partial Public Class OrganizationHierachy
        Inherits Model.Providers.OrganizationHierachy

#Region "Database methods"

#Region "File folder"

        Private Function OrganizationHierachy_LoadFileFoldersByParent_DR(parentId As Integer, parentType As NodeType, isRootForOfflineFolder As Boolean) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            ' The favourite test comes first, so a FavouriteFolder parent uses the favourite
            ' procedure even when isRootForOfflineFolder is True.
            If parentType = NodeType.FavouriteFolder Then
                ' Get only favourite nodes
                cmd = New SqlCommand("OrganizationHierachy_LoadFavouriteFileFolders", sql)
            ElseIf isRootForOfflineFolder Then
                ' Reached only when the parent is not a favourite folder and the caller marked it
                ' as the root of the offline folder.
                cmd = New SqlCommand("OrganizationHierachy_LoadOfflineFolderPath", sql)
            Else
                cmd = New SqlCommand("OrganizationHierachy_LoadFileFoldersByParent", sql)
            End If
            ' The NodeType enum value is assigned to an Int parameter, so its underlying integer
            ' is what the procedure receives.
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            ' Every procedure called in this file gets the current user's id from
            ' DatabaseProvider, except the document register one further down.
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ' CommandType must be StoredProcedure because the command text is a procedure name
            ' rather than a SQL statement.
            cmd.CommandType = CommandType.StoredProcedure

            ' The connection is opened only after the command is fully built, so nothing is held
            ' open while parameters are being added.
            sql.Open()
            ' CloseConnection is required because the local connection variable goes out of scope
            ' here. Closing the returned reader is then the only thing that closes the connection.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Form folder"

        ''' <summary>
        ''' Follows the same pattern as the file-folder reader, but with a single fixed procedure
        ''' and no offline or favourite branching.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFormFoldersByParent_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadFormFoldersByParent", sql)
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Form data"

        ''' <summary>
        ''' Returns form data rows for a parent. It has the same parameter set and the same reader
        ''' ownership rule as the folder readers.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFormDatasByParent_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadFormDataByParent", sql)
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Contact"

        Private Function OrganizationHierachy_LoadContactsByParent_DR(parentId As Integer, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("OrganizationHierachy_LoadFavouriteContacts", sql)
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Saved searches"

        Private Function OrganizationHierachy_LoadSavedSearchesByParent_DR(parentId As Integer, parentType As NodeType, viewId As Integer, nextNodeId As Integer, nextNodeType As NodeType) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)

            Dim cmd As SqlCommand
            cmd = New SqlCommand("OrganizationHierachy_LoadFavouriteSavedSearches", sql)

            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Archive"

        Private Function OrganizationHierachy_LoadArchiveDocumentsByParent_DR(parentId As Integer, parentType As NodeType, pageNumber As Integer) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadArchiveDocumentsByParent", sql)

            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            ' The parameter name is written with a capital P. This works because parameters are
            ' matched by name, not by position.
            cmd.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Automatic discarding archive"

        ''' <summary>
        ''' The three automatic-discarding readers use ConnectionStringWithDecupleTimeOut and an
        ''' explicit command timeout, so these procedures may run far longer than the 30-second
        ''' SqlCommand default.
        ''' </summary>
        Private Function OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent_DR(parentId As Integer) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadAutomaticDiscardingArchieveFoldersByParent", sql)
            ' 10 * 60 gives 600 seconds, so the command may run for up to ten minutes before
            ' SqlClient raises a timeout exception.
            cmd.CommandTimeout = 10 * 60
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same connection string, timeout and parameters as the folder variant, but it calls the
        ''' documents procedure for the same parent.
        ''' </summary>
        Private Function OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent_DR(parentId As Integer) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadAutomaticDiscardingArchieveDocumentsByParent", sql)
            cmd.CommandTimeout = 10 * 60
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Private Function OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent_DR(parentId As Integer, pageNumber As Integer) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadAutomaticDiscardingArchieveItemsByParent", sql)
            cmd.CommandTimeout = 10 * 60
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@PageNumber", SqlDbType.Int).Value = pageNumber
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Template archive folders"

        ''' <summary>
        ''' Returns template archive documents for a parent. It uses the normal connection string,
        ''' so the default command timeout applies.
        ''' </summary>
        Private Function OrganizationHierachy_LoadTemplateArchiveDocumentsByParent_DR(parentId As Integer, parentType As NodeType) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadTemplateArchiveDocumentsByParent", sql)

            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType

            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Document register"
        ''' <summary>
        ''' Only this reader sends no user id. Its rows are selected by mail list type and a date
        ''' range.
        ''' </summary>
        Private Function OrganizationHierachy_LoadDocumentsByMailListTypeId_DR(mailListTypeId As Integer, dateFrom As Date, dateTo As Date) As SqlDataReader
            ' Both dates go through CorrectDateToDBDate and then ToUniversalTime. Reassigning the
            ' ByVal parameters leaves the caller's values unchanged.
            dateFrom = GartaNia.Fundamentals.General.CorrectDateToDBDate(dateFrom).ToUniversalTime()
            dateTo = GartaNia.Fundamentals.General.CorrectDateToDBDate(dateTo).ToUniversalTime()

            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadDocumentsByMailListTypeId", sql)
            cmd.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
            ' The parameter type is Date, so only the calendar day of the UTC value reaches the
            ' server. Example: a local 00:30 in a zone at UTC+2 becomes 22:30 on the previous day,
            ' so the previous date is sent.
            cmd.Parameters.Add("@DateFrom", SqlDbType.Date).Value = dateFrom
            cmd.Parameters.Add("@DateTo", SqlDbType.Date).Value = dateTo
            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region


#End Region


#Region "Get items"


#Region "Get by parent"
#Region "Templates"
#Region "Favourite templates"
        ''' <summary>
        ''' Produces one Document per row of the favourite templates procedure. The two flags are
        ''' passed through to the procedure as bit parameters.
        ''' </summary>
        Public Overrides Function LoadFavouriteTemplates(loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
            Dim tempList As New GartaNiaObjectList(Of HierarchyItem)

            ' dr is declared as Nothing outside the Try, so the Finally block can tell whether the
            ' reader was ever created. If the _DR call throws, nothing is closed.
            Dim dr As OrganizationHierachy_LoadFavouriteTemplates = Nothing
            Try
                dr = New OrganizationHierachy_LoadFavouriteTemplates(OrganizationHierachy_LoadFavouriteTemplates_DR(loadOnlyPublishedTemplates, loadOnlyDocx))
                While dr.Read
                    Dim i As New HierachyItems.Organization.Document(DatabaseProvider)
                    ' Overload resolution on the typed reader picks the favourite-template
                    ' FillProperties. Passing a different reader type would pick a different
                    ' mapping.
                    FillProperties(i, dr)
                    tempList.Add(i)
                End While
            Finally
                ' Closing the typed reader is expected to close the underlying SqlDataReader,
                ' which also closes the connection because of CloseConnection.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return tempList
        End Function

        ''' <summary>
        ''' Maps a favourite-template row onto a Document. ParentId is fixed at -3 and ParentType at
        ''' FavouriteTemplates rather than read from the row. FileId is -1, Deleted is False and the
        ''' usage type is CustomTemplate for every row.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy_LoadFavouriteTemplates)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = -3
                .ParentType = NodeType.FavouriteTemplates
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                ' UserInformation.LoadById runs once for each of the four user references on every
                ' row. CheckedOutTo keeps the returned object, while the other three pass the
                ' row's stored name as well and keep only DisplayName.
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                .Description = dr.Description
                ' Summary takes Description when it has text and falls back to the Summary column
                ' otherwise. Example: Description "" with Summary "Q3 report" gives Summary "Q3
                ' report"; Description "Draft" gives "Draft".
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If
                ' FileId is always -1 here, which matches the value the by-parent mapping treats
                ' as a custom template.
                .FileId = -1
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .Deleted = False
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .DocumentTypeId = dr.DocumentTypeId

                .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate

                .IsShortCut = False
                .CanDelete = dr.CanDelete
                .CanEdit = dr.CanEdit
                .DefaultNameFormat = dr.DefaultNameFormat
            End With
        End Sub

        ''' <summary>
        ''' Unlike the by-parent reader, this one sends no parent id. The selection depends only on
        ''' the user and the two bit flags.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFavouriteTemplates_DR(ByVal selectPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadFavouriteTemplates", sql)
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@selectPublishedTemplates", SqlDbType.Bit).Value = selectPublishedTemplates
            cmd.Parameters.Add("@LoadOnlyDocx", SqlDbType.Bit).Value = loadOnlyDocx
            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Favourite phrase library templates"
        ''' <summary>
        ''' Uses the same load loop as LoadFavouriteTemplates, but with the phrase library procedure
        ''' and its own typed reader, so a different FillProperties overload is used.
        ''' </summary>
        Public Overrides Function LoadFavouritePhraseLibraryTemplates() As GartaNiaObjectList(Of HierarchyItem)
            Dim tempList As New GartaNiaObjectList(Of HierarchyItem)

            Dim dr As OrganizationHierachy_LoadFavouritePhraseLibraryTemplates = Nothing
            Try
                dr = New OrganizationHierachy_LoadFavouritePhraseLibraryTemplates(OrganizationHierachy_LoadFavouritePhraseLibraryTemplates_DR())
                While dr.Read
                    Dim i As New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(i, dr)
                    tempList.Add(i)
                End While
            Finally
                ' The reader is closed even when FillProperties throws partway through, so a bad
                ' row does not leave the connection open.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return tempList
        End Function

        ''' <summary>
        ''' Matches the favourite-template mapping, except that ParentId and ParentType come from
        ''' the row's RefNodeId and NodeType, and TemplatePath is also copied.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy_LoadFavouritePhraseLibraryTemplates)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                ' The integer from the row is cast to NodeType without checking that it is a
                ' defined member, so unknown numbers pass through unchanged.
                .ParentType = CType(dr.NodeType, NodeType)
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                .Description = dr.Description
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If
                .FileId = -1
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .Deleted = False
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .DocumentTypeId = dr.DocumentTypeId

                .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate

                .IsShortCut = False
                .CanDelete = dr.CanDelete
                .CanEdit = dr.CanEdit
                .DefaultNameFormat = dr.DefaultNameFormat
                ' TemplatePath is set only by this overload among the three FillProperties shown.
                .TemplatePath = dr.TemplatePath
            End With
        End Sub

        ''' <summary>
        ''' Takes no arguments. The only parameter sent is the current user's id.
        ''' </summary>
        Private Function OrganizationHierachy_LoadFavouritePhraseLibraryTemplates_DR() As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadFavouritePhraseLibraryTemplates", sql)
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

        ''' <summary>
        ''' Runs LoadTemplatesByParent once per fixed root id, always with NodeType.AgendaTemplates
        ''' and both filters off. That means six sequential queries, each on its own connection,
        ''' with results kept in array order.
        ''' </summary>
        Public Overrides Function LoadAllAgendaTemplates() As GartaNiaObjectList(Of HierarchyItem)
            Dim templateList As New GartaNiaObjectList(Of HierarchyItem)

            ' New Integer(5) declares an upper bound of 5, which gives six elements. Visual Basic
            ' requires that bound to match the six initializers: -10, -11, -12, -13, -14 and -16.
            Dim rootNodesForAgendaTemplates As Integer() = New Integer(5) {-10, -11, -12, -13, -14, -16}

            Dim templatesInACertainRootNode As GartaNiaObjectList(Of HierarchyItem)
            For Each nodeId As Integer In rootNodesForAgendaTemplates
                ' Passing False for both flags means unpublished and non-docx templates are
                ' included for every root.
                templatesInACertainRootNode = LoadTemplatesByParent(nodeId, NodeType.AgendaTemplates, False, False)

                ' Empty or missing results are skipped, so a root with no templates adds nothing
                ' to the combined list.
                If templatesInACertainRootNode IsNot Nothing AndAlso templatesInACertainRootNode.Count > 0 Then
                    templateList.AddRange(templatesInACertainRootNode)
                End If
            Next

            Return templateList
        End Function

        ''' <summary>
        ''' Loads every template row under a parent. The published-only and docx-only filters are
        ''' forwarded to the procedure as bits.
        ''' </summary>
        Public Overrides Function LoadTemplatesByParent(parentId As Integer, parentType As NodeType, loadOnlyPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of HierarchyItem)
            Dim tempList As New GartaNiaObjectList(Of HierarchyItem)
            Dim dr As OrganizationHierachy_LoadTemplatesByParent = Nothing
            Try
                dr = New OrganizationHierachy_LoadTemplatesByParent(OrganizationHierachy_LoadTemplatesByParent_DR(parentId, parentType, loadOnlyPublishedTemplates, loadOnlyDocx))
                While dr.Read
                    Dim i As New HierachyItems.Organization.Document(DatabaseProvider)
                    FillProperties(i, dr)
                    ' IsShortCut is set again after FillProperties. This overload does not set it,
                    ' so without this line the Document's own default would stand.
                    i.IsShortCut = False
                    tempList.Add(i)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return tempList
        End Function

        ''' <summary>
        ''' Maps a template row, including deletion details, link data and signing settings. It
        ''' rewrites Summary for deleted items and derives the usage type from FileId.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy_LoadTemplatesByParent)
            With ObjectData
                .Id = dr.DocumentId
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, NodeType)
                .DisplayName = dr.Title
                .CheckedOutToId = dr.CheckOutTo
                .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
                .Extension = dr.Extension
                .Created = dr.Created
                .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .CreatedBy_Id = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .LastEditedBy_Id = dr.LastEditedBy
                .Type = NodeType.Document
                .DefaultNameFormat = dr.DefaultNameFormat
                .Description = dr.Description
                If String.IsNullOrEmpty(dr.Description) Then
                    .Summary = dr.Summary
                Else
                    .Summary = dr.Description
                End If
                .FileId = dr.FileId
                .MajorVersion = dr.MajorVersion
                .MinorVersion = dr.MinorVersion
                .Number = dr.Number
                .Published = dr.Published
                .PublishedBy = dr.PublishedBy
                .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
                .PathToPreview = dr.PathToPreview
                .PathToThumbnail = dr.PathToThumbnail
                .ImageSize = dr.ImageSize
                .DeletedDate = dr.DeletedDate
                .Deleted = dr.Deleted
                .DeletedById = dr.DeletedBy
                .DeletedRefNodeId = dr.DeletedRefNodeId
                .DeletedRefNodeType = CType(dr.DeletedNodeType, NodeType)
                ' Unlike the other user lookups, DeletedBy passes an empty string as the name
                ' argument, so no stored name from the row accompanies the id.
                .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")
                .ReadOnlyExtension = dr.ReadOnlyExtension
                .TypeName = dr.TypeName
                .Link = dr.Link
                .LinkType = CType(dr.LinkType, LinkType)
                .DocumentTypeId = dr.DocumentTypeId

                ' For deleted items, the Summary taken from Description or the Summary column is
                ' discarded and rebuilt from the document's path string. The branch below then
                ' trims that path.
                If .Deleted Then
                    .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, NodeType.Document, False, False)
                    ' Deleted from a template folder: the ref node id 0 and -1 cases use fixed
                    ' labels. Any other id removes the last two path segments. Example:
                    ' "A\B\C\Doc" becomes "A\B\C" and then "A\B".
                    If TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) = True Then
                        If .DeletedRefNodeId = 0 Then ' Global Template
                            .Summary = Label.GetLabel("@General_Global", DatabaseProvider)
                        ElseIf .DeletedRefNodeId = -1 Then ' Mail Templates
                            .Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)
                        Else
                            ' LastIndexOf must be greater than 0, so a backslash at index 0 is
                            ' ignored. Example: "A\Doc" becomes "A", then the second check finds
                            ' no backslash and Summary becomes empty.
                            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                            If .Summary.LastIndexOf("\") > 0 Then
                                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                            Else
                                .Summary = String.Empty
                            End If
                        End If
                    Else
                        ' Not a template folder: the first segment is dropped, then up to two
                        ' trailing segments. Example: "Root\A\B\C\Doc" becomes "A\B\C\Doc", then
                        ' "A\B\C", then "A\B". With no backslash, IndexOf gives -1, +1 gives 0,
                        ' and the string stays whole.
                        .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                        If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
                    End If
                End If
                ' FileId -1 marks a custom template and also sets DocumentType to Template. Any
                ' other FileId only sets the usage type to Document and leaves DocumentType as it
                ' was.
                If .FileId = -1 Then
                    .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
                    .DocumentType = Enums.DocumentType.Template
                Else
                    .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
                End If
                ' The remaining columns are copied as they are, after the Summary and usage-type
                ' decisions, so those decisions do not affect them.
                .MailListId = dr.MailListId
                .CheckOutDate = dr.CheckOutDate
                .CreationPath = dr.CreationPath
                .IsWriteProtected = dr.IsWriteProtected
                .SigningRoleTypeId = dr.SigningRoleTypeId
                .SkipRequestSigningForm = dr.SkipRequestSigningForm
                .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
            End With
        End Sub

        ''' <summary>
        ''' The two Boolean filters are sent as SqlDbType.Bit, so True and False reach the procedure
        ''' as 1 and 0. The returned reader must be closed to release the connection.
        ''' </summary>
        Private Function OrganizationHierachy_LoadTemplatesByParent_DR(parentId As Integer, parentType As NodeType, ByVal selectPublishedTemplates As Boolean, loadOnlyDocx As Boolean) As SqlDataReader
            Dim sql As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("OrganizationHierachy_LoadTemplatesByParent", sql)
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@selectPublishedTemplates", SqlDbType.Bit).Value = selectPublishedTemplates
            cmd.Parameters.Add("@LoadOnlyDocx", SqlDbType.Bit).Value = loadOnlyDocx
            cmd.CommandType = CommandType.StoredProcedure

            sql.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region


#End Region


#End Region

    End Class
End Namespace
