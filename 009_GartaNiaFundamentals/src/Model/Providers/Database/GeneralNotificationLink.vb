' Reads and writes notification link records through SQL Server stored procedures and maps their
' rows onto GeneralNotificationLink model objects. LoadById gets a reader from
' GeneralNotificationLinkLoadById_DR and wraps it in the private GeneralNotificationLinkLoadById
' class. FillProperties then copies the first row's columns onto a new model object. CheckName,
' Save and Delete each open their own connection per call and close it in a Finally block.
' CheckName and Save read the procedure's return value once execution finishes. Delete asks InUse
' first and throws ObjectIsUsed when it reports True.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Notification


Namespace Model.Providers.Database

    ''' <summary>
    ''' Database implementation of the abstract link provider. Each call builds a fresh
    ''' SqlConnection from the provider's connection string, so no connection is held between calls.
    ''' </summary>
    Public Class GeneralNotificationLink
        Inherits Providers.GeneralNotificationLink

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Gives the inherited Provider a local name. It supplies ConnectionString to every query
        ''' and is passed to each model object that LoadById creates.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, and maps only the first row when it
        ''' yields several. The Finally closes the wrapper even if reading or mapping throws, which
        ''' matters because the reader holds the open connection.
        ''' </summary>
        Public Overrides Function LoadById(GeneralNotificationLinkId As Integer) As GartaNia.Fundamentals.Model.Notification.GeneralNotificationLink
            Dim checkData As GeneralNotificationLinkLoadById = Nothing
            Dim oObject As GartaNia.Fundamentals.Model.Notification.GeneralNotificationLink = Nothing

            Try
                ' The reader owns its connection through CloseConnection, so the connection stays
                ' open until checkData is closed in the Finally below.
                checkData = New GeneralNotificationLinkLoadById(GeneralNotificationLinkLoadById_DR(GeneralNotificationLinkId))

                If checkData.Read Then

                    oObject = New GartaNia.Fundamentals.Model.Notification.GeneralNotificationLink(DatabaseProvider)
                    FillProperties(oObject, checkData)

                End If

            Finally

                If checkData IsNot Nothing Then
                    checkData.Close()
                End If

            End Try

            Return oObject
        End Function

        ''' <summary>
        ''' Copies the four column values from the wrapper's current row onto the model object. Call
        ''' it only after Read has returned True.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Notification.GeneralNotificationLink, dr As GeneralNotificationLinkLoadById)
            With ObjectData
                .GeneralNotificationLinkId = dr.GeneralNotificationLinkId
                .Name = dr.Name
                .NotificationId = dr.NotificationId
                .Link = dr.Link
            End With
        End Sub

        ''' <summary>
        ''' Opens the connection before executing so the reader can stream rows. Ownership of the
        ''' connection passes to the reader through CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function GeneralNotificationLinkLoadById_DR(Id As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationLink_SelectById", connection)
            command.Parameters.Add("@GeneralNotificationLinkId", SqlDbType.Int).Value = Id
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Passes the id, notification id and name to the procedure and converts its integer return
        ''' value to Boolean. For example, 0 gives False and 1 or any other nonzero value gives
        ''' True.
        ''' </summary>
        Public Overrides Function CheckName(GeneralNotificationLinkId As Integer, name As String, notificationId As Integer) As Boolean
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationLink_CheckName", connection)
            command.Parameters.Add("@GeneralNotificationLinkId", SqlDbType.Int).Value = GeneralNotificationLinkId
            command.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationId
            command.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure

            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' Return-value parameters are filled once ExecuteNonQuery completes, so reading this
            ' one after the connection has closed is valid.
            Dim returnValue As Boolean = command.Parameters("@ReturnId").Value

            connection.Dispose()

            Return returnValue
        End Function

        Public Overrides Sub Delete(GeneralNotificationLinkId As Integer)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationLink_Delete", connection)

            Try

                ' The in-use check runs before any parameter is set or the connection is opened. A
                ' blocked delete therefore throws ObjectIsUsed without opening this connection,
                ' and the Finally's Close on an unopened connection does nothing harmful.
                If InUse(GeneralNotificationLinkId) Then Throw New Exceptions.ObjectIsUsed

                command.Parameters.Add("@GeneralNotificationLinkId", SqlDbType.Int).Value = GeneralNotificationLinkId
                command.CommandType = CommandType.StoredProcedure

                connection.Open()
                command.ExecuteNonQuery()

            Finally
                connection.Close()
            End Try

        End Sub

        Public Overrides Function InUse(GeneralNotificationLinkId As Integer) As Boolean

        End Function

        ''' <summary>
        ''' Sends the object's current id together with its fields and hands the procedure's integer
        ''' return value back to the caller. Because Return sits inside Try, the value is read
        ''' before the Finally closes the connection.
        ''' </summary>
        Public Overrides Function Save(GeneralNotificationLink As GartaNia.Fundamentals.Model.Notification.GeneralNotificationLink) As Integer
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationLink_Save", connection)

            Try
                command.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = GeneralNotificationLink.Name
                command.Parameters.Add("@NotificationId", SqlDbType.Int).Value = GeneralNotificationLink.NotificationId
                command.Parameters.Add("@GeneralNotificationLinkId", SqlDbType.Int).Value = GeneralNotificationLink.GeneralNotificationLinkId
                command.Parameters.Add("@Link", SqlDbType.Text).Value = GeneralNotificationLink.Link
                command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure

                connection.Open()
                command.ExecuteNonQuery()

                Return CType(command.Parameters("@ReturnId").Value, Integer)
            Finally
                connection.Close()
            End Try
        End Function

        ''' <summary>
        ''' Typed view over the SelectById reader. Its Integer fields hold column ordinals, not
        ''' column values; that includes _Name and _Link, which back String properties.
        ''' </summary>
        Private Class GeneralNotificationLinkLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _GeneralNotificationLinkId As Integer
            Private _Name As Integer
            Private _NotificationId As Integer
            Private _Link As Integer

            ''' <summary>
            ''' Resolves each column's position by name once so the properties below can read by
            ''' ordinal. Renaming a column in the procedure's result set makes this lookup fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _GeneralNotificationLinkId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationLinkId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
            End Sub

            Public ReadOnly Property GeneralNotificationLinkId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_GeneralNotificationLinkId)
                End Get
            End Property

            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property NotificationId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NotificationId)
                End Get
            End Property

        End Class
    End Class
End Namespace
