' Maps folder operations onto database stored procedures. Each method passes ids and the current
' user's id as typed SqlClient parameters. Reads follow one path: a private *_DR function opens a
' connection and returns a reader created with CommandBehavior.CloseConnection. A nested wrapper
' class then resolves that result set's column ordinals and exposes typed getters, and a matching
' FillProperties overload copies the available columns into a FileFolder model. Writes run
' ExecuteNonQuery and read a ReturnValue parameter where a result is needed. GetByParentAndPath
' combines SelectByParentAndName, LoadById and the model's Save to walk or build a
' backslash-separated folder path, and Delete consults InUse first.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Model.Providers.Database.DatabaseProvider
Imports GartaNia.Fundamentals.Exceptions
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNiaDB = GartaNia.Fundamentals.Model.Providers.Database.DatabaseProvider

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the folder provider. Every public override here opens its own
    ''' SqlConnection per call, so no connection or transaction is shared between two calls on the
    ''' same instance. The only instance state is the cached license.
    ''' </summary>
    Public Class FileFolder
        Inherits Model.Providers.FileFolder

        ''' <summary>
        ''' Cache for the License property. It stays Nothing until a lookup returns an object, so a
        ''' failed lookup is retried on the next access instead of being remembered.
        ''' </summary>
        Private _License As GartaNia.Fundamentals.Model.License.License

        ''' <summary>
        ''' The provider given here is stored by the base class; the DatabaseProvider property later
        ''' casts it back, so it must be an instance of this namespace's Provider type.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed view of the base class's provider, used by every method for the connection string
        ''' and the current user's id. DirectCast throws InvalidCastException if the stored provider
        ''' is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

