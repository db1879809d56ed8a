' Stores, purges and loads webhook events in SQL Server through stored procedures, for the
' provider-neutral WebHookEvent base it overrides. Save always sends an event's core fields and
' adds its run details only for an event that already has an id; it returns the procedure's RETURN
' value. Each of the two loaders gets a reader from a private helper that gives the connection to
' the reader and wraps it in a nested class that resolves columns by name. It then fills one model
' object per row through a FillProperties overload chosen by the wrapper type. LoadAllByWebHookId
' also reports a count through an output parameter that can only be read once its reader is
' closed.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.WebHook
Namespace Model.Providers.Database.WebHook
Public Class WebHookEvent
  Inherits Providers.WebHook.WebHookEvent

  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the inherited provider to the database provider to reach its connection string;
  ''' DirectCast throws InvalidCastException for any other provider type.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider As Provider
    Get
      Return DirectCast(Provider, Provider)
    End Get
  End Property

#Region " Save "

  ''' <summary>
  ''' Returns the procedure's RETURN value as the id; unlike the IP address Save, it does not copy
  ''' that id back onto the event passed in.
  ''' </summary>
  Public Overrides Function Save(webhookEvent As GartaNia.Fundamentals.Model.WebHook.WebHookEvent) As Integer
    Dim returnId As Integer = 0
    Using cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebHookEvent_Save", cn)
      cm.CommandType = CommandType.StoredProcedure
      Try
        With webhookEvent
          cm.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
          cm.Parameters.Add("@WebHookId", SqlDbType.Int).Value = .WebHookId
          cm.Parameters.Add("@JsonBody", SqlDbType.NVarChar).Value = .JsonBody
          cm.Parameters.Add("@Status", SqlDbType.Int).Value = .Status
          ' The model's ObjectId is sent as @RecordId, the same column the loaders read back into
          ' ObjectId.
          cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = .ObjectId
          cm.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
          ' Events with Id 0 or below are sent with just the six core fields; run details are
          ' added only when updating an existing event.
          If webhookEvent.Id > 0 Then
            ' A start date is added only when it has a value other than Nothing, which for Date
            ' means Date.MinValue; otherwise the parameter is left out of the call altogether
            ' rather than sent as NULL.
            If .StartDate.HasValue Then
              If .StartDate.Value <> Nothing Then
                cm.Parameters.Add("@Started", SqlDbType.DateTime).Value = .StartDate
              End If
            End If
            ' The end date follows the same two checks as the start date.
            If .EndDate.HasValue Then
              If .EndDate.Value <> Nothing Then
                cm.Parameters.Add("@Ended", SqlDbType.DateTime).Value = .EndDate
              End If
            End If
            cm.Parameters.Add("@Retries", SqlDbType.Int).Value = .Retries
            cm.Parameters.Add("@NextRetry", SqlDbType.DateTime).Value = .NextRetry
            cm.Parameters.Add("@HttpResponseCode", SqlDbType.Int).Value = .HttpResponseCode
            ' The size of 3000 caps the response body sent at 3000 characters.
            cm.Parameters.Add("@HttpResponseBody", SqlDbType.NVarChar, 3000).Value = .HttpResponseBody
          End If
        End With
        cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cn.Open()
        cm.ExecuteNonQuery()
        ' Reached only when ExecuteNonQuery succeeded; on failure the exception passes to the
        ' caller and nothing is returned.
        returnId = System.Convert.ToInt32(cm.Parameters("@ReturnId").Value)
      Finally
        ' Closes on success and failure alike, and the Using block then disposes the connection.
        cn.Close()
      End Try
    End Using
    Return returnId
  End Function

#End Region

#Region " DeleteObsolete "

  ''' <summary>
  ''' Runs the purge procedure with no parameters, so which events count as obsolete is decided
  ''' entirely inside the procedure.
  ''' </summary>
  Public Overrides Sub DeleteObsolete()
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("WebHookEvent_DeleteObsolete", cn)
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Try
      cm.ExecuteNonQuery()
    Finally
      ' Close runs even when the procedure throws, so the connection is released before the
      ' exception propagates.
      cn.Close()
    End Try
  End Sub

#End Region

#Region " LoadAllByWebHookId "

  ''' <summary>
  ''' Overload for the per-webhook wrapper, which also carries Duration and ObjectNumber; call it
  ''' only while the reader stands on a row.
  ''' </summary>
  Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.WebHook.WebHookEvent,
                             ByVal dr As WebHookEventLoadAllByWebHookId)
    objectData.Id = dr.WebHookEventId
    objectData.WebHookId = dr.WebHookId
    objectData.JsonBody = dr.JsonBody
    objectData.AddDate = dr.AddDate
    objectData.StartDate = dr.StartDate
    objectData.EndDate = dr.EndDate
    objectData.Duration = dr.Duration
    objectData.Status = dr.Status
    objectData.Retries = dr.Retries
    objectData.NextRetry = dr.NextRetry
    objectData.HttpResponseCode = dr.HttpResponseCode
    objectData.HttpResponseBody = dr.HttpResponseBody
    objectData.ObjectId = dr.ObjectId
    objectData.TableId = dr.TableId
    objectData.ObjectNumber = dr.ObjectNumber
  End Sub

  Public Overrides Function LoadAllByWebHookId(webhookId As Integer,
    Optional webhookEventStartId As Integer = 0,
                                      Optional ByRef webhookEventsCount As Integer = 0) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
    Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
    Dim dr As WebHookEventLoadAllByWebHookId = Nothing
    Dim executedCommand As SqlCommand = Nothing
    Try
      ' The helper hands back the executed command so its output parameter can still be read after
      ' the reader is gone.
      dr = New WebHookEventLoadAllByWebHookId(WebHookEventLoadAllByWebHookId_DR(webhookId, executedCommand, webhookEventStartId))
      While dr.Read
        Dim objectData As New GartaNia.Fundamentals.Model.WebHook.WebHookEvent(DatabaseProvider)
        FillProperties(objectData, dr)
        returnValue.Add(objectData)
      End While
    Finally
      ' SQL Server output parameters are only filled once the reader is closed, so this Close has
      ' to come before @EventsCount is read below.
      If dr IsNot Nothing Then dr.Close()
    End Try
    If Not executedCommand Is Nothing Then
      webhookEventsCount = CInt(executedCommand.Parameters("@EventsCount").Value)
    End If
    Return returnValue
  End Function

  ''' <summary>
  ''' Opens the connection, runs the procedure and gives the connection to the reader via
  ''' CommandBehavior.CloseConnection; executedCommand is assigned only after ExecuteReader
  ''' succeeds.
  ''' </summary>
  Private Function WebHookEventLoadAllByWebHookId_DR(webhookId As Integer,
                                                     ByRef executedCommand As SqlCommand,
                                                     Optional webhookEventStartId As Integer = 0) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("WebHookEvent_LoadAllByWebhookId", cn)
    cm.CommandType = CommandType.StoredProcedure
    cm.Parameters.Add("@WebhookId", SqlDbType.Int).Value = webhookId
    cm.Parameters.Add("@EventStartId", SqlDbType.Int).Value = webhookEventStartId
    cm.Parameters.Add("@EventsCount", SqlDbType.Int).Direction = ParameterDirection.Output
    cn.Open()
    Dim returnValue As SqlDataReader
    Try
      returnValue = cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Dispose()
      Throw
    End Try
    executedCommand = cm
    Return returnValue
  End Function

  ''' <summary>
  ''' Wrapper for the per-webhook result; its fields hold column ordinals, and the properties read
  ''' the reader's current row on each access.
  ''' </summary>
  Private Class WebHookEventLoadAllByWebHookId
    Inherits Provider.StoredProcedureWrapperBase

    Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Several columns differ from the property names: Added, Started, Ended, RecordId and
    ''' Identifier feed AddDate, StartDate, EndDate, ObjectId and ObjectNumber. GetOrdinal tries a
    ''' case-sensitive match first and then a case-insensitive one, so HttpresponseBody still
    ''' resolves. It throws IndexOutOfRangeException for any missing column.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _WebHookEventId = SQLDataReader.GetOrdinal("Id")
      _WebHookId = SQLDataReader.GetOrdinal("WebHookId")
      _JsonBody = SQLDataReader.GetOrdinal("JsonBody")
      _AddDate = SQLDataReader.GetOrdinal("Added")
      _StartDate = SQLDataReader.GetOrdinal("Started")
      _EndDate = SQLDataReader.GetOrdinal("Ended")
      _Duration = SQLDataReader.GetOrdinal("Duration")
      _Status = SQLDataReader.GetOrdinal("Status")
      _Retries = SQLDataReader.GetOrdinal("Retries")
      _NextRetry = SQLDataReader.GetOrdinal("NextRetry")
      _HttpResponseCode = SQLDataReader.GetOrdinal("HttpResponseCode")
      _HttpResponseBody = SQLDataReader.GetOrdinal("HttpresponseBody")
      _ObjectId = SQLDataReader.GetOrdinal("RecordId")
      _TableId = SQLDataReader.GetOrdinal("TableId")
      _ObjectNumber = SQLDataReader.GetOrdinal("Identifier")
    End Sub

    Private _WebHookEventId As Integer
    Public ReadOnly Property WebHookEventId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebHookEventId)
      End Get
    End Property

    Private _WebHookId As Integer
    Public ReadOnly Property WebHookId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebHookId)
      End Get
    End Property

    Private _JsonBody As Integer
    Public ReadOnly Property JsonBody() As String
      Get
        Return GartaNiaDB.GetString(_JsonBody)
      End Get
    End Property

    Private _AddDate As Integer
    Public ReadOnly Property AddDate() As Date
      Get
        Return GartaNiaDB.GetDateTime(_AddDate)
      End Get
    End Property

    Private _StartDate As Integer
    Public ReadOnly Property StartDate() As Date?
      Get
        Return GartaNiaDB.GetDateTimeNullable(_StartDate)
      End Get
    End Property

    Private _EndDate As Integer
    Public ReadOnly Property EndDate() As Date?
      Get
        Return GartaNiaDB.GetDateTimeNullable(_EndDate)
      End Get
    End Property

    Private _Duration As Integer
    Public ReadOnly Property Duration() As String
      Get
        Return GartaNiaDB.GetString(_Duration)
      End Get
    End Property

    Private _Status As Integer
    ''' <summary>
    ''' CType to an enum does not check the number, so a status code the enum does not define comes
    ''' through as that raw value.
    ''' </summary>
    Public ReadOnly Property Status() As WebHookEventStatus
      Get
        Return CType(GartaNiaDB.GetInteger(_Status), WebHookEventStatus)
      End Get
    End Property

    Private _Retries As Integer
    Public ReadOnly Property Retries() As Integer
      Get
        Return GartaNiaDB.GetInteger(_Retries)
      End Get
    End Property

    Private _NextRetry As Integer
    Public ReadOnly Property NextRetry() As Date
      Get
        Return GartaNiaDB.GetDateTime(_NextRetry)
      End Get
    End Property

    Private _HttpResponseCode As Integer
    Public ReadOnly Property HttpResponseCode() As Integer
      Get
        Return GartaNiaDB.GetInteger(_HttpResponseCode)
      End Get
    End Property

    Private _HttpResponseBody As Integer
    Public ReadOnly Property HttpResponseBody() As String
      Get
        Return GartaNiaDB.GetString(_HttpResponseBody)
      End Get
    End Property

    Private _ObjectId As Integer
    Public ReadOnly Property ObjectId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_ObjectId)
      End Get
    End Property

    Private _TableId As Integer
    ''' <summary>
    ''' Same unchecked enum cast as Status, here onto TableId.
    ''' </summary>
    Public ReadOnly Property TableId() As TableId
      Get
        Return CType(GartaNiaDB.GetInteger(_TableId), TableId)
      End Get
    End Property

    Private _ObjectNumber As Integer
    Public ReadOnly Property ObjectNumber() As String
      Get
        Return GartaNiaDB.GetString(_ObjectNumber)
      End Get
    End Property

  End Class

