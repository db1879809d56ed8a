' Saves, loads and deletes website subscription records through SQL Server stored procedures, as
' the database-backed form of the web subscription provider. Save sends every field plus audit
' stamps and takes the record's id from the procedure's return value. The two load paths open a
' reader tied to its connection, wrap it in a private typed class that resolves column positions
' by name, and copy each row into a model object through a matching FillProperties overload. Every
' call opens and closes its own connection, so no connection or reader outlives a single method.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Web
Public Class WebSiteSubscription
  Inherits GartaNia.Fundamentals.Model.Providers.Web.WebSiteSubscription

  Public Sub New(ByVal provider As Database.Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the provider held by the base class back to the database type so its connection string
  ''' and current user id can be read; the constructor only accepts a Database.Provider.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider() As Database.Provider
    Get
      Return CType(Provider, Database.Provider)
    End Get
  End Property

  ''' <summary>
  ''' The caller's object is updated in place: the id returned by the procedure overwrites
  ''' WebSiteSubscriptionId and is also the function result.
  ''' </summary>
  Public Overrides Function Save(ByVal webSiteSubscription As Model.Web.WebSiteSubscription) As Integer
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("WebSiteSubscription_Save", connection)
    With command.Parameters
      .Add("@WebSiteSubscriptionId", SqlDbType.Int).Value = webSiteSubscription.WebSiteSubscriptionId
      .Add("@UserId", SqlDbType.Int).Value = webSiteSubscription.UserId
      .Add("@RecordId", SqlDbType.Int).Value = webSiteSubscription.RecordId
      .Add("@TableId", SqlDbType.Int).Value = webSiteSubscription.TableId
      .Add("@BySms", SqlDbType.Bit).Value = webSiteSubscription.BySms
      .Add("@ByEmail", SqlDbType.Bit).Value = webSiteSubscription.ByEmail
      ' Created and LastEdited each get their own UtcNow call, so they can differ by a few ticks;
      ' the procedure decides which of them it keeps on an existing row.
      .Add("@Created", SqlDbType.DateTime).Value = DateTime.UtcNow
      ' Both audit user columns come from the provider's current user, not from the subscription
      ' object.
      .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
      .Add("@LastEdited", SqlDbType.DateTime).Value = DateTime.UtcNow
      .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
      ' The enum is sent as its underlying integer; LoadById and LoadByRecordId convert it back on
      ' read.
      .Add("@Type", SqlDbType.Int).Value = CInt(webSiteSubscription.Type)
      .Add("@NotificationSent", SqlDbType.Bit).Value = webSiteSubscription.NotificationSent
      ' The ReturnValue direction captures the integer the procedure hands back with RETURN, which
      ' is read as the record id once execution ends.
      .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
    End With
    command.CommandType = CommandType.StoredProcedure
    Try
      connection.Open()
      command.ExecuteNonQuery()
    Finally
      connection.Close()
    End Try
    ' Return-value parameters are filled once ExecuteNonQuery completes, so reading after the
    ' connection is closed is valid.
    webSiteSubscription.WebSiteSubscriptionId = CType(command.Parameters("@ReturnId").Value, Integer)
    connection.Dispose()
    Return webSiteSubscription.WebSiteSubscriptionId
  End Function

  ''' <summary>
  ''' Returns Nothing when no row matches the id; only the first row is read if the procedure
  ''' returns more.
  ''' </summary>
  Public Overrides Function LoadById(ByVal webSiteSubscriptionId As Integer) As Model.Web.WebSiteSubscription
    Dim returnValue As Model.Web.WebSiteSubscription = Nothing
    Dim dr As WebSiteSubscriptionLoadById = Nothing
    Try
      dr = New WebSiteSubscriptionLoadById(WebSiteSubscriptionLoadById_DR(webSiteSubscriptionId))
      If dr.Read() Then
        returnValue = New Model.Web.WebSiteSubscription(DatabaseProvider)
        FillProperties(returnValue, dr)
      End If
    Finally
      ' If creating the reader fails, dr stays Nothing and there is nothing to close here, because
      ' the helper has already closed its own connection.
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return returnValue
  End Function

  ''' <summary>
  ''' An out-of-range Type value is not rejected: CType on an enum keeps the raw integer, so an
  ''' undefined SubscriptionType is stored as is.
  ''' </summary>
  Private Sub FillProperties(ObjectData As Model.Web.WebSiteSubscription, dr As WebSiteSubscriptionLoadById)
    With ObjectData
      .WebSiteSubscriptionId = dr.WebSiteSubscriptionId
      .UserId = dr.UserId
      .RecordId = dr.RecordId
      .TableId = dr.TableId
      .BySms = dr.BySms
      .ByEmail = dr.ByEmail
      .Created = dr.Created
      .CreatedBy = dr.CreatedBy
      .LastEdited = dr.LastEdited
      .LastEditedBy = dr.LastEditedBy
      .Type = CType(dr.Type, Model.Web.WebSiteSubscription.SubscriptionType)
      .NotificationSent = dr.NotificationSent
    End With
  End Sub

  ''' <summary>
  ''' The returned reader owns the connection: with CloseConnection, closing the reader also closes
  ''' the connection, so callers must close it.
  ''' </summary>
  Private Function WebSiteSubscriptionLoadById_DR(ByVal webSiteSubscriptionId As Integer) As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("WebSiteSubscription_LoadById", connection) With {
        .CommandType = CommandType.StoredProcedure
    }
    With command.Parameters
      .Add("@WebSiteSubscriptionId", SqlDbType.Int).Value = webSiteSubscriptionId
    End With
    ' Opening happens before the Try, so a failed Open throws without anything to clean up.
    connection.Open()
    Try
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      connection.Close()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Typed view over the LoadById reader: GetOrdinal records each column's position by name, and
  ''' every property reads the current row at that position.
  ''' </summary>
  Private Class WebSiteSubscriptionLoadById
    Inherits Database.Provider.StoredProcedureWrapperBase

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a column name is missing, so a
    ''' renamed procedure column fails here instead of when a value is read.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _WebSiteSubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteSubscriptionId")
      _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
      _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _BySms = GartaNiaDB.SQLDataReader.GetOrdinal("BySms")
      _ByEmail = GartaNiaDB.SQLDataReader.GetOrdinal("ByEmail")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
      _NotificationSent = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationSent")
    End Sub

    ''' <summary>
    ''' The underscore fields hold column positions, not row values; each property reads afresh from
    ''' whatever row the reader is on.
    ''' </summary>
    Private _WebSiteSubscriptionId As Integer
    Public ReadOnly Property WebSiteSubscriptionId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebSiteSubscriptionId)
      End Get
    End Property

    Private _UserId As Integer
    Public ReadOnly Property UserId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_UserId)
      End Get
    End Property

    Private _RecordId As Integer
    Public ReadOnly Property RecordId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_RecordId)
      End Get
    End Property

    Private _TableId As Integer
    Public ReadOnly Property TableId() As TableId
      Get
        ' The stored integer is cast straight to the TableId enum with no range check.
        Return CType(GartaNiaDB.GetInteger(_TableId), TableId)
      End Get
    End Property

    Private _BySms As Integer
    Public ReadOnly Property BySms() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_BySms)
      End Get
    End Property

    Private _ByEmail As Integer
    Public ReadOnly Property ByEmail() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_ByEmail)
      End Get
    End Property

    Private _Created As Integer
    Public ReadOnly Property Created() As DateTime
      Get
        Return GartaNiaDB.GetDateTime(_Created)
      End Get
    End Property

    Private _CreatedBy As Integer
    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GartaNiaDB.GetInteger(_CreatedBy)
      End Get
    End Property

    Private _LastEdited As Integer
    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GartaNiaDB.GetDateTime(_LastEdited)
      End Get
    End Property

    Private _LastEditedBy As Integer
    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GartaNiaDB.GetInteger(_LastEditedBy)
      End Get
    End Property

    Private _Type As Integer
    ''' <summary>
    ''' Kept as Integer here; the conversion to SubscriptionType happens in FillProperties.
    ''' </summary>
    Public ReadOnly Property Type() As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property

    Private _NotificationSent As Integer
    Public ReadOnly Property NotificationSent() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_NotificationSent)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Returns an empty list, not Nothing, when no rows match.
  ''' </summary>
  Public Overrides Function LoadByRecordId(ByVal recordId As Integer, ByVal tableId As TableId, ByVal subscriptionType As Model.Web.WebSiteSubscription.SubscriptionType) As GartaNiaObjectList(Of Model.Web.WebSiteSubscription)
    Dim returnValue As New GartaNiaObjectList(Of Model.Web.WebSiteSubscription)
    Dim dr As WebSiteSubscriptionLoadByRecord = Nothing
    Try
      ' The TableId enum is passed as its integer value; the subscription type is converted to an
      ' integer inside the helper.
      dr = New WebSiteSubscriptionLoadByRecord(WebSiteSubscriptionLoadByRecord_DR(recordId, CInt(tableId), subscriptionType))
      ' Each row gets a new object from Create, filled and appended in the order the procedure
      ' returns rows.
      While dr.Read()
        Dim objectData As Model.Web.WebSiteSubscription = Model.Web.WebSiteSubscription.Create(DatabaseProvider)
        FillProperties(objectData, dr)
        returnValue.Add(objectData)
      End While
    Finally
      If dr IsNot Nothing Then
        dr.Close()
      End If
    End Try
    Return returnValue
  End Function

  ''' <summary>
  ''' Same column-to-property mapping as the LoadById overload; the overload is chosen by wrapper
  ''' type, so a new column must be added to both.
  ''' </summary>
  Private Sub FillProperties(objectData As Model.Web.WebSiteSubscription, dr As WebSiteSubscriptionLoadByRecord)
    objectData.WebSiteSubscriptionId = dr.WebSiteSubscriptionId
    objectData.UserId = dr.UserId
    objectData.RecordId = dr.RecordId
    objectData.TableId = dr.TableId
    objectData.BySms = dr.BySms
    objectData.ByEmail = dr.ByEmail
    objectData.Created = dr.Created
    objectData.CreatedBy = dr.CreatedBy
    objectData.LastEdited = dr.LastEdited
    objectData.LastEditedBy = dr.LastEditedBy
    objectData.Type = CType(dr.Type, Model.Web.WebSiteSubscription.SubscriptionType)
    objectData.NotificationSent = dr.NotificationSent
  End Sub

  ''' <summary>
  ''' Same connection ownership as the LoadById helper: the reader closes the connection, and a
  ''' failed execute closes it here.
  ''' </summary>
  Private Function WebSiteSubscriptionLoadByRecord_DR(ByVal recordId As Integer, ByVal tableId As Integer, ByVal subscriptionType As Model.Web.WebSiteSubscription.SubscriptionType) As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("WebSiteSubscription_LoadByRecordId", connection) With {
        .CommandType = CommandType.StoredProcedure
    }
    With command.Parameters
      .Add("@RecordId", SqlDbType.Int).Value = recordId
      .Add("@TableId", SqlDbType.Int).Value = tableId
      .Add("@SubscriptionType", SqlDbType.Int).Value = CInt(subscriptionType)
    End With
    connection.Open()
    Try
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      connection.Close()
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Reads the same twelve columns as the LoadById wrapper, which means both procedures are
  ''' expected to return identical column names.
  ''' </summary>
  Private Class WebSiteSubscriptionLoadByRecord
    Inherits Database.Provider.StoredProcedureWrapperBase

    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Positions are resolved by name, so the LoadByRecordId procedure may order its columns
    ''' differently from LoadById.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _WebSiteSubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteSubscriptionId")
      _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
      _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _BySms = GartaNiaDB.SQLDataReader.GetOrdinal("BySms")
      _ByEmail = GartaNiaDB.SQLDataReader.GetOrdinal("ByEmail")
      _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
      _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
      _NotificationSent = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationSent")
    End Sub

    Private _WebSiteSubscriptionId As Integer
    Public ReadOnly Property WebSiteSubscriptionId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_WebSiteSubscriptionId)
      End Get
    End Property

    Private _UserId As Integer
    Public ReadOnly Property UserId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_UserId)
      End Get
    End Property

    Private _RecordId As Integer
    Public ReadOnly Property RecordId() As Integer
      Get
        Return GartaNiaDB.GetInteger(_RecordId)
      End Get
    End Property

    Private _TableId As Integer
    Public ReadOnly Property TableId() As TableId
      Get
        ' Same unchecked cast to TableId as in the LoadById wrapper.
        Return CType(GartaNiaDB.GetInteger(_TableId), TableId)
      End Get
    End Property

    Private _BySms As Integer
    Public ReadOnly Property BySms() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_BySms)
      End Get
    End Property

    Private _ByEmail As Integer
    Public ReadOnly Property ByEmail() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_ByEmail)
      End Get
    End Property

    Private _Created As Integer
    Public ReadOnly Property Created() As DateTime
      Get
        Return GartaNiaDB.GetDateTime(_Created)
      End Get
    End Property

    Private _CreatedBy As Integer
    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GartaNiaDB.GetInteger(_CreatedBy)
      End Get
    End Property

    Private _LastEdited As Integer
    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GartaNiaDB.GetDateTime(_LastEdited)
      End Get
    End Property

    Private _LastEditedBy As Integer
    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GartaNiaDB.GetInteger(_LastEditedBy)
      End Get
    End Property

    Private _Type As Integer
    ''' <summary>
    ''' Left as Integer; the conversion to SubscriptionType happens in the matching FillProperties.
    ''' </summary>
    Public ReadOnly Property Type() As Integer
      Get
        Return GartaNiaDB.GetInteger(_Type)
      End Get
    End Property

    Private _NotificationSent As Integer
    Public ReadOnly Property NotificationSent() As Boolean
      Get
        Return GartaNiaDB.GetBoolean(_NotificationSent)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' The row count from ExecuteNonQuery is discarded, so deleting an id that does not exist raises
  ''' no error here.
  ''' </summary>
  Public Overrides Sub Delete(ByVal webSiteSubscriptionId As Integer)
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("WebSiteSubscription_Delete", connection)
    With command.Parameters
      .Add("@WebSiteSubscriptionId", SqlDbType.Int).Value = webSiteSubscriptionId
    End With
    command.CommandType = CommandType.StoredProcedure
    Try
      connection.Open()
      command.ExecuteNonQuery()
    Finally
      ' Runs whether or not the procedure fails, so a failed delete does not leave the connection
      ' open.
      connection.Close()
    End Try
  End Sub

End Class
End Namespace
