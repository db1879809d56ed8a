' Maps alert operations onto SQL Server stored procedures. Writes and counts bind parameters to a
' SqlCommand, run it on a newly built connection and close that connection in Finally; ids and
' counts come back through a RETURN value or, in one case, an output parameter. The reader-based
' loaders, LoadById included, share one path: a private _DR function opens a reader with
' CommandBehavior.CloseConnection, a private wrapper class resolves column ordinals by name, and
' Create builds the model subtype from EventType before the FillProperties overload for that
' wrapper copies the columns. The class holds no fields of its own, so the connection string and
' current user id are read from the provider on each call. CompleteGroup and MarkGroupAsRead parse
' semicolon-separated id lists and hand each parsed id to the single-alert operations, while
' LoadActiveDesktop folds rows of one event type into a single grouped entry.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Database.Alert

  ''' <summary>
  ''' Provider for alerts backed by SQL Server. Each operation calls one stored procedure on a new
  ''' connection built from DatabaseProvider.ConnectionString. List loaders read rows through a
  ''' private wrapper class per procedure, and each wrapper's column names must match that
  ''' procedure's result set.
  ''' </summary>
  Public Class Alert
    Inherits GartaNia.Fundamentals.Model.Providers.Alert.Alert

    ''' <summary>
    ''' The provider is handed to the base class. Every operation below then reaches the connection
    ''' string and the current user id through DatabaseProvider, which reads the provider back from
    ''' the base rather than from a field of this class.
    ''' </summary>
    Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Evaluated on every use and not cached, so the cast repeats each time; a single operation
    ''' such as a list load calls it several times, once for the connection string, once for the
    ''' user id and once per Create call.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' Throws InvalidCastException if the base class holds a provider that is not this
        ' namespace's Provider.
        Return CType(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns the id reported by Alert_Save through its RETURN value. For booleans and ids the
    ''' model's current values are always sent. Dates and CustomData are sent only when present.
    ''' </summary>
    Public Overrides Function Save(alert As Model.Alert.Alert) As Integer

      ' The connection and command are created before the Try, so a failure here, such as an
      ' ArgumentException from a malformed connection string, reaches the caller unwrapped and
      ' never enters the Catch or the Finally.
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      ' The command text is only the procedure name. CommandType is switched to StoredProcedure
      ' further down, after every parameter has been added, and the parameters are matched to the
      ' procedure's own parameters by name, not by position.
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Save", con)

      Try
        With cmd.Parameters
          ' AlertId is sent exactly as the model holds it. How the procedure tells a new alert
          ' from an existing one is decided inside Alert_Save; whatever id it reports back through
          ' RETURN becomes the result of this function.
          .Add("@AlertId", SqlDbType.Int).Value = alert.AlertId
          .Add("@UserId", SqlDbType.Int).Value = alert.UserId
          ' Enum values travel as their integer values. Renumbering a NodeType or AlertEventType
          ' member therefore changes what is stored, and on a later load the stored number is what
          ' gets converted back and handed to Create to pick the model subtype.
          .Add("@EventNodeType", SqlDbType.Int).Value = CInt(alert.EventNodeType)
          .Add("@EventRecordId", SqlDbType.Int).Value = alert.EventRecordId
          .Add("@EventType", SqlDbType.Int).Value = CInt(alert.EventType)
          ' EventUserId goes as a plain integer with no filled check. On load, every
          ' FillProperties overload treats a value of 0 or less as no event user and skips the
          ' user lookup for it.
          .Add("@EventUserId", SqlDbType.Int).Value = alert.EventUserId
          ' Optional dates are added only when filled. An unfilled date is not sent at all, rather
          ' than sent as NULL. The procedure's declared default for that parameter then applies.
          If alert.IsOccurredDateFilled Then
            ' Occurred is passed to GetSqlDateOrDBNull directly, while Expire, ShowTime, Completed
            ' and the user-tracking dates below are read through .Value; each one is reached only
            ' after its own Is...Filled check has passed.
            .Add("@Occurred", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.Occurred)
          End If
          If alert.IsExpireDateFilled Then
            ' Expire.Value is read only inside the IsExpireDateFilled branch, so an alert without
            ' an expiry never reaches the Value member here and the parameter is simply absent
            ' from the call.
            .Add("@Expire", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.Expire.Value)
          End If
          If alert.IsShowTimeDateFilled Then
            ' ShowTime is also what Snooze changes through Alert_Snooze. A save with ShowTime
            ' filled sends the model's copy as it stands at the time of the save, not a value
            ' reloaded from the database.
            .Add("@ShowTime", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.ShowTime.Value)
          End If
          If alert.IsCompletedDateFilled Then
            ' Completed follows the same filled rule. Complete and Reactivate act through their
            ' own procedures and do not pass through this method, so they never send this
            ' parameter.
            .Add("@Completed", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.Completed.Value)
          End If
          ' Bit parameters take the Boolean directly: False is sent as 0 and True as 1. These
          ' flags are sent on every save, with no filled check like the dates have.
          .Add("@Pinned", SqlDbType.Bit).Value = alert.Pinned
          ' Sent on every save. Only the LoadById and LoadActive overloads of FillProperties copy
          ' this column, so an alert obtained from another loader and then saved sends whatever
          ' value its model holds for it.
          .Add("@IsFromConversationControl", SqlDbType.Bit).Value = alert.IsFromConversationControl
          ' ListedByUser is left out when the alert is being reactivated, so this save does not
          ' write the old listed time back. The procedure then applies its own handling for a
          ' missing parameter.
          If alert.IsListedByUserDateFilled AndAlso Not alert.ReactivateAlert Then .Add("@ListedByUser", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.ListedByUser.Value)
          If alert.IsLinkFollowedByUserDateFilled Then
            .Add("@LinkFollowedByUser", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(alert.LinkFollowedByUser.Value)
          End If
          ' Sent on every save. The desktop, mobile, active, snoozed and completed loaders do not
          ' map DeskTopAlert, so an alert loaded by one of them carries the model's value for this
          ' flag into the save.
          .Add("@DeskTopAlert", SqlDbType.Bit).Value = alert.DeskTopAlert
          ' CustomData is read only after PackXml. Whatever PackXml leaves in it is what gets
          ' sent. Moving this call below the next line would send the value from before packing.
          alert.PackXml()
          ' Empty or Nothing CustomData omits the parameter. Characters that are illegal in XML
          ' are stripped first, because an Xml-typed parameter rejects a value that is not
          ' well-formed XML.
          If Not String.IsNullOrEmpty(alert.CustomData) Then .Add("@CustomData", SqlDbType.Xml).Value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(alert.CustomData)
          ' Sent on every save as a Bit. None of the column maps in this class look up a
          ' MobileAlert column, so after a load this value is whatever the model or Create
          ' provides.
          .Add("@MobileAlert", SqlDbType.Bit).Value = alert.MobileAlert
          ' The name of a ReturnValue parameter is only a local handle. The value comes from the
          ' procedure's RETURN statement, which is always an int, and not from a result set.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        ' With StoredProcedure the name is run as a procedure call, so the named parameters,
        ' including the return-value handle, are passed to it; run as plain text, the name would
        ' execute without them.
        cmd.CommandType = CommandType.StoredProcedure
        ' Open sits inside the Try, so a connection failure is wrapped by the Catch below in the
        ' same way as a failure of the procedure itself, and the Finally still closes the
        ' connection.
        con.Open()
        ' ExecuteNonQuery is enough because the id arrives through the RETURN value and not as
        ' rows; any result set the procedure happens to emit is read past and discarded.
        cmd.ExecuteNonQuery()
        ' Read only after ExecuteNonQuery has finished. Before that the return-value parameter
        ' holds no value.
        Save = cmd.Parameters("@ReturnId").Value
      Catch ex As Exception
        ' The original exception is kept as InnerException with the same message. Callers still
        ' see a failure, and the connection is closed in Finally.
        Throw New Exception(ex.Message, ex)
      Finally
        ' SqlConnection.Close may be called on a connection that never opened or is already closed
        ' without throwing, so this line runs the same whether Open succeeded, failed or was never
        ' reached.
        If con IsNot Nothing Then
          con.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Unlike Save, failures are not wrapped here: an exception from Open or ExecuteNonQuery
    ''' reaches the caller as its own type, after the Finally has closed the connection. The alert
    ''' is identified by id alone, with no user check in this method.
    ''' </summary>
    Public Overrides Sub Delete(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Delete", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Takes no arguments and sends no user id, so nothing in this method limits the deletion to
    ''' the provider's current user; which alerts count as expired is decided entirely inside
    ''' Alert_DeleteExpiredAlerts.
    ''' </summary>
    Public Overrides Sub DeleteExpiredAlerts()
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_DeleteExpiredAlerts", con)
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Deletes alerts for every user that point at the given event record.
    ''' </summary>
    Public Overrides Sub DeleteAlertsByEvent(eventNodeType As NodeType, eventRecordId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_DeleteAlertsByEvent", con)

      With cmd.Parameters
        ' Node type and record id together identify the event. To hit an alert, the pair must
        ' match the values Save wrote as @EventNodeType and @EventRecordId, where the node type
        ' was converted to its integer the same way.
        .Add("@EventNodeType", SqlDbType.Int).Value = CInt(eventNodeType)
        .Add("@EventRecordId", SqlDbType.Int).Value = eventRecordId
      End With

      cmd.CommandType = CommandType.StoredProcedure

      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Same as DeleteAlertsByEvent, limited to one user.
    ''' </summary>
    Public Overrides Sub DeleteAlertsByEventAndUser(eventNodeType As NodeType, eventRecordId As Integer, userId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_DeleteAlertsByEventAndUser", con)

      With cmd.Parameters
        .Add("@EventNodeType", SqlDbType.Int).Value = CInt(eventNodeType)
        .Add("@EventRecordId", SqlDbType.Int).Value = eventRecordId
        ' userId comes from the argument and not from DatabaseProvider.UserId, so the call can
        ' remove alerts for a user other than the one the provider was set up for.
        .Add("@UserId", SqlDbType.Int).Value = userId
      End With

      cmd.CommandType = CommandType.StoredProcedure

      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Counts for the provider's current user. The count arrives through the procedure's RETURN
    ''' value.
    ''' </summary>
    Public Overrides Function GetNewAlertsCount() As Integer
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_GetNewAlertsCount", con)

      Try
        With cmd.Parameters
          ' The count is scoped by the provider's current user, read at the moment the command is
          ' built. GetActiveAlertsCount and GetActiveDesktopAlertsCount bind the same two
          ' parameters and differ only in the procedure they call.
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
        ' A procedure that ends without an explicit RETURN yields 0 here, the same number as a
        ' genuine count of zero, so callers see both cases alike.
        GetNewAlertsCount = cmd.Parameters("@ReturnId").Value
      Catch ex As Exception
        ' Re-thrown as a plain Exception carrying the same message. A caller that wants to react
        ' to a SqlException, for example by its error number, has to look at InnerException
        ' instead of catching SqlException directly.
        Throw New Exception(ex.Message, ex)
      Finally
        If con IsNot Nothing Then
          con.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Counts for the provider's current user through the RETURN value.
    ''' </summary>
    Public Overrides Function GetActiveAlertsCount() As Integer
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_GetActiveAlertsCount", con)

      Try
        With cmd.Parameters
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
        ' Same RETURN-value read as GetNewAlertsCount; the returned Object is converted implicitly
        ' to Integer on assignment.
        GetActiveAlertsCount = cmd.Parameters("@ReturnId").Value
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If con IsNot Nothing Then
          con.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Counts for the provider's current user through the RETURN value.
    ''' </summary>
    Public Overrides Function GetActiveDesktopAlertsCount() As Integer
      ' This count comes from its own procedure, not from LoadActiveDesktop. If both select the
      ' same rows, the grouped list can still hold fewer entries than this number, because
      ' LoadActiveDesktop folds rows of one event type into one entry.
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_GetActiveDesktopAlertsCount", con)

      Try
        With cmd.Parameters
          .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()
        GetActiveDesktopAlertsCount = cmd.Parameters("@ReturnId").Value
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If con IsNot Nothing Then
          con.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when Alert_LoadById yields no row. Only the first row is read. The concrete
    ''' model type is picked by Create from the EventType column.
    ''' </summary>
    Public Overrides Function LoadById(alertId As Integer) As GartaNia.Fundamentals.Model.Alert.Alert
      ' Both the wrapper and the raw reader are tracked so the Finally can release whichever
      ' exists. If the wrapper constructor throws after the reader opened, dr stays Nothing and
      ' the raw reader is closed instead.
      Dim dr As AlertLoadById = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        ' If Alert_LoadById fails, AlertLoadById_DR closes its own connection and rethrows, so
        ' reader is still Nothing here and the Finally has nothing to close.
        reader = AlertLoadById_DR(alertId)
        dr = New AlertLoadById(reader)
        ' Only the first row is read. When it is missing, the function's return variable is never
        ' assigned and the caller receives Nothing; MarkGroupAsRead relies on this to skip ids
        ' with no alert.
        If dr.Read Then
          ' The integer column converts to the enum without a range check, so a stored value with
          ' no matching AlertEventType member still reaches Create unchanged.
          Dim eventType As AlertEventType = (dr.EventType)
          ' Create must run before FillProperties, because the model subtype depends on the event
          ' type.
          LoadById = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          ' The overload is chosen by the wrapper's type, one FillProperties per procedure, so
          ' each overload only reads the columns that its procedure returns.
          FillProperties(LoadById, dr)
        End If
      Finally
        ' Exactly one of the two is closed: the wrapper when it was built, the raw reader only
        ' when building the wrapper failed. Because the reader was opened with CloseConnection,
        ' closing it also releases the connection.
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' A date column is copied only when IsCorrectDBDate accepts it. Otherwise the model property
    ''' keeps its default. A user id of 0 or less means no user is loaded.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadById)
      ' EventType is not assigned in this or any other FillProperties overload; the object's
      ' EventType is whatever Create gave it from the row's event type.
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId
      ' Each non-zero user id costs one extra LoadById call per row. For a list this is one user
      ' load for UserId and one for EventUserId per alert.
      If objectData.UserId > 0 Then objectData.User(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.UserId, False, False)

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      ' This is the same User.LoadById call as for the owner, so when UserId and EventUserId hold
      ' the same positive id, that user is loaded twice for the row.
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Expire) Then objectData.Expire = dr.Expire
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ShowTime) Then objectData.ShowTime = dr.ShowTime
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Completed) Then objectData.Completed = dr.Completed
      ' Boolean columns are copied unconditionally. Unlike the dates, they have no validity check,
      ' so whatever GetBoolean returns for the column ends up on the model.
      objectData.Pinned = dr.Pinned
      objectData.IsFromConversationControl = dr.IsFromConversationControl
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ListedByUser) Then objectData.ListedByUser = dr.ListedByUser
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.LinkFollowedByUser) Then objectData.LinkFollowedByUser = dr.LinkFollowedByUser
      objectData.DeskTopAlert = dr.DeskTopAlert
      ' CustomData is stored as the raw text from the column. Turning it into typed fields happens
      ' later through UnpackXml, as the LoadActive overload does for signing alerts and
      ' MarkGroupAsRead does before changing Expire.
      objectData.CustomData = dr.CustomData
    End Sub

    ''' <summary>
    ''' The caller owns the returned reader and must close it, directly or through its wrapper, for
    ''' the connection to be released; LoadById does this in its Finally block.
    ''' </summary>
    Private Function AlertLoadById_DR(alertId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadById", con)

      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With

      cmd.CommandType = CommandType.StoredProcedure
      ' Open runs outside the Try. If it fails, no reader exists and the exception passes straight
      ' to LoadById, which then finds both reader and dr still Nothing.
      con.Open()
      ' CommandBehavior.CloseConnection ties the connection to the reader. Once the reader is
      ' returned, the connection is released when the reader is closed, which the caller does in
      ' its Finally block.
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Reached only when ExecuteReader itself fails, when there is no reader to carry the
        ' connection, so it is closed here; Throw without an argument keeps the exception and its
        ' stack trace unchanged.
        con.Close()
        Throw
      End Try
    End Function


    ''' <summary>
    ''' Column map for Alert_LoadById. Ordinals are resolved once in GetOrdinal and then reused for
    ''' every row. A column name the result set lacks makes SqlDataReader.GetOrdinal throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Class AlertLoadById : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader is handed to the base class. The ordinal lookups and the GetInteger,
      ''' GetDateTime, GetBoolean and GetString reads below all go through the inherited GartaNiaDB
      ''' member.
      ''' </summary>
      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field stores a column position in the result set, not a column value, which is why
      ''' every field is Integer, including those behind the Date, Boolean and String properties.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _Expire As Integer
      Private _ShowTime As Integer
      Private _Completed As Integer
      Private _Pinned As Integer
      Private _IsFromConversationControl As Integer
      Private _ListedByUser As Integer
      Private _LinkFollowedByUser As Integer
      Private _DeskTopAlert As Integer
      Private _CustomData As Integer

      ''' <summary>
      ''' Lookups are by name, so Alert_LoadById may reorder its columns or add new ones without any
      ''' change here, but renaming a column requires changing the matching string in this method.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
        _ShowTime = GartaNiaDB.SQLDataReader.GetOrdinal("ShowTime")
        _Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
        _Pinned = GartaNiaDB.SQLDataReader.GetOrdinal("Pinned")
        _IsFromConversationControl = GartaNiaDB.SQLDataReader.GetOrdinal("IsFromConversationControl")
        _ListedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("ListedByUser")
        _LinkFollowedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("LinkFollowedByUser")
        _DeskTopAlert = GartaNiaDB.SQLDataReader.GetOrdinal("DeskTopAlert")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      ''' <summary>
      ''' Each property reads the row the wrapper is currently on through the stored ordinal, so the
      ''' value it returns changes after every successful Read.
      ''' </summary>
      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          ' Returned as Integer. The loaders convert it to AlertEventType before calling Create,
          ' and nothing in this class compares it with the enum's known members.
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      ''' <summary>
      ''' Date columns pass through GetDateTime here; FillProperties then asks IsCorrectDBDate
      ''' whether to copy the value onto the model or leave the model's default.
      ''' </summary>
      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property Expire As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Expire)
        End Get
      End Property

      Public ReadOnly Property ShowTime As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ShowTime)
        End Get
      End Property

      Public ReadOnly Property Completed As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Completed)
        End Get
      End Property

      ''' <summary>
      ''' Boolean columns go through GetBoolean and are copied to the model without any further
      ''' check.
      ''' </summary>
      Public ReadOnly Property Pinned As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Pinned)
        End Get
      End Property

      Public ReadOnly Property IsFromConversationControl As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsFromConversationControl)
        End Get
      End Property

      Public ReadOnly Property ListedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ListedByUser)
        End Get
      End Property

      Public ReadOnly Property LinkFollowedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LinkFollowedByUser)
        End Get
      End Property

      Public ReadOnly Property DeskTopAlert As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._DeskTopAlert)
        End Get
      End Property

      ''' <summary>
      ''' CustomData comes back as a String, and FillProperties stores it on the model without
      ''' parsing it.
      ''' </summary>
      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Loads the current provider user's new alerts. An empty result gives an empty list, never
    ''' Nothing.
    ''' </summary>
    Public Overrides Function LoadNew() As GartaNiaObjectList(Of Model.Alert.Alert)
      ' The list is created before the Try. If any row fails, the exception leaves the method and
      ' the caller receives no list at all rather than a partial one.
      LoadNew = New GartaNiaObjectList(Of Model.Alert.Alert)
      Dim dr As AlertLoadNew = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        reader = AlertLoadNew_DR
        dr = New AlertLoadNew(reader)
        Do While dr.Read
          Dim eventType As AlertEventType = (dr.EventType)
          ' Create picks the model subtype from the row's event type, exactly as in LoadById,
          ' before any column is copied.
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          FillProperties(objectData, dr)
          ' Entries keep the order in which Alert_LoadNew returns its rows; nothing here sorts or
          ' removes duplicates.
          LoadNew.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Same mapping as the LoadById overload, except that IsFromConversationControl is not set.
    ''' Alert_LoadNew does not return that column.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadNew)
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId
      ' The same per-row owner and event-user lookups as the LoadById overload, so a list of n
      ' rows with both ids positive costs 2n user loads on top of the list query.
      If objectData.UserId > 0 Then objectData.User(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.UserId, False, False)

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Expire) Then objectData.Expire = dr.Expire

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ShowTime) Then objectData.ShowTime = dr.ShowTime
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Completed) Then objectData.Completed = dr.Completed
      objectData.Pinned = dr.Pinned
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ListedByUser) Then objectData.ListedByUser = dr.ListedByUser
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.LinkFollowedByUser) Then objectData.LinkFollowedByUser = dr.LinkFollowedByUser
      ' DeskTopAlert is mapped here, so a new-alerts list carries the desktop flag, while the
      ' entries of LoadActiveDesktop do not have it set from the database.
      objectData.DeskTopAlert = dr.DeskTopAlert
      objectData.CustomData = dr.CustomData
    End Sub

    ''' <summary>
    ''' The same reader pattern as AlertLoadById_DR: Open outside the Try, and the connection closed
    ''' here only when ExecuteReader fails before a reader exists.
    ''' </summary>
    Private Function AlertLoadNew_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadNew", con)
      With cmd.Parameters
        ' The user id is read from the provider when the command is built, so the list belongs to
        ' the user the provider was set up for, not to a caller-supplied user.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadNew_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadNew. It has no IsFromConversationControl column.
    ''' </summary>
    Private Class AlertLoadNew : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Fifteen ordinals, one for each name looked up in GetOrdinal below.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _Expire As Integer
      Private _ShowTime As Integer
      Private _Completed As Integer
      Private _Pinned As Integer
      Private _ListedByUser As Integer
      Private _LinkFollowedByUser As Integer
      Private _DeskTopAlert As Integer
      Private _CustomData As Integer

      ''' <summary>
      ''' Adding an IsFromConversationControl lookup here would make LoadNew throw until
      ''' Alert_LoadNew also returns a column with that name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
        _ShowTime = GartaNiaDB.SQLDataReader.GetOrdinal("ShowTime")
        _Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
        _Pinned = GartaNiaDB.SQLDataReader.GetOrdinal("Pinned")
        _ListedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("ListedByUser")
        _LinkFollowedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("LinkFollowedByUser")
        _DeskTopAlert = GartaNiaDB.SQLDataReader.GetOrdinal("DeskTopAlert")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      ''' <summary>
      ''' Converted to AlertEventType by LoadNew before Create is called.
      ''' </summary>
      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property Expire As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Expire)
        End Get
      End Property

      Public ReadOnly Property ShowTime As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ShowTime)
        End Get
      End Property

      Public ReadOnly Property Completed As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Completed)
        End Get
      End Property

      Public ReadOnly Property Pinned As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Pinned)
        End Get
      End Property

      Public ReadOnly Property ListedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ListedByUser)
        End Get
      End Property

      Public ReadOnly Property LinkFollowedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LinkFollowedByUser)
        End Get
      End Property

      Public ReadOnly Property DeskTopAlert As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._DeskTopAlert)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

    End Class

    'Для всплывающего блока
    Public Overrides Function LoadActiveDesktop() As GartaNiaObjectList(Of Model.Alert.Alert)
      'При изменении процедуры Alert_LoadActiveDesktop изменить проверку ее возвращаемого значения в процедуре Alert_DeleteObsoleteAlerts
      LoadActiveDesktop = New GartaNiaObjectList(Of Model.Alert.Alert)

      ' The same wrapper-or-reader tracking as LoadById, so the Finally releases whichever of the
      ' two was created.
      Dim dr As AlertLoadActiveDesktop = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        reader = AlertLoadActiveDesktop_DR
        dr = New AlertLoadActiveDesktop(reader)
        Do While dr.Read

          Dim eventType As AlertEventType = (dr.EventType)
          ' Rows arrive in procedure order, and only the first row of each event type becomes a
          ' list entry. Later rows of that type fold into it as a count, so the popup shows one
          ' grouped entry per type.
          Dim existingAlert As Model.Alert.Alert = LoadActiveDesktop.Where(Function(o) o.EventType = eventType).FirstOrDefault

          ' The lookup compares each listed model's EventType, set by Create, with the row's
          ' converted event type; the scan is linear, but the list holds at most one entry per
          ' event type.
          If existingAlert Is Nothing Then
            Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
            FillProperties(objectData, dr)
            ' Only the first row of an event type is filled and added, so only that row pays for
            ' the owner and event-user lookups; folded rows cost no extra queries.
            LoadActiveDesktop.Add(objectData)
          Else

            ' A positive AlertId marks an entry that has not been grouped yet. On the second row
            ' of a type, the real id moves to FirstChildAlertId and AlertId becomes the negated
            ' event type. ChildItemsCount is set to 1 here so the increment below makes it 2.
            If existingAlert.AlertId > 0 Then
              ' Keeps the real id of the first row, which would otherwise be lost when AlertId is
              ' overwritten on the next line.
              existingAlert.FirstChildAlertId = existingAlert.AlertId
              ' The negated event type is never positive, so it can never equal a stored alert id.
              ' For event type 0 the marker is 0, which still fails the AlertId > 0 test on later
              ' rows of that type.
              existingAlert.AlertId = 0 - CInt(eventType)
              existingAlert.ChildItemsCount = 1
            End If
            ' Example: rows with ids 101, 102 and 103, all of event type 5. After row 101 the list
            ' holds id 101. After row 102 it holds AlertId -5, FirstChildAlertId 101 and
            ' ChildItemsCount 2. After row 103 ChildItemsCount is 3, because AlertId is no longer
            ' positive.
            existingAlert.ChildItemsCount += 1
          End If

        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function


    ''' <summary>
    ''' Fills only the columns the desktop procedure returns. Other properties keep their model
    ''' defaults. For grouped entries this data comes from the first row of the type.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadActiveDesktop)
      ' AlertId here is the row's real id. LoadActiveDesktop may overwrite it with the negated
      ' event type after FillProperties returns, once a second row of the same type arrives.
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId
      ' The owner is loaded here, as in LoadById and LoadNew, even though the result set carries
      ' only identity, event, Occurred and CustomData columns.
      If objectData.UserId > 0 Then objectData.User(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.UserId, False, False)

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      objectData.CustomData = dr.CustomData
    End Sub

    ''' <summary>
    ''' Returns the rows that LoadActiveDesktop folds by event type. A row's position only matters
    ''' for which row of a type becomes the entry that carries the type's data.
    ''' </summary>
    Private Function AlertLoadActiveDesktop_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadActiveDesktop", con)
      With cmd.Parameters
        ' Scoped to the provider's current user; MarkDesktopAlertGroupAsViewed takes its user id
        ' as an argument, so the caller must pass the same user to mark a grouped entry.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadActiveDesktop_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadActiveDesktop. Only identity, event, Occurred and CustomData
    ''' columns are present.
    ''' </summary>
    Private Class AlertLoadActiveDesktop : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Eight ordinals. The desktop FillProperties overload reads seven of them; EventType is read
      ''' by LoadActiveDesktop itself to pick the subtype and find the group.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _CustomData As Integer

      ''' <summary>
      ''' All eight names must be columns of Alert_LoadActiveDesktop. Other columns the procedure
      ''' returns are never looked up and so are ignored.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

    End Class

    'Для лисена метро аппки
    Public Overrides Function LoadActiveMobile() As GartaNiaObjectList(Of Model.Alert.Alert)
      ' Every row becomes its own entry. Unlike the desktop list, nothing is grouped by event
      ' type.
      LoadActiveMobile = New GartaNiaObjectList(Of Model.Alert.Alert)

      Dim dr As AlertLoadActiveMobile = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        reader = AlertLoadActiveMobile_DR
        dr = New AlertLoadActiveMobile(reader)
        Do While dr.Read

          ' The same enum conversion as the other loaders; no range check is made before Create.
          Dim eventType As AlertEventType = (dr.EventType)
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          FillProperties(objectData, dr)
          ' Each row is added as it arrives, so two alerts for the same event appear as two
          ' separate entries in the mobile list.
          LoadActiveMobile.Add(objectData)

        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Maps the same seven columns as the desktop overload, including the owner lookup when UserId
    ''' is positive and the event-user lookup when EventUserId is positive.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadActiveMobile)
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId
      If objectData.UserId > 0 Then objectData.User(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.UserId, False, False)

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      objectData.CustomData = dr.CustomData
    End Sub

    ''' <summary>
    ''' No user parameter is passed, so which rows come back is decided by Alert_LoadActiveMobile
    ''' alone.
    ''' </summary>
    Private Function AlertLoadActiveMobile_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadActiveMobile", con)
      cmd.CommandType = CommandType.StoredProcedure
      ' As in the other _DR functions, Open runs before the Try, and the connection is closed here
      ' only if ExecuteReader fails.
      con.Open()
      Try
        AlertLoadActiveMobile_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadActiveMobile, with the same columns as the desktop map.
    ''' </summary>
    Private Class AlertLoadActiveMobile : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The same eight ordinals as the desktop wrapper. As a separate class, it lets the columns
      ''' of Alert_LoadActiveMobile change without touching the desktop map.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _CustomData As Integer

      ''' <summary>
      ''' A column renamed in Alert_LoadActiveMobile must be renamed here as well, or every
      ''' LoadActiveMobile call fails at this lookup.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' loadSigners adds a Signer lookup for every signing alert. updateShowTime is passed straight
    ''' to Alert_LoadActive.
    ''' </summary>
    Public Overrides Function LoadActive(loadSigners As Boolean, updateShowTime As Boolean) As GartaNiaObjectList(Of Model.Alert.Alert)
      LoadActive = New GartaNiaObjectList(Of Model.Alert.Alert)

      Dim dr As AlertLoadActive = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        ' updateShowTime is passed through by name to the reader function; this loader itself only
        ' copies the ShowTime value that comes back in the rows.
        reader = AlertLoadActive_DR(updateShowTime:=updateShowTime)
        dr = New AlertLoadActive(reader)
        Do While dr.Read

          Dim eventType As AlertEventType = (dr.EventType)
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          ' Rows for which Create returns Nothing are skipped here instead of being filled.
          If objectData IsNot Nothing Then
            ' loadSigners travels into FillProperties, so the signer lookup happens row by row
            ' inside the loop while the reader is still open.
            FillProperties(objectData, dr, loadSigners:=loadSigners)
            LoadActive.Add(objectData)
          End If
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' The owning User is not loaded here, only UserId. EventUser is still loaded when EventUserId
    ''' is positive.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadActive, ByVal loadSigners As Boolean)
      ' UserId is copied but no User lookup is made, which saves one query per row compared with
      ' LoadNew; objectData.User is left as the model provides it.
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      ' EventUser is still fetched, with one User.LoadById call per row that has a positive
      ' EventUserId.
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred

      objectData.Pinned = dr.Pinned
      ' Alert_LoadActive returns IsFromConversationControl, so this loader, like LoadById, sets it
      ' from the database.
      objectData.IsFromConversationControl = dr.IsFromConversationControl
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ListedByUser) Then objectData.ListedByUser = dr.ListedByUser
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.LinkFollowedByUser) Then objectData.LinkFollowedByUser = dr.LinkFollowedByUser
      ' Copied before the signing block below, which unpacks the object only after all other
      ' columns have been set.
      objectData.CustomData = dr.CustomData

      'AlertLoadActive_DR LB
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ShowTime) Then objectData.ShowTime = dr.ShowTime
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Expire) Then objectData.Expire = dr.Expire
      'End AlertLoadActive_DR LB

      'Нужно для алертов на подписи 
      If objectData.EventType = AlertEventType.SigningNeed Then
        ' The cast requires Create to have built a SigningAlert for SigningNeed rows; any other
        ' type throws InvalidCastException. UnpackXml must run before InternalSignerId is read.
        If loadSigners Then
          CType(objectData, Model.Alert.SigningAlert).UnpackXml()
          ' Signer.LoadById runs one query per signing alert when loadSigners is True. With
          ' loadSigners False, Signer is not set and the signing alert's CustomData stays
          ' unpacked.
          objectData.Signer = Model.Signing.Signer.LoadById(Me.DatabaseProvider, CType(objectData, Model.Alert.SigningAlert).InternalSignerId)
        End If
      End If
      'End Нужно для алертов на подписи
    End Sub

    ''' <summary>
    ''' Both parameters are bound on every call; a caller wanting the rows without any ShowTime
    ''' handling passes updateShowTime as False.
    ''' </summary>
    Private Function AlertLoadActive_DR(ByVal updateShowTime As Boolean) As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadActive", con)
      With cmd.Parameters
        ' The current user comes from the provider, as in the other active-list loaders;
        ' @UpdateShowTime is then sent as a Bit.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@UpdateShowTime", SqlDbType.Bit).Value = updateShowTime
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadActive_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadActive. It includes Expire and IsFromConversationControl but not
    ''' Completed or DeskTopAlert.
    ''' </summary>
    Private Class AlertLoadActive : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Fourteen ordinals. They are declared in a different order from the LoadById map, which has
      ''' no effect because each one is filled by name in GetOrdinal.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _ShowTime As Integer
      Private _Pinned As Integer
      Private _IsFromConversationControl As Integer
      Private _ListedByUser As Integer
      Private _CustomData As Integer
      Private _LinkFollowedByUser As Integer
      Private _Expire As Integer

      ''' <summary>
      ''' Every name here must be returned by Alert_LoadActive, including Expire and
      ''' LinkFollowedByUser at the end; a missing one fails the whole LoadActive call.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _ShowTime = GartaNiaDB.SQLDataReader.GetOrdinal("ShowTime")
        _Pinned = GartaNiaDB.SQLDataReader.GetOrdinal("Pinned")
        _IsFromConversationControl = GartaNiaDB.SQLDataReader.GetOrdinal("IsFromConversationControl")
        _ListedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("ListedByUser")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
        _LinkFollowedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("LinkFollowedByUser")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property ShowTime As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ShowTime)
        End Get
      End Property

      Public ReadOnly Property Pinned As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Pinned)
        End Get
      End Property

      Public ReadOnly Property IsFromConversationControl As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._IsFromConversationControl)
        End Get
      End Property

      Public ReadOnly Property ListedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ListedByUser)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

      Public ReadOnly Property LinkFollowedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LinkFollowedByUser)
        End Get
      End Property

      Public ReadOnly Property Expire As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Expire)
        End Get
      End Property

    End Class

    Public Overrides Function LoadSnoozed() As GartaNiaObjectList(Of Model.Alert.Alert)
      ' Same loop as LoadNew against Alert_LoadSnoozed: rows become entries one to one, in the
      ' order the procedure returns them.
      LoadSnoozed = New GartaNiaObjectList(Of Model.Alert.Alert)
      Dim dr As AlertLoadSnoozed = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        reader = AlertLoadSnoozed_DR
        dr = New AlertLoadSnoozed(reader)
        Do While dr.Read
          Dim eventType As AlertEventType = (dr.EventType)
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          FillProperties(objectData, dr)
          LoadSnoozed.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Only ShowTime among the state dates is mapped. The owning User is not loaded.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadSnoozed)
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      ' ShowTime is the one state date this list carries. Snooze passes a new show time to
      ' Alert_Snooze, and this loader reports whatever ShowTime the procedure returns.
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ShowTime) Then objectData.ShowTime = dr.ShowTime
      objectData.CustomData = dr.CustomData
    End Sub

    Private Function AlertLoadSnoozed_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadSnoozed", con)
      With cmd.Parameters
        ' Scoped to the provider's current user, read when the command is built.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadSnoozed_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadSnoozed.
    ''' </summary>
    Private Class AlertLoadSnoozed : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Nine ordinals; there is no Expire, Completed, Pinned, DeskTopAlert or user-tracking date
      ''' column in this map.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _ShowTime As Integer
      Private _CustomData As Integer


      ''' <summary>
      ''' Every name here must be a column of Alert_LoadSnoozed, or the lookup throws before the
      ''' first row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _ShowTime = GartaNiaDB.SQLDataReader.GetOrdinal("ShowTime")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property ShowTime As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ShowTime)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property
    End Class

    Public Overrides Function LoadCompleted() As GartaNiaObjectList(Of Model.Alert.Alert)
      ' Builds one entry per row of Alert_LoadCompleted for the provider's current user, with no
      ' grouping by event type.
      LoadCompleted = New GartaNiaObjectList(Of Model.Alert.Alert)
      Dim dr As AlertLoadCompleted = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        reader = AlertLoadCompleted_DR
        dr = New AlertLoadCompleted(reader)
        Do While dr.Read
          Dim eventType As AlertEventType = (dr.EventType)
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          FillProperties(objectData, dr)
          LoadCompleted.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Completed is the only state date mapped besides Occurred. The owning User is not loaded.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadCompleted)
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      ' Copied only when IsCorrectDBDate accepts it, so a row whose Completed value is rejected
      ' gives an entry that keeps the model's default Completed.
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Completed) Then objectData.Completed = dr.Completed

      objectData.CustomData = dr.CustomData
    End Sub

    Private Function AlertLoadCompleted_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadCompleted", con)
      With cmd.Parameters
        ' The user id is read from the provider, not passed by the caller.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadCompleted_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadCompleted.
    ''' </summary>
    Private Class AlertLoadCompleted : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Nine ordinals, like the snoozed map but with Completed in place of ShowTime.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _Completed As Integer
      Private _CustomData As Integer

      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property Completed As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Completed)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Unlike the other list loaders, this one takes userId explicitly instead of using the
    ''' provider's current user.
    ''' </summary>
    Public Overrides Function LoadByEventAndUser(userId As Integer, eventNodeType As NodeType, eventRecordId As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      LoadByEventAndUser = New GartaNiaObjectList(Of Model.Alert.Alert)
      Dim dr As AlertLoadByEventAndUser = Nothing
      Dim reader As Microsoft.Data.SqlClient.SqlDataReader = Nothing
      Try
        ' The three arguments go to the procedure as given; nothing here checks that userId
        ' matches the provider's current user.
        reader = AlertLoadByEventAndUser_DR(userId, eventNodeType, eventRecordId)
        dr = New AlertLoadByEventAndUser(reader)
        Do While dr.Read
          Dim eventType As AlertEventType = (dr.EventType)
          Dim objectData As Model.Alert.Alert = Model.Alert.Alert.Create(DatabaseProvider, eventType)
          FillProperties(objectData, dr)
          LoadByEventAndUser.Add(objectData)
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        ElseIf reader IsNot Nothing Then
          reader.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' The owning User is not loaded, and IsFromConversationControl is not set because the
    ''' procedure does not return it.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Alert.Alert, dr As AlertLoadByEventAndUser)
      objectData.AlertId = dr.AlertId
      objectData.UserId = dr.UserId

      objectData.EventNodeType = dr.EventNodeType
      objectData.EventRecordId = dr.EventRecordId

      objectData.EventUserId = dr.EventUserId
      If objectData.EventUserId > 0 Then objectData.EventUser(False) = GartaNia.Fundamentals.Model.Users.User.LoadById(Me.Provider, objectData.EventUserId, False, False)

      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Occurred) Then objectData.Occurred = dr.Occurred
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Expire) Then objectData.Expire = dr.Expire
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ShowTime) Then objectData.ShowTime = dr.ShowTime
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.Completed) Then objectData.Completed = dr.Completed
      objectData.Pinned = dr.Pinned
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.ListedByUser) Then objectData.ListedByUser = dr.ListedByUser
      If GartaNia.Fundamentals.General.IsCorrectDBDate(dr.LinkFollowedByUser) Then objectData.LinkFollowedByUser = dr.LinkFollowedByUser
      ' DeskTopAlert is mapped here, as in LoadById and LoadNew, because Alert_LoadByEventAndUser
      ' returns it.
      objectData.DeskTopAlert = dr.DeskTopAlert
      objectData.CustomData = dr.CustomData
    End Sub

    ''' <summary>
    ''' Takes the same user, node type and record id as DeleteAlertsByEventAndUser, so a caller can
    ''' load the alerts that call would remove.
    ''' </summary>
    Private Function AlertLoadByEventAndUser_DR(ByVal userId As Integer, ByVal eventNodeType As NodeType, ByVal eventRecordId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_LoadByEventAndUser", con)
      With cmd.Parameters
        .Add("@UserId", SqlDbType.Int).Value = userId
        ' NodeType is sent as its integer value, matching how Save wrote @EventNodeType.
        .Add("@EventNodeType", SqlDbType.Int).Value = CInt(eventNodeType)
        .Add("@EventRecordId", SqlDbType.Int).Value = eventRecordId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      con.Open()
      Try
        AlertLoadByEventAndUser_DR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        con.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Column map for Alert_LoadByEventAndUser.
    ''' </summary>
    Private Class AlertLoadByEventAndUser : Inherits Provider.StoredProcedureWrapperBase

      Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Fifteen ordinals, the same set of column names as the AlertLoadNew map.
      ''' </summary>
      Private _AlertId As Integer
      Private _UserId As Integer
      Private _EventNodeType As Integer
      Private _EventRecordId As Integer
      Private _EventType As Integer
      Private _EventUserId As Integer
      Private _Occurred As Integer
      Private _Expire As Integer
      Private _ShowTime As Integer
      Private _Completed As Integer
      Private _Pinned As Integer
      Private _ListedByUser As Integer
      Private _LinkFollowedByUser As Integer
      Private _DeskTopAlert As Integer
      Private _CustomData As Integer

      Protected Overrides Sub GetOrdinal()
        _AlertId = GartaNiaDB.SQLDataReader.GetOrdinal("AlertId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EventNodeType = GartaNiaDB.SQLDataReader.GetOrdinal("EventNodeType")
        _EventRecordId = GartaNiaDB.SQLDataReader.GetOrdinal("EventRecordId")
        _EventType = GartaNiaDB.SQLDataReader.GetOrdinal("EventType")
        _EventUserId = GartaNiaDB.SQLDataReader.GetOrdinal("EventUserId")
        _Occurred = GartaNiaDB.SQLDataReader.GetOrdinal("Occurred")
        _Expire = GartaNiaDB.SQLDataReader.GetOrdinal("Expire")
        _ShowTime = GartaNiaDB.SQLDataReader.GetOrdinal("ShowTime")
        _Completed = GartaNiaDB.SQLDataReader.GetOrdinal("Completed")
        _Pinned = GartaNiaDB.SQLDataReader.GetOrdinal("Pinned")
        _ListedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("ListedByUser")
        _LinkFollowedByUser = GartaNiaDB.SQLDataReader.GetOrdinal("LinkFollowedByUser")
        _DeskTopAlert = GartaNiaDB.SQLDataReader.GetOrdinal("DeskTopAlert")
        _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
      End Sub

      Public ReadOnly Property AlertId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._AlertId)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._UserId)
        End Get
      End Property

      Public ReadOnly Property EventNodeType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventNodeType)
        End Get
      End Property

      Public ReadOnly Property EventRecordId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventRecordId)
        End Get
      End Property

      Public ReadOnly Property EventType As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventType)
        End Get
      End Property

      Public ReadOnly Property EventUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(Me._EventUserId)
        End Get
      End Property

      Public ReadOnly Property Occurred As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Occurred)
        End Get
      End Property

      Public ReadOnly Property Expire As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Expire)
        End Get
      End Property

      Public ReadOnly Property ShowTime As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ShowTime)
        End Get
      End Property

      Public ReadOnly Property Completed As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._Completed)
        End Get
      End Property

      Public ReadOnly Property Pinned As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._Pinned)
        End Get
      End Property

      Public ReadOnly Property ListedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._ListedByUser)
        End Get
      End Property

      Public ReadOnly Property LinkFollowedByUser As Date
        Get
          Return GartaNiaDB.GetDateTime(Me._LinkFollowedByUser)
        End Get
      End Property

      Public ReadOnly Property DeskTopAlert As Boolean
        Get
          Return GartaNiaDB.GetBoolean(Me._DeskTopAlert)
        End Get
      End Property

      Public ReadOnly Property CustomData As String
        Get
          Return GartaNiaDB.GetString(Me._CustomData)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Changes only the pinned state through Alert_Pin. A model already loaded in memory keeps its
    ''' old Pinned value until it is loaded again.
    ''' </summary>
    Public Overrides Sub Pin(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Pin", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Mirror of Pin, calling Alert_Unpin with the same single parameter; failures propagate
    ''' unwrapped after the connection is closed.
    ''' </summary>
    Public Overrides Sub Unpin(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Unpin", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' CompleteGroup calls this once per parsed id, so each completion opens and closes a
    ''' connection of its own.
    ''' </summary>
    Public Overrides Sub Complete(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Complete", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' alertIds is a semicolon-separated list. Empty and non-numeric parts are skipped, so
    ''' "12;;x;15" completes 12 and 15.
    ''' </summary>
    Public Overrides Sub CompleteGroup(ByVal alertIds As String)
      ' Nothing or an empty string returns at once without touching the database.
      If Not String.IsNullOrEmpty(alertIds) Then
        Dim ids As String() = alertIds.Split(";"c)
        For Each idString As String In ids
          Dim id As Integer
          ' TryParse accepts leading or trailing spaces and a sign, so " 12" completes 12, and it
          ' rejects values outside the Integer range, so "99999999999" is skipped instead of
          ' failing.
          If Not String.IsNullOrEmpty(idString) AndAlso Integer.TryParse(idString, id) Then
            ' Each id is completed on its own connection with no shared transaction. A failure
            ' partway leaves the earlier ids completed.
            Complete(id)
          End If
        Next
      End If
    End Sub

    ''' <summary>
    ''' Works on the id alone through Alert_Reactivate and does not load, change or save a model.
    ''' </summary>
    Public Overrides Sub Reactivate(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Reactivate", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    Public Overrides Sub Snooze(alertId As Integer, newShowTime As Date)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_Snooze", con)
      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
        ' The new show time passes through GetSqlDateOrDBNull, the same helper Save uses for its
        ' date parameters.
        .Add("@NewShowTime", SqlDbType.DateTime).Value = GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(newShowTime)
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    Public Overrides Function LoadForAlertExplorer(nodeType As NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      Return Nothing
    End Function

    Public Overrides Function LoadNextForAlertExplorer(nodeType As NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      Return Nothing
    End Function

    ''' <summary>
    ''' Marks one stored alert. A grouped entry from LoadActiveDesktop carries a non-positive
    ''' AlertId, not a stored alert id, so it does not match a single alert here.
    ''' </summary>
    Public Overrides Sub MarkDesktopAlertAsViewed(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_MarkDesktopAlertAsViewed", con)

      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With

      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Marks every desktop alert of one event type for the user. It is the counterpart of a grouped
    ''' entry from LoadActiveDesktop.
    ''' </summary>
    Public Overrides Sub MarkDesktopAlertGroupAsViewed(userId As Integer, eventType As AlertEventType)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_MarkDesktopAlertGroupAsViewed", con)

      With cmd.Parameters
        ' userId comes from the argument, not from the provider's current user.
        .Add("@UserId", SqlDbType.Int).Value = userId
        ' The event type is sent as its integer. For a grouped entry from LoadActiveDesktop it
        ' equals the negated AlertId, so an entry with AlertId -5 stands for event type 5.
        .Add("@EventType", SqlDbType.Int).Value = CInt(eventType)
      End With

      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Mobile counterpart of MarkDesktopAlertAsViewed. It takes one id, and this class has no group
    ''' variant for mobile entries because the mobile list is not grouped.
    ''' </summary>
    Public Overrides Sub MarkMobileAlertAsViewed(alertId As Integer)
      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_MarkMobileAlertAsViewed", con)

      With cmd.Parameters
        .Add("@AlertId", SqlDbType.Int).Value = alertId
      End With

      cmd.CommandType = CommandType.StoredProcedure
      Try
        con.Open()
        cmd.ExecuteNonQuery()
      Finally
        con.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Failures are logged instead of thrown, and the caller then receives 0. The passed list goes
    ''' to the procedure unparsed.
    ''' </summary>
    Public Overrides Function DeleteObsoleteWarningsForExpirePassword(ByVal passwordExpireDateIntAndDelayList As String) As Integer
      ' Starts at 0, so a run in which the procedure leaves the output parameter NULL also reports
      ' 0.
      Dim countDeleted As Integer = 0

      Dim con As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Try
        ' The command is built inside the Try, so every failure after the connection object
        ' exists, including Open, is logged rather than thrown.
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("Alert_DeleteObsoleteWarningsForExpirePassword", con)
        With cmd.Parameters
          ' NVarChar without an explicit size; SqlClient infers the size from the string, which is
          ' passed whole.
          .Add("@PasswordExpireDateIntAndDelayList", SqlDbType.NVarChar).Value = passwordExpireDateIntAndDelayList
          ' An output parameter that the procedure assigns, unlike the RETURN-value handles used
          ' by Save and the count methods.
          .Add("@CountDeleted", SqlDbType.Int).Direction = ParameterDirection.Output
        End With

        cmd.CommandType = CommandType.StoredProcedure
        con.Open()
        cmd.ExecuteNonQuery()

        ' A NULL output parameter leaves the count at 0.
        If cmd.Parameters("@CountDeleted").Value IsNot DBNull.Value Then
          ' Convert.ToInt32 turns the boxed value of the parameter into the Integer result.
          countDeleted = System.Convert.ToInt32(cmd.Parameters("@CountDeleted").Value)
        End If

        ' Returning inside the Try still runs the Finally, so the connection is closed before the
        ' caller gets the count.
        Return countDeleted
      Catch ex As Exception
        Dim pre As String = "119654: Error in DeleteObsoleteWarningsForExpirePassword alerts"
        ' The full exception text, with the stack trace from ToString, is logged after a fixed
        ' prefix line; the exception does not reach the caller.
        Model.Log.LogException.LogFromService(DatabaseProvider, pre & vbNewLine & ex.ToString, Model.Log.ExceptionType.BaseService)
        ' This path has no Return of its own, so the caller's 0 comes from the function's default
        ' Integer result.
        countDeleted = 0
      Finally
        If con IsNot Nothing Then
          ' Runs after both the Return and the logged failure, so the connection is closed on both
          ' paths.
          con.Close()
        End If
      End Try


    End Function

    ''' <summary>
    ''' Same id-list format as CompleteGroup. Ids with no matching alert are skipped. Each id costs
    ''' one load and one save.
    ''' </summary>
    Public Overrides Sub MarkGroupAsRead(alertIds As String)
      If Not String.IsNullOrEmpty(alertIds) Then
        Dim ids As String() = alertIds.Split(";"c)
        For Each idString As String In ids
          Dim id As Integer
          If Not String.IsNullOrEmpty(idString) AndAlso Integer.TryParse(idString, id) Then

            ' LoadById also loads the owner and the event user, so each id costs up to three
            ' lookups before the save.
            Dim alert As Model.Alert.Alert = LoadById(id)
            If alert IsNot Nothing Then
              ' The alert is unpacked before Expire changes and packed again afterwards, so
              ' CustomData keeps the unpacked fields.
              alert.UnpackXml()
              ' For new-task alerts, Expire becomes one day after the current UTC time. For
              ' example, at 10:00 UTC it becomes 10:00 UTC the next day.
              If alert.EventType = AlertEventType.NewTask Then alert.Expire = Date.UtcNow.AddDays(1)
              alert.PackXml()
              ' The time is taken from UTC. In this provider's Save, LinkFollowedByUser is sent as
              ' its own parameter apart from CustomData, so setting it after PackXml still reaches
              ' the database.
              alert.LinkFollowedByUser = Date.UtcNow
              ' alert.Save is the model's own save. When it reaches this provider's Save, PackXml
              ' runs again there before CustomData is read and sent.
              alert.Save()
            End If
          End If
        Next
      End If
    End Sub

  End Class

End Namespace
