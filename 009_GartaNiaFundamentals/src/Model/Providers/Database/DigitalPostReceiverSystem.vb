' Loads and saves digital post receiver systems in SQL Server through stored procedures. The load
' paths get a reader from a private _DR helper, wrap it in DigitalPostReceiverSystem_Load, and
' have FillProperties copy each row into a model object while tidying the permissions text. Save,
' CheckName and Delete each open and close their own connection per call. Error handling differs
' by member: Delete, the loads and CheckName let exceptions reach the caller, while Save turns any
' exception into a result of 0.
Imports Microsoft.Data.SqlClient
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enumerations
Imports GartaNia.Fundamentals.Model.Security
Namespace Model.Providers.Database
    Public Class DigitalPostReceiverSystem
        Inherits Providers.DigitalPostReceiverSystem

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Errors from the procedure reach the caller. The connection is closed in Finally either
        ''' way.
        ''' </summary>
        Public Overrides Sub Delete(ByVal id As Integer)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim Comm As New SqlCommand("DigitalPostReceiverSystem_Delete", Conn)

            Try
                Comm.Parameters.Add("@id", SqlDbType.Int).Value = id
                Comm.CommandType = CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Catch ex As Exception
                Throw
            Finally
                Conn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' The procedure receives the current provider's UserId with the checkPermissions flag. Any
        ''' filtering by permission happens there, not in this method.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem)
            Dim DigitalPostReceiverSystems As New GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem)

            Dim dr As DigitalPostReceiverSystem_Load = Nothing
            Try
                Dim reader As SqlDataReader = DigitalPostReceiverSystem_LoadAll_DR(checkPermissions)
                ' If the wrapper's constructor throws, dr is still Nothing and the outer Finally
                ' would not close anything. The reader, and with it the connection, is therefore
                ' closed here before rethrowing.
                Try
                    dr = New DigitalPostReceiverSystem_Load(reader)
                Catch
                    reader.Close()
                    Throw
                End Try

                ' There is no Catch, so a failure while reading rows reaches the caller after
                ' Finally has closed the reader.
                While dr.Read
                    Dim DigitalPostReceiverSystem As New Model.DigitalPost.DigitalPostReceiverSystem(DatabaseProvider)

                    FillProperties(DigitalPostReceiverSystem, dr)

                    DigitalPostReceiverSystems.Add(DigitalPostReceiverSystem)
                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return DigitalPostReceiverSystems
        End Function
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. If it yields several rows, only the
        ''' first is used.
        ''' </summary>
        Public Overrides Function LoadById(ByVal id As Integer) As Model.DigitalPost.DigitalPostReceiverSystem
            Dim DigitalPostReceiverSystem As Model.DigitalPost.DigitalPostReceiverSystem = Nothing
            Dim dr As DigitalPostReceiverSystem_Load = Nothing
            Try
                Dim reader As SqlDataReader = DigitalPostReceiverSystem_LoadById_DR(id)
                Try
                    dr = New DigitalPostReceiverSystem_Load(reader)
                Catch
                    reader.Close()
                    Throw
                End Try

                If dr.Read Then
                    DigitalPostReceiverSystem = New Model.DigitalPost.DigitalPostReceiverSystem(DatabaseProvider)

                    FillProperties(DigitalPostReceiverSystem, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            Return DigitalPostReceiverSystem
        End Function
        ''' <summary>
        ''' Returns the procedure's RETURN status, expected to be the saved row's id. Any exception
        ''' yields 0 and is neither logged nor rethrown.
        ''' </summary>
        Public Overrides Function Save(DigitalPostReceiverSystem As Model.DigitalPost.DigitalPostReceiverSystem) As Integer
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim Comm As New SqlCommand("DigitalPostReceiverSystem_Save", Conn)

            Try
                Comm.Parameters.Add("@Id", SqlDbType.Int).Value = DigitalPostReceiverSystem.Id
                Comm.Parameters.Add("@Name", SqlDbType.NVarChar).Value = DigitalPostReceiverSystem.Name
                Comm.Parameters.Add("@APIKey", SqlDbType.NVarChar).Value = DigitalPostReceiverSystem.APIKey
                ' The model's ReceiverId is sent as text under the @ReceiverSystemId parameter
                ' name. The loader reads it back from the "ReceiverSystemId" column.
                Comm.Parameters.Add("@ReceiverSystemId", SqlDbType.NVarChar).Value = DigitalPostReceiverSystem.ReceiverId
                Comm.Parameters.Add("@MailListId", SqlDbType.Int).Value = DigitalPostReceiverSystem.MailListId
                Comm.Parameters.Add("@CVR", SqlDbType.NVarChar).Value = DigitalPostReceiverSystem.CVR

                Comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                Comm.CommandType = CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()

                Return CInt(Comm.Parameters("@ReturnId").Value)
            Catch ex As Exception

                Return 0
            Finally
                Conn.Close()
            End Try

        End Function
        ''' <summary>
        ''' The procedure's return value becomes the result: 0 gives False and any other number
        ''' gives True. Exceptions from Open or the procedure reach the caller.
        ''' </summary>
        Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim Comm As New SqlCommand("DigitalPostReceiverSystem_CheckName", Conn)
            Comm.Parameters.Add("@Id", SqlDbType.Int).Value = id
            Comm.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
            Comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            Comm.CommandType = CommandType.StoredProcedure
            Conn.Open()
            Try
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try

            ' Return-value parameters are filled once the command has run, so reading it after the
            ' connection is closed still works.
            Dim ReturnValue As Boolean = CBool(Comm.Parameters("@ReturnId").Value)
            Conn.Dispose()

            Return ReturnValue

        End Function

        ''' <summary>
        ''' Maps a loaded row onto the model, then rewrites Permissions for display.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.DigitalPost.DigitalPostReceiverSystem, ByVal dr As DigitalPostReceiverSystem_Load)
            With objectData
                .Id = dr.id
                .ReceiverId = dr.ReceiverId
                .Name = dr.Name
                .APIKey = dr.APIKey
                .MailListId = dr.MailListId
                .CVR = dr.CVR
                .Permissions = dr.Permissions
                If .Permissions.Length > 0 Then
                    ' Removes every " ({GROUP})" marker from the text.
                    .Permissions = .Permissions.Replace(" ({GROUP})", "")
                End If
                ' Drops the last two characters, which assumes a two-character trailing separator.
                ' For example "Admins ({GROUP}), Bob, " becomes "Admins, Bob, " and then "Admins,
                ' Bob". A text of one character is left as it is.
                If .Permissions.Length > 1 Then
                    .Permissions = .Permissions.Substring(0, .Permissions.Length - 2)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Opens the connection and returns a reader that owns it through
        ''' CommandBehavior.CloseConnection. If ExecuteReader fails, the connection is closed here
        ''' and the error is rethrown.
        ''' </summary>
        Private Function DigitalPostReceiverSystem_LoadAll_DR(ByVal checkPermissions As Boolean) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("DigitalPostReceiverSystem_LoadAll", Conn)

            With Comm.Parameters
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            End With

            Comm.CommandType = CommandType.StoredProcedure
            Conn.Open()

            Try
                Return Comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                Conn.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Same connection ownership as the LoadAll helper, for a single id.
        ''' </summary>
        Private Function DigitalPostReceiverSystem_LoadById_DR(ByVal id As Integer) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("DigitalPostReceiverSystem_LoadById", Conn)

            Comm.Parameters.Add("@id", SqlDbType.Int).Value = id

            Comm.CommandType = CommandType.StoredProcedure
            Conn.Open()

            Try
                Return Comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                Conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Wraps the receiver-system reader. Its private integers are column ordinals set in
        ''' GetOrdinal, and the read-only properties fetch values from the current row by those
        ''' positions.
        ''' </summary>
        Private Class DigitalPostReceiverSystem_Load
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _ReceiverId As Integer
            Private _Name As Integer
            Private _APIKey As Integer
            Private _MailListId As Integer
            Private _CVR As Integer
            Private _Permissions As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column names must match what both the LoadAll and LoadById procedures return,
            ''' including "ReceiverSystemId" for ReceiverId and "Permissions", which FillProperties
            ''' reformats.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
                _APIKey = GartaNiaDB.SQLDataReader.GetOrdinal("APIKey")
                _ReceiverId = GartaNiaDB.SQLDataReader.GetOrdinal("ReceiverSystemId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _MailListId = GartaNiaDB.SQLDataReader.GetOrdinal("MailListId")
                _Permissions = GartaNiaDB.SQLDataReader.GetOrdinal("Permissions")
            End Sub
            Public ReadOnly Property id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property ReceiverId() As String
                Get
                    Return GartaNiaDB.GetString(_ReceiverId)
                End Get
            End Property
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property CVR() As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property
            Public ReadOnly Property Permissions() As String
                Get
                    Return GartaNiaDB.GetString(_Permissions)
                End Get
            End Property
            Public ReadOnly Property APIKey() As String
                Get
                    Return GartaNiaDB.GetString(_APIKey)
                End Get
            End Property
            Public ReadOnly Property MailListId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MailListId)
                End Get
            End Property
        End Class

    End Class

End Namespace
