' Stores and queries mail list types through SQL Server stored procedures, using the connection
' string from DatabaseProvider. The load methods open a connection in a private _DR helper and
' return a reader tied to it by CloseConnection. They wrap that reader in a nested class mapping
' column names to typed getters, and build Model.MailList.MailListType objects from the rows.
' Save, Delete, InUse, AnyExists and CheckName each open their own connection, run one non-query
' procedure and, apart from Delete, read their answer from the procedure's return value. Delete
' calls InUse first and throws instead of deleting when the type is reported in use.
Imports GartaNiaDBExtension
Imports GartaNia.Fundamentals.Exceptions
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.MailList
    Public Class MailListType
        Inherits Providers.MailList.MailListType

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#Region "LoadById"
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row; only the first row is read, so any
        ''' further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadById(ByVal mailListTypeId As Integer) As Model.MailList.MailListType
            Dim dataReader As MailListTypeLoadById = Nothing
            Dim listType As Model.MailList.MailListType = Nothing
            Try
                dataReader = New MailListTypeLoadById(MailListTypeLoadById_DR(mailListTypeId))
                If dataReader.Read Then
                    listType = New Model.MailList.MailListType(DatabaseProvider) With {.MailListTypeId = dataReader.MailListTypeId, .Name = dataReader.Name, .SendNotificationEmail = dataReader.SendNotificationEmail}
                End If
            Finally
                If dataReader IsNot Nothing Then dataReader.Close()
            End Try
            Return listType
        End Function

        ''' <summary>
        ''' The connection is opened before the Try, so a failing Open simply propagates. Once it is
        ''' open, a failing ExecuteReader closes it before rethrowing, because no reader exists yet
        ''' that could close it later.
        ''' </summary>
        Private Function MailListTypeLoadById_DR(ByVal mailListTypeId As Integer) As SqlDataReader
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_LoadById", sqlDBConnection) With {.CommandType = CommandType.StoredProcedure}
            sqlDBCommand.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
            sqlDBConnection.Open()

            Try
                Return sqlDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlDBConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over the MailListType_LoadById result; all three column names must be present
        ''' in the result set, because their positions are looked up by name.
        ''' </summary>
        Private Class MailListTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Private _MailListTypeId As Integer
            Private _Name As Integer
            Private _SendNotificationEmail As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _MailListTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _SendNotificationEmail = GartaNiaDB.SQLDataReader.GetOrdinal("SendNotificationEmail")
            End Sub

            Public ReadOnly Property MailListTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListTypeId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property SendNotificationEmail() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SendNotificationEmail)
                End Get
            End Property
        End Class
#End Region

#Region "LoadAll"
        ''' <summary>
        ''' Loads every type row the procedure returns for the current user and the given
        ''' checkPermission; an empty result gives an empty list, never Nothing.
        ''' </summary>
        Public Overrides Function LoadAll(Optional checkPermission As Model.MailList.MailListType.CheckPermission = Model.MailList.MailListType.CheckPermission.No, Optional ByVal skipOffline As Boolean = False) As GartaNiaObjectList(Of Model.MailList.MailListType)
            Dim objectList As New GartaNiaObjectList(Of Model.MailList.MailListType)

            Dim dataReader As MailListTypeLoadAll = Nothing
            Try
                dataReader = New MailListTypeLoadAll(MailListTypeLoadAll_DR(checkPermission))
                While dataReader.Read
                    Dim listType As New Model.MailList.MailListType(DatabaseProvider)
                    FillProperties(listType, dataReader)

                    objectList.Add(listType)
                End While
            Finally
                ' Closing the reader also closes the connection opened in MailListTypeLoadAll_DR,
                ' because the command ran with CloseConnection; this runs even if FillProperties
                ' throws.
                If dataReader IsNot Nothing Then dataReader.Close()
            End Try

            Return objectList
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.MailList.MailListType, ByVal dr As MailListTypeLoadAll)
            ObjectData.MailListTypeId = dr.MailListTypeId
            ObjectData.Name = dr.Name
            ObjectData.SendNotificationEmail = dr.SendNotificationEmail
        End Sub

        ''' <summary>
        ''' The procedure always receives the current user's id from Provider.CurrentUser together
        ''' with the permission mode sent as its Integer value, whether or not permissions are to be
        ''' checked.
        ''' </summary>
        Private Function MailListTypeLoadAll_DR(Optional checkPermission As Model.MailList.MailListType.CheckPermission = Model.MailList.MailListType.CheckPermission.No) As SqlDataReader
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_LoadAll", sqlDBConnection)
            sqlDBCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            sqlDBCommand.Parameters.Add("@CheckPermissions", SqlDbType.Int).Value = CInt(checkPermission)
            sqlDBCommand.CommandType = CommandType.StoredProcedure
            sqlDBConnection.Open()

            Try
                ' As in MailListTypeLoadById_DR, the connection is closed here only if
                ' ExecuteReader throws; otherwise the returned reader owns it.
                Return sqlDBCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlDBConnection.Close()
                Throw
            End Try
        End Function


        ''' <summary>
        ''' Same three columns as MailListTypeLoadById, kept as its own wrapper type because the
        ''' FillProperties below takes it as its parameter type.
        ''' </summary>
        Private Class MailListTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Private _MailListTypeId As Integer
            Private _Name As Integer
            Private _SendNotificationEmail As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _MailListTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _SendNotificationEmail = GartaNiaDB.SQLDataReader.GetOrdinal("SendNotificationEmail")
            End Sub

            Public ReadOnly Property MailListTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListTypeId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property SendNotificationEmail() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SendNotificationEmail)
                End Get
            End Property
        End Class
#End Region

#Region "Save"
        ''' <summary>
        ''' Reads the stored id from the procedure's RETURN value through a ReturnValue parameter.
        ''' It writes that id back into mailListType.MailListTypeId and also returns it, so the
        ''' caller's object carries the stored id after the call.
        ''' </summary>
        Public Overrides Function Save(ByVal mailListType As Model.MailList.MailListType) As Integer
            Dim mailListTypeId As Integer
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_Save", sqlDBConnection)
            Try
                sqlDBCommand.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListType.MailListTypeId
                ' With a fixed size of 50, SqlClient sends at most 50 characters, so a
                ' 60-character name arrives as its first 50 rather than being rejected here.
                sqlDBCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = mailListType.Name
                sqlDBCommand.Parameters.Add("@SendNotificationEmail", SqlDbType.Bit).Value = mailListType.SendNotificationEmail
                sqlDBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlDBCommand.CommandType = CommandType.StoredProcedure

                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
                ' CInt of the return value; a procedure that ends without returning a value gives
                ' 0 here.
                mailListTypeId = CInt(sqlDBCommand.Parameters("@ReturnId").Value)
                mailListType.MailListTypeId = mailListTypeId
            Finally
                sqlDBConnection.Close()
            End Try
            Return mailListTypeId
        End Function
