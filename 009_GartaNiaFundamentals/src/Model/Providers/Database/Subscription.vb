' Stores and loads subscription rows in SQL Server through stored procedures, overriding the base
' subscription provider with methods that build SqlCommand objects from the connection string of
' the database provider passed at construction. Writes go through Save, which stores the
' subscription row and then saves each attached subscription user under the returned id. For an
' existing subscription it then prunes users left out of the list, and it deletes the row again
' when the number of failed user saves equals the number of users. Reads open a SqlDataReader with
' CommandBehavior.CloseConnection and wrap it in a private nested class that resolves column
' positions by name. Each row is copied into a Subscription through an overloaded FillProperties
' chosen by the wrapper type; most overloads then query each subscription's users separately,
' while LoadReadyToSendMessage builds users from the joined rows and groups them by subscription
' id.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  ''' <summary>
  ''' Represents a table to maintain subscriptions for objects
  ''' </summary>
  Public Class Subscription
    Inherits Providers.Subscription

#Region "Construction"
    ''' <summary>
    ''' The provider is handed to the base class, which exposes it as Provider; every command in
    ''' this class takes its connection string from that object, so it has to be a
    ''' Database.Provider.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the base Provider to the database provider so ConnectionString, UserId and
    ''' SubscriptionUser are reachable; CType throws InvalidCastException if a provider of another
    ''' type was passed to the constructor.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property
#End Region

