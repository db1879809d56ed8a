' Loads, saves, deletes and name-checks digital post sender systems in SQL Server, each operation
' calling one stored procedure over a connection built from the database provider's connection
' string. The two load paths get an open data reader from a helper, wrap it in the nested class
' that resolves column positions and exposes typed values, and let FillProperties copy each row
' into a new sender-system object built with the same provider. Save and CheckName pass typed
' parameters and read the procedure's return value. Connections are closed in Finally blocks, or
' by closing the reader that owns them.
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNiaDB
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Public Class DigitalPostSenderSystem
        Inherits GartaNia.Fundamentals.Model.Providers.DigitalPostSenderSystem

        Public Sub New(provider As Provider)
            MyBase.New(DirectCast(provider, Provider))
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database provider, which supplies
        ''' ConnectionString and UserId for every call here.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Any exception is rethrown unchanged, and the Finally block closes the connection either
        ''' way.
        ''' </summary>
        Public Overrides Sub Delete(id As Integer)
            Dim CN As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As SqlClient.SqlCommand = New SqlClient.SqlCommand("DigitalPostSenderSystem_Delete", CN)
            Try
                CM.Parameters.Add("@id", SqlDbType.Int).Value = id
                CM.CommandType = CommandType.StoredProcedure
                CN.Open()
                CM.ExecuteNonQuery()
            Catch e As Exception
                Throw
            Finally
                CN.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The current user's id and the checkPermissions flag are passed to the procedure. The
        ''' result is an empty list when no rows come back.
        ''' </summary>
        Public Overrides Function LoadAll(checkPermissions As Boolean) As GartaNiaObjectList(Of DigitalPost.DigitalPostSenderSystem)
            Dim _ObjectList As New GartaNiaObjectList(Of DigitalPost.DigitalPostSenderSystem)

            Dim dr As DigitalPostSenderSystem_Load = Nothing
            Try
                dr = New DigitalPostSenderSystem_Load(DigitalPostSenderSystem_LoadAll_DR(checkPermissions))
                ' Each row yields a new object built with this provider before its fields are
                ' filled.
                Do While dr.Read()
                    Dim objectData As New DigitalPost.DigitalPostSenderSystem(DatabaseProvider)
                    FillProperties(objectData, dr)
                    _ObjectList.Add(objectData)
                Loop
            Finally
                ' Closing the reader also closes its connection, because the helper used
                ' CommandBehavior.CloseConnection. The null check covers a failure before dr was
                ' assigned.
                dr?.Close()
            End Try

            Return _ObjectList
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches id. Only the first row is read if several come back.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As DigitalPost.DigitalPostSenderSystem
            Dim _Object As DigitalPost.DigitalPostSenderSystem = Nothing
            Dim dr As DigitalPostSenderSystem_Load = Nothing
            Try
                dr = New DigitalPostSenderSystem_Load(DigitalPostSenderSystem_LoadById_DR(id))
                If dr.Read Then
                    _Object = New DigitalPost.DigitalPostSenderSystem(DatabaseProvider)
                    FillProperties(_Object, dr)
                End If
            Finally
                dr?.Close()
            End Try
            Return _Object
        End Function

        ''' <summary>
        ''' Returns the procedure's return value, or 0 if any step throws, because the Catch
        ''' swallows the exception. The Finally still closes the connection.
        ''' </summary>
        Public Overrides Function Save(DigitalPostSenderSystem As DigitalPost.DigitalPostSenderSystem) As Integer
            Dim CN As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlClient.SqlCommand("DigitalPostSenderSystem_Save", CN)

            Try
                CM.Parameters.Add("@Id", SqlDbType.Int).Value = DigitalPostSenderSystem.Id
                CM.Parameters.Add("@SenderId", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.SenderId
                CM.Parameters.Add("@SenderName", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.SenderName
                CM.Parameters.Add("@APIKey", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.APIKey
                CM.Parameters.Add("@ContactPointId", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.ContactPointId
                CM.Parameters.Add("@ContactPointName", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.ContactPointName
                CM.Parameters.Add("@ContactPointGroup", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.ContactPointGroup
                CM.Parameters.Add("@MessageTitlePattern", SqlDbType.NVarChar).Value = DigitalPostSenderSystem.MessageTitlePattern
                ' Receives the procedure's RETURN value after execution, and is read back by name
                ' below.
                CM.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                CM.CommandType = CommandType.StoredProcedure

                CN.Open()
                CM.ExecuteNonQuery()
                Return CInt(CM.Parameters("@ReturnId").Value)
            Catch e As Exception
                Return 0
            Finally
                CN.Close()
            End Try
        End Function

        ''' <summary>
        ''' CBool turns the procedure's integer return into True for any nonzero value and False for
        ''' 0. Errors from Open or ExecuteNonQuery are not caught here; they propagate once the
        ''' Finally has closed the connection.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim CN As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlClient.SqlCommand("DigitalPostSenderSystem_CheckName", CN)

            CM.Parameters.Add("@Id", SqlDbType.Int).Value = id
            CM.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
            CM.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            CM.CommandType = CommandType.StoredProcedure

            Try
                CN.Open()
                CM.ExecuteNonQuery()
            Finally
                CN.Close()
            End Try

            ' The return parameter keeps its value after the connection is closed, so it can still
            ' be read here.
            Dim Result As Boolean = CBool(CM.Parameters("@ReturnId").Value)

            CN.Dispose()

            Return Result
        End Function

        ''' <summary>
        ''' Copies the reader's current row into objectData, then rewrites Permissions so the caller
        ''' sees the trimmed form.
        ''' </summary>
        Private Sub FillProperties(objectData As DigitalPost.DigitalPostSenderSystem, dr As DigitalPostSenderSystem_Load)
            With objectData
                .Id = dr.id
                .SenderId = dr.SenderId
                .SenderName = dr.SenderName
                .APIKey = dr.APIKey
                .ContactPointId = dr.ContactPointId
                .ContactPointName = dr.ContactPointName
                .ContactPointGroup = dr.ContactPointGroup
                .MessageTitlePattern = dr.MessageTitlePattern
                .Permissions = dr.Permissions

                ' Remove " ({GROUP})" from the permission string and cut the trailing separator.
                If .Permissions.Length > 0 Then
                    .Permissions = .Permissions.Replace(" ({GROUP})", "")
                End If
                If .Permissions.Length > 1 Then
                    ' Drops the last two characters, so for example "Sales, Staff, " becomes
                    ' "Sales, Staff".
                    .Permissions = .Permissions.Substring(0, .Permissions.Length - 2)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Opens the connection before ExecuteReader and passes CommandBehavior.CloseConnection, so
        ''' the returned reader owns the connection and closing it releases both. If ExecuteReader
        ''' throws, the connection is closed here and the exception is rethrown.
        ''' </summary>
        Private Function DigitalPostSenderSystem_LoadAll_DR(checkPermissions As Boolean) As SqlClient.SqlDataReader
            Dim CN As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As SqlClient.SqlCommand = New SqlClient.SqlCommand("DigitalPostSenderSystem_LoadAll", CN)
            CM.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            CM.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            CM.CommandType = CommandType.StoredProcedure

            CN.Open()
            Try
                Return CM.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                CN.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same open-then-read pattern as the LoadAll helper, filtered to a single id.
        ''' </summary>
        Private Function DigitalPostSenderSystem_LoadById_DR(id As Integer) As SqlClient.SqlDataReader
            Dim CN As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As SqlClient.SqlCommand = New SqlClient.SqlCommand("DigitalPostSenderSystem_LoadById", CN)
            CM.Parameters.Add("@id", SqlDbType.Int).Value = id
            CM.CommandType = CommandType.StoredProcedure

            CN.Open()
            Try
                Return CM.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                CN.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Wraps a reader from either load procedure. Its Integer fields hold column ordinals, not
        ''' row data.
        ''' </summary>
        Private Class DigitalPostSenderSystem_Load
            Inherits Provider.StoredProcedureWrapperBase
            Private _Id As Integer
            Private _SenderId As Integer
            Private _SenderName As Integer
            Private _APIKey As Integer
            Private _ContactPointId As Integer
            Private _ContactPointName As Integer
            Private _ContactPointGroup As Integer
            Private _MessageTitlePattern As Integer
            Private _Permissions As Integer
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves each column's position by name, so a result set that lacks any of these
            ''' column names makes SqlDataReader.GetOrdinal throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("ID")
                _SenderId = SQLDataReader.GetOrdinal("SenderId")
                _SenderName = SQLDataReader.GetOrdinal("SenderName")
                _APIKey = SQLDataReader.GetOrdinal("APIKey")
                _ContactPointId = SQLDataReader.GetOrdinal("ContactPointId")
                _ContactPointName = SQLDataReader.GetOrdinal("ContactPointName")
                _ContactPointGroup = SQLDataReader.GetOrdinal("ContactPointGroup")
                _MessageTitlePattern = SQLDataReader.GetOrdinal("MessageTitlePattern")
                _Permissions = SQLDataReader.GetOrdinal("Permissions")
            End Sub

            ''' <summary>
            ''' Each getter reads the current row at its stored ordinal through the base class
            ''' helpers.
            ''' </summary>
            Public ReadOnly Property id As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property SenderId As String
                Get
                    Return GetString(_SenderId)
                End Get
            End Property

            Public ReadOnly Property SenderName As String
                Get
                    Return GetString(_SenderName)
                End Get
            End Property

            Public ReadOnly Property Permissions As String
                Get
                    Return GetString(_Permissions)
                End Get
            End Property

            Public ReadOnly Property APIKey As String
                Get
                    Return GetString(_APIKey)
                End Get
            End Property

            Public ReadOnly Property ContactPointId As String
                Get
                    Return GetString(_ContactPointId)
                End Get
            End Property

            Public ReadOnly Property ContactPointName As String
                Get
                    Return GetString(_ContactPointName)
                End Get
            End Property

            Public ReadOnly Property ContactPointGroup As String
                Get
                    Return GetString(_ContactPointGroup)
                End Get
            End Property

            Public ReadOnly Property MessageTitlePattern As String
                Get
                    Return GetString(_MessageTitlePattern)
                End Get
            End Property
        End Class
    End Class
End Namespace