#End Region

#Region " LoadAllPending "

  ''' <summary>
  ''' Returns one event per pending row, in the order the procedure delivers them, or an empty list
  ''' when nothing is pending.
  ''' </summary>
  Public Overrides Function LoadAllPending() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
    Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
    Dim dr As WebHookEventLoadAllPending = Nothing
    Try
      dr = New WebHookEventLoadAllPending(WebHookEventLoadAllPending_DR())
      While dr.Read
        Dim objectData As New GartaNia.Fundamentals.Model.WebHook.WebHookEvent(DatabaseProvider)
        FillProperties(objectData, dr)
        returnValue.Add(objectData)
      End While
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return returnValue
  End Function

  ''' <summary>
  ''' Same connection hand-off as the per-webhook helper, but with no output parameter, so no
  ''' command has to be returned.
  ''' </summary>
  Private Function WebHookEventLoadAllPending_DR() As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlCommand("WebHookEvent_LoadAllPending", cn)
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      ' Disposes the connection that no reader owns yet when ExecuteReader fails, then rethrows.
      cn.Dispose()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Overload for the pending wrapper: it fills WebHookUrl and StartedBy instead of Duration and
  ''' ObjectNumber, so events from the two loaders carry different fields.
  ''' </summary>
  Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.WebHook.WebHookEvent, ByVal dr As WebHookEventLoadAllPending)
    objectData.Id = dr.WebHookEventId
    objectData.WebHookId = dr.WebHookId
    objectData.JsonBody = dr.JsonBody
    objectData.AddDate = dr.AddDate
    objectData.StartDate = dr.StartDate
    objectData.EndDate = dr.EndDate
    objectData.Status = dr.Status
    objectData.Retries = dr.Retries
    objectData.NextRetry = dr.NextRetry
    objectData.HttpResponseCode = dr.HttpResponseCode
    objectData.HttpResponseBody = dr.HttpResponseBody
    objectData.ObjectId = dr.ObjectId
    objectData.WebHookUrl = dr.WebHookUrl
    objectData.TableId = dr.TableId
    objectData.StartedBy = dr.StartedBy
  End Sub

  ''' <summary>
  ''' Wrapper for the pending result, which also returns URL and StartedBy columns; its fields hold
  ''' column ordinals, as in the per-webhook wrapper.
  ''' </summary>
  Private Class WebHookEventLoadAllPending
    Inherits Provider.StoredProcedureWrapperBase

    Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' URL maps to WebHookUrl and RecordId to ObjectId; renaming a result column in the procedure
    ''' needs the matching string changed here.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _WebHookEventId = SQLDataReader.GetOrdinal("Id")
      _WebHookId = SQLDataReader.GetOrdinal("WebHookId")
      _JsonBody = SQLDataReader.GetOrdinal("JsonBody")
      _AddDate = SQLDataReader.GetOrdinal("Added")
      _StartDate = SQLDataReader.GetOrdinal("Started")
      _EndDate = SQLDataReader.GetOrdinal("Ended")
      _Status = SQLDataReader.GetOrdinal("Status")
      _Retries = SQLDataReader.GetOrdinal("Retries")
      _NextRetry = SQLDataReader.GetOrdinal("NextRetry")
      _HttpResponseCode = SQLDataReader.GetOrdinal("HttpResponseCode")
      _HttpResponseBody = SQLDataReader.GetOrdinal("HttpresponseBody")
      _ObjectId = SQLDataReader.GetOrdinal("RecordId")
      _WebHookUrl = SQLDataReader.GetOrdinal("URL")
      _TableId = SQLDataReader.GetOrdinal("TableId")
      _StartedBy = SQLDataReader.GetOrdinal("StartedBy")
    End Sub

    Private _WebHookEventId As Integer
    Public ReadOnly Property WebHookEventId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebHookEventId)
      End Get
    End Property

    Private _WebHookId As Integer
    Public ReadOnly Property WebHookId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebHookId)
      End Get
    End Property

    Private _JsonBody As Integer
    Public ReadOnly Property JsonBody() As String
      Get
        Return GartaNiaDB.GetString(_JsonBody)
      End Get
    End Property

    Private _AddDate As Integer
    Public ReadOnly Property AddDate() As Date
      Get
        Return GartaNiaDB.GetDateTime(_AddDate)
      End Get
    End Property

    Private _StartDate As Integer
    Public ReadOnly Property StartDate() As Date?
      Get
        Return GartaNiaDB.GetDateTimeNullable(_StartDate)
      End Get
    End Property

    Private _EndDate As Integer
    Public ReadOnly Property EndDate() As Date?
      Get
        Return GartaNiaDB.GetDateTimeNullable(_EndDate)
      End Get
    End Property

    Private _Status As Integer
    Public ReadOnly Property Status() As WebHookEventStatus
      Get
        Return CType(GartaNiaDB.GetInteger(_Status), WebHookEventStatus)
      End Get
    End Property

    Private _Retries As Integer
    Public ReadOnly Property Retries() As Integer
      Get
        Return GartaNiaDB.GetInteger(_Retries)
      End Get
    End Property

    Private _NextRetry As Integer
    Public ReadOnly Property NextRetry() As Date
      Get
        Return GartaNiaDB.GetDateTime(_NextRetry)
      End Get
    End Property

    Private _HttpResponseCode As Integer
    Public ReadOnly Property HttpResponseCode() As Integer
      Get
        Return GartaNiaDB.GetInteger(_HttpResponseCode)
      End Get
    End Property

    Private _HttpResponseBody As Integer
    Public ReadOnly Property HttpResponseBody() As String
      Get
        Return GartaNiaDB.GetString(_HttpResponseBody)
      End Get
    End Property

    Private _ObjectId As Integer
    Public ReadOnly Property ObjectId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_ObjectId)
      End Get
    End Property

    Private _WebHookUrl As Integer
    Public ReadOnly Property WebHookUrl() As String
      Get
        Return GartaNiaDB.GetString(_WebHookUrl)
      End Get
    End Property

    Private _TableId As Integer
    Public ReadOnly Property TableId() As TableId
      Get
        Return CType(GartaNiaDB.GetInteger(_TableId), TableId)
      End Get
    End Property

    Private _StartedBy As Integer
    Public ReadOnly Property StartedBy() As Integer
      Get
        Return GartaNiaDB.GetInteger(_StartedBy)
      End Get
    End Property

  End Class

#End Region

End Class
End Namespace
