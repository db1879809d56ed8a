' Stores and reads API application records through SQL Server stored procedures, using the
' Provider's ConnectionString for connections and its CurrentUser as the acting user. Save and
' Delete each open a short-lived connection and run a single procedure. LoadById and LoadAll each
' get a reader from a private _DR function, which opens a connection and binds it to the reader
' with CloseConnection. They wrap that reader in a nested typed class and copy each row onto a new
' Model.API.APIApplication through the FillProperties overload that matches the wrapper type.
' Closing the wrapper in each Finally block ends the reader and, through it, the connection.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.API
    ''' <summary>
    ''' Each public override maps to exactly one stored procedure: APIApplication_Save,
    ''' APIApplication_Delete, APIApplication_LoadById or APIApplication_LoadAll.
    ''' </summary>
    Public Class APIApplication
        Inherits Model.Providers.API.APIApplication

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider; every connection string and every instance created by
        ''' the load methods comes from it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Writes the returned id back onto the passed object before returning it, so the caller's
        ''' instance and the return value agree; for example, if APIApplication_Save returns 42,
        ''' apiApplication.Id becomes 42 and Save returns 42.
        ''' </summary>
        Public Overrides Function Save(ByVal apiApplication As Model.API.APIApplication) As Integer
            apiApplication.Id = SaveAPIApplication(apiApplication)
            Return apiApplication.Id
        End Function

        ''' <summary>
        ''' Sends every editable field plus the current user, then returns whatever integer the
        ''' procedure's RETURN statement yields; any exception from Open or ExecuteNonQuery
        ''' propagates after the Finally block has released the connection.
        ''' </summary>
        Private Function SaveAPIApplication(ByVal apiApplication As Model.API.APIApplication) As Integer
            Dim output As Integer = 0
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIApplication_Save", conn)
            Try
                With apiApplication
                    ' The current Id is sent as it is, and the id the procedure returns is the one
                    ' the object ends up with.
                    comm.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
                    comm.Parameters.Add("@IsActive", SqlDbType.Bit).Value = .IsActive
                    ' The declared sizes limit what is sent: SqlClient truncates a string
                    ' parameter that is longer than its Size, so a Name over 20 characters or an
                    ' ApiKey over 50 is cut rather than rejected here.
                    comm.Parameters.Add("@Name", SqlDbType.NVarChar, 20).Value = .Name
                    comm.Parameters.Add("@ApiKey", SqlDbType.NVarChar, 50).Value = .ApiKey
                    ' Both audit parameters get the current user's id on every call, so
                    ' Provider.CurrentUser must be set before Save is used.
                    comm.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = Provider.CurrentUser.UserId
                    comm.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = Provider.CurrentUser.UserId
                    ' A ReturnValue parameter captures the procedure's integer RETURN value, and
                    ' it only holds that value after the command has finished executing.
                    comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                comm.CommandType = CommandType.StoredProcedure

                conn.Open()
                comm.ExecuteNonQuery()
                output = System.Convert.ToInt32(comm.Parameters("@ReturnId").Value)
            Finally
                ' Runs whether or not the procedure fails, so the connection is released before
                ' any exception reaches the caller.
                conn.Close()
                conn.Dispose()
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Removes the record by id; the affected-row count from ExecuteNonQuery is not used, so
        ''' this method reports nothing when the id does not exist.
        ''' </summary>
        Public Overrides Sub Delete(ByVal apiApplicationId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIApplication_Delete", conn)

            Try
                comm.Parameters.Add("@Id", SqlDbType.Int).Value = apiApplicationId

                comm.CommandType = CommandType.StoredProcedure
                conn.Open()
                comm.ExecuteNonQuery()

            Finally
                ' Closes the connection even when the procedure throws.
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing when APIApplication_LoadById yields no row; if more than one row comes
        ''' back, only the first is read.
        ''' </summary>
        Public Overrides Function LoadById(ByVal apiApplicationId As Integer) As Model.API.APIApplication
            Dim output As Model.API.APIApplication
            ' Stays Nothing if APIApplicationLoadById_DR throws, which is what the guard in
            ' Finally checks before calling Close.
            Dim dr As APIApplicationLoadById

            Try
                dr = New APIApplicationLoadById(APIApplicationLoadById_DR(apiApplicationId))
                If dr.Read() Then
                    output = New Model.API.APIApplication(DatabaseProvider)
                    FillProperties(output, dr)
                End If
            Finally
                ' dr.Close is the only release path for the connection opened in
                ' APIApplicationLoadById_DR, because that connection is tied to the reader through
                ' CloseConnection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Copies all ten columns of the current row. The overload is chosen by the wrapper's type,
        ''' and the LoadAll overload below assigns the same fields.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.API.APIApplication, ByVal dr As APIApplicationLoadById)
            objectData.Id = dr.Id
            objectData.IsActive = dr.IsActive
            objectData.Name = dr.Name
            objectData.ApiKey = dr.ApiKey
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedDate = dr.CreatedDate
            objectData.CreatedByName = dr.CreatedByName
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedByName = dr.LastEditedByName
        End Sub

        ''' <summary>
        ''' Opens the connection itself and hands ownership to the returned reader: with
        ''' CommandBehavior.CloseConnection, closing the reader closes the connection, so the caller
        ''' must close it. If ExecuteReader throws, no reader exists to do that, so the connection
        ''' is disposed here before rethrowing.
        ''' </summary>
        Private Function APIApplicationLoadById_DR(ByVal countryId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIApplication_LoadById", conn)

            comm.Parameters.Add("@Id", SqlDbType.Int).Value = countryId
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()

            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over result rows: GetOrdinal resolves each column name to its position, and
        ''' the properties read the current row by those positions through the base GetInteger,
        ''' GetBoolean, GetString and GetDateTime helpers.
        ''' </summary>
        Private Class APIApplicationLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field holds a column ordinal, not a value, which is why all of them are Integer
            ''' whatever the column's own type.
            ''' </summary>
            Private _Id As Integer
            Private _IsActive As Integer
            Private _Name As Integer
            Private _ApiKey As Integer
            Private _CreatedBy As Integer
            Private _CreatedDate As Integer
            Private _CreatedByName As Integer
            Private _LastEditedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedByName As Integer

            ''' <summary>
            ''' Column names must match the procedure's result set exactly, because
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name that is not
            ''' there.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _IsActive = SQLDataReader.GetOrdinal("IsActive")
                _Name = SQLDataReader.GetOrdinal("Name")
                _ApiKey = SQLDataReader.GetOrdinal("ApiKey")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property IsActive As Boolean
                Get
                    Return GetBoolean(_IsActive)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property ApiKey As String
                Get
                    Return GetString(_ApiKey)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedDate As Date
                Get
                    Return GetDateTime(_CreatedDate)
                End Get
            End Property

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GetString(_CreatedByName)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedByName As String
                Get
                    Return GetString(_LastEditedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Builds a new APIApplication on the same provider for each returned row; when the
        ''' procedure yields no rows, the result is an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.API.APIApplication)
            Dim output As New GartaNiaObjectList(Of Model.API.APIApplication)
            Dim dr As APIApplicationLoadAll

            Try
                dr = New APIApplicationLoadAll(APIApplicationLoadAll_DR())
                While dr.Read
                    Dim objectData As New Model.API.APIApplication(DatabaseProvider)
                    FillProperties(objectData, dr)
                    output.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return output
        End Function

        Private Sub FillProperties(ByVal objectData As Model.API.APIApplication, ByVal dr As APIApplicationLoadAll)
            objectData.Id = dr.Id
            objectData.IsActive = dr.IsActive
            objectData.Name = dr.Name
            objectData.ApiKey = dr.ApiKey
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedDate = dr.CreatedDate
            objectData.CreatedByName = dr.CreatedByName
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedByName = dr.LastEditedByName
        End Sub

        ''' <summary>
        ''' Follows the same ownership pattern as APIApplicationLoadById_DR but takes no parameters:
        ''' the returned reader owns the connection and closes it when closed.
        ''' </summary>
        Private Function APIApplicationLoadAll_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIApplication_LoadAll", conn)

            comm.CommandType = CommandType.StoredProcedure
            conn.Open()

            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Has the same column set as APIApplicationLoadById; being a separate type, it selects the
        ''' LoadAll FillProperties overload.
        ''' </summary>
        Private Class APIApplicationLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _IsActive As Integer
            Private _Name As Integer
            Private _ApiKey As Integer
            Private _CreatedBy As Integer
            Private _CreatedDate As Integer
            Private _CreatedByName As Integer
            Private _LastEditedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedByName As Integer

            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _IsActive = SQLDataReader.GetOrdinal("IsActive")
                _Name = SQLDataReader.GetOrdinal("Name")
                _ApiKey = SQLDataReader.GetOrdinal("ApiKey")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property IsActive As Boolean
                Get
                    Return GetBoolean(_IsActive)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property ApiKey As String
                Get
                    Return GetString(_ApiKey)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedDate As Date
                Get
                    Return GetDateTime(_CreatedDate)
                End Get
            End Property

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GetString(_CreatedByName)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedByName As String
                Get
                    Return GetString(_LastEditedByName)
                End Get
            End Property
        End Class
    End Class
End Namespace
