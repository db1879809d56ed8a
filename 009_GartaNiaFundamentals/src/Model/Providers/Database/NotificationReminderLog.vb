' Stores reminder log entries and reads them all back through SQL Server stored procedures. Save
' sends one log object's fields and returns the procedure's RETURN value. LoadAll follows the same
' pattern as the reminder provider: a helper returns a reader that owns its connection, a nested
' wrapper maps columns by ordinal, FillProperties copies each row onto a new log object, and the
' Finally closes the wrapper.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class NotificationReminderLog
        Inherits GartaNia.Fundamentals.Model.Providers.NotificationReminderLog

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends every field, including NotificationReminderLogId, and returns
        ''' NotificationReminderLog_Save's RETURN value. The value is read inside the Try, before
        ''' the Finally closes the connection.
        ''' </summary>
        Public Overrides Function Save(ByVal notificationReminderLog As GartaNia.Fundamentals.Model.Notification.NotificationReminderLog) As Integer
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminderLog_Save", Conn)
            Try
                Comm.Parameters.Add("@NotificationReminderLogId", Data.SqlDbType.Int).Value = notificationReminderLog.NotificationReminderLogId
                Comm.Parameters.Add("@NotificationId", Data.SqlDbType.Int).Value = notificationReminderLog.NotificationId
                Comm.Parameters.Add("@DateTime ", Data.SqlDbType.DateTime).Value = notificationReminderLog.DateTime
                Comm.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = notificationReminderLog.UserId
                Comm.Parameters.Add("@Result", Data.SqlDbType.Int).Value = notificationReminderLog.Result
                ' Text is clipped to fit the 255-character parameter. Nothing becomes an empty
                ' string, a 300-character text keeps its first 255 characters, and a 10-character
                ' text is sent whole. Math.Min keeps the Substring length within the string, so
                ' short texts never throw.
                Comm.Parameters.Add("@Text ", Data.SqlDbType.NVarChar, 255).Value = If(notificationReminderLog.Text Is Nothing, String.Empty, notificationReminderLog.Text.Substring(0, Math.Min(notificationReminderLog.Text.Length, 255)))
                Comm.Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
                Comm.CommandType = Data.CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
                Return Comm.Parameters("@ReturnId").Value
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Returns every row of NotificationReminderLog_SelectAll as a log object, in reader order.
        ''' With no rows, the result is an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminderLog)
            Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminderLog)
            Dim dr As NotificationReminderLogLoadAll
            Try
                dr = New NotificationReminderLogLoadAll(NotificationReminderLogLoadAll_DR())
                While dr.Read
                    Dim notificationReminderLog As New GartaNia.Fundamentals.Model.Notification.NotificationReminderLog(DatabaseProvider)
                    FillProperties(notificationReminderLog, dr)
                    ObjectList.Add(notificationReminderLog)
                End While
            Finally
                ' If the helper throws, dr is still Nothing and there is nothing to close.
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Copies all six columns. A new column in the procedure needs a wrapper property and a
        ''' line here.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Notification.NotificationReminderLog, ByVal dr As NotificationReminderLogLoadAll)
            ObjectData.NotificationId = dr.NotificationId
            ObjectData.DateTime = dr.DateTime
            ObjectData.NotificationReminderLogId = dr.NotificationReminderLogId
            ObjectData.Result = dr.Result
            ObjectData.Text = dr.Text
            ObjectData.UserId = dr.UserId
        End Sub

        ''' <summary>
        ''' CommandBehavior.CloseConnection makes the reader own the opened connection. If
        ''' ExecuteReader fails, the Catch closes the connection and rethrows the original
        ''' exception.
        ''' </summary>
        Private Function NotificationReminderLogLoadAll_DR() As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("NotificationReminderLog_SelectAll", Conn)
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
        ''' The Integer fields are column ordinals resolved once by name in GetOrdinal. Each
        ''' property uses its ordinal to read the current row through GartaNiaDB's typed getters.
        ''' </summary>
        Private Class NotificationReminderLogLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _NotificationReminderLogId As Integer
            Private _NotificationId As Integer
            Private _DateTime As Integer
            Private _UserId As Integer
            Private _Result As Integer
            Private _Text As Integer
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _NotificationReminderLogId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationReminderLogId")
                _NotificationId = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationId")
                _DateTime = GartaNiaDB.SQLDataReader.GetOrdinal("DateTime")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _Result = GartaNiaDB.SQLDataReader.GetOrdinal("Result")
                _Text = GartaNiaDB.SQLDataReader.GetOrdinal("Text")
            End Sub

            Public ReadOnly Property NotificationReminderLogId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NotificationReminderLogId)
                End Get
            End Property

            Public ReadOnly Property NotificationId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_NotificationId)
                End Get
            End Property

            Public ReadOnly Property DateTime As System.DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_DateTime)
                End Get
            End Property

            Public ReadOnly Property UserId As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Public ReadOnly Property Result As System.Int32
                Get
                    Return GartaNiaDB.GetInteger(_Result)
                End Get
            End Property

            Public ReadOnly Property Text As System.String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
        End Class

    End Class

End Namespace
