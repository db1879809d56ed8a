' Stores and reads likes on records through SQL Server stored procedures. It is the
' database-backed form of the web like provider. Each public method opens its own connection from
' the provider's connection string, so no connection is shared between calls. Like, Unlike,
' GetCountByRecord and Exists read one value from the procedure's RETURN value after execution.
' The load methods instead hand a reader, opened with CloseConnection, to a private wrapper class
' that resolves column ordinals and exposes typed fields. A FillProperties overload then copies
' each row into a new like object created with the same provider, and the objects are gathered
' into a list.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web

    ''' <summary>
    ''' Supplies the database versions of the like operations that the base provider class declares
    ''' as overridable, one WebLike_* stored procedure per operation.
    ''' </summary>
    Public Class WebLike
        Inherits Providers.Web.WebLike

#Region " Constructors "

        ''' <summary>
        ''' The provider given to the base class is what DatabaseProvider later casts to get the
        ''' connection string and the current user.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' CType throws InvalidCastException if the base provider is not a database Provider, so
        ''' every method below depends on being built with one.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Public Functions "

        ''' <summary>
        ''' Records a like by the current user on a record of the given table and returns the count
        ''' the procedure reports as its RETURN value. The user id, the user name and the timestamp
        ''' come from the provider and the application clock, not from the caller.
        ''' </summary>
        Public Overrides Function [Like](recordId As Integer, tableId As Enums.TableId) As Integer

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_Like", SQLConnection)
            With SQLCommand.Parameters
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                .Add("@TableId", SqlDbType.Int).Value = tableId
                ' The time is taken on the application side in UTC, so Created follows the web
                ' server's clock rather than the database server's.
                .Add("@Created", SqlDbType.DateTime).Value = DateTime.UtcNow
                .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' The parameter is sized to 50 characters, so SqlClient sends at most that many
                ' characters of a longer user name.
                .Add("@CreatedByName", SqlDbType.NVarChar, 50).Value = DatabaseProvider.CurrentUser.UserName

                ' ReturnValue binds this parameter to the procedure's RETURN statement; the name
                ' is only the key used to read it back after execution. RETURN yields an int, so
                ' the count is limited to Int32.
                .Add("@RecordLikeCount", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            ' Without StoredProcedure the command text would be run as a batch rather than as a
            ' procedure name, and the return-value parameter would not be bound.
            SQLCommand.CommandType = CommandType.StoredProcedure

            ' The Finally closes the connection whether Open or ExecuteNonQuery throws or not; any
            ' exception still reaches the caller, and the lines after the Try are then skipped.
            Try
                SQLConnection.Open()
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

            ' The return value is only filled once the command has finished, so it is read after
            ' execution; the value stays in the parameter after the connection closes. A procedure
            ' that ends without an explicit RETURN gives 0.
            Dim result As Integer = CInt(SQLCommand.Parameters("@RecordLikeCount").Value)

            ' Reached only on success; on an exception the Finally has already closed the
            ' connection.
            SQLConnection.Dispose()

            Return result

        End Function

        ''' <summary>
        ''' Removes the current user's like and returns the updated count through the RETURN value.
        ''' Only the record, the table and the current user id are sent, not the name or time used
        ''' by Like.
        ''' </summary>
        Public Overrides Function Unlike(recordId As Integer, tableId As Enums.TableId) As Integer

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_Unlike", SQLConnection)
            With SQLCommand.Parameters
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                .Add("@TableId", SqlDbType.Int).Value = tableId
                .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId

                .Add("@RecordLikeCount", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            Try
                SQLConnection.Open()
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

            Dim result As Integer = CInt(SQLCommand.Parameters("@RecordLikeCount").Value)

            SQLConnection.Dispose()

            Return result

        End Function

        ''' <summary>
        ''' Sends no user parameter, so the count it returns is the same for every caller. Like Like
        ''' and Unlike, it uses the RETURN value, not a result set.
        ''' </summary>
        Public Overrides Function GetCountByRecord(recordId As Integer, tableId As Enums.TableId) As Integer

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_GetCountByRecord", SQLConnection)
            With SQLCommand.Parameters
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                .Add("@TableId", SqlDbType.Int).Value = tableId

                .Add("@RecordLikeCount", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            Try
                SQLConnection.Open()
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

            Dim result As Integer = CInt(SQLCommand.Parameters("@RecordLikeCount").Value)

            SQLConnection.Dispose()

            Return result

        End Function

        ''' <summary>
        ''' Reads every row of WebLike_LoadAll into like objects. An empty result set gives an empty
        ''' list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebLike)

            Dim objects As New GartaNiaObjectList(Of Model.Web.WebLike)

            Dim dr As WebLikeLoadAll = Nothing
            Dim reader As SqlDataReader = Nothing
            ' The reader is obtained before it is wrapped, so the Finally below can still close
            ' the raw reader if the wrapper constructor throws.
            Try
                reader = WebLikeLoadAll_DR()
                dr = New WebLikeLoadAll(reader)

                While dr.Read
                    ' Each row gets a new object from Create, bound to this provider, before its
                    ' fields are copied in.
                    Dim objectData As Model.Web.WebLike = Model.Web.WebLike.Create(DatabaseProvider)
                    FillProperties(objectData, dr)

                    objects.Add(objectData)
                End While
            Finally
                ' Closing the wrapper is expected to end the reader. Because of CloseConnection,
                ' that also closes the connection.
                If Not (dr Is Nothing) Then dr.Close()
                ' Covers the case where WebLikeLoadAll's constructor failed: dr stays Nothing, but
                ' the reader already holds the open connection and must be closed directly.
                If dr Is Nothing AndAlso reader IsNot Nothing Then reader.Close()
            End Try

            Return objects

        End Function

        ''' <summary>
        ''' One overload exists per wrapper type, and the compiler picks it from the type of dr. The
        ''' three overloads copy the same six fields.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Web.WebLike, ByVal dr As WebLikeLoadAll)

            objectData.WebLikeId = dr.WebLikeId
            objectData.RecordId = dr.RecordId
            objectData.TableId = dr.TableId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedByName = dr.CreatedByName

        End Sub

        ''' <summary>
        ''' Returns a live reader that owns its connection through CommandBehavior.CloseConnection,
        ''' so the caller closes the connection by closing the reader.
        ''' </summary>
        Private Function WebLikeLoadAll_DR() As SqlDataReader

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_LoadAll", SQLConnection)
            SQLCommand.CommandType = CommandType.StoredProcedure

            SQLConnection.Open()
            Try
                ' If ExecuteReader throws, no reader exists to own the connection, so it is
                ' disposed here before the exception is rethrown.
                Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                SQLConnection.Dispose()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Loads the likes on one record of the given table; the current user id is sent as well.
        ''' </summary>
        Public Overrides Function LoadByRecord(recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Web.WebLike)

            Dim objects As New GartaNiaObjectList(Of Model.Web.WebLike)

            Dim dr As WebLikeLoadByRecord = Nothing
            Try
                ' The enum table id is converted to its integer value because the _DR helper takes
                ' an Integer.
                dr = New WebLikeLoadByRecord(WebLikeLoadByRecord_DR(
                                                    recordId,
                                                    CInt(tableId)
                             ))

                While dr.Read
                    Dim objectData As Model.Web.WebLike = Model.Web.WebLike.Create(DatabaseProvider)
                    FillProperties(objectData, dr)

                    objects.Add(objectData)
                End While
            Finally
                If Not (dr Is Nothing) Then dr.Close()
            End Try

            Return objects

        End Function

        Private Sub FillProperties(ByVal objectData As Model.Web.WebLike, ByVal dr As WebLikeLoadByRecord)

            objectData.WebLikeId = dr.WebLikeId
            objectData.RecordId = dr.RecordId
            objectData.TableId = dr.TableId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedByName = dr.CreatedByName

        End Sub

        ''' <summary>
        ''' Follows the same pattern as WebLikeLoadAll_DR: the connection is opened here and is
        ''' closed when the caller closes the returned reader.
        ''' </summary>
        Private Function WebLikeLoadByRecord_DR(recordId As Integer, tableId As Integer) As SqlDataReader

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_LoadByRecord", SQLConnection)
            SQLCommand.CommandType = CommandType.StoredProcedure
            With SQLCommand.Parameters
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                .Add("@TableId", SqlDbType.Int).Value = tableId
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            End With

            SQLConnection.Open()
            Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Loads likes for two sets of ids passed as strings. The strings go to the procedure
        ''' unchanged, so their format is whatever WebLike_LoadStreamWebLikes expects.
        ''' </summary>
        Public Overrides Function LoadStreamWebLikes(documentIds As String, webCommentIds As String) As GartaNiaObjectList(Of Model.Web.WebLike)

            Dim objects As New GartaNiaObjectList(Of Model.Web.WebLike)

            Dim dr As WebLikeLoadStreamWebLikes = Nothing
            Try
                dr = New WebLikeLoadStreamWebLikes(WebLikeLoadStreamWebLikes_DR(
                                                    documentIds,
                                                    webCommentIds
                             ))

                While dr.Read
                    Dim objectData As Model.Web.WebLike = Model.Web.WebLike.Create(DatabaseProvider)
                    FillProperties(objectData, dr)

                    objects.Add(objectData)
                End While
            Finally
                If Not (dr Is Nothing) Then dr.Close()
            End Try

            Return objects

        End Function

        Private Sub FillProperties(ByVal objectData As Model.Web.WebLike, ByVal dr As WebLikeLoadStreamWebLikes)

            objectData.WebLikeId = dr.WebLikeId
            objectData.RecordId = dr.RecordId
            objectData.TableId = dr.TableId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedByName = dr.CreatedByName

        End Sub

        Private Function WebLikeLoadStreamWebLikes_DR(documentIds As String, webCommentIds As String) As SqlDataReader

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_LoadStreamWebLikes", SQLConnection)
            SQLCommand.CommandType = CommandType.StoredProcedure
            With SQLCommand.Parameters
                ' No size is given, so SqlClient infers the parameter size from the length of each
                ' string passed.
                .Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
                .Add("@WebCommentIds", SqlDbType.NVarChar).Value = webCommentIds
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            End With

            SQLConnection.Open()
            Return SQLCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Reports whether the current user has a like on the record, using a bit RETURN value.
        ''' </summary>
        Public Overrides Function Exists(recordId As Integer, tableId As Enums.TableId) As Boolean

            Dim SQLConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCommand As New SqlCommand("WebLike_Exists", SQLConnection)
            With SQLCommand.Parameters
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                .Add("@TableId", SqlDbType.Int).Value = tableId
                .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId

                .Add("@IsExist", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            End With
            SQLCommand.CommandType = CommandType.StoredProcedure

            Try
                SQLConnection.Open()
                SQLCommand.ExecuteNonQuery()
            Finally
                SQLConnection.Close()
            End Try

            ' CBool turns 0 into False and any nonzero value into True. For example, a RETURN of 1
            ' gives True.
            Dim result As Boolean = CBool(SQLCommand.Parameters("@IsExist").Value)

            SQLConnection.Dispose()

            Return result

        End Function


#End Region

#Region " Data Reader Classes "
        ' Note: We should create seperate DR for each stored procedure that 
        '       returns a resultset

        Private Class WebLikeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

#Region " Class Data "
            ''' <summary>
            ''' Holds the column ordinals, not the column values, which is why Created and
            ''' CreatedByName are Integer here. Resolving them once lets each property read by
            ''' position instead of looking up the name on every row.
            ''' </summary>
            Private _WebLikeId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
#End Region

            Public Sub New(dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub


            ''' <summary>
            ''' Maps each expected column name to its position in the result set.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so
            ''' WebLike_LoadAll must return all six columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                With GartaNiaDB.SQLDataReader
                    _WebLikeId = .GetOrdinal("WebLikeId")
                    _RecordId = .GetOrdinal("RecordId")
                    _TableId = .GetOrdinal("TableId")
                    _Created = .GetOrdinal("Created")
                    _CreatedBy = .GetOrdinal("CreatedBy")
                    _CreatedByName = .GetOrdinal("CreatedByName")
                End With

            End Sub

            Public ReadOnly Property WebLikeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebLikeId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property TableId As Enums.TableId
                Get
                    ' The integer column is cast straight to the enum. CType does not check that
                    ' the value is a defined member, so an unknown table id comes through as a
                    ' bare number.
                    Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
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

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Has the same columns and conversions as WebLikeLoadAll but reads the result of
        ''' WebLike_LoadByRecord.
        ''' </summary>
        Private Class WebLikeLoadByRecord
            Inherits Provider.StoredProcedureWrapperBase

#Region " Class Data "
            Private _WebLikeId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
#End Region

            Public Sub New(dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' The six column names must also appear in the WebLike_LoadByRecord result, or
            ''' GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                With GartaNiaDB.SQLDataReader
                    _WebLikeId = .GetOrdinal("WebLikeId")
                    _RecordId = .GetOrdinal("RecordId")
                    _TableId = .GetOrdinal("TableId")
                    _Created = .GetOrdinal("Created")
                    _CreatedBy = .GetOrdinal("CreatedBy")
                    _CreatedByName = .GetOrdinal("CreatedByName")
                End With

            End Sub

            Public ReadOnly Property WebLikeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebLikeId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property TableId As Enums.TableId
                Get
                    Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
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

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Has the same columns and conversions again, for the result of
        ''' WebLike_LoadStreamWebLikes.
        ''' </summary>
        Private Class WebLikeLoadStreamWebLikes
            Inherits Provider.StoredProcedureWrapperBase

#Region " Class Data "
            Private _WebLikeId As Integer
            Private _RecordId As Integer
            Private _TableId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
#End Region

            Public Sub New(dataReader As SqlDataReader)

                MyBase.New(dataReader)

            End Sub

            ''' <summary>
            ''' The six column names must appear in the stream procedure's result set as well.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                With GartaNiaDB.SQLDataReader
                    _WebLikeId = .GetOrdinal("WebLikeId")
                    _RecordId = .GetOrdinal("RecordId")
                    _TableId = .GetOrdinal("TableId")
                    _Created = .GetOrdinal("Created")
                    _CreatedBy = .GetOrdinal("CreatedBy")
                    _CreatedByName = .GetOrdinal("CreatedByName")
                End With

            End Sub

            Public ReadOnly Property WebLikeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebLikeId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property TableId As Enums.TableId
                Get
                    Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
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

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
        End Class

#End Region

    End Class

End Namespace