#Region "LOADING"

        ''' <summary>
        ''' Lazily loads the license through the database provider on first use and caches it in
        ''' _License. Only ConvDocFol2EmailFol reads it, as a gate: when no license can be obtained
        ''' the bulk conversion does nothing.
        ''' </summary>
        Private ReadOnly Property License() As GartaNia.Fundamentals.Model.License.License
            Get
                If _License Is Nothing Then
                    ' The lookup asks for a license with key type Unknown and an empty key string,
                    ' so it relies on whatever license the database provider can resolve by
                    ' itself.
                    _License = GartaNia.Fundamentals.Model.License.License.GetLicense(Me.DatabaseProvider, GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, "")
                    If Not _License Is Nothing Then
                        If _License.SQLServerSystemInfo Is Nothing Then
                            ' Server information is fetched only when the loaded license does not
                            ' already carry it, and only once per cached license, because later
                            ' accesses skip this whole block.
                            _License.SQLServerSystemInfo = GartaNia.Fundamentals.Model.PerfomanceTest.SQLServerSystemInfo.GetCurrentServerInfo(DatabaseProvider)
                        End If
                    End If
                End If

                Return _License
            End Get
        End Property

        Public Overrides Function CreateLinkToDNO(fileFolderId As Integer, ByVal action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction) As String
            Throw New NotImplementedException()
        End Function

        Public Overrides Function CreateLinkToDNO(fileFolder As GartaNia.Fundamentals.Model.FileFolder, ByVal action As GartaNia.Fundamentals.Enums.TypeDNOShortcutAction) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Asks the FileFolder_InUse procedure whether the folder is still referenced and returns
        ''' its return code as a Boolean. Delete calls this before removing anything.
        ''' </summary>
        Public Overrides Function InUse(fileFolderId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_InUse", conn)

            Try
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fileFolderId
                ' This method and Delete take the user id from CurrentUser.UserId, while the
                ' loaders and most other writers pass DatabaseProvider.UserId; keep the same
                ' source when adding parameters here.
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
                ' The procedure's RETURN value lands in this parameter; its name in code is only a
                ' label, because SqlClient binds ReturnValue parameters by direction, not by name.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                ' No result set is read; ExecuteNonQuery is used only so that the return code is
                ' written back into @ReturnResult.
                cmd.ExecuteNonQuery()
            Finally
                ' The connection is closed even if Open or ExecuteNonQuery throws; the exception
                ' still propagates to the caller.
                conn.Close()
            End Try

            ' The parameter keeps its value after the connection is closed, so it is read here
            ' outside the Try. CBool maps any non-zero code to True, e.g. a return of 1 or 3 means
            ' in use and 0 means free.
            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Looks up one folder by name under a given parent and returns a lightly filled model, or
        ''' Nothing when the procedure yields no row.
        ''' </summary>
        Public Overrides Function LoadByNameAndParentObject(name As String, parentType As Enums.NodeType, parentId As Integer) As Model.FileFolder
            Dim dr As FileFolderLoadByNameAndParentObject
            Dim ret As GartaNia.Fundamentals.Model.FileFolder = Nothing

            Try

                ' The private helper opens the connection and the reader; the wrapper then caches
                ' the column ordinals for the getters that FillProperties reads.
                dr = New FileFolderLoadByNameAndParentObject(FileFolderLoadByNameAndParentObject_DR(name, parentType, parentId))

                ' Only the first row is used; any further rows from the procedure are discarded
                ' when the wrapper is closed.
                If dr.Read Then
                    ret = New GartaNia.Fundamentals.Model.FileFolder(DatabaseProvider)
                    ' Overload resolution picks the FillProperties for
                    ' FileFolderLoadByNameAndParentObject, which sets only id, name, parent,
                    ' folder type and column view; all other properties keep the defaults of a new
                    ' FileFolder.
                    FillProperties(ret, dr)
                End If
            Finally
                ' Guards the Finally block for the case where the wrapper was never assigned
                ' because the helper threw before returning.
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Gets all folders that are stored in one file
        ''' </summary>
        ''' <param name="fileId"></param>
        ''' <param name="LoadOnlyFoldersWithDocuments"></param>
        ''' <returns></returns>
        Public Overrides Function LoadByFileId(fileId As Integer, ByVal LoadOnlyFoldersWithDocuments As Boolean) As GartaNiaObjectList(Of Model.FileFolder)

            ' Returns every folder of one file as a list. An empty result set yields an empty
            ' list, never Nothing.
            Dim currentFF As GartaNia.Fundamentals.Model.FileFolder
            Dim ret As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileFolder)
            Dim dr As FileFolderLoadByFileId

            Try
                ' LoadOnlyFoldersWithDocuments is passed through to the procedure as a bit; the
                ' filtering itself happens on the server.
                dr = New FileFolderLoadByFileId(FileFolderLoadByFileId_DR(fileId, LoadOnlyFoldersWithDocuments))

                ' One model is built per row, in the order the procedure returns them.
                While dr.Read

                    ' Folders here come from the model's Create factory rather than the plain
                    ' constructor used by the single-row loaders, so whatever Create initialises
                    ' is in place before the row is applied.
                    currentFF = GartaNia.Fundamentals.Model.FileFolder.Create(DatabaseProvider)
                    ' Runs before FillProperties, so any property that both touch ends with the
                    ' value from the row; Responsible, for instance, is set from the result set
                    ' afterwards.
                    GartaNia.Fundamentals.Model.FileFolder.FileFolderAssigneResponsible(DatabaseProvider, currentFF)
                    FillProperties(currentFF, dr)
                    ret.Add(currentFF)

                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Copies a FileFolder_LoadByFileId row into the model. It is the only overload that reads
        ''' SubTreePathToken, and it resolves creator and editor display names with one user lookup
        ''' each per row.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolderLoadByFileId)
            With dr
                objectData.Id = .FolderID
                objectData.FileId = .FileId
                objectData.OUId = .OUId
                objectData.Guid = .GUID
                objectData.Name = .Name
                objectData.Description = .Description
                objectData.Sort = .Sort
                objectData.Created = .Created
                objectData.CreatedBy = .CreatedBy
                objectData.CreatedBy_Name = .CreatedBy_Name
                ' UserInformation.LoadById is called with the creator's id and name from the row;
                ' for a list of n folders this adds two lookups per folder, so large files cost 2n
                ' extra calls here.
                objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, .CreatedBy, .CreatedBy_Name).DisplayName
                objectData.LastEdited = .LastEdited
                objectData.LastEditedBy = .LastEditedBy
                objectData.LastEditedBy_Name = .LastEditedBy_Name
                ' The IsImageFolder column is an integer converted straight to the FolderTypes
                ' enum; CType performs no range check, so an integer with no named member is
                ' stored as is.
                objectData.FolderType = CType(.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, .LastEditedBy, .LastEditedBy_Name).DisplayName
                ' The row's RefNodeId and NodeType describe the parent, which may be a file or
                ' another folder depending on NodeType.
                objectData.ParentId = .RefNodeId
                objectData.ParentType = CType(.NodeType, GartaNia.Fundamentals.Enums.NodeType)
                objectData.ColumnView = .ColumnView
                objectData.Type = CType(.Type, GartaNia.Fundamentals.Enums.FileFolderType)
                objectData.PermissionRootRecordId = .PermissionRootRecordId
                ' The integer column is cast to the TableId enum here because this wrapper exposes
                ' it as a plain Integer.
                objectData.PermissionRootTableId = CType(.PermissionRootTableId, GartaNia.Fundamentals.Enums.TableId)
                objectData.PermissionsDisconnected = .PermissionsDisconnected
                objectData.FileStatusId = .FileStatusId
                objectData.Responsible = .Responsible
                objectData.SubTreePathToken = .SubTreePathToken
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and returns an open reader for FileFolder_LoadByFileId. The caller
        ''' owns the reader and must close it.
        ''' </summary>
        Private Function FileFolderLoadByFileId_DR(ByVal fileId As Integer, LoadOnlyFoldersWithDocuments As Boolean) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_LoadByFileId", cn)

            cmd.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
            ' The procedure receives the current user's id along with the file id and the filter
            ' flag.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            cmd.Parameters.Add("@LoadOnlyFoldersWithDocuments", SqlDbType.Bit).Value = LoadOnlyFoldersWithDocuments

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            ' With CloseConnection, closing the returned reader also closes the connection opened
            ' above, which is why callers only close the reader side.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Opens a reader for FileFolder_LoadByNameAndParentObject. Unlike the other readers it
        ''' sends no user id.
        ''' </summary>
        Private Function FileFolderLoadByNameAndParentObject_DR(ByVal name As String, parentType As Enums.NodeType, parentId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_LoadByNameAndParentObject", cn)

            ' The name is sent as NVarChar(255); with an explicit size, SqlClient sends at most
            ' that many characters of a longer value.
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Partial fill for the name-and-parent lookup: only the six columns that result set
        ''' provides are copied, so Description, FileId, Type and the audit fields remain at their
        ''' defaults.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolderLoadByNameAndParentObject)
            With dr
                objectData.Id = .FolderID
                objectData.Name = .Name
                objectData.ParentId = .RefNodeId
                objectData.ParentType = CType(.NodeType, GartaNia.Fundamentals.Enums.NodeType)
                objectData.FolderType = CType(.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                objectData.ColumnView = .ColumnView
            End With
        End Sub

        ''' <summary>
        ''' Looks up a folder by name beneath a parent, taking the parent id first, and returns
        ''' Nothing when no row comes back.
        ''' </summary>
        Public Overrides Function TryFindFolderByName(parentId As Integer, parentType As Enums.NodeType, ByVal name As String) As Model.FileFolder

            Dim dr As FileFolderTryFindFolderByName
            Dim ret As GartaNia.Fundamentals.Model.FileFolder = Nothing

            Try

                ' The helper sends the current user's id as well, so the procedure may return
                ' different results for different users.
                dr = New FileFolderTryFindFolderByName(FileFolderTryFindFolderByName_DR(parentId, parentType, name))

                ' Only the first matching row is turned into a model.
                If dr.Read Then
                    ret = New GartaNia.Fundamentals.Model.FileFolder(DatabaseProvider)
                    FillProperties(ret, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Fills the fields that FileFolder_TryFindFolderByName provides, then sets offline and
        ''' child-document flags to fixed values because that result set carries no such columns.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolderTryFindFolderByName)
            With dr
                objectData.Id = .FolderID
                objectData.FileId = .FileId
                objectData.OUId = .OUId
                objectData.Guid = .GUID
                objectData.Name = .Name
                objectData.Description = .Description
                objectData.Sort = .Sort
                objectData.Created = .Created
                objectData.CreatedBy = .CreatedBy
                objectData.CreatedBy_Name = .CreatedBy_Name
                ' No display names are resolved in this overload, so CreatedBy_DisplayName and
                ' LastEditedBy_DisplayName stay unset on models from TryFindFolderByName.
                objectData.LastEdited = .LastEdited
                objectData.LastEditedBy = .LastEditedBy
                objectData.LastEditedBy_Name = .LastEditedBy_Name
                objectData.FolderType = CType(.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                objectData.ParentId = .RefNodeId
                objectData.ParentType = CType(.NodeType, GartaNia.Fundamentals.Enums.NodeType)
                ' These three properties are fixed here rather than read: the folder is reported
                ' as not offline, with OfflineState NotSet, and without child documents, whatever
                ' the database holds.
                objectData.IsOffline = False
                objectData.OfflineState = Enums.OfflineState.NotSet
                objectData.HasChildDocuments = False
                objectData.ColumnView = .ColumnView
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader for FileFolder_TryFindFolderByName with parent, name and the current
        ''' user's id.
        ''' </summary>
        Private Function FileFolderTryFindFolderByName_DR(parentId As Integer, parentType As Enums.NodeType, ByVal name As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_TryFindFolderByName", cn)

            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Loads one folder with the fullest set of columns in this class, including offline state,
        ''' child flags, discarding state and default sort; returns Nothing when the id yields no
        ''' row.
        ''' </summary>
        Public Overloads Overrides Function LoadById(ByVal id As Integer, Optional logAction As Boolean = False) As GartaNia.Fundamentals.Model.FileFolder
            Dim dr As FileFolderLoadById
            Dim ret As GartaNia.Fundamentals.Model.FileFolder = Nothing

            Try
                ' The helper sends the current user's id, so offline flags and similar per-user
                ' columns in the row depend on who is asking.
                dr = New FileFolderLoadById(FileFolderLoadById_DR(id))
                If dr.Read Then
                    ret = New GartaNia.Fundamentals.Model.FileFolder(DatabaseProvider)
                    FillProperties(ret, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Maps a FileFolder_SelectById row onto the model, deriving a few properties instead of
        ''' copying them.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolderLoadById)
            With objectData
                .Id = dr.FolderID
                .FileId = dr.FileId

                .OUId = dr.OUId
                .Guid = dr.GUID
                .Name = dr.Name
                .Description = dr.Description
                .Sort = dr.Sort
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                ' Display names come from per-call user lookups keyed by the id and name in the
                ' row, as in the LoadByFileId overload.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .FolderType = CType(dr.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)

                ' The offline column is an integer; any non-zero value counts as offline, e.g. 1
                ' or 2 both give True and 0 gives False.
                .IsOffline = dr.IsOffline <> 0

                ' FullOffline is used only when the folder is offline; otherwise the state is
                ' forced to NotSet even if the column holds a value.
                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If

                ' A folder counts as having child documents when it has either documents or
                ' document shortcuts; either flag alone is enough.
                .HasChildDocuments = dr.HasChildDocuments OrElse dr.HasChildDocumentShortCuts

                ' GetByParentAndPath reads this flag to decide whether an existing folder's type
                ' may still be changed, which is why it reloads folders through LoadById before
                ' that check.
                .HasFilesOrDocuments = dr.HasFilesOrDocuments

                .ColumnView = dr.ColumnView
                .Type = CType(dr.Type, GartaNia.Fundamentals.Enums.FileFolderType)
                ' The font is kept as a string; Save sends the same string back as an Xml
                ' parameter, so it must be well-formed XML or empty when saved.
                .TreeNodeFontString = dr.TreeNodeFont

                .PermissionRootRecordId = dr.PermissionRootRecordId
                ' The wrapper exposes the permission root table as an integer, so it is cast to
                ' TableId here.
                .PermissionRootTableId = CType(dr.PermissionRootTableId, GartaNia.Fundamentals.Enums.TableId)
                .PermissionsDisconnected = dr.PermissionsDisconnected
                .FileStatusId = dr.FileStatusId

                .Responsible = dr.Responsible
                .PACReferenceId = dr.PACReferenceId
                ' The model's ParentFileIsLocked comes from the Locked column in this result set;
                ' SelectByParentAndName reads it from a column of that exact name instead.
                .ParentFileIsLocked = dr.Locked
                ' The three automatic discarding fields are copied together; the wrapper already
                ' converts the state to the DiscardingState enum.
                .AutomaticDiscardingCodeId = dr.AutomaticDiscardingCodeId
                .AutomaticDiscardingState = dr.AutomaticDiscardingState
                .AutomaticDiscardingConflict = dr.AutomaticDiscardingConflict

                ' HasSubFiles and DocumentCount are only available from this loader; the list
                ' loaders leave them at their defaults.
                .HasSubFiles = dr.HasSubFiles
                .DocumentCount = dr.DocumentCount
                .DefaultSortProperty = dr.DefaultSortProperty
                ' The stored integer maps onto ListSortDirection, where 0 is Ascending and 1 is
                ' Descending.
                .DefaultSortDirection = CType(dr.DefaultSortDirection, System.ComponentModel.ListSortDirection)
            End With
        End Sub

        ''' <summary>
        ''' Opens a reader for FileFolder_SelectById with the folder id and the current user's id.
        ''' </summary>
        Private Function FileFolderLoadById_DR(ByVal id As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_SelectById", cn)

            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = id
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Loads the stream folders of a file as a list, built the same way as LoadByFileId but
        ''' with stream activity, reply count and visit status added.
        ''' </summary>
        Public Overrides Function LoadStreamsByFileId(fileId As Integer) As GartaNiaObjectList(Of Model.FileFolder)

            Dim currentFF As GartaNia.Fundamentals.Model.FileFolder
            Dim ret As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileFolder)
            Dim dr As FileFolderLoadStreamsByFileId

            Try

                dr = New FileFolderLoadStreamsByFileId(FileFolderLoadStreamsByFileId_DR(fileId))

                While dr.Read

                    ' Each row gets a fresh model from Create, then the responsible assignment,
                    ' then the row values, in that order, so the row wins wherever they overlap.
                    currentFF = GartaNia.Fundamentals.Model.FileFolder.Create(DatabaseProvider)
                    GartaNia.Fundamentals.Model.FileFolder.FileFolderAssigneResponsible(DatabaseProvider, currentFF)
                    FillProperties(currentFF, dr)

                    ret.Add(currentFF)

                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Maps a FileFolder_LoadStreamsByFileId row, sharing the offline and child-document
        ''' derivations with the LoadById overload.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolderLoadStreamsByFileId)
            With objectData
                .Id = dr.FolderID
                .FileId = dr.FileId
                .OUId = dr.OUId
                .Guid = dr.GUID
                .Name = dr.Name
                .Description = dr.Description
                .Sort = dr.Sort
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .CreatedBy_Name = dr.CreatedBy_Name
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastEditedBy_Name = dr.LastEditedBy_Name
                .FolderType = CType(dr.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)

                ' Same rule as in LoadById: a non-zero IsOffline means offline, and only then is
                ' FullOffline converted into the offline state.
                .IsOffline = dr.IsOffline <> 0

                If .IsOffline Then
                    .OfflineState = CType(dr.FullOffline, Enums.OfflineState)
                Else
                    .OfflineState = Enums.OfflineState.NotSet
                End If

                .HasChildDocuments = dr.HasChildDocuments OrElse dr.HasChildDocumentShortCuts

                .HasFilesOrDocuments = dr.HasFilesOrDocuments

                .ColumnView = dr.ColumnView
                .Type = CType(dr.Type, GartaNia.Fundamentals.Enums.FileFolderType)
                .TreeNodeFontString = dr.TreeNodeFont
                ' Stream-specific values: the date of the last activity and the number of replies,
                ' read only by this overload.
                .StreamLastActivityDate = dr.StreamLastActivityDate
                .StreamRepliesCount = dr.StreamRepliesCount

                .PermissionRootRecordId = dr.PermissionRootRecordId
                ' This wrapper already returns TableId, so no cast is needed here, unlike in the
                ' LoadById and LoadByFileId overloads.
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected
                ' Visit status comes typed from the wrapper as the Web VisitStatus enum.
                .VisitStatus = dr.VisitStatus
            End With
        End Sub
        ''' <summary>
        ''' Opens a reader for FileFolder_LoadStreamsByFileId with the file id and the current
        ''' user's id.
        ''' </summary>
        Private Function FileFolderLoadStreamsByFileId_DR(fileId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_LoadStreamsByFileId", cn)

            cmd.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "UPDATING"

        ''' <summary>
        ''' Deletes a folder after confirming it is not in use. The check and the delete run on two
        ''' separate connections, one after the other.
        ''' </summary>
        Public Overrides Sub Delete(fileFolderId As Integer)

            ' When InUse reports the folder as referenced, ObjectIsUsed is thrown and the delete
            ' procedure is never called.
            If InUse(fileFolderId) Then Throw New ObjectIsUsed()

            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim cmd As New SqlCommand("FileFolder_DeleteById", conn)

            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fileFolderId
            ' The user id comes from CurrentUser, matching InUse.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId

            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            ' Open, execute and close run in sequence without a Try block, so if the execution
            ' throws, Close on this line is not reached.
            cmd.ExecuteNonQuery()
            conn.Close()

        End Sub

        ''' <summary>
        ''' Moves a folder under a new parent of the given node type, with a long timeout, then
        ''' records usage and a log entry for the move.
        ''' </summary>
        Public Overrides Sub Move(fileFolderId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType, offlineState As Enums.OfflineState, Optional logEntryData As String = "")

            GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, fileFolderId, Enums.NodeType.FileFolder, False, False)

            ' Uses the provider's alternative connection string for long operations, because a
            ' move can touch a whole subtree.
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)

            Dim cmd As New SqlCommand("FileFolder_Move", cn)
            ' The command may run for up to 600 seconds, i.e. ten minutes, before SqlClient gives
            ' up.
            cmd.CommandTimeout = 600
            cmd.Parameters.Add("@FolderId", SqlDbType.Int).Value = fileFolderId
            cmd.Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
            ' Enum values are converted to their underlying integers with CInt before being sent
            ' as Int parameters.
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
            ' The requested offline state is passed to the procedure together with the move.
            cmd.Parameters.Add("@OfflineState", SqlDbType.Int).Value = CInt(offlineState)
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            ' If the move procedure throws, execution stops here, so neither the usage entry nor
            ' the log entry below is written.
            cmd.ExecuteNonQuery()
            cn.Close()

            ' log usage 
            UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(Me.DatabaseProvider, moveToNodeType, moveToId)

            Dim logEntry As String = GartaNia.Fundamentals.Model.PathElement.GetPathString(Me.DatabaseProvider, fileFolderId, Enums.NodeType.FileFolder, False, False)
            ' Logs a Move action against the FileFolder table for this folder and user, with
            ' logEntryData passed through unchanged from the caller.
            GartaNia.Fundamentals.Model.Log.LogEntry.Log(Me.DatabaseProvider, fileFolderId, Enums.TableId.FileFolder, Me.DatabaseProvider.UserId, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Move, "", logEntryData, 0)
        End Sub

        ''' <summary>
        ''' Inserts or updates a folder through FileFolder_Save and returns the id the procedure
        ''' reports; the passed model's Id is updated to that value.
        ''' </summary>
        Public Overrides Function Save(ByVal fileFolder As GartaNia.Fundamentals.Model.FileFolder, Optional ByVal overrideCreated As Boolean = False, Optional overrideLastEdited As Boolean = False, Optional callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
            Dim returnValue As Integer

            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_Save", cn)

            With cmd.Parameters

                ' The current Id is sent as is; the procedure decides from it what to write, and
                ' its return code supplies the resulting id.
                .Add("@Id", SqlDbType.Int).Value = fileFolder.Id
                .Add("@Name", SqlDbType.NVarChar, 255).Value = fileFolder.Name
                .Add("@Sort", SqlDbType.Int).Value = fileFolder.Sort
                .Add("@ParentId", SqlDbType.Int).Value = fileFolder.ParentId
                .Add("@ParentType", SqlDbType.Int).Value = fileFolder.ParentType
                ' Without overrideCreated the current user is recorded as creator, e.g. a model
                ' with CreatedBy 12 saved by user 5 is sent with 5; with the flag the model's 12
                ' is kept.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(overrideCreated, fileFolder.CreatedBy, Me.DatabaseProvider.UserId)
                ' The same choice applies to the last editor through overrideLastEdited.
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(overrideLastEdited, fileFolder.LastEditedBy, Me.DatabaseProvider.UserId)
                ' The model's FolderType is sent in the @IsImageFolder parameter, the same column
                ' that the loaders read back into FolderType.
                .Add("@IsImageFolder", SqlDbType.Int).Value = fileFolder.FolderType
                .Add("@Description", SqlDbType.NVarChar, 255).Value = fileFolder.Description
                ' The date parameters are added only when overriding; otherwise they are absent
                ' from the call and the procedure uses whatever default it defines. The helper
                ' converts the date to a SQL date or DBNull.
                If overrideCreated Then .Add("@Created", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(fileFolder.Created)
                If overrideLastEdited Then .Add("@LastEdited", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(fileFolder.LastEdited)
                .Add("@ColumnView", SqlDbType.Int).Value = fileFolder.ColumnView
                .Add("@Type", SqlDbType.Int).Value = CType(fileFolder.Type, Integer)
                ' The font string is sent typed as Xml, so the server parses it on the call.
                .Add("@TreeNodeFont", SqlDbType.Xml).Value = fileFolder.TreeNodeFontString
                .Add("@Responsible", SqlDbType.Int).Value = fileFolder.Responsible
                .Add("@PACReferenceId", SqlDbType.Int).Value = fileFolder.PACReferenceId
                .Add("@AutomaticDiscardingCodeId", SqlDbType.Int).Value = fileFolder.AutomaticDiscardingCodeId
                ' ApplicationName is written here but none of the loaders in this class read it
                ' back.
                .Add("@ApplicationName", SqlDbType.NVarChar, 255).Value = fileFolder.ApplicationName

                ' The procedure's return code carries the resulting folder id.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            End With

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            ' No Try block wraps this execution, so if it throws the connection is not closed on
            ' the next line.
            cmd.ExecuteNonQuery()
            cn.Close()

            ' The return code is read after closing; a folder built by Create and saved here
            ' receives its database id this way.
            returnValue = CInt(cmd.Parameters("@ReturnId").Value)
            ' The Id is assigned only when it changed, so saving an existing folder leaves the
            ' property untouched.
            If fileFolder.Id <> returnValue Then
                fileFolder.Id = returnValue
            End If

            Return returnValue
        End Function

        ''' <summary>
        ''' Holt die FileFolder auf dem angegebenen path ab dem angegebenen wortNode
        ''' Wenn die FileFolder noch nicht exisiert, wird sie angelegt.
        ''' </summary>
        ''' <param name="parentId"></param>
        ''' <param name="parentType"></param>
        ''' <param name="path"></param>
        ''' <returns></returns>
        Public Overrides Function GetByParentAndPath(parentId As Integer, parentType As Enums.NodeType, path As String, ByVal isImageFolder As Model.FileFolder.FolderTypes, folderType As Enums.FileFolderType,
                                                     enforceFolderType As Boolean, Optional ByVal createFolderIfNotExist As Boolean = True) As GartaNia.Fundamentals.Model.FileFolder
            ' A path that is Nothing or empty yields Nothing without touching the database.
            If String.IsNullOrEmpty(path) Then Return Nothing

            Dim currentName As String
            Dim dr As GartaNia.Fundamentals.Model.FileFolder = Nothing

            ' pfadanfang und enden \ abschneiden
            Dim pList As String() = path.Trim("\"c).Split("\"c)
            ' Trimming then splitting turns "\A\B\" into the segments A and B; a path made only of
            ' backslashes yields one empty segment, which is then looked up by an empty name.
            If pList Is Nothing OrElse pList.Length = 0 Then Return Nothing

            ' The walk starts at the given parent; after the first segment the parent becomes the
            ' folder just found or created.
            Dim currentParentId As Integer = parentId
            Dim currentParentType As Enums.NodeType = parentType
            ' -1 marks the owning file id as not yet resolved; it is looked up at most once, when
            ' the first missing segment needs to be created.
            Dim fileId As Integer = -1

            ' Each segment is resolved under the folder reached by the previous one, so the order
            ' of segments is the nesting order.
            For i As Integer = 0 To pList.Length - 1
                currentName = pList(i)

                ' Lookup by exact parent and name; a found folder is only partly filled, see the
                ' FillProperties overload for FileFolder_SelectByParentAndName.
                dr = SelectByParentAndName(currentParentId, currentParentType, currentName)

                If dr Is Nothing Then
                    ' With creation disabled, the first missing segment ends the walk with
                    ' Nothing; since no folder is created in this mode, nothing is left
                    ' half-built.
                    If Not createFolderIfNotExist Then Return Nothing

                    ' New folders come from the model's Create factory and get the responsible
                    ' assignment before any path values are set.
                    dr = GartaNia.Fundamentals.Model.FileFolder.Create(Me.Provider)
                    GartaNia.Fundamentals.Model.FileFolder.FileFolderAssigneResponsible(Provider, dr)

                    ' Resolved from the original parent, not the current one, because every folder
                    ' created in one call belongs to the same file.
                    If fileId = -1 Then
                        ' When the path starts at a file, that file's id is the owner; e.g. parent
                        ' File 7 with path A\B gives both A and B FileId 7.
                        If parentType = Enums.NodeType.File Then
                            fileId = parentId
                        ElseIf parentType = Enums.NodeType.FileFolder Then
                            ' When the path starts at a folder, the owner is that folder's file;
                            ' if the starting folder cannot be loaded, Nothing is returned and
                            ' nothing is created for this segment.
                            Dim ff As GartaNia.Fundamentals.Model.FileFolder = LoadById(parentId, False)
                            If ff Is Nothing Then Return Nothing

                            fileId = ff.FileId
                        End If
                    End If

                    ' For any other parent type, fileId stays -1 and is saved as such on the new
                    ' folder.
                    dr.Name = currentName
                    dr.FolderType = isImageFolder
                    ' The first new segment hangs under the caller's parent and its type; deeper
                    ' segments hang under the previous folder with ParentType FileFolder. Example:
                    ' parent File 7, path A\B, both missing: A gets parent 7 of type File, B gets
                    ' parent A's new id of type FileFolder.
                    dr.ParentId = currentParentId
                    dr.ParentType = currentParentType
                    dr.FileId = fileId
                    ' Creator and last editor are set to the provider's current user on every
                    ' created folder.
                    dr.CreatedBy = Me.Provider.UserId
                    dr.LastEditedBy = Me.Provider.UserId
                    ' Only the final segment receives the requested folder type; intermediate
                    ' folders keep the type Create gave them.
                    If i = pList.Length - 1 Then dr.Type = folderType
                    ' Save is called with both override flags False, so the creator and editor
                    ' recorded are the current user; the returned id is stored and then used to
                    ' reload the folder in full.
                    dr.Id = dr.Save(False, False, Enums.CallerSource.General)

                    ' load saved folder
                    dr = GartaNia.Fundamentals.Model.FileFolder.LoadById(Me.Provider, dr.Id, False)

                Else
                    ' An existing folder is changed only at the last segment. This happens only
                    ' when enforceFolderType is set, the folder has no files or documents, and its
                    ' Type differs. Intermediate folders are never altered. The name lookup does not
                    ' read HasFilesOrDocuments, so the folder is loaded in full before the check.
                    If i = pList.Length - 1 Then
                        If enforceFolderType Then dr = GartaNia.Fundamentals.Model.FileFolder.LoadById(Me.Provider, dr.Id, False)
                        ' emailtype kann nur verändert werden, da das feld leer ist und der benutzer diese anlegt
                        If enforceFolderType AndAlso dr.HasFilesOrDocuments = False Then
                            ' wenn es ein Root-Folder ist, der einen Doc/Email hat kann der Typen nicht mehr verändert werden
                            If dr.Type <> folderType Then
                                dr.Type = folderType
                                dr.FolderType = isImageFolder
                                ' Here the second argument is True, unlike the False used when a
                                ' folder is created.
                                dr.Save(False, True, Enums.CallerSource.General)
                            End If
                        End If
                    End If
                End If

                ' The resolved folder becomes the parent for the next segment, and the parent type
                ' is FileFolder from then on.
                currentParentId = dr.Id
                currentParentType = Enums.NodeType.FileFolder
            Next

            ' Returns the folder of the last segment. A folder found without change keeps the
            ' partial fill of SelectByParentAndName, while created or type-checked folders come
            ' back fully loaded.
            Return dr

        End Function

        ''' <summary>
        ''' Selects a FileFolder by its parent Object and its name, If name is a filefolder its ok, if name null retrun root filefolder ohterwise nothing
        ''' </summary>
        ''' <param name="parentId"></param>
        ''' <param name="parentType"></param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        Public Function SelectByParentAndName(parentId As Integer, parentType As Enums.NodeType, ByVal name As String) As GartaNia.Fundamentals.Model.FileFolder

            ' Single-row lookup by parent and name, used by GetByParentAndPath for each path
            ' segment; returns Nothing when the procedure yields no row.
            Dim dr As FileFolder_SelectByParentAndName
            Dim ret As GartaNia.Fundamentals.Model.FileFolder = Nothing

            Try

                ' No user id is sent, so the result does not depend on the caller.
                dr = New FileFolder_SelectByParentAndName(FileFolder_SelectByParentAndName_DR(parentId, parentType, name))

                If dr.Read Then
                    ret = New GartaNia.Fundamentals.Model.FileFolder(DatabaseProvider)
                    ' This overload fills ids, parent, type, permission root and audit ids and
                    ' dates, but no display names, offline flags or child counts.
                    FillProperties(ret, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Copies the FileFolder_SelectByParentAndName row into the model.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.FileFolder, ByVal dr As FileFolder_SelectByParentAndName)
            With objectData
                .Id = dr.FolderID
                .FileId = dr.FileId
                .Name = dr.Name
                .Description = dr.Description

                .FolderType = CType(dr.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
                .ParentId = dr.RefNodeId
                .ParentType = CType(dr.NodeType, GartaNia.Fundamentals.Enums.NodeType)
                .ColumnView = dr.ColumnView
                .Type = CType(dr.Type, GartaNia.Fundamentals.Enums.FileFolderType)
                .PermissionRootRecordId = dr.PermissionRootRecordId
                ' The wrapper already returns TableId, so this assignment needs no cast.
                .PermissionRootTableId = dr.PermissionRootTableId
                .PermissionsDisconnected = dr.PermissionsDisconnected

                ' Only the audit ids and dates are copied; no display names are resolved here,
                ' unlike in the LoadById overload.
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                ' Read from a column named ParentFileIsLocked, whereas LoadById derives the same
                ' property from a column named Locked.
                .ParentFileIsLocked = dr.ParentFileIsLocked
            End With
        End Sub

        Private Function FileFolder_SelectByParentAndName_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal name As String) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand
            cmd = New SqlCommand("FileFolder_SelectByParentAndName", cn)

            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = parentType
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name

            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()

            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Records the folder's offline state for the current user through
        ''' OfflineObject_SaveFileFolderWithLevel; nothing is returned.
        ''' </summary>
        Public Overrides Sub MoveOffline(fileFolderId As Integer, offlineState As Enums.OfflineState)

            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("OfflineObject_SaveFileFolderWithLevel", conn)

            Try
                ' parameters
                cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = fileFolderId
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' The offline state enum value is sent in the @FullOffline parameter, the same
                ' name as the column that LoadById reads back for offline folders.
                cmd.Parameters.Add("@FullOffline", SqlDbType.Int).Value = offlineState
                ' The level is always sent as 1 from this method.
                cmd.Parameters.Add("@Level", SqlDbType.Int).Value = 1
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Calls OfflineObject_Delete for this folder and the current user; MoveOffline writes
        ''' through OfflineObject_SaveFileFolderWithLevel, and this method calls the matching delete
        ''' procedure.
        ''' </summary>
        Public Overrides Sub Sync(fileFolderId As Integer)

            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("OfflineObject_Delete", conn)

            Try
                ' parameters
                cmd.Parameters.Add("@TableId", SqlDbType.Int).Value = 4
                cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = fileFolderId
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' The table id and record id together identify the entry; the user id narrows it
                ' to the current user.
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Runs FileFolder_SyncEmailFolderGroupState with no parameters at all, so its effect is
        ''' not limited to one folder or user by anything sent from here.
        ''' </summary>
        Public Overrides Sub SyncEmailFolderGroupState()
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_SyncEmailFolderGroupState", conn)

            Try
                ' parameters
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Checks if there are any subfiles given a folder 
        ''' </summary>
        ''' <param name="folderId"></param>
        ''' <returns></returns>
        Public Overrides Function HasAnySubFile(folderId As Integer) As Boolean

            ' Asks FileFolder_HasAnySubFile whether the folder contains any sub-file; no user id
            ' is sent, so the answer is the same for every caller.
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_HasAnySubFile", conn)

            Try
                ' parameters
                cmd.Parameters.Add("@FolderId", SqlDbType.Int).Value = folderId
                ' The procedure's return code is read back as the result; CBool turns any non-zero
                ' code into True.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' Read after the connection is closed in Finally; the parameter still holds the value.
            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Converts all document folders to email folders for the current user, but only when a
        ''' license can be loaded; without one the call returns silently.
        ''' </summary>
        Public Overrides Sub ConvDocFol2EmailFol()
            ' Accessing License triggers the lazy load on the first call; a Nothing result skips
            ' the whole conversion without an exception.
            If Not Me.License Is Nothing Then
                Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim cmd As New SqlCommand("FileFolder_ConvertAllDocToEmail", conn)

                Try
                    cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    cmd.CommandType = CommandType.StoredProcedure

                    conn.Open()
                    cmd.ExecuteNonQuery()
                Finally
                    conn.Close()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Checks a list of folders, passed as one string, for containing only emails;
        ''' folderCouldBeEmpty is forwarded as a bit and its effect is decided by the procedure.
        ''' </summary>
        Public Overrides Function ContainsEmailsOnly(folderIdList As String, folderCouldBeEmpty As Boolean) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_ContainsEmailsOnly", conn)

            Try
                ' parameters
                cmd.Parameters.Add("@FolderIdList", SqlDbType.NVarChar).Value = folderIdList
                ' The list string is sent as NVarChar without an explicit size, so SqlClient
                ' infers the size from the value; its format is whatever the procedure parses.
                cmd.Parameters.Add("@FolderCouldBeEmpty", SqlDbType.Bit).Value = folderCouldBeEmpty
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            ' A non-zero return code means True.
            Return CBool(cmd.Parameters("@ReturnResult").Value)

        End Function

        ''' <summary>
        ''' Asks FileFolder_HasDocuments whether the folders in the list string contain documents
        ''' and returns a non-zero return code as True.
        ''' </summary>
        Public Overrides Function HasDocuments(folderIdList As String) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_HasDocuments", conn)

            Try
                ' parameters
                cmd.Parameters.Add("@FolderIdList", SqlDbType.NVarChar).Value = folderIdList
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                ' command connection and execute
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Converts the listed document folders to email folders for the current user; unlike
        ''' ConvDocFol2EmailFol, no license check is made.
        ''' </summary>
        Public Overrides Sub ConvDocFol2EmailFolById(ByVal folderIdList As String)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_ConvertDocToEmail", conn)

            Try
                cmd.Parameters.Add("@FolderIdList", SqlDbType.NVarChar).Value = folderIdList
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Reverse of ConvDocFol2EmailFolById: converts the listed email folders back to document
        ''' folders for the current user.
        ''' </summary>
        Public Overrides Sub ConvEmailFol2DocFolById(ByVal folderIdList As String)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_ConvertEmailToDoc", conn)

            Try
                cmd.Parameters.Add("@FolderIdList", SqlDbType.NVarChar).Value = folderIdList
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Stores whether one email group under a parent is expanded for the current user. Only the
        ''' user, parent, group type, group name and expand flag are sent to the procedure.
        ''' </summary>
        Public Overrides Sub SaveEmailGroupState(parentId As Integer, emailGroupType As Enums.EmailGroupType, emailGroupName As String, expand As Boolean, retrieveGroupName As Boolean, documentIdForRetrieve As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_SaveEmailGroupState", conn)

            Try
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@GroupType", SqlDbType.Int).Value = CType(emailGroupType, Integer)
                ' When the name equals the localized text of the @general_emptybrackets label, an
                ' empty string is stored instead, so the placeholder shown for an empty group name
                ' maps back to empty. Names are sent as NVarChar(448).
                cmd.Parameters.Add("@GroupName", SqlDbType.NVarChar, 448).Value = If(emailGroupName = GartaNia.Fundamentals.Label.GetLabel("@general_emptybrackets", DatabaseProvider), "", emailGroupName)
                cmd.Parameters.Add("@Expand", SqlDbType.Bit).Value = expand
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Collapses every group of the given email group type under a parent for the current user;
        ''' ExpandAllGroups takes the same parameters and calls the expanding procedure.
        ''' </summary>
        Public Overrides Sub CollapseAllGroups(parentId As Integer, emailGroupType As Enums.EmailGroupType)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_CollapseAllGroups", conn)

            Try
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@EmailGroup", SqlDbType.Int).Value = CType(emailGroupType, Integer)
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Expands every group of the given type under a parent for the current user, mirroring
        ''' CollapseAllGroups.
        ''' </summary>
        Public Overrides Sub ExpandAllGroups(parentId As Integer, emailGroupType As Enums.EmailGroupType)

            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_ExpandAllGroups", conn)

            Try
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@EmailGroup", SqlDbType.Int).Value = CType(emailGroupType, Integer)
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try

        End Sub

        Public Overrides Sub SaveEmailGroupStateByParentAndDocumentId(parentId As Integer, documentIdList As String, emailGroupType As Enums.EmailGroupType, expand As Boolean)
            Throw New NotImplementedException("SaveEmailGroupStateByParentAndDocumentId")
        End Sub

        ''' <summary>
        ''' Reads the stored group states for a parent and email group type as a list of integers,
        ''' one per row; an empty result gives an empty list.
        ''' </summary>
        Public Overrides Function GetSentDateGroupState(parentId As Integer, emailGroupType As Enums.EmailGroupType) As GartaNiaObjectList(Of Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_GetSentDateGroupState", conn)

            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@emailGroup", SqlDbType.Int).Value = CType(emailGroupType, Integer)
            cmd.CommandType = CommandType.StoredProcedure

            Dim sdr As SqlDataReader
            Dim ret As New GartaNiaObjectList(Of Integer)

            Try
                conn.Open()
                sdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                While sdr.Read
                    ' Each GroupName value is converted with CInt, so the column must hold values
                    ' convertible to Integer; a non-numeric string or NULL throws.
                    ret.Add(CInt(sdr("GroupName")))
                End While
            Finally
                ' Closes the connection only if it is still open; since the reader was opened with
                ' CloseConnection, closing that reader would also have closed it.
                If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns the email group name for a document under a parent, or Nothing when the
        ''' procedure returns no row.
        ''' </summary>
        Public Overrides Function GetEmailGroupName(parentId As Integer, emailGroupType As Enums.EmailGroupType, documentId As Integer) As String
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_GetEmailGroupName", conn)
            Dim sdr As SqlDataReader
            Dim ret As String = Nothing

            Try
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@GroupType", SqlDbType.Int).Value = CType(emailGroupType, Integer)
                cmd.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
                cmd.CommandType = CommandType.StoredProcedure

                conn.Open()
                sdr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

                ' All rows are read and each overwrites ret, so with several rows the last one
                ' wins.
                While sdr.Read
                    ' CStr on a database NULL throws, so the procedure must not return NULL in
                    ' GroupName for a row it returns.
                    ret = CStr(sdr("GroupName"))
                End While
            Finally
                If Not conn Is Nothing AndAlso conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
            End Try

            Return ret
        End Function

#Region "RECYCLE BIN DELETION STATES"

        ''' <summary>
        ''' Restores a folder from the automatic discarding recycle bin, optionally under a new
        ''' parent, and returns True when the procedure's return code is non-zero.
        ''' </summary>
        Public Overrides Function RestoreFromAutomaticDiscardingRecycleBin(folderId As Integer, Optional parentId As Integer = 0, Optional parentType As Enums.NodeType = Nothing) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_RestoreFromAutomaticDiscardingRecycleBin", conn)

            cmd.Parameters.Add("@FolderId", SqlDbType.Int).Value = folderId
            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ' When parentType is omitted it is Nothing, which for an enum is its zero value, so
            ' CInt sends 0; parentId likewise defaults to 0.
            cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure

            conn.Open()
            cmd.ExecuteNonQuery()
            conn.Close()

            ' The return code is read after the connection is closed; any non-zero value is
            ' reported as True.
            Return CBool(cmd.Parameters("@ReturnId").Value)
        End Function

        ''' <summary>
        ''' Runs FileFolder_Discard for the folder and the current user; nothing is returned, and a
        ''' failure surfaces only as an exception.
        ''' </summary>
        Public Overrides Sub Discard(folderId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("FileFolder_Discard", conn)

            cmd.Parameters.Add("@FolderId", SqlDbType.Int).Value = folderId
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            conn.Open()
            cmd.ExecuteNonQuery()
            conn.Close()
        End Sub

#End Region

#End Region

#Region "STORED PROCEDURE WRAPPERS"

        ''' <summary>
        ''' Typed reader wrapper for FileFolder_LoadByFileId. The private Integer fields hold column
        ''' ordinals, not data; each property passes its ordinal to the shared typed helpers on the
        ''' database provider.
        ''' </summary>
        Private Class FileFolderLoadByFileId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field stores the position of the column named like it in the result set, filled
            ''' by GetOrdinal.
            ''' </summary>
            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Sort As Integer
            Private _GUID As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer
            Private _Type As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _FileStatusId As Integer
            Private _Responsible As Integer
            Private _SubTreePathToken As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column this wrapper reads to its ordinal in the current result set;
            ''' each name listed must exist there, or GetOrdinal fails for the whole wrapper.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
                _SubTreePathToken = GartaNiaDB.SQLDataReader.GetOrdinal("SubTreePathToken")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Sort is read as a Double, though FileFolder_Save sends it as an Int parameter.
            ''' </summary>
            Public ReadOnly Property Sort As Double
                Get
                    Return GartaNiaDB.GetDouble(_Sort)
                End Get
            End Property

            ''' <summary>
            ''' GUID is the only value read through the raw reader indexer and converted with
            ''' ToString rather than through a typed helper.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            ''' <summary>
            ''' PermissionsDisconnected is read as a Boolean, while NodeType, Type and the
            ''' permission table stay integers to be cast by the caller.
            ''' </summary>
            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property Responsible As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Responsible)
                End Get
            End Property

            Public ReadOnly Property SubTreePathToken As String
                Get
                    Return GartaNiaDB.GetString(_SubTreePathToken)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for FileFolder_LoadByNameAndParentObject, resolving only the six columns that
        ''' the partial fill for this lookup uses.
        ''' </summary>
        Private Class FileFolderLoadByNameAndParentObject
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _Name As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Only these six column names need to be present in this procedure's result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for FileFolder_TryFindFolderByName: the basic identity, description, sort and
        ''' audit columns, without offline, type or permission columns.
        ''' </summary>
        Private Class FileFolderTryFindFolderByName
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Sort As Integer
            Private _GUID As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every listed column must be present in the FileFolder_TryFindFolderByName result
            ''' set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Sort As Double
                Get
                    Return GartaNiaDB.GetDouble(_Sort)
                End Get
            End Property

            ''' <summary>
            ''' As in the other wrappers, the GUID is taken from the raw value and turned into a
            ''' string.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for FileFolder_SelectById, the widest result set here, covering offline flags,
        ''' child flags, permissions, discarding state, sub-files and default sort.
        ''' </summary>
        Private Class FileFolderLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Sort As Integer
            Private _GUID As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer
            ''' <summary>
            ''' Offline, child-document and files-or-documents ordinals feed the derived properties
            ''' in the LoadById fill.
            ''' </summary>
            Private _IsOffline As Integer
            Private _FullOffline As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _HasFilesOrDocuments As Integer
            Private _Type As Integer
            Private _TreeNodeFont As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _FileStatusId As Integer
            Private _DocumentCount As Integer
            Private _Responsible As Integer
            Private _PACReferenceId As Integer
            ''' <summary>
            ''' The ordinal of the Locked column, which the LoadById fill copies into
            ''' ParentFileIsLocked.
            ''' </summary>
            Private _Locked As Integer
            Private _AutomaticDiscardingCodeId As Integer
            Private _AutomaticDiscardingState As Integer
            Private _AutomaticDiscardingConflict As Integer
            Private _HasSubFiles As Integer
            Private _DefaultSortProperty As Integer
            Private _DefaultSortDirection As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All 38 column names listed here must exist in the FileFolder_SelectById result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _HasFilesOrDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasFilesOrDocuments")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _FileStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusId")
                _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
                _Responsible = GartaNiaDB.SQLDataReader.GetOrdinal("Responsible")
                _PACReferenceId = GartaNiaDB.SQLDataReader.GetOrdinal("PACReferenceId")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _AutomaticDiscardingCodeId = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingCodeId")
                _AutomaticDiscardingState = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingState")
                _AutomaticDiscardingConflict = GartaNiaDB.SQLDataReader.GetOrdinal("AutomaticDiscardingConflict")
                _HasSubFiles = GartaNiaDB.SQLDataReader.GetOrdinal("HasSubFiles")
                _DefaultSortProperty = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSortProperty")
                _DefaultSortDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultSortDirection")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Sort As Double
                Get
                    Return GartaNiaDB.GetDouble(_Sort)
                End Get
            End Property

            Public ReadOnly Property GUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property

            ''' <summary>
            ''' IsOffline is exposed as an integer; the fill treats any non-zero value as offline.
            ''' </summary>
            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property HasFilesOrDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasFilesOrDocuments)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TreeNodeFont As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootTableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property FileStatusId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatusId)
                End Get
            End Property

            Public ReadOnly Property DocumentCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentCount)
                End Get
            End Property

            Public ReadOnly Property Responsible As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Responsible)
                End Get
            End Property

            Public ReadOnly Property PACReferenceId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PACReferenceId)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingCodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AutomaticDiscardingCodeId)
                End Get
            End Property

            ''' <summary>
            ''' The discarding state is converted to the DiscardingState enum here, so callers
            ''' receive the typed value.
            ''' </summary>
            Public ReadOnly Property AutomaticDiscardingState As GartaNia.Fundamentals.Enums.DiscardingState
                Get
                    Return CType(GartaNiaDB.GetInteger(_AutomaticDiscardingState), GartaNia.Fundamentals.Enums.DiscardingState)
                End Get
            End Property

            Public ReadOnly Property AutomaticDiscardingConflict As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AutomaticDiscardingConflict)
                End Get
            End Property

            Public ReadOnly Property HasSubFiles As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasSubFiles)
                End Get
            End Property

            ''' <summary>
            ''' Raw integer of the sort direction, converted to ListSortDirection by the fill.
            ''' </summary>
            Public ReadOnly Property DefaultSortDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultSortDirection)
                End Get
            End Property

            Public ReadOnly Property DefaultSortProperty As String
                Get
                    Return GartaNiaDB.GetString(_DefaultSortProperty)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for FileFolder_LoadStreamsByFileId: the LoadById-style core columns plus stream
        ''' activity date, reply count and visit status.
        ''' </summary>
        Private Class FileFolderLoadStreamsByFileId
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Sort As Integer
            Private _GUID As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer
            Private _IsOffline As Integer
            Private _FullOffline As Integer
            Private _HasChildDocumentShortCuts As Integer
            Private _HasChildDocuments As Integer
            Private _HasFilesOrDocuments As Integer
            Private _Type As Integer
            Private _TreeNodeFont As Integer
            Private _StreamLastActivityDate As Integer
            Private _StreamRepliesCount As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _VisitStatus As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All listed names, including the stream columns and VisitStatus, must be present in
            ''' this procedure's result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
                _IsOffline = GartaNiaDB.SQLDataReader.GetOrdinal("IsOffline")
                _FullOffline = GartaNiaDB.SQLDataReader.GetOrdinal("FullOffline")
                _HasChildDocumentShortCuts = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocumentShortCuts")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
                _HasFilesOrDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasFilesOrDocuments")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                _StreamLastActivityDate = GartaNiaDB.SQLDataReader.GetOrdinal("StreamLastActivityDate")
                _StreamRepliesCount = GartaNiaDB.SQLDataReader.GetOrdinal("StreamRepliesCount")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _VisitStatus = GartaNiaDB.SQLDataReader.GetOrdinal("VisitStatus")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Sort As Double
                Get
                    Return GartaNiaDB.GetDouble(_Sort)
                End Get
            End Property

            Public ReadOnly Property GUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property

            Public ReadOnly Property IsOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsOffline)
                End Get
            End Property

            Public ReadOnly Property FullOffline As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FullOffline)
                End Get
            End Property

            Public ReadOnly Property HasChildDocumentShortCuts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocumentShortCuts)
                End Get
            End Property

            Public ReadOnly Property HasChildDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property

            Public ReadOnly Property HasFilesOrDocuments As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasFilesOrDocuments)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TreeNodeFont As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property

            ''' <summary>
            ''' Last stream activity date, read through the provider's date helper.
            ''' </summary>
            Public ReadOnly Property StreamLastActivityDate As Date
                Get
                    Return GartaNiaDB.GetDateTime(_StreamLastActivityDate)
                End Get
            End Property

            Public ReadOnly Property StreamRepliesCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_StreamRepliesCount)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            ''' <summary>
            ''' Unlike the LoadById and LoadByFileId wrappers, this one returns the permission root
            ''' table already cast to TableId.
            ''' </summary>
            Public ReadOnly Property PermissionRootTableId As GartaNia.Fundamentals.Enums.TableId
                Get
                    Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), GartaNia.Fundamentals.Enums.TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            ''' <summary>
            ''' Visit status is converted to the Web VisitStatus enum here.
            ''' </summary>
            Public ReadOnly Property VisitStatus As GartaNia.Fundamentals.Model.Web.VisitStatus
                Get
                    Return CType(GartaNiaDB.GetInteger(_VisitStatus), GartaNia.Fundamentals.Model.Web.VisitStatus)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for FileFolder_SelectByParentAndName, exposing identity, type, permission and
        ''' audit columns plus two lock flags.
        ''' </summary>
        Private Class FileFolder_SelectByParentAndName
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _IsImageFolder As Integer
            Private _ColumnView As Integer
            Private _Type As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _LastEditedBy As Integer
            Private _LastEdited As Integer
            Private _Locked As Integer
            Private _ParentFileIsLocked As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Both Locked and ParentFileIsLocked must be present in the result set, since each
            ''' gets its ordinal here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _IsImageFolder = GartaNiaDB.SQLDataReader.GetOrdinal("IsImageFolder")
                _ColumnView = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnView")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _PermissionRootRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = GartaNiaDB.SQLDataReader.GetOrdinal("PermissionsDisconnected")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _ParentFileIsLocked = GartaNiaDB.SQLDataReader.GetOrdinal("ParentFileIsLocked")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property IsImageFolder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IsImageFolder)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnView)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            ''' <summary>
            ''' The permission root table comes back already cast to TableId.
            ''' </summary>
            Public ReadOnly Property PermissionRootTableId As GartaNia.Fundamentals.Enums.TableId
                Get
                    Return CType(GartaNiaDB.GetInteger(_PermissionRootTableId), GartaNia.Fundamentals.Enums.TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PermissionsDisconnected)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' This flag, not Locked, is the one the SelectByParentAndName fill copies into
            ''' ParentFileIsLocked.
            ''' </summary>
            Public ReadOnly Property ParentFileIsLocked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ParentFileIsLocked)
                End Get
            End Property
        End Class

#End Region

    End Class

End Namespace
