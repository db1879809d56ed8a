' Stores, deletes and reads API user records, each linking a user id to an application id with a
' hashed key, through SQL Server stored procedures on the Provider's connection string. Save and
' Delete each run one procedure over a connection that is closed in Finally. The two load paths
' get a reader from a private _DR function, which hands the connection to the reader via
' CloseConnection. They wrap that reader in a nested typed class and copy rows through the
' matching FillProperties overload. Loaded records also carry UserDisplayName, Domain and Account,
' which are read back but never sent on save.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.API
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.API
    ''' <summary>
    ''' Records are addressed by the pair of user id and application id rather than by a single id,
    ''' which is why Delete and the keyed load both take both values.
    ''' </summary>
    Public Class APIUser
        Inherits Model.Providers.API.APIUser

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property


        ''' <summary>
        ''' Delegates to SaveAPIUser; because it is a Sub, no result is passed back to the caller.
        ''' </summary>
        Public Overrides Sub Save(apiUser As GartaNia.Fundamentals.Model.API.APIUser)
            SaveAPIUser(apiUser)
        End Sub

        Private Function SaveAPIUser(apiUser As GartaNia.Fundamentals.Model.API.APIUser) As Integer
            Dim output As Integer = 0
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIUser_Save", conn)
            Try
                With apiUser
                    comm.Parameters.Add("@UserId", SqlDbType.Int).Value = .UserId
                    comm.Parameters.Add("@ApplicationId", SqlDbType.Int).Value = .ApplicationId
                    ' No size is given, so SqlClient infers the parameter length from the value at
                    ' execution time.
                    comm.Parameters.Add("@HashedKey", SqlDbType.NVarChar).Value = .HashedKey
                    comm.Parameters.Add("@return_value", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                comm.CommandType = CommandType.StoredProcedure

                conn.Open()
                comm.ExecuteNonQuery()
                output = System.Convert.ToInt32(comm.Parameters("@return_value").Value)
            Finally
                ' Close and Dispose run even if the procedure throws, releasing the connection
                ' before the exception propagates.
                conn.Close()
                conn.Dispose()
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Deletes the link identified by both ids; the affected-row count is not used, so this
        ''' method gives no signal when no such pair exists.
        ''' </summary>
        Public Overrides Sub Delete(userId As Integer, applicationId As Integer)
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIUser_Delete", conn)

            Try
                comm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
                comm.Parameters.Add("@ApplicationId", SqlDbType.Int).Value = applicationId

                comm.CommandType = CommandType.StoredProcedure
                conn.Open()
                comm.ExecuteNonQuery()

            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing when no row matches the pair; when rows do come back, only the first is
        ''' mapped.
        ''' </summary>
        Public Overrides Function LoadByIdUserIdandApplicationId(userId As Integer, applicationId As Integer) As GartaNia.Fundamentals.Model.API.APIUser
            Dim output As GartaNia.Fundamentals.Model.API.APIUser
            ' Stays Nothing if APIUserLoadById_DR throws, and the guard in Finally relies on that.
            Dim dr As APIUserLoadByUserIDAndApplicationID

            Try
                dr = New APIUserLoadByUserIDAndApplicationID(APIUserLoadById_DR(userId, applicationId))
                If dr.Read() Then
                    output = New GartaNia.Fundamentals.Model.API.APIUser(DatabaseProvider)
                    FillProperties(output, dr)
                End If
            Finally
                ' Closing the wrapper is what releases the connection opened by
                ' APIUserLoadById_DR, because that connection is tied to the reader through
                ' CloseConnection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return output
        End Function

        ''' <summary>
        ''' Copies the three stored fields and the three descriptive user fields returned alongside
        ''' them; the LoadAll overload below assigns exactly the same six.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.API.APIUser, ByVal dr As APIUserLoadByUserIDAndApplicationID)
            objectData.UserId = dr.UserId
            objectData.ApplicationId = dr.ApplicationId
            objectData.HashedKey = dr.HashedKey

            objectData.UserDisplayName = dr.UserDisplayName
            objectData.Domain = dr.Domain
            objectData.Account = dr.Account
        End Sub

        ''' <summary>
        ''' Opens the connection and returns a reader that owns it through
        ''' CommandBehavior.CloseConnection, so the caller must close the reader. If ExecuteReader
        ''' fails, the connection is closed here before the exception is rethrown.
        ''' </summary>
        Private Function APIUserLoadById_DR(ByVal userId As Integer, ByVal applicationId As Integer) As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIUser_LoadByUserIDAndApplicationID", conn)

            comm.Parameters.Add("@userId", SqlDbType.Int).Value = userId
            comm.Parameters.Add("@applicationId", SqlDbType.Int).Value = applicationId
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()

            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed row view: GetOrdinal maps each column name to its position, and the properties
        ''' fetch values from the current row by those positions.
        ''' </summary>
        Private Class APIUserLoadByUserIDAndApplicationID
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These fields store column ordinals, which is why they are Integer even for HashedKey
            ''' and the text columns.
            ''' </summary>
            Private _UserId As Integer
            Private _ApplicationId As Integer
            Private _HashedKey As Integer

            Private _UserDisplayName As Integer
            Private _Domain As Integer
            Private _Account As Integer


            ''' <summary>
            ''' Every named column must exist in the result set, because SqlDataReader.GetOrdinal
            ''' throws IndexOutOfRangeException otherwise.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _ApplicationId = SQLDataReader.GetOrdinal("ApplicationId")
                _HashedKey = SQLDataReader.GetOrdinal("HashedKey")

                _UserDisplayName = SQLDataReader.GetOrdinal("UserDisplayName")
                _Domain = SQLDataReader.GetOrdinal("Domain")
                _Account = SQLDataReader.GetOrdinal("Account")
            End Sub

            Public ReadOnly Property UserId As Integer
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property ApplicationId As Integer
                Get
                    Return GetInteger(_ApplicationId)
                End Get
            End Property

            Public ReadOnly Property HashedKey As String
                Get
                    Return GetString(_HashedKey)
                End Get
            End Property

            Public ReadOnly Property UserDisplayName As String
                Get
                    Return GetString(_UserDisplayName)
                End Get
            End Property

            Public ReadOnly Property Domain As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Builds one APIUser per returned row; with no rows, the result is an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.API.APIUser)
            Dim output As New GartaNiaObjectList(Of Model.API.APIUser)
            Dim dr As APIUserLoadAll

            Try
                dr = New APIUserLoadAll(APIUserLoadAll_DR())
                While dr.Read
                    Dim objectData As New Model.API.APIUser(DatabaseProvider)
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

        Private Sub FillProperties(ByVal objectData As Model.API.APIUser, ByVal dr As APIUserLoadAll)
            objectData.UserId = dr.UserId
            objectData.ApplicationId = dr.ApplicationId
            objectData.HashedKey = dr.HashedKey

            objectData.UserDisplayName = dr.UserDisplayName
            objectData.Domain = dr.Domain
            objectData.Account = dr.Account
        End Sub

        ''' <summary>
        ''' Parameterless counterpart of APIUserLoadById_DR with the same ownership rule: the
        ''' returned reader closes the connection when it is closed.
        ''' </summary>
        Private Function APIUserLoadAll_DR() As SqlClient.SqlDataReader
            Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlClient.SqlCommand("APIUser_LoadAll", conn)

            comm.CommandType = CommandType.StoredProcedure
            conn.Open()

            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Has the same six columns as APIUserLoadByUserIDAndApplicationID; being its own type, it
        ''' selects the LoadAll FillProperties overload.
        ''' </summary>
        Private Class APIUserLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _UserId As Integer
            Private _ApplicationId As Integer
            Private _HashedKey As Integer

            Private _UserDisplayName As Integer
            Private _Domain As Integer
            Private _Account As Integer

            Protected Overrides Sub GetOrdinal()
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _ApplicationId = SQLDataReader.GetOrdinal("ApplicationId")
                _HashedKey = SQLDataReader.GetOrdinal("HashedKey")

                _UserDisplayName = SQLDataReader.GetOrdinal("UserDisplayName")
                _Domain = SQLDataReader.GetOrdinal("Domain")
                _Account = SQLDataReader.GetOrdinal("Account")
            End Sub

            Public ReadOnly Property UserId As Integer
                Get
                    Return GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property ApplicationId As Integer
                Get
                    Return GetInteger(_ApplicationId)
                End Get
            End Property

            Public ReadOnly Property HashedKey As String
                Get
                    Return GetString(_HashedKey)
                End Get
            End Property

            Public ReadOnly Property UserDisplayName As String
                Get
                    Return GetString(_UserDisplayName)
                End Get
            End Property

            Public ReadOnly Property Domain As String
                Get
                    Return GetString(_Domain)
                End Get
            End Property

            Public ReadOnly Property Account As String
                Get
                    Return GetString(_Account)
                End Get
            End Property

        End Class
    End Class
End Namespace
