' Loads, searches, saves, moves and deletes OU folders in SQL Server, with every operation going
' through a stored procedure. Reads wrap the SqlDataReader in a nested wrapper class that caches
' column ordinals, and copy each row into a Model.OUFolder through the FillProperties overload
' that matches that wrapper. Writes send the folder's fields as parameters and read the
' procedure's return value as their result. Delete asks InUse first and refuses folders that still
' have dependents. Move captures the folder's path before and after the procedure runs so that it
' can write a log entry.
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Model.Log
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the OU folder provider. Each public member opens its own
    ''' SqlConnection, so the class keeps no connection state between calls.
    ''' </summary>
    Public Class OUFolder
        Inherits Model.Providers.OUFolder

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as this namespace's Provider type, which is where
        ''' ConnectionString, ConnectionStringWithDecupleTimeOut and UserId are read from.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Sub Delete(ouFolderId As Integer)
            ' The dependency check goes through the provider's OUFolder member rather than calling
            ' Me.InUse directly. It throws ObjectIsUsed before any connection for the delete is
            ' opened.
            If Provider.OUFolder.InUse(ouFolderId) Then Throw New Exceptions.ObjectIsUsed

            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_DeleteById", cn)
            cm.Parameters.Add("@OUFolderId", SqlDbType.Int).Value = ouFolderId
            cm.CommandType = CommandType.StoredProcedure
            ' Close sits in Finally so the connection is released even when the stored procedure
            ' raises an error.
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns one folder per row of OUFolder_SearchByTitle for the current user. If no row
        ''' matches, it returns an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function SearchByTitle(searchString As String) As GartaNiaObjectList(Of Model.OUFolder)
            Dim items As New GartaNiaObjectList(Of Model.OUFolder)
            Dim dr As SearchByTitleDR

            Try
                ' The raw reader from SearchByTitle_DR is wrapped so that FillProperties can read
                ' typed properties. Those properties index by the ordinals cached in the wrapper's
                ' GetOrdinal override.
                dr = New SearchByTitleDR(SearchByTitle_DR(searchString))
                While dr.Read()
                    ' Search results are built with Model.OUFolder.Create, whereas LoadById uses
                    ' the constructor directly.
                    Dim folder As Model.OUFolder = Model.OUFolder.Create(DatabaseProvider)
                    FillProperties(folder, dr)

                    items.Add(folder)
                End While
            Finally
                ' Closing in Finally releases the reader even if FillProperties throws partway
                ' through a row. Because the reader was opened with
                ' CommandBehavior.CloseConnection, closing it also closes its connection.
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return items
        End Function

        ''' <summary>
        ''' Fills a folder from a search row. This row carries no tree node font or permission
        ''' columns, so those properties keep their defaults. In their place it computes the
        ''' folder's Path, which costs one PathElement lookup per row on top of two user lookups.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.OUFolder, dr As SearchByTitleDR)
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            ' The display name is resolved through UserInformation.LoadById, which receives both
            ' the user id and the name stored on the row.
            objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName

            objectData.Guid = dr.GUID
            objectData.OUFolderId = dr.FolderID
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName

            objectData.Name = dr.Name
            objectData.Description = dr.Description
            objectData.OUId = dr.OUId
            objectData.ParentId = dr.RefNodeId
            objectData.ParentType = dr.NodeType
            objectData.Sort = dr.Sort
            ' The path is computed from the folder's own id with NodeType.OUFolder. It is not read
            ' from the row, so it reflects the tree as it is at read time.
            objectData.Path = Model.PathElement.GetPathString(DatabaseProvider, dr.FolderID, Enums.NodeType.OUFolder, False, False)
            objectData.ColumnView = dr.ColumnView
        End Sub

        ''' <summary>
        ''' Opens the connection and hands ownership of it to the returned reader. The connection
        ''' closes only when the caller closes that reader, so every caller must close it in a
        ''' Finally block.
        ''' </summary>
        Private Function SearchByTitle_DR(searchString As String) As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_SearchByTitle", cn)
            ' The current user's id is sent with the search text, so the same text can yield
            ' different rows for different users.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' The parameter size is 255 characters, and a longer search string is cut to that
            ' length before it is sent.
            cm.Parameters.Add("@SearchText", SqlDbType.NVarChar, 255).Value = searchString
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs OUFolder_CheckDependence and turns its integer return value into a Boolean. Zero
        ''' gives False and any other value gives True; for example, a return of 3 means the folder
        ''' is in use.
        ''' </summary>
        Public Overrides Function InUse(id As Integer) As Boolean
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_CheckDependence", cn)
            cm.Parameters.Add("@OUFolderId", SqlDbType.Int).Value = id
            ' The procedure reports its answer through the RETURN statement, so no result set is
            ' read and ExecuteNonQuery is enough.
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
            ' Return values are filled in once ExecuteNonQuery completes, so reading the parameter
            ' after the connection has closed still works.
            Dim boolReturnValue As Boolean = cm.Parameters("@ReturnId").Value
            cn.Dispose()
            Return boolReturnValue
        End Function

        ''' <summary>
        ''' Returns the folder with the given id, including its tree node font and permission
        ''' fields. If OUFolder_SelectById yields no row, folder is never assigned and Nothing is
        ''' returned.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer, Optional logAction As Boolean = True) As Model.OUFolder
            Dim folder As Model.OUFolder
            Dim dr As OUFolderLoadById

            Try
                dr = New OUFolderLoadById(OUFolderLoadById_DR(id))
                ' Only the first row is used, since the id identifies a single folder.
                If dr.Read() Then
                    folder = New Model.OUFolder(DatabaseProvider)
                    FillProperties(folder, dr)
                End If
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try

            Return folder
        End Function

        ''' <summary>
        ''' Moves a folder under another node and records the usage and a log entry for the move. If
        ''' the procedure throws, the exception propagates before any usage or log entry is written.
        ''' </summary>
        Public Overrides Sub Move(oUFolderId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType, Optional logEntryData As String = "")
            ' The source path has to be captured before OUFolder_Move runs, because the same call
            ' afterwards returns the new location.
            Dim fromPath As String = Model.PathElement.GetPathString(DatabaseProvider, oUFolderId, Enums.NodeType.OUFolder, False, False)

            ' A move can touch a whole subtree, so it uses the provider's longer-timeout
            ' connection string.
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cm As New SqlClient.SqlCommand("OUFolder_Move", cn)
            ' The command timeout is in seconds, so 600 allows the procedure ten minutes.
            cm.CommandTimeout = 600
            cm.Parameters.Add("@FolderId", SqlDbType.Int).Value = oUFolderId
            cm.Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
            ' The target's node type is sent as the integer value of the enum.
            cm.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' The move target is recorded in the most-recently-used list only after the procedure
            ' has succeeded.
            MostRecentlyUsedBaseItem.LogMoveUsage(DatabaseProvider, moveToNodeType, moveToId)

            ' Recomputed after the move, so fromPath and toPath differ whenever the folder's
            ' location changed.
            Dim toPath As String = Model.PathElement.GetPathString(DatabaseProvider, oUFolderId, Enums.NodeType.OUFolder, False, False)

            ' With no caller-supplied text, the whole log string comes from File.GetMoveLogString.
            ' Otherwise a "Location" from/to pair is appended to the caller's text, so combined
            ' operations can add their own details to one entry.
            If logEntryData = "" Then
                logEntryData = File.GetMoveLogString(fromPath, toPath, DatabaseProvider, "")
            Else
                logEntryData &= GartaNia.Fundamentals.Model.Log.LogEntry.GetLogEntryDataString("Location", fromPath, toPath)
            End If

            ' A single Move entry is written against the folder's id in the OUFolder table for the
            ' current user.
            Model.Log.LogEntry.Log(DatabaseProvider,
                                oUFolderId,
                                Enums.TableId.OUFolder,
                                DatabaseProvider.UserId,
                                GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.Move,
                                String.Empty,
                                logEntryData,
                                0)
        End Sub

        ''' <summary>
        ''' Creates or updates a folder through OUFolder_Save and returns the id the procedure hands
        ''' back. The audit fields are not taken from the folder: both timestamps are the current
        ''' UTC time, and both user fields are the provider's current user.
        ''' </summary>
        Public Overrides Function Save(OUFolder As Model.OUFolder, Optional callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_Save", cn)
            cm.Parameters.Add("@FolderID", SqlDbType.Int).Value = OUFolder.OUFolderId
            cm.Parameters.Add("@RefNodeId", SqlDbType.Int).Value = OUFolder.ParentId
            cm.Parameters.Add("@OUId", SqlDbType.Int).Value = OUFolder.OUId
            cm.Parameters.Add("@Sort", SqlDbType.Int).Value = OUFolder.Sort
            cm.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(OUFolder.ParentType)
            cm.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = OUFolder.Name
            cm.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = OUFolder.Description
            cm.Parameters.Add("@Created", SqlDbType.DateTime).Value = Date.Now.ToUniversalTime
            cm.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = Date.Now.ToUniversalTime
            cm.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
            cm.Parameters.Add("@ColumnView", SqlDbType.Int).Value = OUFolder.ColumnView
            ' The tree node font is passed as its serialized string in an Xml-typed parameter.
            cm.Parameters.Add("@TreeNodeFont", SqlDbType.Xml).Value = OUFolder.TreeNodeFontString
            cm.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 255).Value = OUFolder.ApplicationName
            ' The procedure's RETURN value carries the saved folder's id, which is read after the
            ' connection closes.
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' The return value is converted implicitly from Object to Integer. A procedure that
            ' returns nothing meaningful therefore yields its default, zero.
            Dim id As Integer = cm.Parameters("@ReturnId").Value

            Return id
        End Function

        Public Overrides Function SaveImport(OUFolder As Model.OUFolder) As Integer
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_Save", cn)
            cm.Parameters.Add("@FolderID", SqlDbType.Int).Value = OUFolder.OUFolderId
            cm.Parameters.Add("@RefNodeId", SqlDbType.Int).Value = OUFolder.ParentId
            cm.Parameters.Add("@OUId", SqlDbType.Int).Value = OUFolder.OUId
            cm.Parameters.Add("@Sort", SqlDbType.Int).Value = OUFolder.Sort
            cm.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(OUFolder.ParentType)
            cm.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = OUFolder.Name
            cm.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = OUFolder.Description
            cm.Parameters.Add("@Created", SqlDbType.DateTime).Value = OUFolder.Created
            cm.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = OUFolder.CreatedBy
            cm.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = OUFolder.LastEdited
            cm.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = OUFolder.LastEditedBy
            cm.Parameters.Add("@TreeNodeFont", SqlDbType.Xml).Value = OUFolder.TreeNodeFontString
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' As in Save, the id comes from the procedure's return value.
            Dim id As Integer = cm.Parameters("@ReturnId").Value

            Return id
        End Function

        ''' <summary>
        ''' Fills a folder from an OUFolder_SelectById row. Unlike the search overload, it also sets
        ''' TreeNodeFontString and the three permission properties, and it does not compute Path.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.OUFolder, dr As OUFolderLoadById)
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            objectData.Guid = dr.GUID
            objectData.OUFolderId = dr.FolderID
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            objectData.Name = dr.Name
            objectData.Description = dr.Description
            objectData.OUId = dr.OUId
            objectData.ParentId = dr.RefNodeId
            objectData.ParentType = dr.NodeType
            ' Sort arrives as a Double and is converted with CInt, which rounds half to even. For
            ' example, 2.5 becomes 2 and 3.5 becomes 4.
            objectData.Sort = CInt(dr.Sort)
            objectData.ColumnView = dr.ColumnView
            objectData.TreeNodeFontString = dr.TreeNodeFont
            objectData.PermissionRootRecordId = dr.PermissionRootRecordId
            objectData.PermissionRootTableId = dr.PermissionRootTableId
            objectData.PermissionsDisconnected = dr.PermissionsDisconnected
        End Sub

        ''' <summary>
        ''' Same ownership rule as SearchByTitle_DR: the connection stays open until the caller
        ''' closes the returned reader.
        ''' </summary>
        Private Function OUFolderLoadById_DR(id As Integer) As SqlClient.SqlDataReader
            Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("OUFolder_SelectById", cn)
            cm.Parameters.Add("@Id", SqlDbType.Int).Value = id
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed read-only view of one row of OUFolder_SearchByTitle. Each property reads the
        ''' current row of the wrapped reader, so its values change with every Read.
        ''' </summary>
        Private Class SearchByTitleDR
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column positions, not values. They are filled once by GetOrdinal
            ''' so that the property getters avoid looking up columns by name on every row.
            ''' </summary>
            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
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
            Private _ColumnView As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column this wrapper reads. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the procedure no longer returns one of these column
            ''' names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _OUId = SQLDataReader.GetOrdinal("OUId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Read as a Double. The search FillProperties assigns it without an explicit
            ''' conversion, while the LoadById overload applies CInt.
            ''' </summary>
            Public ReadOnly Property Sort As Double
                Get
                    Return GetDouble(_Sort)
                End Get
            End Property

            Public ReadOnly Property GUID As String
                Get
                    ' The GUID column is read through the indexer and ToString rather than a typed
                    ' getter. A uniqueidentifier value therefore becomes its standard string form,
                    ' and a DBNull becomes an empty string.
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Integer view setting stored with the folder, copied straight into ColumnView.
            ''' </summary>
            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GetInteger(_ColumnView)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed view of one row of OUFolder_SelectById. It reads the same columns as
        ''' SearchByTitleDR plus four more: the tree node font and three permission columns.
        ''' </summary>
        Private Class OUFolderLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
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
            Private _ColumnView As Integer
            Private _TreeNodeFont As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _PermissionsDisconnected As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Includes the four extra columns. All of them must be present in the procedure's
            ''' result or construction fails here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FolderID = SQLDataReader.GetOrdinal("FolderID")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _OUId = SQLDataReader.GetOrdinal("OUId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _Sort = SQLDataReader.GetOrdinal("Sort")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ColumnView = SQLDataReader.GetOrdinal("ColumnView")
                _TreeNodeFont = SQLDataReader.GetOrdinal("TreeNodeFont")
                _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
                _PermissionsDisconnected = SQLDataReader.GetOrdinal("PermissionsDisconnected")
            End Sub

            Public ReadOnly Property FolderID As Integer
                Get
                    Return GetInteger(_FolderID)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property OUId As Integer
                Get
                    Return GetInteger(_OUId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property Sort As Double
                Get
                    Return GetDouble(_Sort)
                End Get
            End Property

            Public ReadOnly Property GUID As String
                Get
                    ' Converted the same way as in SearchByTitleDR, so both read paths produce
                    ' identical GUID strings.
                    Return SQLDataReader(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property ColumnView As Integer
                Get
                    Return GetInteger(_ColumnView)
                End Get
            End Property

            Public ReadOnly Property TreeNodeFont As String
                Get
                    ' Holds the serialized font string that Save later sends back in its Xml
                    ' parameter.
                    Return GetString(_TreeNodeFont)
                End Get
            End Property

            Public ReadOnly Property PermissionRootRecordId As Integer
                Get
                    Return GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId As Enums.TableId
                Get
                    ' The stored integer is cast to Enums.TableId without validation. A number
                    ' that matches no enum member is passed through unchanged as that number.
                    Return CType(GetInteger(_PermissionRootTableId), Enums.TableId)
                End Get
            End Property

            Public ReadOnly Property PermissionsDisconnected As Boolean
                Get
                    ' Read as a Boolean, so the column is expected to hold a bit value.
                    Return GetBoolean(_PermissionsDisconnected)
                End Get
            End Property
        End Class
    End Class
End Namespace