#Region "Delete"
    ''' <summary>
    ''' Delete a subscription item
    ''' </summary>
    Public Overrides Sub Delete(ByVal subscriptionId As Integer)
      ' A new connection is made for each call; the Finally below closes it whether the procedure
      ' succeeds or throws, and closing a connection that never opened raises no error.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_DeleteById", cn)
      Try
        With cm.Parameters
          ' The procedure receives only the subscription id; what happens to related rows is
          ' decided on the database side.
          .Add("@SubscriptionId", SqlDbType.Int).Value = subscriptionId
        End With
        ' Without StoredProcedure the command text would be sent as a plain batch naming the
        ' procedure, and the parameter added above would not be passed to it as an argument.
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub
#End Region

#Region "Save"

    ''' <summary>
    ''' Saves the subscription row, then its users, and returns the id from the procedure, or -2
    ''' when any user save reports a negative result. For example, with three users where one save
    ''' returns -1, the row and the other two users stay stored but the caller gets -2. When all
    ''' three fail, the row is deleted and the caller still gets -2. The new id is not written back
    ''' to the passed subscription object in this method, so callers must use the return value.
    ''' </summary>
    Public Overrides Function Save(subscription As GartaNia.Fundamentals.Model.Subscription.Subscription) As Integer
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_Save", cn)
      Dim subscriptionId As Integer
      ' Accumulated with Or across users, so a single failed user save is enough to make the
      ' method return -2 at the end.
      Dim anyError As Boolean = False
      Try
        With cm.Parameters
          ' The current id is sent unchanged; further down, a value above 0 is treated as an
          ' existing subscription.
          .Add("@SubscriptionId", SqlDbType.Int).Value = subscription.SubscriptionId

          .Add("@RecordId", SqlDbType.Int).Value = subscription.RecordId
          ' TableId, EmailModel and EmailDay are converted with CInt so the Int parameters receive
          ' plain integers.
          .Add("@TableId", SqlDbType.Int).Value = CInt(subscription.TableId)
          .Add("@OwnerId", SqlDbType.Int).Value = subscription.OwnerId
          ' The seven Boolean flags are sent as bit values; every fill overload reads them back
          ' from seven columns of the same names.
          .Add("@ProjectManagement", SqlDbType.Bit).Value = subscription.ProjectManagement
          .Add("@ProjectProperties", SqlDbType.Bit).Value = subscription.ProjectProperties
          .Add("@ProjectNotes", SqlDbType.Bit).Value = subscription.ProjectNotes
          .Add("@ProjectPermissions", SqlDbType.Bit).Value = subscription.ProjectPermissions
          .Add("@DocumentManagement", SqlDbType.Bit).Value = subscription.DocumentManagement
          .Add("@DocumentProperties", SqlDbType.Bit).Value = subscription.DocumentProperties
          .Add("@DocumentNotes", SqlDbType.Bit).Value = subscription.DocumentNotes
          .Add("@EmailModel", SqlDbType.Int).Value = CInt(subscription.EmailModel)
          .Add("@EmailDay", SqlDbType.Int).Value = CInt(subscription.EmailDay)
          ' EmailTime goes over as text with a parameter size of 10, so only its first 10
          ' characters are transmitted.
          .Add("@EmailTime", SqlDbType.NVarChar, 10).Value = subscription.EmailTime
          ' A ReturnValue parameter captures the integer from the procedure's RETURN statement,
          ' not a result set; its name is used only to find it again after execution.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        ' ExecuteNonQuery is enough because the id comes back through the return-value parameter,
        ' which is filled in once execution completes.
        cm.ExecuteNonQuery()

        ' SQL Server returns 0 from a procedure that ends without an explicit RETURN, so that is
        ' the value read here in that case.
        subscriptionId = CType(cm.Parameters("@ReturnId").Value, Integer)
        ' noOfErrors counts failed user saves, and currentUserList collects the ids of every user
        ' in the list as a comma-separated string such as "3,7,12," with a trailing comma.
        Dim noOfErrors As Integer = 0
        Dim currentUserList As String = String.Empty
        ' Each user is linked to the id just returned and gets both timestamps set to the current
        ' UTC time before it is saved.
        For Each subscriptionUser In subscription.SubscriptionUsers
          subscriptionUser.SubscriptionId = subscriptionId
          ' Date.Now.ToUniversalTime is evaluated separately for each timestamp, so the two stored
          ' values can differ by a few ticks.
          subscriptionUser.EmailLastNotification = Date.Now.ToUniversalTime
          subscriptionUser.UILastViewed = Date.Now.ToUniversalTime
          ' A negative result is counted as a failure; zero and positive results count as success.
          Dim res As Integer = subscriptionUser.Save(False)
          If res < 0 Then noOfErrors += 1
          anyError = anyError Or res < 0

          ' Ids are appended regardless of res, so a user whose save failed is still included in
          ' the ignore list sent below.
          currentUserList &= subscriptionUser.UserId & ","
        Next

        ' Remove users which are not activated
        If subscription.SubscriptionId > 0 Then
          ' The first connection is closed before the variables are reused; the outer Finally then
          ' closes whichever connection cn refers to last.
          cn.Close()
          cn = New SqlConnection(DatabaseProvider.ConnectionString)
          cm = New SqlCommand("SubscriptionUser_RemoveSelection", cn)
          Try
            cm.Parameters.Add("@SubscriptionId", SqlDbType.Int).Value = subscription.SubscriptionId
            ' The comma-separated list built in the loop is the only information sent about which
            ' users to keep; the 1000-character size holds, for example, 200 four-digit ids with
            ' their commas.
            cm.Parameters.Add("@IgnoreList", SqlDbType.NVarChar, 1000).Value = currentUserList
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            ' Runs after every user has been saved, so the ignore list is complete when the
            ' procedure receives it.
            cm.ExecuteNonQuery()
          Finally
            cn.Close()
          End Try
        End If

        ' If there is no user record, delete the subscription
        If noOfErrors = subscription.SubscriptionUsers.Count Then
          ' Delete opens its own connection, so it does not depend on cn, which may already be
          ' closed at this point.
          Delete(subscriptionId)
        End If

      Finally
        ' Closes the last connection assigned to cn, including when an exception skipped the steps
        ' above.
        cn.Close()
      End Try

      ' -2 is the failure code that both Save and SaveMultiple return; callers check whether a
      ' result is below 0.
      Const xValue = -2

      If anyError Then
        Return xValue
      Else
        Return subscriptionId
      End If


    End Function
#End Region

