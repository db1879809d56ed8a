' Reads and writes notification type records through SQL Server stored procedures and maps their
' rows onto GeneralNotificationType model objects. LoadById and LoadAll each get a reader from a
' private function ending in _DR and wrap it in a typed private class. Each row is then copied
' through the FillProperties overload that matches that wrapper type. CheckName, InUse, Save and
' Delete open a connection per call, close it in a Finally block, and read the procedure's return
' value where one is declared. InUse is a separate call that Delete does not make.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Notification


Namespace Model.Providers.Database

    ''' <summary>
    ''' Database implementation of the abstract type provider. Every method builds its own
    ''' connection from the provider's connection string, and none is kept between calls.
    ''' </summary>
    Public Class GeneralNotificationType
        Inherits Providers.GeneralNotificationType

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Gives the inherited Provider a local name. It supplies the connection string and is
        ''' handed to every model object the loaders create.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no row matches and maps only the first row when several come back.
        ''' Closing checkData in the Finally is what releases the connection, since its reader was
        ''' opened with CloseConnection.
        ''' </summary>
        Public Overrides Function LoadById(GeneralNotificationTypeId As Integer) As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType
            Dim checkData As GeneralNotificationTypeLoadById = Nothing
            Dim oObject As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType = Nothing

            Try
                checkData = New GeneralNotificationTypeLoadById(GeneralNotificationTypeLoadById_DR(GeneralNotificationTypeId))

                If checkData.Read Then

                    oObject = New GartaNia.Fundamentals.Model.Notification.GeneralNotificationType(DatabaseProvider)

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
        ''' Copies id and name from the single-row wrapper's current row. Call it only after Read
        ''' has returned True.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType, dr As GeneralNotificationTypeLoadById)
            With ObjectData
                .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
                .Name = dr.Name
            End With
        End Sub
        ''' <summary>
        ''' Same mapping as the overload above; overload resolution selects this one when it is
        ''' given the LoadAll wrapper.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType, dr As GeneralNotificationTypeLoadAll)
            With ObjectData
                .GeneralNotificationTypeId = dr.GeneralNotificationTypeId
                .Name = dr.Name
            End With
        End Sub
        ''' <summary>
        ''' Creates a new model object for each row, so the list entries never share an instance.
        ''' With no rows the result is an empty list, not Nothing. For example, three rows give a
        ''' list of three objects in reader order.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.GeneralNotificationType)
            Dim classList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.GeneralNotificationType)
            Dim checkData As GeneralNotificationTypeLoadAll = Nothing
            Dim oObject As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType = Nothing

            Try
                ' GeneralNotificationTypeLoadAll_DR is called here even without parentheses,
                ' because Visual Basic allows them to be omitted for a parameterless function.
                checkData = New GeneralNotificationTypeLoadAll(GeneralNotificationTypeLoadAll_DR)

                ' The reader's connection stays open for the whole loop and is released only by
                ' the Close in the Finally below.
                While checkData.Read

                    oObject = New GartaNia.Fundamentals.Model.Notification.GeneralNotificationType(DatabaseProvider)

                    FillProperties(oObject, checkData)
                    classList.Add(oObject)

                End While

            Finally

                If checkData IsNot Nothing Then
                    checkData.Close()
                End If

            End Try

            Return classList
        End Function

        ''' <summary>
        ''' Opens the connection and ties it to the returned reader through CloseConnection. The
        ''' caller must close the reader, or its wrapper, to release the connection.
        ''' </summary>
        Private Function GeneralNotificationTypeLoadById_DR(Id As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_SelectById", connection)
            command.Parameters.Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = Id
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Same pattern as the single-row reader but without parameters. The connection lives until
        ''' the reader is closed.
        ''' </summary>
        Private Function GeneralNotificationTypeLoadAll_DR() As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_SelectAll", connection)
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Public Overrides Function CheckName(GeneralNotificationTypeId As Integer, name As String) As Boolean
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_CheckName", connection)
            command.Parameters.Add("@id", SqlDbType.Int).Value = GeneralNotificationTypeId
            command.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure

            Try
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' Return-value parameters are populated when ExecuteNonQuery finishes, so this value
            ' is still readable after the connection is closed.
            Dim returnValue As Boolean = command.Parameters("@ReturnId").Value

            connection.Dispose()

            Return returnValue
        End Function

        ''' <summary>
        ''' Unlike the link provider, no InUse check precedes the delete. Callers that need that
        ''' guard must call InUse themselves first.
        ''' </summary>
        Public Overrides Sub Delete(GeneralNotificationTypeId As Integer)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_Delete", connection)

            Try
                command.Parameters.Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = GeneralNotificationTypeId
                command.CommandType = CommandType.StoredProcedure

                connection.Open()
                command.ExecuteNonQuery()

            Finally
                connection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Runs the in-use procedure and reads its return value after the Finally has closed the
        ''' connection. CType turns 0 into False and any nonzero count or flag, such as 2, into
        ''' True.
        ''' </summary>
        Public Overrides Function InUse(GeneralNotificationTypeId As Integer) As Boolean
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_InUse", connection)

            Try
                command.Parameters.Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = GeneralNotificationTypeId
                command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure

                connection.Open()
                command.ExecuteNonQuery()

            Finally
                connection.Close()
            End Try

            Return CType(command.Parameters("@ReturnId").Value, Boolean)
        End Function

        ''' <summary>
        ''' Sends the current id along with the name and returns the procedure's integer result to
        ''' the caller. Because Return sits inside Try, the value is read before the Finally closes
        ''' the connection.
        ''' </summary>
        Public Overrides Function Save(GeneralNotificationType As GartaNia.Fundamentals.Model.Notification.GeneralNotificationType) As Integer
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("GeneralNotificationType_Save", connection)

            Try
                command.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = GeneralNotificationType.Name
                command.Parameters.Add("@GeneralNotificationTypeId", SqlDbType.Int).Value = GeneralNotificationType.GeneralNotificationTypeId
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
        ''' Typed view over the SelectById reader. Its Integer fields hold column ordinals rather
        ''' than values, including _Name, which backs a String property.
        ''' </summary>
        Private Class GeneralNotificationTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _GeneralNotificationTypeId As Integer
            Private _Name As Integer


            ''' <summary>
            ''' Looks up each column's position by name once so the properties can read by ordinal.
            ''' A renamed result column makes this lookup fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            Public ReadOnly Property GeneralNotificationTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Same column layout as the single-row wrapper but bound to the SelectAll reader. Having a
        ''' distinct type is why LoadAll maps through its own FillProperties overload.
        ''' </summary>
        Private Class GeneralNotificationTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _GeneralNotificationTypeId As Integer
            Private _Name As Integer


            ''' <summary>
            ''' Caches the ordinals of the two columns that the list loader reads on every row of
            ''' the loop.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _GeneralNotificationTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("GeneralNotificationTypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            End Sub
            Public ReadOnly Property GeneralNotificationTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_GeneralNotificationTypeId)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
        End Class

    End Class
End Namespace
