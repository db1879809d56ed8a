' Reads and writes favourite folders through SQL Server stored procedures, overriding the base
' favourite-folder provider's operations. CheckName, Save, Delete and Move each open their own
' connection, run one procedure and close the connection in a Finally block. Each load method gets
' a reader from a private _DR helper that opens the connection and executes with
' CommandBehavior.CloseConnection. It wraps that reader in a nested typed wrapper, copies each row
' into a new folder model, and closes the wrapper in Finally. Each nested wrapper lists the
' columns one procedure's result set must contain.
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Favourites
    ''' <summary>
    ''' Database-backed provider; every public method opens its own connection from
    ''' DatabaseProvider.ConnectionString, so no connection or reader is shared between calls.
    ''' </summary>
    Public Class FavouriteFolder
        Inherits GartaNia.Fundamentals.Model.Providers.Favourites.FavouriteFolder

        ''' <summary>
        ''' The provider passed here is stored by the base class and read back through
        ''' DatabaseProvider for its connection string.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database Provider; if the base holds a provider
        ''' of another type, this cast throws InvalidCastException on first use.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' CheckName
        ''' </summary>
        ''' <param name="name">name to check</param>
        ''' <returns>True: Is allready in use / False: is not in use</returns>
        Public Overrides Function CheckName(ByVal favouriteFolderId As Int32, ByVal name As String, ByVal userId As Int32) As Boolean
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_CheckName", conDB)
            ComDB.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
            ComDB.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
            ComDB.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            ' The stored procedure's RETURN value lands here; CBool later turns 0 into False and
            ' any nonzero value, e.g. 1, into True.
            ComDB.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            ComDB.CommandType = CommandType.StoredProcedure
            Try
                conDB.Open()
                ComDB.ExecuteNonQuery()
            Finally
                ' Closing here runs even when ExecuteNonQuery throws, so a failed check does not
                ' leave the connection open.
                conDB.Close()
            End Try
            ' Reading the return parameter after Close works because its value is kept on the
            ' parameter object once the procedure has run.
            Dim returnBoolean = CBool(ComDB.Parameters("@ReturnId").Value)

            conDB.Dispose()

            Return returnBoolean
        End Function

        ''' <summary>
        ''' LoadByParentId
        ''' </summary>
        ''' <param name="loadAll">load complete rwo - starts with checking the parentId / with true as value ALL entries are returned independent of parentId</param>
        Public Overrides Function LoadByParentId(parentId As Int32, userId As Int32, Optional loadAll As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
            ' An empty list, not Nothing, is returned when the procedure yields no rows.
            Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
            Dim dr As FavouriteFolderLoadByParentId
            Dim ObjectData As Fundamentals.Model.Favourites.FavouriteFolder
            Try
                ' Ownership of the reader, and thus of its open connection, passes to the wrapper,
                ' which the Finally block closes.
                dr = New FavouriteFolderLoadByParentId(FavouriteFolderLoadByParentId_DR(parentId, userId, loadAll))

                ' Each row becomes a separate model instance bound to the same database provider.
                Do While dr.Read
                    ObjectData = New Fundamentals.Model.Favourites.FavouriteFolder(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    list.Add(ObjectData)
                Loop
            Finally
                ' dr is still Nothing if the _DR helper threw, so the Null check avoids a second
                ' exception hiding the first.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return list
        End Function
        ''' <summary>
        ''' Overload for LoadByParentId rows; unlike the LoadByUserId overload it also copies
        ''' UserName and IsShared.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Favourites.FavouriteFolder, ByVal dr As FavouriteFolderLoadByParentId)
            ObjectData.FavouriteFolderId = dr.FavouriteFolderId
            ObjectData.ParentId = dr.ParentId
            ObjectData.UserId = dr.UserId
            ObjectData.UserName = dr.UserName
            ObjectData.Name = dr.Name
            ' Enum conversion does not validate, so any integer, e.g. 7, becomes a TableId even if
            ' no member has that value.
            ObjectData.TableId = CType(dr.TableId, TableId)
            ObjectData.HasChildren = dr.HasChildren
            ObjectData.IsShared = dr.IsShared
            ObjectData.HasChildDocuments = dr.HasChildDocuments
            ' Runs once per row while the reader's connection is still open, so a list of N
            ' folders makes N further user lookups.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.UserId, "").DisplayName
        End Sub
        ''' <summary>
        ''' The caller owns the returned reader and must close it. Closing it closes conDB.
        ''' </summary>
        Private Function FavouriteFolderLoadByParentId_DR(ByVal parentId As Int32, ByVal userId As Int32, Optional loadAll As Boolean = False) As SqlDataReader
            ' This connection is not closed here on success; it stays open until the returned
            ' reader is closed.
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_LoadByParentId", conDB)
            ComDB.CommandType = CommandType.StoredProcedure
            ComDB.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ComDB.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            ' Passed as a bit, so loadAll True arrives as 1 and False as 0.
            ComDB.Parameters.Add("@LoadAll", SqlDbType.Bit).Value = loadAll
            ' Opened outside the Try, so a failed Open throws directly and there is nothing to
            ' close.
            conDB.Open()
            Try
                Return ComDB.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conDB.Close()
                Throw
            End Try
        End Function


        ''' <summary>
        ''' LoadById
        ''' </summary>
        Public Overrides Function LoadById(ByVal favouriteFolderId As Int32) As Fundamentals.Model.Favourites.FavouriteFolder
            ' Stays Nothing when no row matches, so callers get Nothing for an unknown id rather
            ' than an exception.
            Dim ObjectData As Fundamentals.Model.Favourites.FavouriteFolder
            Dim dr As FavouriteFolderLoadById
            Try
                ' Reader opened with CloseConnection; closing the wrapper in Finally is what ends
                ' the connection.
                dr = New FavouriteFolderLoadById(FavouriteFolderLoadById_DR(favouriteFolderId))

                ' Only the first row is read; any further rows the procedure returns are ignored.
                If dr.Read Then
                    ObjectData = New Fundamentals.Model.Favourites.FavouriteFolder(DatabaseProvider)
                    ' Only five fields are set here; HasChildren, IsShared, HasChildDocuments,
                    ' UserName and CreatedBy_DisplayName keep the model's defaults.
                    ObjectData.FavouriteFolderId = dr.FavouriteFolderId
                    ObjectData.ParentId = dr.ParentId
                    ObjectData.UserId = dr.UserId
                    ObjectData.Name = dr.Name
                    ObjectData.TableId = CType(dr.TableId, TableId)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return ObjectData
        End Function
        ''' <summary>
        ''' The caller owns the returned reader and must close it, which also closes conDB because
        ''' of CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function FavouriteFolderLoadById_DR(ByVal favouriteFolderId As Int32) As SqlDataReader
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_LoadById", conDB)
            ComDB.CommandType = CommandType.StoredProcedure
            ComDB.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
            conDB.Open()
            Try
                Return ComDB.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Closes the connection when ExecuteReader fails, since no reader will exist to do
                ' it.
                conDB.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Save
        ''' </summary>
        Public Overrides Function Save(favouriteFolder As Fundamentals.Model.Favourites.FavouriteFolder) As Integer
            ' Same statement serves insert and update; which one happens depends on the
            ' procedure's handling of @FavouriteFolderId.
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_Save", conDB)
            Try
                With ComDB.Parameters
                    .Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolder.FavouriteFolderId
                    .Add("@ParentId", SqlDbType.Int).Value = favouriteFolder.ParentId
                    .Add("@UserId", SqlDbType.Int).Value = favouriteFolder.UserId
                    .Add("@Name", SqlDbType.NVarChar, 100).Value = favouriteFolder.Name
                    ' The enum is sent as its underlying integer, the reverse of the CType used
                    ' when loading.
                    .Add("@TableId", SqlDbType.Int).Value = CInt(favouriteFolder.TableId)
                End With
                ' Added after the With block; the procedure's RETURN value is what Save passes
                ' back.
                ComDB.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                ComDB.CommandType = CommandType.StoredProcedure
                conDB.Open()
                ComDB.ExecuteNonQuery()

                ' Returns whatever integer the procedure returns; the Finally block still closes
                ' the connection after this value is computed.
                Return CInt(ComDB.Parameters("@ReturnId").Value)
            Finally
                conDB.Close()
            End Try
        End Function

        ''' <summary>
        ''' Delete
        ''' </summary>
        Public Overrides Sub Delete(ByVal favouriteFolderId As Int32)
            ' Only the id is sent; whether child folders or favourites are affected is up to the
            ' procedure.
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_Delete", conDB)
            Try
                ComDB.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
                ComDB.CommandType = CommandType.StoredProcedure
                conDB.Open()
                ComDB.ExecuteNonQuery()
            Finally
                conDB.Close()
            End Try

        End Sub


        ''' <summary>
        ''' LoadByUserId
        ''' </summary>
        ''' <param name="showChildrenIndicationForContent">used in GartaNia client if showContent-mode is enabled - also children of content have to be visible ("+")</param>
        Public Overrides Function LoadByUserId(ByVal userId As Integer, ByVal showChildrenIndicationForContent As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
            ' Returns an empty list when the user has no folders.
            Dim list As New GartaNiaObjectList(Of Fundamentals.Model.Favourites.FavouriteFolder)
            Dim dr As FavouriteFolderLoadByUserId
            Dim ObjectData As Fundamentals.Model.Favourites.FavouriteFolder
            Try
                ' Same ownership pattern as LoadByParentId: the wrapper holds the reader and its
                ' open connection until closed in Finally.
                dr = New FavouriteFolderLoadByUserId(FavouriteFolderLoadByUserId_DR(userId, showChildrenIndicationForContent))

                Do While dr.Read
                    ObjectData = New Fundamentals.Model.Favourites.FavouriteFolder(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    list.Add(ObjectData)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return list
        End Function
        ''' <summary>
        ''' Overload for LoadByUserId rows; its result set has no UserName or IsShared column, so
        ''' those model properties are left unset.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Favourites.FavouriteFolder, ByVal dr As FavouriteFolderLoadByUserId)
            ObjectData.FavouriteFolderId = dr.FavouriteFolderId
            ObjectData.ParentId = dr.ParentId
            ObjectData.UserId = dr.UserId
            ObjectData.Name = dr.Name
            ObjectData.TableId = CType(dr.TableId, TableId)
            ObjectData.HasChildren = dr.HasChildren
            ObjectData.HasChildDocuments = dr.HasChildDocuments
            ' Looks up the display name per row, adding one user query for each folder returned.
            ObjectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.UserId, "").DisplayName
        End Sub
        ''' <summary>
        ''' The caller owns the returned reader; closing it closes conDB because of
        ''' CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function FavouriteFolderLoadByUserId_DR(ByVal userId As Integer, ByVal showChildrenIndicationForContent As Boolean) As SqlDataReader
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_LoadByUserId", conDB)
            ComDB.CommandType = CommandType.StoredProcedure
            ComDB.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            ' Sent as a bit, 1 for True and 0 for False, to let the procedure compute child
            ' indications for content as well.
            ComDB.Parameters.Add("@ShowChildrenIndicationForContent", SqlDbType.Bit).Value = showChildrenIndicationForContent
            conDB.Open()
            Try
                Return ComDB.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Closes the connection when ExecuteReader fails, since no reader will exist to do
                ' it.
                conDB.Close()
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Move favourites between favourites
        ''' </summary>
        Public Overrides Sub Move(ByVal favouriteFolderId As Int32, ByVal newParentId As Int32)
            ' Parameter name uses a lower-case n; it must match the procedure's parameter name as
            ' SQL Server compares it.
            Dim conDB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim ComDB As New SqlCommand("FavouriteFolder_Move", conDB)
            Try
                ComDB.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
                ComDB.Parameters.Add("@newParentId", SqlDbType.Int).Value = newParentId
                ComDB.CommandType = CommandType.StoredProcedure
                conDB.Open()
                ComDB.ExecuteNonQuery()
            Finally
                conDB.Close()
            End Try
        End Sub