#Region "LoadByOwnerId"
    ''' <summary>
    ''' Returns one Subscription per row for the owner, without loading their users; an owner with
    ''' no rows yields an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByOwnerId(ByVal ownerId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim ds As SubscriptionLoadByOwnerId = Nothing
      Try
        ' The helper ties the connection to the reader through CommandBehavior.CloseConnection, so
        ' the connection stays open until the reader is closed; ds.Close in the Finally is where
        ' that happens.
        ds = New SubscriptionLoadByOwnerId(SubscriptionLoadByOwnerId_DR(ownerId))
        While ds.Read
          Dim item As New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
          ' Resolves to the SubscriptionLoadByOwnerId overload, which skips loading users, so an
          ' owner listing costs a single query.
          FillProperties(item, ds)
          list.Add(item)
        End While
      Finally
        ' ds stays Nothing when opening the reader throws; the guard keeps a
        ' NullReferenceException from replacing the original error.
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try
      Return list
    End Function

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row; only the first row is read, even if more
    ''' come back.
    ''' </summary>
    Public Overrides Function LoadById(ByVal subscriptionId As Integer) As GartaNia.Fundamentals.Model.Subscription.Subscription
      Dim item As GartaNia.Fundamentals.Model.Subscription.Subscription = Nothing
      Dim ds As SubscriptionLoadById = Nothing
      Try
        ds = New SubscriptionLoadById(SubscriptionLoadById_DR(subscriptionId))
        If ds.Read Then
          item = New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
          ' This overload also loads the users, which costs a second database round trip.
          FillProperties(item, ds)
        End If
      Finally
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try
      Return item
    End Function

    ''' <summary>
    ''' Fills a subscription object from the data reader and loads its users
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadById)
      ' Copies every field the wrapper exposes except OwnerId, which is read by the wrapper but
      ' not set on the subscription here.
      With ObjectData
        .SubscriptionId = dr.SubscriptionId
        .RecordId = dr.RecordId
        .TableId = dr.TableId

        .ProjectManagement = dr.ProjectManagement
        .ProjectNotes = dr.ProjectNotes
        .ProjectPermissions = dr.ProjectPermissions
        .ProjectProperties = dr.ProjectProperties
        .DocumentManagement = dr.DocumentManagement
        .DocumentNotes = dr.DocumentNotes
        .DocumentProperties = dr.DocumentProperties

        .EmailModel = dr.EmailModel
        .EmailDay = dr.EmailDay
        .EmailTime = dr.EmailTime

        ' Load user
        .SubscriptionUsers = DatabaseProvider.SubscriptionUser.LoadBySubscriptionId(.SubscriptionId)
      End With
    End Sub

    ''' <summary>
    ''' Same mapping as the by-id fill, except that users are left unloaded.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadByOwnerId)
      With ObjectData
        .SubscriptionId = dr.SubscriptionId
        .RecordId = dr.RecordId
        .TableId = dr.TableId

        .ProjectManagement = dr.ProjectManagement
        .ProjectNotes = dr.ProjectNotes
        .ProjectPermissions = dr.ProjectPermissions
        .ProjectProperties = dr.ProjectProperties
        .DocumentManagement = dr.DocumentManagement
        .DocumentNotes = dr.DocumentNotes
        .DocumentProperties = dr.DocumentProperties

        .EmailModel = dr.EmailModel
        .EmailDay = dr.EmailDay
        .EmailTime = dr.EmailTime

        ' Do not load user
      End With
    End Sub

    ''' <summary>
    ''' Used by LoadByObject; copies the same fields and then loads the users with a separate query
    ''' keyed by the id just read.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadByObject)
      With ObjectData
        .SubscriptionId = dr.SubscriptionId
        .RecordId = dr.RecordId
        .TableId = dr.TableId

        .ProjectManagement = dr.ProjectManagement
        .ProjectNotes = dr.ProjectNotes
        .ProjectPermissions = dr.ProjectPermissions
        .ProjectProperties = dr.ProjectProperties
        .DocumentManagement = dr.DocumentManagement
        .DocumentNotes = dr.DocumentNotes
        .DocumentProperties = dr.DocumentProperties

        .EmailModel = dr.EmailModel
        .EmailDay = dr.EmailDay
        .EmailTime = dr.EmailTime

        ' Load user
        .SubscriptionUsers = DatabaseProvider.SubscriptionUser.LoadBySubscriptionId(.SubscriptionId)
      End With
    End Sub

    ''' <summary>
    ''' The connection is opened before execution. If ExecuteReader throws, the Catch closes it and
    ''' rethrows; on success, the returned reader controls the connection through CloseConnection.
    ''' </summary>
    Private Function SubscriptionLoadById_DR(ByVal subscriptionId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadById", cn) With {.CommandType = CommandType.StoredProcedure}
      cm.Parameters.Add("@SubscriptionId", SqlDbType.Int).Value = subscriptionId
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns an open reader whose CloseConnection behavior shuts the connection when the reader
    ''' is closed.
    ''' </summary>
    Private Function SubscriptionLoadByOwnerId_DR(ByVal ownerId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadByOwnerId", cn) With {.CommandType = CommandType.StoredProcedure}
      cm.Parameters.Add("@OwnerId", SqlDbType.Int).Value = ownerId
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "SubscriptionLoadById"

    ''' <summary>
    ''' Wraps the by-id result set: GetOrdinal stores the position of each expected column in a
    ''' field, and each property reads the current row at that stored position through the
    ''' GartaNiaDB helper.
    ''' </summary>
    Private Class SubscriptionLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so every
      ''' column listed here must be in the procedure's result set, including OwnerId, which the
      ''' fill never copies.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

      End Sub

      ''' <summary>
      ''' Each underscore field holds a column position, not the column's value; the matching
      ''' property performs the typed read from the current row.
      ''' </summary>
      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      ''' <summary>
      ''' The Boolean properties read bit columns; their backing fields are still Int32 because they
      ''' hold positions.
      ''' </summary>
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      ''' <summary>
      ''' _EmailTime is a position like the other fields; the value comes back as a string, matching
      ''' the NVarChar(10) that Save writes.
      ''' </summary>
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property


    End Class
#End Region

#Region "SubscriptionLoadByOwnerId"

    ''' <summary>
    ''' Same column mapping as the by-id wrapper; having a distinct type makes overload resolution
    ''' pick the FillProperties that does not load users.
    ''' </summary>
    Private Class SubscriptionLoadByOwnerId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The owner procedure must return every name listed here; a missing one throws when
      ''' positions are resolved.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

      End Sub

      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      ''' <summary>
      ''' OwnerId is resolved and readable through this wrapper, but the owner-listing fill does not
      ''' copy it.
      ''' </summary>
      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property


    End Class
#End Region

#Region "SubscriptionLoadByObject"
    ''' <summary>
    ''' Deletes the subscription on one object for the current user, passing DatabaseProvider.UserId
    ''' as owner; the enum is placed directly into the Int parameter's value.
    ''' </summary>
    Public Overrides Sub DeleteByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId)
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_DeleteByObject", cn)
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@OwnerId", SqlDbType.Int).Value = DatabaseProvider.UserId

      cm.CommandType = CommandType.StoredProcedure

      ' Open is called before the Try, so a failed Open propagates directly; once the connection
      ' is open, the Finally closes it even when the procedure fails.
      cn.Open()
      Try
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Returns the current user's subscription on the given record and table, or Nothing when no
    ''' row comes back; the owner filter is added by the reader helper, not taken from the
    ''' arguments.
    ''' </summary>
    Public Overrides Function LoadByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNia.Fundamentals.Model.Subscription.Subscription
      Dim item As GartaNia.Fundamentals.Model.Subscription.Subscription = Nothing
      Dim ds As SubscriptionLoadByObject = Nothing
      Try
        ' If opening the reader throws, ds stays Nothing and the Finally skips Close.
        ds = New SubscriptionLoadByObject(SubscriptionLoadByObject_DR(recordId, tableId))
        If ds.Read Then
          item = New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
          FillProperties(item, ds)
        End If
      Finally
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try
      Return item
    End Function

    Private Function SubscriptionLoadByObject_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadByObject", cn) With {.CommandType = CommandType.StoredProcedure}
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@tableId", SqlDbType.Int).Value = tableId
      cm.Parameters.Add("@OwnerId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same column set as the other basic wrappers; its own type sends LoadByObject to the overload
    ''' that also loads users.
    ''' </summary>
    Private Class SubscriptionLoadByObject
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must appear in the output of Subscription_LoadByObject.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

      End Sub

      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      ''' <summary>
      ''' TableId comes back as Int32 and is assigned to the subscription's TableId, which other
      ''' fills compare with Enums.TableId values.
      ''' </summary>
      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property


    End Class
#End Region

#Region " Save Multiple "
    ''' <summary>
    ''' Saves one subscription per id in listOfIds, a semicolon-separated string. For "12;15;" the
    ''' empty entry after the last semicolon is skipped, giving saves for records 12 and 15. The
    ''' same object is reused with only RecordId changed, so every save sends the same
    ''' SubscriptionId, settings and users. Returns 0 when all saves succeed and -2 when any save
    ''' returns a negative value.
    ''' </summary>
    Public Overrides Function SaveMultiple(ByVal subscription As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal listOfIds As String) As Integer
      Dim anyError As Boolean = False
      For Each row As String In listOfIds.Split(";"c)
        If Not String.IsNullOrEmpty(row) Then
          ' Save object
          subscription.RecordId = CType(row, Int32)
          ' Or rather than OrElse, so Save still runs for the remaining ids after a failure; a
          ' non-numeric entry makes the CType conversion above throw and ends the loop.
          anyError = anyError Or Save(subscription) < 0
        End If
      Next

      If anyError Then
        Return -2
      Else
        Return 0
      End If
    End Function
#End Region

#Region "LoadAll"
    ''' <summary>
    ''' Returns every subscription the procedure yields, each with its users and a Name; no owner or
    ''' object parameter is sent, and each row triggers one more query for its users.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim ds As SubscriptionLoadAll = Nothing
      Try
        ds = New SubscriptionLoadAll(SubscriptionLoadAll_DR)
        While ds.Read
          Dim item As New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
          ' Picks the SubscriptionLoadAll overload, which also sets Name from the title columns.
          FillProperties(item, ds)
          list.Add(item)
        End While
      Finally
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try
      Return list
    End Function

    ''' <summary>
    ''' Fills a subscription object from the data reader, loads its users and sets its name
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadAll)
      With ObjectData
        .SubscriptionId = dr.SubscriptionId
        .RecordId = dr.RecordId
        .TableId = dr.TableId

        .ProjectManagement = dr.ProjectManagement
        .ProjectNotes = dr.ProjectNotes
        .ProjectPermissions = dr.ProjectPermissions
        .ProjectProperties = dr.ProjectProperties
        .DocumentManagement = dr.DocumentManagement
        .DocumentNotes = dr.DocumentNotes
        .DocumentProperties = dr.DocumentProperties

        .EmailModel = dr.EmailModel
        .EmailDay = dr.EmailDay
        .EmailTime = dr.EmailTime

        ' Load user
        .SubscriptionUsers = DatabaseProvider.SubscriptionUser.LoadBySubscriptionId(.SubscriptionId)

        ' Name comes from DocumentTitle only for DocumentTable; every other table id falls back to
        ' FileTitle.
        If .TableId = Enums.TableId.DocumentTable Then
          .Name = dr.DocumentTitle
        Else
          .Name = dr.FileTitle
        End If

      End With
    End Sub

    ''' <summary>
    ''' Sends no parameters and returns an open reader that closes its connection when the reader is
    ''' closed.
    ''' </summary>
    Private Function SubscriptionLoadAll_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadAll", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Loads all users of all subscriptions which are ready to send a message
    ''' </summary>
    Public Overrides Function LoadReadyToSendMessage() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      ' Keyed by SubscriptionId because each row carries one subscription user together with
      ' repeated subscription columns; the dictionary merges those rows into one object per
      ' subscription.
      Dim subscriptionDict As New GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim ds As SubscriptionLoadReadyToSendMessage = Nothing
      Try
        ds = New SubscriptionLoadReadyToSendMessage(SubscriptionLoadReadyToSendMessge_DR)
        While ds.Read
          ' The id read from the current row is the grouping key for this iteration.
          Dim subscriptionid As Integer = ds.SubscriptionId
          Dim subscription As GartaNia.Fundamentals.Model.Subscription.Subscription = Nothing
          ' True only for the first row seen with a given id; it tells the fill to copy the
          ' subscription fields, while later rows only add a user.
          Dim createdSubscription As Boolean = False

          If subscriptionDict.ContainsKey(subscriptionid) Then
            subscription = subscriptionDict.Item(subscriptionid)
          Else
            subscription = New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
            ' An empty user list is assigned through SubscriptionUsersWithoutLoad before any row
            ' is added, so the fill can append to it. For example, rows with ids 5, 5 and 8
            ' produce two subscriptions: id 5 with two users and id 8 with one.
            subscription.SubscriptionUsersWithoutLoad = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.SubscriptionUser)
            subscriptionDict.Add(subscriptionid, subscription)
            createdSubscription = True
          End If

          If subscription IsNot Nothing Then
            FillProperties(subscription, ds, createdSubscription)
          End If
        End While
      Finally
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try

      ' Copies the grouped subscriptions into the list type the base method returns; when the
      ' procedure yields no rows, an empty list is returned.
      Dim mylist As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      If subscriptionDict IsNot Nothing AndAlso subscriptionDict.Count > 0 Then
        For Each item As GartaNia.Fundamentals.Model.Subscription.Subscription In subscriptionDict.Values
          mylist.Add(item)
        Next
      End If

      Return mylist
    End Function


    ''' <summary>
    ''' Builds a text dump of each subscription's DebugGetString under the given prefix and writes
    ''' it only when General reports that the named debug file exists; any exception is caught and
    ''' dropped, so a failure while writing does not reach the caller.
    ''' </summary>
    Private Sub Debug_GetInfoAboutSubscriptionDictionary(subscriptionDict As GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.Subscription.Subscription), prefix As String)
      Try
        If GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_120153.txt") = True Then

          Dim sb As New System.Text.StringBuilder
          sb.AppendLine(prefix)

          For Each subscription As GartaNia.Fundamentals.Model.Subscription.Subscription In subscriptionDict.Values
            If subscription IsNot Nothing Then
              sb.AppendLine()
              sb.Append(subscription.DebugGetString)
            End If
          Next

          GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(sb.ToString, "DEBUG_120153.txt")
        End If
      Catch ex As Exception

      End Try

    End Sub

    ''' <summary>
    ''' Used by LoadAllByObject. Besides the usual fields it copies OwnerId and looks up the owner's
    ''' display name, so each row costs two further queries: one for users and one for the owner.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadAllByObject)
      With ObjectData

        .OwnerId = dr.OwnerId

        .SubscriptionId = dr.SubscriptionId
        .RecordId = dr.RecordId
        .TableId = dr.TableId

        .ProjectManagement = dr.ProjectManagement
        .ProjectNotes = dr.ProjectNotes
        .ProjectPermissions = dr.ProjectPermissions
        .ProjectProperties = dr.ProjectProperties
        .DocumentManagement = dr.DocumentManagement
        .DocumentNotes = dr.DocumentNotes
        .DocumentProperties = dr.DocumentProperties

        .EmailModel = dr.EmailModel
        .EmailDay = dr.EmailDay
        .EmailTime = dr.EmailTime

        ' Load user
        .SubscriptionUsers = DatabaseProvider.SubscriptionUser.LoadBySubscriptionId(.SubscriptionId)
        ' Fetches the owner through UserInformation.LoadById, passing the base Provider and an
        ' empty string as third argument, and takes its DisplayName.
        .OwnerDisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.OwnerId, "").DisplayName

        ' Same title choice as the LoadAll fill: DocumentTitle for DocumentTable, FileTitle
        ' otherwise.
        If .TableId = Enums.TableId.DocumentTable Then
          .Name = dr.DocumentTitle
        Else
          .Name = dr.FileTitle
        End If

      End With
    End Sub

    ''' <summary>
    ''' Fills the properties of a new subscription object in the list or is used to add subscription users
    ''' </summary>
    ''' <param name="ObjectData">Subscription to fill</param>
    ''' <param name="dr">Data reader row</param>
    ''' <param name="isNewObject">True if the subscription was just created</param>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Subscription.Subscription, ByVal dr As SubscriptionLoadReadyToSendMessage, ByVal isNewObject As Boolean)
      ' isNewObject limits copying of the subscription fields to the first row of each group;
      ' every call, new or not, appends exactly one user built from the current row.
      With ObjectData
        If isNewObject Then

          ' OwnerId is copied here, unlike in the basic fills, so it is set on the objects in the
          ' ready-to-send list.
          .OwnerId = dr.OwnerId

          .SubscriptionId = dr.SubscriptionId
          .RecordId = dr.RecordId
          .TableId = dr.TableId

          .ProjectManagement = dr.ProjectManagement
          .ProjectNotes = dr.ProjectNotes
          .ProjectPermissions = dr.ProjectPermissions
          .ProjectProperties = dr.ProjectProperties
          .DocumentManagement = dr.DocumentManagement
          .DocumentNotes = dr.DocumentNotes
          .DocumentProperties = dr.DocumentProperties

          .EmailModel = dr.EmailModel
          .EmailDay = dr.EmailDay
          .EmailTime = dr.EmailTime

          ' ObjectName arrives already chosen by the procedure, so no table-based choice between
          ' titles is made here.
          .Name = dr.ObjectName

        End If

        ' The user is built only from columns of the joined row, with no further query, unlike the
        ' fills that call SubscriptionUser.LoadBySubscriptionId.
        Dim subscriptionUser As New GartaNia.Fundamentals.Model.Subscription.SubscriptionUser(DatabaseProvider)
        subscriptionUser.SubscriptionUserId = dr.SubscriptionUserId
        subscriptionUser.SubscriptionId = dr.SubscriptionId
        subscriptionUser.UserId = dr.UserId
        ' These are the stored times from the database; Save, by contrast, resets both to UTC now
        ' for every user it writes.
        subscriptionUser.EmailLastNotification = dr.EmailNotification
        subscriptionUser.UILastViewed = dr.UILastViewed
        subscriptionUser.UserName = dr.UserName
        ' MaxActionDate is read only from this result set; no other wrapper in this class resolves
        ' it.
        subscriptionUser.MaxActionDate = dr.MaxActionDate

        ' Appends to the list that LoadReadyToSendMessage assigns when it first creates the
        ' subscription.
        ObjectData.SubscriptionUsersWithoutLoad.Add(subscriptionUser)

      End With
    End Sub

    ''' <summary>
    ''' Sends no parameters, so which rows count as ready is decided by the procedure; returns an
    ''' open reader with CloseConnection.
    ''' </summary>
    Private Function SubscriptionLoadReadyToSendMessge_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadReadyToSendMessage", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns every subscription row for the given record and table, each with users, the owner's
    ''' display name and a title-based Name; unlike LoadByObject, no owner is passed.
    ''' </summary>
    Public Overrides Function LoadAllByObject(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.Subscription)
      Dim ds As SubscriptionLoadAllByObject = Nothing
      Try
        ds = New SubscriptionLoadAllByObject(SubscriptionLoadAllByObject_DR(recordId, tableId))
        While ds.Read
          Dim item As New GartaNia.Fundamentals.Model.Subscription.Subscription(DatabaseProvider)
          FillProperties(item, ds)
          list.Add(item)
        End While
      Finally
        If ds IsNot Nothing Then
          ds.Close()
        End If
      End Try
      Return list
    End Function

    ''' <summary>
    ''' Only the record and table are sent; SubscriptionLoadByObject_DR, in contrast, also sends the
    ''' current user as owner.
    ''' </summary>
    Private Function SubscriptionLoadAllByObject_DR(ByVal recordId As Integer, ByVal tableid As Enums.TableId) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_LoadAllByObject", cn)
      cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      cm.Parameters.Add("@tableId", SqlDbType.Int).Value = tableid
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region "SubscriptionLoadAll"

    ''' <summary>
    ''' Basic column set plus FileTitle and DocumentTitle; both title columns must be present in the
    ''' result even though the fill reads only one of them per row.
    ''' </summary>
    Private Class SubscriptionLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Both title names are resolved up front, so the procedure must return both columns
      ''' whichever table a row belongs to.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

        _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
        _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
      End Sub

      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property

      ''' <summary>
      ''' Read by the fill for rows whose TableId is not DocumentTable.
      ''' </summary>
      Private _FileTitle As Int32
      Public ReadOnly Property FileTitle() As String
        Get
          Return GartaNiaDB.GetString(_FileTitle)
        End Get
      End Property

      ''' <summary>
      ''' Read by the fill only for DocumentTable rows.
      ''' </summary>
      Private _DocumentTitle As Int32
      Public ReadOnly Property DocumentTitle() As String
        Get
          Return GartaNiaDB.GetString(_DocumentTitle)
        End Get
      End Property


    End Class

    ''' <summary>
    ''' Maps joined subscription-and-user rows: the subscription columns repeat on every row, and
    ''' the trailing user columns describe one subscription user each.
    ''' </summary>
    Private Class SubscriptionLoadReadyToSendMessage
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 21 columns, and the matching fill reads all 21, so none of them can be dropped
      ''' here without changing that fill.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

        ' ObjectName stands in place of the two title columns that the other wrappers read.
        _ObjectName = GartaNiaDB.SQLDataReader.GetOrdinal("ObjectName")

        _SubscriptionUserId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionUserId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _EmailNotification = GartaNiaDB.SQLDataReader.GetOrdinal("EmailNotification")
        _UILastViewed = GartaNiaDB.SQLDataReader.GetOrdinal("UILastViewed")
        _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
        _MaxActionDate = GartaNiaDB.SQLDataReader.GetOrdinal("MaxActionDate")
      End Sub

      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property

      Private _ObjectName As Int32
      Public ReadOnly Property ObjectName() As String
        Get
          Return GartaNiaDB.GetString(_ObjectName)
        End Get
      End Property

      ''' <summary>
      ''' These fields are declared Integer rather than Int32; in Visual Basic both name the same
      ''' type.
      ''' </summary>
      Private _SubscriptionUserId As Integer
      Public ReadOnly Property SubscriptionUserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionUserId)
        End Get
      End Property

      Private _UserId As Integer
      Public ReadOnly Property UserId As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      ''' <summary>
      ''' The EmailNotification column is exposed as a Date and becomes the user's
      ''' EmailLastNotification in the fill.
      ''' </summary>
      Private _EmailNotification As Integer
      Public ReadOnly Property EmailNotification As Date
        Get
          Return GartaNiaDB.GetDateTime(_EmailNotification)
        End Get
      End Property

      Private _UILastViewed As Integer
      Public ReadOnly Property UILastViewed As Date
        Get
          Return GartaNiaDB.GetDateTime(_UILastViewed)
        End Get
      End Property

      Private _UserName As Integer
      Public ReadOnly Property UserName As String
        Get
          Return GartaNiaDB.GetString(_UserName)
        End Get
      End Property

      Private _MaxActionDate As Integer
      Public ReadOnly Property MaxActionDate As Date
        Get
          Return GartaNiaDB.GetDateTime(_MaxActionDate)
        End Get
      End Property


    End Class
