' Reads and writes favourite tabs through SQL Server stored procedures, and maps the result rows
' onto Model.Favourites.FavouriteTab objects. Each load method calls a private helper ending in
' _DR, which opens a connection and returns a SqlDataReader bound to it with
' CommandBehavior.CloseConnection. The load method wraps that reader in a nested class that caches
' column ordinals, then passes each row to the FillProperties overload matching that wrapper. The
' write methods Delete, Save and SaveSort each open a connection, run ExecuteNonQuery and close it
' in a Finally. Every query takes its connection string from DatabaseProvider, and Save and
' SaveSort also take the current user id from it.
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Favourites

Namespace Model.Providers.Database.Favourites
  ''' <summary>
  ''' Overrides the operations of the base favourite-tab provider with stored procedure calls. Each
  ''' public method builds its own connection, so calls share no open state between them.
  ''' </summary>
  Public Class FavouriteTab
    Inherits Model.Providers.Favourites.FavouriteTab
    ''' <summary>
    ''' The object passed here is what DatabaseProvider later casts, so it must be usable as the
    ''' Provider type in scope in this namespace, or the first query fails at that cast.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives typed access to the ConnectionString and UserId members that every query in this class
    ''' reads. The cast is repeated on each access rather than cached.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Removes one tab by id through FavouriteTab_Delete. No rows-affected count is checked, so an
    ''' id that matches nothing returns without error.
    ''' </summary>
    Public Overrides Sub Delete(ByVal favouriteTabId As Integer)
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_Delete", Connection)

      Try
        Command.Parameters.Add("@FavouriteTabId", SqlDbType.Int).Value = favouriteTabId
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        ' If the procedure raises an error, it propagates to the caller after the Finally below
        ' has closed the connection.
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Inserts or updates a tab through FavouriteTab_Save and returns the integer that the
    ''' procedure passes back with RETURN. Whether a FavouriteTabId of 0 means insert is decided by
    ''' the procedure, not here.
    ''' </summary>
    Public Overrides Function Save(ByVal favouriteTab As Model.Favourites.FavouriteTab) As Integer
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_Save", Connection)

      Try
        With Command.Parameters
          .Add("@FavouriteTabId", SqlDbType.Int).Value = favouriteTab.FavouriteTabId
          ' The declared sizes of 255 and 20 characters on the text parameters set the parameter
          ' size sent to the server, so the procedure sees text clipped to those lengths.
          .Add("@Name", SqlDbType.NVarChar, 255).Value = favouriteTab.Name
          .Add("@RecordId", SqlDbType.Int).Value = favouriteTab.RecordId
          ' The TableId enum is sent as its underlying integer. FillProperties turns it back into
          ' the enum on load.
          .Add("@TableId", SqlDbType.Int).Value = CInt(favouriteTab.TableId)
          .Add("@UserId", SqlDbType.Int).Value = favouriteTab.UserId
          .Add("@Colour", SqlDbType.NVarChar, 20).Value = favouriteTab.Colour
          .Add("@IconId", SqlDbType.Int).Value = favouriteTab.IconId
          ' The editor is always the provider's current user, not a value carried on the tab
          ' object, so callers cannot set LastEditedBy through the model.
          .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
          .Add("@FontColour", SqlDbType.NVarChar, 20).Value = favouriteTab.FontColour

        End With
        ' A ReturnValue parameter receives the procedure's RETURN status. Its value can only be
        ' read after ExecuteNonQuery has completed, which is why it is read on the Return line
        ' below.
        Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Command.ExecuteNonQuery()
        ' Returning from inside the Try still runs the Finally, so the connection is closed after
        ' the value has been read.
        Return CInt(Command.Parameters("@ReturnId").Value)

      Finally
        Connection.Close()
      End Try

    End Function

    ''' <summary>
    ''' Builds a list of every row that FavouriteTab_LoadByUserId returns for the user, with showAll
    ''' passed through as a bit. When there are no rows, the result is an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByUserId(ByVal userId As Integer, Optional showAll As Boolean = False) As GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
      Dim FavouriteTabs As New GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
      ' The variable is declared outside the Try so the Finally can see it. If the helper throws
      ' before assignment, it stays Nothing and the Close call is skipped.
      Dim idr As FavouriteTabLoadByUserId

      Try
        ' The helper has already opened the connection. From here on, closing the wrapper is what
        ' is relied on to release it, via CloseConnection.
        idr = New FavouriteTabLoadByUserId(FavouriteTabLoadByUserId_DR(userId, showAll))
        'Populate the collection
        While idr.Read()
          ' Each row gets a fresh model object built with the same database provider, so later
          ' Save or Delete calls on it reach the same database.
          Dim FavouriteTab As New Model.Favourites.FavouriteTab(DatabaseProvider)
          FillProperties(FavouriteTab, idr)
          FavouriteTabs.Add(FavouriteTab)
        End While

      Finally
        ' Runs on both normal exit and exceptions, so a failure inside FillProperties still closes
        ' the reader and the connection behind it.
        If idr IsNot Nothing Then idr.Close()
      End Try
      Return FavouriteTabs
    End Function

    ''' <summary>
    ''' This overload is chosen at compile time by the wrapper type of dr. It copies every column
    ''' exposed by the LoadByUserId result, including the creator display name and the user, group
    ''' and view lists.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Favourites.FavouriteTab, ByVal dr As FavouriteTabLoadByUserId)

      With ObjectData
        .FavouriteTabId = dr.FavouriteTabId
        ' A row with FavouriteTabId 0 gets a localised label for the key "@General_RecentlyUsed"
        ' as its name, and the stored Name column is ignored. Any other id, for example 42, uses
        ' dr.Name as returned.
        If dr.FavouriteTabId = 0 Then
          .Name = GartaNia.Fundamentals.Label.GetLabel("@General_RecentlyUsed", DatabaseProvider)
        Else
          .Name = dr.Name
        End If

        .RecordId = dr.RecordId
        ' The stored integer is cast straight to the TableId enum. A number with no named member
        ' still converts and is kept as that raw value.
        .TableId = CType(dr.TableId, TableId)
        .UserId = dr.UserId
        .Colour = dr.Colour
        .IconId = dr.IconId
        .Created = dr.Created
        .CreatedById = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .SortOrder = dr.SortOrder
        ' The same direct cast applies to TabType.
        .TabType = CType(dr.TabType, TabType)
        .UserGroups = dr.UserGroups
        .UserNames = dr.UserNames
        ' The column arrives as an integer, so any non-zero value counts as editable. For example,
        ' 1 gives True, -1 gives True and 0 gives False.
        .CanEdit = dr.CanEdit <> 0 'Change to Boolean
        ' The wrapper reads this value from the column named CreatedByDisplayName, without the
        ' underscore used in the property name.
        .CreatedBy_DisplayName = dr.CreatedBy_DisplayName
        .ViewUserNames = dr.ViewUserNames
        .ViewUserGroups = dr.ViewUserGroups
        .FontColour = dr.FontColour
      End With
    End Sub

    ''' <summary>
    ''' Opens a connection and returns a live reader over FavouriteTab_LoadByUserId. The caller owns
    ''' the reader and must close it to release the connection.
    ''' </summary>
    Private Function FavouriteTabLoadByUserId_DR(ByVal userId As Integer, Optional showAll As Boolean = False) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_LoadByUserId", Connection)
      Command.CommandType = CommandType.StoredProcedure

      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      ' showAll is sent as a SQL bit, so False becomes 0 and True becomes 1.
      Command.Parameters.Add("@ShowAll", SqlDbType.Bit).Value = showAll

      ' Open sits outside the Try, because if opening fails there is nothing to close yet.
      Connection.Open()
      Try
        ' CloseConnection ties the connection's lifetime to the returned reader, since the local
        ' Connection variable goes out of scope when this function returns.
        Return (Command.ExecuteReader(CommandBehavior.CloseConnection))
      Catch
        Connection.Close()
        Throw
      End Try

    End Function


    ''' <summary>
    ''' Works like LoadByUserId but calls FavouriteTab_LoadAllowedByUserId with only the user id,
    ''' and returns an empty list when no rows come back.
    ''' </summary>
    Public Overrides Function LoadAllowedByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
      Dim FavouriteTabs As New GartaNiaObjectList(Of Model.Favourites.FavouriteTab)
      Dim idr As FavouriteTabLoadAllowedByUserId

      Try
        idr = New FavouriteTabLoadAllowedByUserId(FavouriteTabLoadAllowedByUserId_DR(userId))
        'Populate the collection
        While idr.Read()
          Dim FavouriteTab As New Model.Favourites.FavouriteTab(DatabaseProvider)
          FillProperties(FavouriteTab, idr)
          FavouriteTabs.Add(FavouriteTab)
        End While

      Finally
        If idr IsNot Nothing Then idr.Close()
      End Try
      Return FavouriteTabs
    End Function
    ''' <summary>
    ''' Overload for the allowed-tabs wrapper. That wrapper exposes no creator display name column,
    ''' so CreatedBy_DisplayName is not assigned here and keeps the value the new model object
    ''' starts with.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Favourites.FavouriteTab, ByVal dr As FavouriteTabLoadAllowedByUserId)

      With ObjectData
        .FavouriteTabId = dr.FavouriteTabId
        ' The same rule as in the by-user overload applies: an id of 0 takes the
        ' "@General_RecentlyUsed" label in place of the stored name.
        If dr.FavouriteTabId = 0 Then
          .Name = GartaNia.Fundamentals.Label.GetLabel("@General_RecentlyUsed", DatabaseProvider)
        Else
          .Name = dr.Name
        End If

        .RecordId = dr.RecordId
        .TableId = CType(dr.TableId, TableId)
        .UserId = dr.UserId
        .Colour = dr.Colour
        .IconId = dr.IconId
        .Created = dr.Created
        .CreatedById = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .SortOrder = dr.SortOrder
        .TabType = CType(dr.TabType, TabType)
        .UserGroups = dr.UserGroups
        .UserNames = dr.UserNames
        ' As above, any non-zero integer gives True.
        .CanEdit = dr.CanEdit <> 0 'Change to Boolean

        .ViewUserNames = dr.ViewUserNames
        .ViewUserGroups = dr.ViewUserGroups
        .FontColour = dr.FontColour
      End With
    End Sub

    ''' <summary>
    ''' Same open, ExecuteReader and close-on-failure pattern as the by-user helper, for
    ''' FavouriteTab_LoadAllowedByUserId.
    ''' </summary>
    Private Function FavouriteTabLoadAllowedByUserId_DR(ByVal userId As Integer) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_LoadAllowedByUserId", Connection)
      Command.CommandType = CommandType.StoredProcedure

      Command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      Connection.Open()
      Try
        Return (Command.ExecuteReader(CommandBehavior.CloseConnection))
      Catch
        Connection.Close()
        Throw
      End Try

    End Function


    ''' <summary>
    ''' Returns the tab for one id, or Nothing when the procedure returns no row. Callers must check
    ''' for Nothing before use.
    ''' </summary>
    Public Overrides Function LoadById(ByVal favouriteTabId As Integer) As Model.Favourites.FavouriteTab
      Dim FavouriteTab As Model.Favourites.FavouriteTab = Nothing

      Dim idr As FavouriteTabLoadById
      Try

        idr = New FavouriteTabLoadById(FavouriteTabLoadById_DR(favouriteTabId))
        'Populate the object
        If idr.Read() Then
          FavouriteTab = New Model.Favourites.FavouriteTab(DatabaseProvider)
          FillProperties(FavouriteTab, idr)
        End If

      Finally
        If idr IsNot Nothing Then idr.Close()
      End Try
      Return FavouriteTab
    End Function

    ''' <summary>
    ''' Overload for the single-tab wrapper. It has no zero-id label rule and sets none of the user,
    ''' group, view or CanEdit fields, because that result set does not expose them.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Favourites.FavouriteTab, ByVal dr As FavouriteTabLoadById)

      With ObjectData
        .FavouriteTabId = dr.FavouriteTabId
        ' The stored name is used as is, even for id 0, unlike the two list loads.
        .Name = dr.Name
        .RecordId = dr.RecordId
        .TableId = CType(dr.TableId, TableId)
        .UserId = dr.UserId
        .Colour = dr.Colour
        .IconId = dr.IconId
        .Created = dr.Created
        .CreatedById = dr.CreatedBy
        .CreatedBy_Name = dr.CreatedBy_Name
        .LastEdited = dr.LastEdited
        .LastEditedById = dr.LastEditedBy
        .LastEditedBy_Name = dr.LastEditedBy_Name
        .SortOrder = dr.SortOrder
        .TabType = CType(dr.TabType, TabType)
        .FontColour = dr.FontColour

      End With
    End Sub

    ''' <summary>
    ''' Same pattern again for FavouriteTab_LoadById, with the tab id as the only parameter.
    ''' </summary>
    Private Function FavouriteTabLoadById_DR(ByVal favouriteTabId As Integer) As SqlDataReader
      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_LoadById", Connection)
      Command.CommandType = CommandType.StoredProcedure

      Command.Parameters.Add("@FavouriteTabId", SqlDbType.Int).Value = favouriteTabId

      Connection.Open()
      Try
        Return (Command.ExecuteReader(CommandBehavior.CloseConnection))
      Catch
        Connection.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Rewrites the current user's tab order. It first clears that user's stored sort through
    ''' FavouriteTab_DeleteSort, then sends one FavouriteTab_SaveSort call per tab, in list order.
    ''' </summary>
    Public Overrides Sub SaveSort(ByVal favouriteTabs As GartaNiaObjectList(Of Model.Favourites.FavouriteTab))

      Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlCommand("FavouriteTab_DeleteSort", Connection)

      Try
        ' The user comes from the provider, not from the tabs, so the order is always stored
        ' against the caller's own user id.
        Command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
        Command.CommandType = CommandType.StoredProcedure
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try

      ' A Nothing list only clears the stored order. An empty list has the same effect, because
      ' the loop runs zero times.
      If Not favouriteTabs Is Nothing Then
        For Each favouriteTab As Model.Favourites.FavouriteTab In favouriteTabs
          ' Each call reuses the same SqlConnection object and reopens it after the previous
          ' Close, so exactly one command is on the connection at a time.
          Dim Command2 As New SqlCommand("FavouriteTab_SaveSort", Connection)

          ' Each call runs and closes on its own. If one throws, the loop stops after its Finally,
          ' the rows already sent stay stored, and later tabs are not sent.
          Try
            Command2.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            Command2.Parameters.Add("@FavouriteTabId", SqlDbType.Int).Value = favouriteTab.FavouriteTabId
            ' The value sent is the SortOrder already set on each object. This method does not
            ' number the tabs from their position in the list.
            Command2.Parameters.Add("@Sort", SqlDbType.Int).Value = favouriteTab.SortOrder
            Command2.CommandType = CommandType.StoredProcedure
            Connection.Open()
            Command2.ExecuteNonQuery()
          Finally
            Connection.Close()
          End Try

        Next
      End If
    End Sub

    ''' <summary>
    ''' Typed row accessor over the FavouriteTab_LoadByUserId reader. It resolves column positions
    ''' once and then reads each field by ordinal.
    ''' </summary>
    Private Class FavouriteTabLoadByUserId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These integer fields hold column ordinals, not row values. Each one is set in GetOrdinal
      ''' and passed to the matching getter.
      ''' </summary>
      Private _FavouriteTabId As Integer
      Private _Name As Integer
      Private _RecordId As Integer
      Private _TableId As Integer
      Private _UserId As Integer
      Private _Colour As Integer
      Private _IconId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabType As Integer
      Private _SortOrder As Integer
      Private _UserNames As Integer
      Private _CreatedBy_DisplayName As Integer
      Private _UserGroups As Integer
      Private _ViewUserNames As Integer
      Private _ViewUserGroups As Integer
      Private _CanEdit As Integer
      Private _FontColour As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up every column by name and stores its position. The names here must match the
      ''' procedure's result set, and because the lookup is by name, the order of columns in the
      ''' result does not matter.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FavouriteTabId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteTabId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Colour = GartaNiaDB.SQLDataReader.GetOrdinal("Colour")
        _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TabType = GartaNiaDB.SQLDataReader.GetOrdinal("TabType")
        _SortOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortOrder")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        ' The column name differs from the property name CreatedBy_DisplayName.
        _CreatedBy_DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedByDisplayName")
        _UserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("UserGroups")
        _ViewUserNames = GartaNiaDB.SQLDataReader.GetOrdinal("ViewUserNames")
        _ViewUserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("ViewUserGroups")
        _CanEdit = GartaNiaDB.SQLDataReader.GetOrdinal("CanEdit")
        _FontColour = GartaNiaDB.SQLDataReader.GetOrdinal("FontColour")
      End Sub

      Public ReadOnly Property FavouriteTabId() As Integer
        Get
          ' Every getter reads the current row of the wrapped reader at the cached ordinal, so its
          ' value changes after each Read.
          Return GartaNiaDB.GetInteger(_FavouriteTabId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property Colour() As String
        Get
          Return GartaNiaDB.GetString(_Colour)
        End Get
      End Property

      Public ReadOnly Property IconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IconId)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabType)
        End Get
      End Property

      Public ReadOnly Property SortOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortOrder)
        End Get
      End Property

      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_DisplayName() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_DisplayName)
        End Get
      End Property

      Public ReadOnly Property UserGroups() As String
        Get
          Return GartaNiaDB.GetString(_UserGroups)
        End Get
      End Property

      Public ReadOnly Property ViewUserNames() As String
        Get
          Return GartaNiaDB.GetString(_ViewUserNames)
        End Get
      End Property

      Public ReadOnly Property ViewUserGroups() As String
        Get
          Return GartaNiaDB.GetString(_ViewUserGroups)
        End Get
      End Property

      ''' <summary>
      ''' Exposed as an integer. The Boolean conversion is done in FillProperties.
      ''' </summary>
      Public ReadOnly Property CanEdit() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CanEdit)
        End Get
      End Property

      Public ReadOnly Property FontColour() As String
        Get
          Return GartaNiaDB.GetString(_FontColour)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Accessor over the FavouriteTab_LoadAllowedByUserId reader. It resolves the same columns as
    ''' the by-user wrapper except CreatedByDisplayName, so that column need not be in this
    ''' procedure's result.
    ''' </summary>
    Private Class FavouriteTabLoadAllowedByUserId
      Inherits Provider.StoredProcedureWrapperBase

      Private _FavouriteTabId As Integer
      Private _Name As Integer
      Private _RecordId As Integer
      Private _TableId As Integer
      Private _UserId As Integer
      Private _Colour As Integer
      Private _IconId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabType As Integer
      Private _SortOrder As Integer
      Private _UserNames As Integer
      Private _UserGroups As Integer
      Private _ViewUserNames As Integer
      Private _ViewUserGroups As Integer
      Private _CanEdit As Integer
      Private _FontColour As Integer


      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Name-based lookups for each of the columns cached in this class. The getters below return
      ''' these values in the same way as the by-user wrapper.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FavouriteTabId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteTabId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Colour = GartaNiaDB.SQLDataReader.GetOrdinal("Colour")
        _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _TabType = GartaNiaDB.SQLDataReader.GetOrdinal("TabType")
        _SortOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortOrder")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        _UserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("UserGroups")
        _ViewUserNames = GartaNiaDB.SQLDataReader.GetOrdinal("ViewUserNames")
        _ViewUserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("ViewUserGroups")
        _CanEdit = GartaNiaDB.SQLDataReader.GetOrdinal("CanEdit")
        _FontColour = GartaNiaDB.SQLDataReader.GetOrdinal("FontColour")

      End Sub

      Public ReadOnly Property FavouriteTabId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FavouriteTabId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property Colour() As String
        Get
          Return GartaNiaDB.GetString(_Colour)
        End Get
      End Property

      Public ReadOnly Property IconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IconId)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabType)
        End Get
      End Property

      Public ReadOnly Property SortOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortOrder)
        End Get
      End Property

      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Public ReadOnly Property UserGroups() As String
        Get
          Return GartaNiaDB.GetString(_UserGroups)
        End Get
      End Property

      Public ReadOnly Property ViewUserNames() As String
        Get
          Return GartaNiaDB.GetString(_ViewUserNames)
        End Get
      End Property

      Public ReadOnly Property ViewUserGroups() As String
        Get
          Return GartaNiaDB.GetString(_ViewUserGroups)
        End Get
      End Property

      Public ReadOnly Property CanEdit() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CanEdit)
        End Get
      End Property

      Public ReadOnly Property FontColour() As String
        Get
          Return GartaNiaDB.GetString(_FontColour)
        End Get
      End Property
    End Class


    ''' <summary>
    ''' Accessor over the FavouriteTab_LoadById reader. It covers only the tab's own columns and
    ''' audit fields, with no user, group, view or CanEdit data.
    ''' </summary>
    Private Class FavouriteTabLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Private _FavouriteTabId As Integer
      Private _Name As Integer
      Private _RecordId As Integer
      Private _TableId As Integer
      Private _UserId As Integer
      Private _Colour As Integer
      Private _IconId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _SortOrder As Integer
      Private _TabType As Integer
      Private _FontColour As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' SortOrder is looked up before TabType here, which has no effect, because each position is
      ''' found by name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _FavouriteTabId = GartaNiaDB.SQLDataReader.GetOrdinal("FavouriteTabId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
        _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
        _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
        _Colour = GartaNiaDB.SQLDataReader.GetOrdinal("Colour")
        _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
        _SortOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortOrder")
        _TabType = GartaNiaDB.SQLDataReader.GetOrdinal("TabType")
        _FontColour = GartaNiaDB.SQLDataReader.GetOrdinal("FontColour")
      End Sub

      Public ReadOnly Property FavouriteTabId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FavouriteTabId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property RecordId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property TableId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property UserId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property Colour() As String
        Get
          Return GartaNiaDB.GetString(_Colour)
        End Get
      End Property

      Public ReadOnly Property IconId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_IconId)
        End Get
      End Property

      Public ReadOnly Property Created() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name() As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property SortOrder() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SortOrder)
        End Get
      End Property

      Public ReadOnly Property TabType() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabType)
        End Get
      End Property

      Public ReadOnly Property FontColour() As String
        Get
          Return GartaNiaDB.GetString(_FontColour)
        End Get
      End Property
    End Class


  End Class
End Namespace