#End Region

#Region "Delete"
        ''' <summary>
        ''' InUse runs on its own connection before this one is opened, so the check and the delete
        ''' are two separate round trips. When the type is in use, ObjectIsUsed is thrown and the
        ''' delete procedure never runs.
        ''' </summary>
        Public Overrides Sub Delete(ByVal mailListTypeId As Integer)
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_Delete", sqlDBConnection)

            Try
                If InUse(mailListTypeId) Then Throw New ObjectIsUsed

                sqlDBCommand.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
                sqlDBCommand.CommandType = CommandType.StoredProcedure

                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The RETURN value is read after the connection is closed; CBool turns 0 into False and
        ''' any other value, such as 1 or 5, into True.
        ''' </summary>
        Public Overrides Function InUse(ByVal mailListTypeId As Integer) As Boolean
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_InUse", sqlDBConnection)

            Try
                sqlDBCommand.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
                sqlDBCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlDBCommand.CommandType = CommandType.StoredProcedure

                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
            End Try

            Return CBool(sqlDBCommand.Parameters("@ReturnResult").Value)
        End Function
#End Region

#Region "AnyExists"
        ''' <summary>
        ''' Uses the same return-value pattern as InUse, with the current user's id and the
        ''' permission mode as inputs; the result is True for any nonzero RETURN value.
        ''' </summary>
        Public Overrides Function AnyExists(ByVal checkPermission As Model.MailList.MailListType.CheckPermission) As Boolean
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_AnyExists", sqlDBConnection)

            Try
                sqlDBCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
                sqlDBCommand.Parameters.Add("@CheckPermissions", SqlDbType.Int).Value = CInt(checkPermission)
                sqlDBCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                sqlDBCommand.CommandType = CommandType.StoredProcedure

                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
            End Try

            Return CBool(sqlDBCommand.Parameters("@ReturnResult").Value)
        End Function
#End Region

#Region "CheckName"
        ''' <summary>
        ''' Sends both the id and the name, with the name held to the same 50-character limit as in
        ''' Save. The answer is the procedure's RETURN value, read after Close, where nonzero means
        ''' True.
        ''' </summary>
        Public Overrides Function CheckName(ByVal mailListTypeId As Integer, ByVal name As String) As Boolean
            Dim exists As Boolean
            Dim sqlDBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlDBCommand As New SqlCommand("MailListType_CheckName", sqlDBConnection)

            sqlDBCommand.Parameters.Add("@MailListTypeId", SqlDbType.Int).Value = mailListTypeId
            sqlDBCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
            sqlDBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            sqlDBCommand.CommandType = CommandType.StoredProcedure

            Try
                sqlDBConnection.Open()
                sqlDBCommand.ExecuteNonQuery()
            Finally
                sqlDBConnection.Close()
            End Try

            exists = CBool(sqlDBCommand.Parameters("@ReturnId").Value)
            sqlDBConnection.Dispose()
            Return exists
        End Function
#End Region

    End Class
End Namespace