#Region "SubClasses"
        ''' <summary>
        ''' Typed view over one row of FavouriteFolder_LoadByParentId; each property reads the
        ''' current row at an ordinal resolved in GetOrdinal.
        ''' </summary>
        Private Class FavouriteFolderLoadByParentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These Int32 fields hold column ordinals, not data, which is why even the string and
            ''' Boolean columns are declared Int32 here.
            ''' </summary>
            Private _FavouriteFolderId As Int32
            Private _ParentId As Int32
            Private _UserId As Int32
            Private _UserName As Int32
            Private _Name As Int32
            Private _TableId As Int32
            Private _HasChildren As Int32
            Private _IsShared As Int32
            Private _HasChildDocuments As Int32
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' GetOrdinal throws IndexOutOfRangeException if the result set lacks any named column,
            ''' so a procedure change that drops a column fails here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FavouriteFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteFolderId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                ' SqlDataReader.GetOrdinal falls back to a case-insensitive match, so the
                ' lower-case names still find columns spelled HasChildren or IsShared.
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("hasChildren")
                _IsShared = GartaNiaDB.SQLDataReader.GetOrdinal("isShared")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("hasChildDocuments")
            End Sub
            Public ReadOnly Property FavouriteFolderId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_FavouriteFolderId)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property UserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property


            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' Raw integer; callers convert it to the TableId enum.
            ''' </summary>
            Public ReadOnly Property TableId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property HasChildren() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildren)
                End Get
            End Property
            Public ReadOnly Property IsShared() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsShared)
                End Get
            End Property
            Public ReadOnly Property HasChildDocuments() As Boolean
                Get
                    ' Reads straight from the SqlDataReader instead of through GartaNiaDB.
                    ' SqlDataReader.GetBoolean needs a non-null bit value in this column.
                    Return GartaNiaDB.SQLDataReader.GetBoolean(_HasChildDocuments)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Typed view over the single row of FavouriteFolder_LoadById; it needs only five columns.
        ''' </summary>
        Private Class FavouriteFolderLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _FavouriteFolderId As Int32
            Private _ParentId As Int32
            Private _UserId As Int32
            Private _Name As Int32
            Private _TableId As Int32
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the ordinals of the five columns LoadById copies; a missing column throws
            ''' here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FavouriteFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteFolderId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            End Sub
            Public ReadOnly Property FavouriteFolderId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_FavouriteFolderId)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property UserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property TableId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Typed view over rows of FavouriteFolder_LoadByUserId; it expects no UserName or IsShared
        ''' column.
        ''' </summary>
        Private Class FavouriteFolderLoadByUserId
            Inherits Provider.StoredProcedureWrapperBase

            Private _FavouriteFolderId As Int32
            Private _ParentId As Int32
            Private _UserId As Int32
            Private _Name As Int32
            Private _TableId As Int32
            Private _HasChildren As Int32
            Private _HasChildDocuments As Int32
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _FavouriteFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteFolderId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                ' Names here are capitalised, unlike the LoadByParentId wrapper; either form
                ' matches because of GetOrdinal's case-insensitive fallback.
                _HasChildren = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildren")
                _HasChildDocuments = GartaNiaDB.SQLDataReader.GetOrdinal("HasChildDocuments")
            End Sub
            Public ReadOnly Property FavouriteFolderId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_FavouriteFolderId)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property UserId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property TableId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property HasChildren() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasChildren)
                End Get
            End Property
            Public ReadOnly Property HasChildDocuments() As Boolean
                Get
                    ' Goes through GartaNiaDB.GetBoolean, like HasChildren, while the
                    ' LoadByParentId wrapper reads this column with SqlDataReader.GetBoolean.
                    Return GartaNiaDB.GetBoolean(_HasChildDocuments)
                End Get
            End Property
        End Class
#End Region
    End Class
End Namespace
