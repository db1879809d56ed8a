' Reads and writes notification reminder records through SQL Server stored procedures and turns
' the result rows into Notification.NotificationReminder objects. The three load methods share one
' path. A private _DR helper opens a connection and returns a reader that owns it. A nested
' wrapper class resolves column positions and exposes typed values. A FillProperties overload
' copies those values onto a new object, and the load method closes the wrapper in a Finally. Each
' write operation opens its own connection, runs one procedure and closes it, so no connection or
' state is shared between calls.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed reminder provider in which each override maps to exactly one stored
    ''' procedure. Any filtering, scheduling or id handling beyond the parameters sent here happens
    ''' inside those procedures.
    ''' </summary>
    Public Class NotificationReminder
        Inherits GartaNia.Fundamentals.Model.Providers.NotificationReminder

        ''' <summary>
        ''' The provider given here is stored by the base class; DatabaseProvider reads it back for
        ''' the connection string.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the inherited Provider as the database Provider type. Every method uses its
        ''' ConnectionString to open a fresh SqlConnection.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Returns each reminder row the procedure yields for notificationId, in reader order. An
        ''' id with no reminders gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByNotificationId(ByVal notificationId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminder)
            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminder)
            ' Declared outside the Try so the Finally can see it. If the helper throws before the
            ' assignment, dr stays Nothing and the check below skips Close.
            Dim dr As NotificationReminderSelectByNotificationId
            Try
                ' The helper's reader was opened with CommandBehavior.CloseConnection, so the
                ' wrapper built on it carries the connection's lifetime with it.
                dr = New NotificationReminderSelectByNotificationId(NotificationReminderSelectByNotificationId_DR(notificationId))
                While dr.Read
                    Dim notificationReminder As New GartaNia.Fundamentals.Model.Notification.NotificationReminder(DatabaseProvider)
                    FillProperties(notificationReminder, dr)
                    ObjectList.Add(notificationReminder)
                End While
            Finally
                ' Running Close in the Finally also covers an exception thrown partway through the
                ' loop. In that case the list built so far is not returned.
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Sends only the reminder id and reads nothing back. How the next reminder is worked out
        ''' is left entirely to NotificationReminder_SetNextReminder.
        ''' </summary>
        Public Overrides Sub SetNextReminder(ByVal reminderId As Integer)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_SetNextReminder", Conn)
            Try
                Comm.Parameters.Add("@reminderId", Data.SqlDbType.Int).Value = reminderId
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                ' The Finally closes the connection whether Open or ExecuteNonQuery fails. Close
                ' on a SqlConnection that never opened does nothing.
                Conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Changes only the active flag of one reminder. Active is sent as a SQL bit, so True
        ''' becomes 1 and False becomes 0.
        ''' </summary>
        Public Overrides Sub ChangeActive(ByVal reminderId As Integer, ByVal Active As Boolean)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_ChangeActive", Conn)
            Try
                Comm.Parameters.Add("@ReminderId", Data.SqlDbType.Int).Value = reminderId
                Comm.Parameters.Add("@Active", Data.SqlDbType.Bit).Value = Active
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Has no filter of its own. Which reminders come back is decided inside
        ''' NotificationReminder_SelectToRemind, and this method only turns the rows into objects
        ''' with the same read, fill and close sequence as LoadByNotificationId.
        ''' </summary>
        Public Overrides Function LoadToRemind() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminder)
            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminder)
            Dim dr As NotificationReminderSelectToRemind
            Try
                dr = New NotificationReminderSelectToRemind(NotificationReminderSelectToRemind_DR())
                While dr.Read
                    Dim notificationReminder As New GartaNia.Fundamentals.Model.Notification.NotificationReminder(DatabaseProvider)
                    FillProperties(notificationReminder, dr)
                    ObjectList.Add(notificationReminder)
                End While
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Reads at most the first row and ignores any further rows. If the procedure returns no
        ''' row, ObjectData is never assigned and the function returns Nothing, so callers must
        ''' check for Nothing.
        ''' </summary>
        Public Overrides Function LoadById(ByVal reminderId As Integer) As GartaNia.Fundamentals.Model.Notification.NotificationReminder
            Dim ObjectData As GartaNia.Fundamentals.Model.Notification.NotificationReminder
            Dim dr As NotificationReminderLoadById

            Try
                dr = New NotificationReminderLoadById(NotificationReminderLoadById_DR(reminderId))
                If dr.Read Then
                    ObjectData = New GartaNia.Fundamentals.Model.Notification.NotificationReminder(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                End If
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try

            LoadById = ObjectData
        End Function

        ''' <summary>
        ''' The three overloads have identical bodies because each wrapper is a separate nested
        ''' type. The compiler picks the overload from dr's declared type, so a new wrapper needs
        ''' its own overload, and a new column must be mapped in all three.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.NotificationReminder, ByVal dr As NotificationReminderSelectByNotificationId)
            ObjectData.ReminderId = dr.ReminderId
            ObjectData.NotificationId = dr.NotificationId
            ObjectData.Active = dr.Active
            ObjectData.UserId = dr.UserId
            ObjectData.NextReminder = dr.NextReminder
            ObjectData.NextReminderType = dr.NextReminderType
            ObjectData.RemindOnceMore = dr.RemindOnceMore
        End Sub

        ''' <summary>
        ''' Same mapping, for the single-row wrapper used by LoadById.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.NotificationReminder, ByVal dr As NotificationReminderLoadById)
            ObjectData.ReminderId = dr.ReminderId
            ObjectData.NotificationId = dr.NotificationId
            ObjectData.Active = dr.Active
            ObjectData.UserId = dr.UserId
            ObjectData.NextReminder = dr.NextReminder
            ObjectData.NextReminderType = dr.NextReminderType
            ObjectData.RemindOnceMore = dr.RemindOnceMore
        End Sub

        ''' <summary>
        ''' Same mapping, for the wrapper used by LoadToRemind.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.NotificationReminder, ByVal dr As NotificationReminderSelectToRemind)
            ObjectData.ReminderId = dr.ReminderId
            ObjectData.NotificationId = dr.NotificationId
            ObjectData.Active = dr.Active
            ObjectData.UserId = dr.UserId
            ObjectData.NextReminder = dr.NextReminder
            ObjectData.NextReminderType = dr.NextReminderType
            ObjectData.RemindOnceMore = dr.RemindOnceMore
        End Sub

        ''' <summary>
        ''' Sends every field, ReminderId included, to NotificationReminder_Save and returns that
        ''' procedure's RETURN value. Whether a given ReminderId inserts or updates is decided in
        ''' the procedure.
        ''' </summary>
        Public Overrides Function Save(ByVal notificationReminder As GartaNia.Fundamentals.Model.Notification.NotificationReminder) As Integer
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_Save", Conn)
            Try
                Comm.Parameters.Add("@ReminderId", Data.SqlDbType.Int).Value = notificationReminder.ReminderId
                Comm.Parameters.Add("@NotificationId", Data.SqlDbType.Int).Value = notificationReminder.NotificationId
                Comm.Parameters.Add("@Active", Data.SqlDbType.Bit).Value = notificationReminder.Active
                Comm.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = notificationReminder.UserId
                ' NextReminder and RemindOnceMore are both sent as SQL datetime, whose range
                ' starts in 1753. A DateTime left at its default of year 1 is rejected when the
                ' command executes.
                Comm.Parameters.Add("@NextReminder", Data.SqlDbType.DateTime).Value = notificationReminder.NextReminder
                Comm.Parameters.Add("@NextReminderType", Data.SqlDbType.Int).Value = notificationReminder.NextReminderType
                Comm.Parameters.Add("@RemindOnceMore", Data.SqlDbType.DateTime).Value = notificationReminder.RemindOnceMore

                ' A ReturnValue parameter receives the procedure's RETURN value. It is filled in
                ' only after ExecuteNonQuery has run.
                Comm.Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
                ' Value is an Object holding the integer and is converted to the Integer result on
                ' return. The Finally still closes the connection after the value has been read.
                Return Comm.Parameters("@ReturnId").Value
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Removes one reminder by id. Nothing is read back, so deleting an id that does not exist
        ''' is not reported here.
        ''' </summary>
        Public Overrides Sub Delete(ByVal reminderId As Integer)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_Delete", Conn)
            Try
                Comm.Parameters.Add("@reminderId", Data.SqlDbType.Int).Value = reminderId
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Opens the connection before ExecuteReader and passes it to the reader through
        ''' CommandBehavior.CloseConnection, so closing the reader later also closes the connection.
        ''' After a successful return, the caller owns the connection through the reader.
        ''' </summary>
        Private Function NotificationReminderSelectToRemind_DR() As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_SelectToRemind", Conn)
            Comm.CommandType = Data.CommandType.StoredProcedure
            Conn.Open()
            Try
                Return Comm.ExecuteReader(Data.CommandBehavior.CloseConnection)
            Catch
                Conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same ownership pattern as NotificationReminderSelectToRemind_DR, with the reminder id
        ''' passed as an int parameter.
        ''' </summary>
        Private Function NotificationReminderLoadById_DR(ByVal reminderId As Integer) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_SelectById", Conn)
            Comm.Parameters.Add("@ReminderId", Data.SqlDbType.Int).Value = reminderId
            Comm.CommandType = Data.CommandType.StoredProcedure
            Conn.Open()
            Try
                Return Comm.ExecuteReader(Data.CommandBehavior.CloseConnection)
            Catch
                Conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same ownership pattern, filtered by the notification id.
        ''' </summary>
        Private Function NotificationReminderSelectByNotificationId_DR(ByVal notificationId As Integer) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminder_SelectByNotificationId", Conn)
            Comm.Parameters.Add("@notificationId", Data.SqlDbType.Int).Value = notificationId
            Comm.CommandType = Data.CommandType.StoredProcedure
            Conn.Open()
            Try
                Return Comm.ExecuteReader(Data.CommandBehavior.CloseConnection)
            Catch
                Conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over the rows of NotificationReminder_SelectToRemind. The Integer fields hold
        ''' column ordinals, not values. GetOrdinal resolves each name to its position, and each
        ''' property passes that position to a GartaNiaDB getter. A change in column order is
        ''' therefore harmless, but a missing or renamed column makes GetOrdinal throw.
        ''' </summary>
        Private Class NotificationReminderSelectToRemind
            Inherits Provider.StoredProcedureWrapperBase


            Private _ReminderId As Integer
            Private _NotificationId As Integer
            Private _Active As Integer
            Private _UserId As Integer
            Private _NextReminder As Integer
            Private _NextReminderType As Integer
            Private _RemindOnceMore As Integer


            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The seven names must match the procedure's result column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ReminderId = GartaNiaDB.SQLDataReader.GetOrdinal("ReminderId")
                _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _NextReminder = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminder")
                _NextReminderType = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminderType")
                _RemindOnceMore = GartaNiaDB.SQLDataReader.GetOrdinal("RemindOnceMore")
            End Sub

            Public ReadOnly Property ReminderId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_ReminderId)
                End Get
            End Property

            Public ReadOnly Property NotificationId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NotificationId)
                End Get
            End Property

            Public ReadOnly Property Active As System.Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property UserId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property NextReminder As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_NextReminder)
                End Get
            End Property

            Public ReadOnly Property NextReminderType As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NextReminderType)
                End Get
            End Property

            Public ReadOnly Property RemindOnceMore As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_RemindOnceMore)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same structure as NotificationReminderSelectToRemind, bound to the result of
        ''' NotificationReminder_SelectById.
        ''' </summary>
        Private Class NotificationReminderLoadById
            Inherits Provider.StoredProcedureWrapperBase


            Private _ReminderId As Integer
            Private _NotificationId As Integer
            Private _Active As Integer
            Private _UserId As Integer
            Private _NextReminder As Integer
            Private _NextReminderType As Integer
            Private _RemindOnceMore As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ReminderId = GartaNiaDB.SQLDataReader.GetOrdinal("ReminderId")
                _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _NextReminder = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminder")
                _NextReminderType = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminderType")
                _RemindOnceMore = GartaNiaDB.SQLDataReader.GetOrdinal("RemindOnceMore")
            End Sub

            Public ReadOnly Property ReminderId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_ReminderId)
                End Get
            End Property

            Public ReadOnly Property NotificationId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NotificationId)
                End Get
            End Property

            Public ReadOnly Property Active As System.Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property UserId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property NextReminder As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_NextReminder)
                End Get
            End Property

            Public ReadOnly Property NextReminderType As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NextReminderType)
                End Get
            End Property

            Public ReadOnly Property RemindOnceMore As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_RemindOnceMore)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same structure again, bound to the result of
        ''' NotificationReminder_SelectByNotificationId.
        ''' </summary>
        Private Class NotificationReminderSelectByNotificationId
            Inherits Provider.StoredProcedureWrapperBase

            Private _ReminderId As Integer
            Private _NotificationId As Integer
            Private _Active As Integer
            Private _UserId As Integer
            Private _NextReminder As Integer
            Private _NextReminderType As Integer
            Private _RemindOnceMore As Integer


            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ReminderId = GartaNiaDB.SQLDataReader.GetOrdinal("ReminderId")
                _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
                _Active = GartaNiaDB.SQLDataReader.GetOrdinal("Active")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _NextReminder = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminder")
                _NextReminderType = GartaNiaDB.SQLDataReader.GetOrdinal("NextReminderType")
                _RemindOnceMore = GartaNiaDB.SQLDataReader.GetOrdinal("RemindOnceMore")
            End Sub

            Public ReadOnly Property ReminderId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_ReminderId)
                End Get
            End Property

            Public ReadOnly Property NotificationId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NotificationId)
                End Get
            End Property

            Public ReadOnly Property Active As System.Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Active)
                End Get
            End Property

            Public ReadOnly Property UserId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property NextReminder As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_NextReminder)
                End Get
            End Property

            Public ReadOnly Property NextReminderType As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NextReminderType)
                End Get
            End Property

            Public ReadOnly Property RemindOnceMore As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_RemindOnceMore)
                End Get
            End Property

        End Class

    End Class

End Namespace
