' Stores and loads favourite-content records in the database. Each public operation opens its own
' SqlConnection, runs one named stored procedure with typed parameters, and closes the connection
' either in a Finally block or by closing the reader. Loading passes a reader opened with
' CloseConnection through a nested wrapper that maps column names to ordinals. FillProperties then
' copies each row onto a new model object. Save and DeleteItems do follow-up work after the
' database call has finished: Save records folder usage, and DeleteItems writes one log entry per
' removed record id.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Enums.Convert
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Favourites
    Public Class FavouriteContent
        Inherits Providers.Favourites.FavouriteContent

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        ''' <summary>
        ''' Returns the inherited Provider as the database Provider type so that ConnectionString
        ''' and UserId can be reached; every method below reads its connection string from it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        ''' <summary>
        ''' Returns an open reader over FavouriteFolder_LoadByParentId. Because of
        ''' CommandBehavior.CloseConnection, closing the reader is what closes the connection, so
        ''' the caller owns the reader and must close it. loadAll is sent as a bit and defaults to
        ''' False.
        ''' </summary>
        Private Function FavouriteFolderLoadByParentId_DR(ByVal parentId As Integer, ByVal userId As Integer, Optional ByVal loadAll As Boolean = False) As SqlClient.SqlDataReader
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteFolder_LoadByParentId", dbConnection)

            dbCommand.CommandType = CommandType.StoredProcedure
            dbCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            dbCommand.Parameters.Add("@LoadAll", SqlDbType.Bit).Value = loadAll

            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Removes one favourite-content row by its id through FavouriteContent_Delete. The Finally
        ''' closes the connection whether or not the procedure throws, and any exception still
        ''' reaches the caller.
        ''' </summary>
        Public Overrides Sub Delete(ByVal favouriteContentId As Integer)
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_Delete", dbConnection)

            Try
                dbCommand.Parameters.Add("@FavouriteContentId", SqlDbType.Int).Value = favouriteContentId
                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try

        End Sub

#Region "LoadByFavouriteFolderId"

        ''' <summary>
        ''' Builds one model object per row returned for the folder, in the order the procedure
        ''' returns them; a folder with no rows gives an empty list, not Nothing. Closing the
        ''' wrapper in Finally also closes the connection, because the reader was opened with
        ''' CloseConnection.
        ''' </summary>
        Public Overrides Function LoadByFavouriteFolderId(ByVal favouriteFolderId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteContent)
            Dim list As New GartaNiaObjectList(Of Model.Favourites.FavouriteContent)
            Dim dr As FavouriteContentLoadByFavouriteFolderId

            Try
                dr = New FavouriteContentLoadByFavouriteFolderId(FavouriteContentLoadByFavouriteFolderId_DR(favouriteFolderId))
                While dr.Read()
                    Dim ObjectData As New Model.Favourites.FavouriteContent(DatabaseProvider)
                    ' Values come from the current row, so FillProperties must run before the next
                    ' Read moves the reader on.
                    FillProperties(ObjectData, dr)
                    list.Add(ObjectData)
                End While
            Finally
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return list
        End Function

        ''' <summary>
        ''' Copies the current row's columns onto the model object. TableId comes back as an Integer
        ''' and is cast to the TableId enum, the reverse of the CInt in Save; an integer with no
        ''' matching enum member still casts without error.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Favourites.FavouriteContent, ByVal dr As FavouriteContentLoadByFavouriteFolderId)
            ObjectData.FavouriteContentId = dr.FavouriteContentId
            ObjectData.FavouriteFolderId = dr.FavouriteFolderId
            ObjectData.UserId = dr.UserId
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = CType(dr.TableId, TableId)
        End Sub

#Region "DataReader"

        ''' <summary>
        ''' Opens the connection and hands back a live reader. The connection stays open until the
        ''' reader is closed, which LoadByFavouriteFolderId does in its Finally.
        ''' </summary>
        Private Function FavouriteContentLoadByFavouriteFolderId_DR(ByVal favouriteFolderId As Integer) As SqlClient.SqlDataReader
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_LoadByFavouriteFolderId", dbConnection)

            dbCommand.CommandType = CommandType.StoredProcedure
            dbCommand.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region
#Region "DataReaderClass"

        ''' <summary>
        ''' Typed view over the reader: GetOrdinal stores each column's position by name, and each
        ''' property passes that position to GartaNiaDB to read the value from the current row.
        ''' </summary>
        Private Class FavouriteContentLoadByFavouriteFolderId
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _FavouriteContentId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteContentId")
                _FavouriteFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteFolderId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            End Sub

            ''' <summary>
            ''' Holds the column ordinal, not the id itself; the same holds for each underscore
            ''' field below.
            ''' </summary>
            Private _FavouriteContentId As Integer
            Public ReadOnly Property FavouriteContentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FavouriteContentId)
                End Get
            End Property

            Private _FavouriteFolderId As Integer
            Public ReadOnly Property FavouriteFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FavouriteFolderId)
                End Get
            End Property

            Private _UserId As Integer
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Private _RecordId As Integer
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
        End Class

