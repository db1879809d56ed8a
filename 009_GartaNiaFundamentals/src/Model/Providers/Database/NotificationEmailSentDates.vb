' Reads and writes the record of when an email of a given type about a notification was sent to a
' user, for a given record and table, through SQL Server stored procedures. LoadLast gets a data
' reader from NotificationEmailSentDatesLoadLast_DR and wraps it in the nested
' NotificationEmailSentDatesLoadLast class, which looks up column positions by name. It then
' copies the first row into a new model object through FillProperties. Save sends the object's
' fields to a save procedure and returns that procedure's return value. Each call opens its own
' connection from the provider's connection string, so calls share no connection.
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNiaDB

Namespace Model.Providers.Database
  Public Class NotificationEmailSentDates
    Inherits Model.Providers.NotificationEmailSentDates

    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#Region "Private properties"
    ''' <summary>
    ''' Narrows the base class's Provider to the database Provider so ConnectionString is reachable;
    ''' the CType throws InvalidCastException if the base holds some other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row; if it yields several, only the first is
    ''' used and the rest are dropped when the reader closes.
    ''' </summary>
    Public Overrides Function LoadLast(ByVal userId As Integer, ByVal emailType As Model.Notification.NotificationEmailSentDates.EmailTypes, _
                                       ByVal notificationId As Integer, ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Model.Notification.NotificationEmailSentDates
      Dim emailSentDates As Model.Notification.NotificationEmailSentDates = Nothing
      Dim dr As NotificationEmailSentDatesLoadLast = Nothing
      Try
        dr = New NotificationEmailSentDatesLoadLast(NotificationEmailSentDatesLoadLast_DR(userId, emailType, notificationId, recordId, tableId))
        If dr.Read() Then
          emailSentDates = New Model.Notification.NotificationEmailSentDates(DatabaseProvider)
          FillProperties(emailSentDates, dr)
        End If
      Finally
        ' dr is still Nothing if building the reader failed, so this check keeps a
        ' NullReferenceException from hiding the real error; closing the wrapper's reader also
        ' closes the connection because the reader was opened with
        ' CommandBehavior.CloseConnection.
        If Not (dr Is Nothing) Then
          dr.Close()
        End If
      End Try
      Return emailSentDates
    End Function
#Region "Private functions"
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
#Region "Load - Save - Delete"
    Private Sub FillProperties(ByVal ObjectData As Model.Notification.NotificationEmailSentDates, ByVal dr As NotificationEmailSentDatesLoadLast)
      ' CType to the enum does not check that the value is defined: a column value of 7 becomes
      ' EmailTypes 7 even if no member has that number.
      ObjectData.EmailType = CType(dr.EmailType, Model.Notification.NotificationEmailSentDates.EmailTypes)
      ObjectData.NotificationEmailSentDatesId = dr.NotificationEmailSendDatesId
      ObjectData.SendDate = dr.SendDate
      ObjectData.UserId = dr.UserId
      ObjectData.NotificationId = dr.NotificationId
      ObjectData.RecordId = dr.RecordId
      ObjectData.TableId = CType(dr.TableId, Enums.TableId)
      ' Takes the database server's date from the same row, so the object carries the server's
      ' clock next to SendDate.
      ObjectData.CurrentServerDate = dr.ServerDate
    End Sub
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Public Overrides Function Save(ByVal notificationEmailSentDates As Model.Notification.NotificationEmailSentDates) As Integer
      ' A new connection for each save; the Finally block closes it whether Open, ExecuteNonQuery
      ' or reading the return value throws.
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationEmailSendDates_Save", sqlConnect)
      Dim returnValue As Integer
      Try
        sqlCommand.Parameters.Add("@NotificationEmailSendDatesId", SqlDbType.Int).Value = notificationEmailSentDates.NotificationEmailSentDatesId
        sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = notificationEmailSentDates.UserId
        sqlCommand.Parameters.Add("@EmailType", SqlDbType.Int).Value = notificationEmailSentDates.EmailType
        sqlCommand.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationEmailSentDates.NotificationId
        sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = notificationEmailSentDates.RecordId
        sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(notificationEmailSentDates.TableId)
        ' With ParameterDirection.ReturnValue this parameter receives the procedure's RETURN
        ' status rather than an output column.
        sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnect.Open()
        sqlCommand.ExecuteNonQuery()
        ' The return value is filled in only after ExecuteNonQuery has finished, so it is read
        ' here and not before.
        returnValue = CType(sqlCommand.Parameters("@ReturnId").Value, Integer)
      Finally
        sqlConnect.Close()
      End Try
      Return returnValue
    End Function
#End Region
#Region "Database Select functions"
    ''' <summary>
    ''' Opens the connection and hands back a live reader that the caller owns; closing that reader
    ''' also closes this connection because of CommandBehavior.CloseConnection.
    ''' </summary>
    Private Function NotificationEmailSentDatesLoadLast_DR(ByVal userId As Integer, ByVal emailType As Model.Notification.NotificationEmailSentDates.EmailTypes, _
                                                           ByVal notificationId As Integer, ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Microsoft.Data.SqlClient.SqlDataReader
      Dim sqlConnect As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("NotificationEmailSendDates_LoadLast", sqlConnect)
      sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      sqlCommand.Parameters.Add("@EmailType", SqlDbType.Int).Value = emailType
      sqlCommand.Parameters.Add("@NotificationId", SqlDbType.Int).Value = notificationId
      sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)

      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnect.Open()
      Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
    '- - - - - - - - - - - - - - - - - - - - - - - - - - 
    Private Class NotificationEmailSentDatesLoadLast
      Inherits Provider.StoredProcedureWrapperBase

      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      '- - - - - - - - - - - - - - - - - - - - - - - - - - 
      Protected Overrides Sub GetOrdinal()
        ' Looks up each column's position once by name so that the getters below read by index;
        ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the result set lacks any of
        ' these columns.
        _NotificationEmailSendDatesId = SQLDataReader.GetOrdinal("NotificationEmailSendDatesId")
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _EmailType = SQLDataReader.GetOrdinal("EmailType")
        _SendDate = SQLDataReader.GetOrdinal("SendDate")
        _NotificationId = SQLDataReader.GetOrdinal("NotificationId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _ServerDate = SQLDataReader.GetOrdinal("ServerDate")
      End Sub

      Public ReadOnly Property NotificationEmailSendDatesId As Integer
        Get
          Return GetInteger(_NotificationEmailSendDatesId)
        End Get
      End Property
      Private _NotificationEmailSendDatesId As Integer

      Public ReadOnly Property UserId As Integer
        Get
          Return GetInteger(_UserId)
        End Get
      End Property
      Private _UserId As Integer

      Public ReadOnly Property EmailType As Integer
        Get
          Return GetInteger(_EmailType)
        End Get
      End Property
      Private _EmailType As Integer

      Public ReadOnly Property SendDate As Date
        Get
          Return GetDateTime(_SendDate)
        End Get
      End Property
      ''' <summary>
      ''' Holds the column ordinal, not the date, which is why it is Integer while SendDate returns
      ''' Date; _ServerDate below works the same way.
      ''' </summary>
      Private _SendDate As Integer

      Public ReadOnly Property NotificationId As Integer
        Get
          Return GetInteger(_NotificationId)
        End Get
      End Property
      Private _NotificationId As Integer

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property
      Private _RecordId As Integer

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property
      Private _TableId As Integer

      Public ReadOnly Property ServerDate As Date
        Get
          Return GetDateTime(_ServerDate)
        End Get
      End Property
      Private _ServerDate As Integer
    End Class

#End Region
#End Region
  End Class
End Namespace