#End Region

#Region "SubscriptionLoadAllByObject"

    ''' <summary>
    ''' Same columns as SubscriptionLoadAll; a separate type sends rows to the fill that also copies
    ''' OwnerId and loads the owner's name.
    ''' </summary>
    Private Class SubscriptionLoadAllByObject
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every name here must appear in the output of Subscription_LoadAllByObject.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscriptionId")
        _OwnerId = GartaNiaDB.SQLDataReader.GetOrdinal("OwnerId")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")

        _ProjectManagement = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectManagement")
        _ProjectProperties = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectProperties")
        _ProjectNotes = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectNotes")
        _ProjectPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("ProjectPermissions")

        _DocumentManagement = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentManagement")
        _DocumentProperties = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentProperties")
        _DocumentNotes = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNotes")

        _EmailModel = GartaNiaDB.SQLDataReader.GetOrdinal("EmailModel")
        _EmailDay = GartaNiaDB.SQLDataReader.GetOrdinal("EmailDay")
        _EmailTime = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTime")

        _FileTitle = GartaNiaDB.SQLDataReader.GetOrdinal("FileTitle")
        _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
      End Sub

      Private _SubscriptionId As Int32
      Public ReadOnly Property SubscriptionId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_SubscriptionId)
        End Get
      End Property

      ''' <summary>
      ''' Copied into the subscription's OwnerId and also used to look up the owner's display name.
      ''' </summary>
      Private _OwnerId As Int32
      Public ReadOnly Property OwnerId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_OwnerId)
        End Get
      End Property

      Private _RecordId As Int32
      Public ReadOnly Property RecordId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Private _TableId As Int32
      Public ReadOnly Property TableId() As Int32
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Private _ProjectManagement As Int32
      Public ReadOnly Property ProjectManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectManagement)
        End Get
      End Property

      Private _ProjectProperties As Int32
      Public ReadOnly Property ProjectProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectProperties)
        End Get
      End Property

      Private _ProjectNotes As Int32
      Public ReadOnly Property ProjectNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectNotes)
        End Get
      End Property

      Private _ProjectPermissions As Int32
      Public ReadOnly Property ProjectPermissions() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_ProjectPermissions)
        End Get
      End Property

      Private _DocumentManagement As Int32
      Public ReadOnly Property DocumentManagement() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentManagement)
        End Get
      End Property

      Private _DocumentProperties As Int32
      Public ReadOnly Property DocumentProperties() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentProperties)
        End Get
      End Property

      Private _DocumentNotes As Int32
      Public ReadOnly Property DocumentNotes() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_DocumentNotes)
        End Get
      End Property

      Private _EmailModel As Int32
      Public ReadOnly Property EmailModel() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailModel)
        End Get
      End Property

      Private _EmailDay As Int32
      Public ReadOnly Property EmailDay() As Integer
        Get
          Return GartaNiaDB.GetInteger(_EmailDay)
        End Get
      End Property

      Private _EmailTime As Int32
      Public ReadOnly Property EmailTime() As String
        Get
          Return GartaNiaDB.GetString(_EmailTime)
        End Get
      End Property

      Private _FileTitle As Int32
      Public ReadOnly Property FileTitle() As String
        Get
          Return GartaNiaDB.GetString(_FileTitle)
        End Get
      End Property

      Private _DocumentTitle As Int32
      Public ReadOnly Property DocumentTitle() As String
        Get
          Return GartaNiaDB.GetString(_DocumentTitle)
        End Get
      End Property


    End Class
#End Region

#Region " Get Subscription Id by recordId, tableId, subscribedUserId "
    ''' <summary>
    ''' Returns the integer the procedure RETURNs for this record, table and user; the code passes
    ''' it on unchanged, so what 0 or a negative value means is decided by the procedure.
    ''' </summary>
    Public Overrides Function GetSubscriptionIdByObjectAndSubscribedUserId(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal subscribedUserId As Integer) As Integer
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("Subscription_GetSubscriptionIdByObjectAndSubscribedUserId", cn)
      Try
        With cm.Parameters
          .Add("@RecordId", SqlDbType.Int).Value = recordId
          ' CInt sends the enum's numeric value to match the Int parameter.
          .Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
          .Add("@UserId", SqlDbType.Int).Value = subscribedUserId
          ' ReturnValue direction captures the procedure's RETURN value; the parameter name is
          ' used only to read it back below.
          .Add("@Result_SubscriptionId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure

        ' Open is inside the Try, so the Finally closes the connection even when opening or
        ' executing fails.
        cn.Open()
        cm.ExecuteNonQuery()

        ' Read after ExecuteNonQuery; the Finally still runs after Return, so the connection is
        ' closed before the caller receives the id.
        Dim result_SubscriptionId As Integer = CType(cm.Parameters("@Result_SubscriptionId").Value, Integer)
        Return result_SubscriptionId

      Finally
        cn.Close()
      End Try
    End Function

#End Region

  End Class
End Namespace