#End Region
#End Region
#Region "Save"

        Public Overrides Function Save(favouriteContent As Model.Favourites.FavouriteContent) As Integer
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_Save", dbConnection)
            Dim returnId As Integer

            Try
                With dbCommand.Parameters
                    .Add("@FavouriteContentId", SqlDbType.Int).Value = favouriteContent.FavouriteContentId
                    .Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteContent.FavouriteFolderId
                    .Add("@UserId", SqlDbType.Int).Value = favouriteContent.UserId
                    .Add("@RecordId", SqlDbType.Int).Value = favouriteContent.RecordId
                    .Add("@TableId", SqlDbType.Int).Value = CInt(favouriteContent.TableId)
                End With
                With dbCommand
                    ' Registered as a ReturnValue parameter, so its Value is set only once
                    ' ExecuteNonQuery has run.
                    .Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    .CommandType = CommandType.StoredProcedure
                End With

                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
                returnId = CType(dbCommand.Parameters("@ReturnId").Value, Integer)
            Finally
                dbConnection.Close()
            End Try

            ' Usage is logged against the folder id, not the content id, under the
            ' MostRecentlyUsedId.FavouriteFolder kind.
            MostRecentlyUsedBaseItem.LogUsage(DatabaseProvider, MostRecentlyUsedId.FavouriteFolder, favouriteContent.FavouriteFolderId)
            Return returnId

        End Function
#End Region

#Region "DeleteByIdAndParent"
        ''' <summary>
        ''' Deletes by record id and folder for the provider's current user rather than a passed-in
        ''' user. The table id is derived from nodeType through NodeTypeToTableId and sent as its
        ''' integer value.
        ''' </summary>
        Public Overrides Sub DeleteByIdAndParent(ByVal recordId As Integer, ByVal favouriteFolderId As Integer, ByVal nodeType As NodeType)
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_DeleteByIdAndParent", dbConnection)

            Try
                dbCommand.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
                dbCommand.Parameters.Add("@recordId", SqlDbType.Int).Value = recordId
                dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                dbCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(NodeTypeToTableId(nodeType, True))
                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()

            Finally
                dbConnection.Close()
            End Try
        End Sub
#End Region

#Region "DeleteByFavouriteFolderAndUserId"
        ''' <summary>
        ''' Unlike DeleteByIdAndParent, this takes the user id from the caller, so it can target a
        ''' user other than the provider's current one.
        ''' </summary>
        Public Overrides Sub DeleteByFavouriteFolderAndUserId(ByVal favouriteFolderId As Integer, ByVal userId As Integer)
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_DeleteByFavouriteFolderAndUserId", dbConnection)

            Try
                dbCommand.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
                dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try
        End Sub
#End Region

#Region "DeleteItems"
        ''' <summary>
        ''' Passes the whole ';'-separated recordString to FavouriteContent_DeleteByRecordString in
        ''' one call. tableId goes to the procedure as given, while the log entries below always use
        ''' TableId.FavouriteContent.
        ''' </summary>
        Public Overrides Sub DeleteItems(ByVal favouriteFolderId As Integer, ByVal recordString As String, ByVal tableId As Integer)
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("FavouriteContent_DeleteByRecordString", dbConnection)

            Try
                dbCommand.Parameters.Add("@FavouriteFolderId", SqlDbType.Int).Value = favouriteFolderId
                dbCommand.Parameters.Add("@recordString", SqlDbType.NVarChar).Value = recordString
                dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                dbCommand.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
                dbCommand.CommandType = CommandType.StoredProcedure
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try

            ' Logging starts only after the delete has completed and its connection is closed.
            ' Every entry must convert with CInt; empty entries, such as one from a trailing ';',
            ' are skipped.
            Dim recordIds As String() = recordString.Split(New Char() {CType(";", Char)}, StringSplitOptions.RemoveEmptyEntries)
            ' For recordString "12;15;" the split yields "12" and "15", so two entries are logged.
            ' Each uses RemovedfromClipboard, the provider's user id, empty text fields and 0 as
            ' the last argument. A non-numeric entry makes CInt throw after the delete has already
            ' run.
            For Each recordId As String In recordIds
                Model.Log.LogEntry.Log(DatabaseProvider, CInt(recordId), Enums.TableId.FavouriteContent, DatabaseProvider.UserId, Model.Log.LogEntry.ActionType.RemovedfromClipboard, "", "", 0)
            Next
        End Sub
#End Region

    End Class

End Namespace
