' Implements the SQL Server side of search result views. Each public method runs one stored
' procedure through Microsoft.Data.SqlClient, and either reads back the procedure's return value
' or wraps its reader in one of the nested column-mapping classes. The load and search methods
' share one pattern. A private _DR function opens a connection and returns a reader tied to it. A
' wrapper resolves the column ordinals. The FillProperties overload chosen by the wrapper type
' then copies each row into a new model object. Filling also looks up creator and editor display
' names and, on some paths, the view's columns, so each row costs extra queries. Save writes the
' view row first and then replaces its stored columns.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNiaDB

Namespace Model.Providers.Database
''' <summary>
''' Database-backed override of the model's SearchResultView provider; every connection it opens
''' uses DatabaseProvider.ConnectionString.
''' </summary>
Public Class SearchResultView
  Inherits GartaNia.Fundamentals.Model.Providers.SearchResultView

  ''' <summary>
  ''' Hands the provider to the base, which keeps it as Provider; DatabaseProvider reads it back
  ''' from there.
  ''' </summary>
  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Shadows the base member with a typed view of Me.Provider so the methods here can reach
  ''' ConnectionString, UserId and SearchResultViewColumn; CType throws InvalidCastException if the
  ''' stored provider is not of this Provider type.
  ''' </summary>
  Private Shadows ReadOnly Property DatabaseProvider() As Provider
    Get
      Return CType(Me.Provider, Provider)
    End Get
  End Property

  ''' <summary>
  ''' Runs SearchResultView_CheckName and turns the procedure's integer return value into a Boolean:
  ''' 0 gives False, any other value gives True.
  ''' </summary>
  Public Overrides Function CheckName(ByVal searchResultViewId As Integer, ByVal name As String) As Boolean
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_CheckName", connection)
    command.Parameters.Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultViewId
    command.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = name
    ' A ReturnValue parameter receives the procedure's RETURN status rather than a result set,
    ' which is why ExecuteNonQuery is enough here.
    command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
    command.CommandType = CommandType.StoredProcedure

    Try
      connection.Open()
      command.ExecuteNonQuery()
    Finally
      connection.Close()
    End Try

    ' Reading the parameter after Close works because return values are filled in once
    ' ExecuteNonQuery completes, not when the connection closes.
    Dim result As Boolean = CType(command.Parameters("@ReturnId").Value, Boolean)
    connection.Dispose()
    Return result
  End Function

  ''' <summary>
  ''' Runs SearchResultView_Delete for one id and returns nothing; errors from Open or the procedure
  ''' still propagate after the Finally closes the connection.
  ''' </summary>
  Public Overrides Sub Delete(ByVal searchResultViewId As Integer)
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_Delete", connection)
    Try
      command.Parameters.Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultViewId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()

      command.ExecuteNonQuery()
    Finally
      connection.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Lists the views the SearchResultView_Search procedure matches for searchString, which also
  ''' receives the current user's id from DatabaseProvider.UserId; an empty result set yields an
  ''' empty list, not Nothing.
  ''' </summary>
  Public Overrides Function [Search](ByVal searchString As String) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.SearchResultView)
    Dim result As New GartaNiaObjectList(Of Model.SearchResultView)
    Dim reader As SearchResultView_Search = Nothing
    Try
      ' The _DR call opens the connection; if it throws, reader stays Nothing and the Finally
      ' skips Close.
      reader = New SearchResultView_Search(SearchResultView_Search_DR(searchString))
      While reader.Read()
        ' Each row gets a fresh model object created against the provider; the Search overload of
        ' FillProperties leaves Shared and Columns as Create set them.
        Dim objectData As Model.SearchResultView = Model.SearchResultView.Create(DatabaseProvider)
        FillProperties(objectData, reader)
        result.Add(objectData)
      End While
    Finally
      If Not reader Is Nothing Then
        reader.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Same loop as Search but keyed on the userId passed in rather than the provider's current user;
  ''' its FillProperties overload also fetches columns, so each row adds one column query plus two
  ''' user lookups.
  ''' </summary>
  Public Overrides Function LoadSearchResultViewsForUser(userId As Integer) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.SearchResultView)
    Dim result As New GartaNiaObjectList(Of Model.SearchResultView)
    Dim reader As SearchResultView_LoadAllForUser = Nothing
    Try
      reader = New SearchResultView_LoadAllForUser(SearchResultView_LoadAllForUser_DR(userId))
      While reader.Read()
        Dim objectData As Model.SearchResultView = Model.SearchResultView.Create(DatabaseProvider)
        FillProperties(objectData, reader)
        result.Add(objectData)
      End While
    Finally
      If Not reader Is Nothing Then
        reader.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Returns Nothing when the procedure yields no row; because the loop creates a new object per
  ''' row, if several rows came back the last one's values would be returned.
  ''' </summary>
  Public Overrides Function LoadById(ByVal searchResultViewId As Integer) As Fundamentals.Model.SearchResultView
    Dim result As Model.SearchResultView = Nothing
    Dim reader As SearchResultView_LoadById = Nothing
    Try
      reader = New SearchResultView_LoadById(SearchResultView_LoadById_DR(searchResultViewId))
      While reader.Read()
        result = Model.SearchResultView.Create(DatabaseProvider)
        FillProperties(result, reader)
      End While
    Finally
      If Not reader Is Nothing Then
        reader.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Loads every view SearchResultView_LoadAll returns, with no parameter passed; as with Search,
  ''' Shared and Columns are not filled.
  ''' </summary>
  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.SearchResultView)
    Dim result As New GartaNiaObjectList(Of Model.SearchResultView)
    Dim reader As SearchResultView_LoadAll = Nothing
    Try
      reader = New SearchResultView_LoadAll(SearchResultView_LoadAll_DR())
      While reader.Read()
        Dim objectData As Model.SearchResultView = Model.SearchResultView.Create(DatabaseProvider)
        FillProperties(objectData, reader)
        result.Add(objectData)
      End While
    Finally
      If Not reader Is Nothing Then
        reader.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Overloads are picked at compile time by the wrapper type, so each load path maps exactly the
  ''' columns its own procedure returns. Display names come from UserInformation.LoadById, once for
  ''' the creator and once for the last editor, each with an empty string as third argument.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal objectData As Model.SearchResultView, ByVal dr As SearchResultView_LoadAll)

    objectData.SearchResultViewId = dr.SearchResultViewId
    objectData.Name = dr.Name
    objectData.CreatedBy = dr.CreatedBy
    objectData.Created = dr.Created
    objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
    objectData.LastEditedBy = dr.LastEditedBy
    objectData.LastEdited = dr.LastEdited
    objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
    ' Every overload here marks the view as CustomView, whatever the row holds.
    objectData.Type = SearchResultViewType.CustomView

  End Sub

  ''' <summary>
  ''' Same mapping as the LoadAll overload; the two sharing flags this wrapper exposes are not
  ''' copied.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal objectData As Model.SearchResultView, ByVal dr As SearchResultView_Search)

    objectData.SearchResultViewId = dr.SearchResultViewId
    objectData.Name = dr.Name
    objectData.CreatedBy = dr.CreatedBy
    objectData.Created = dr.Created
    objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
    objectData.LastEditedBy = dr.LastEditedBy
    objectData.LastEdited = dr.LastEdited
    objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
    objectData.Type = SearchResultViewType.CustomView

  End Sub

  ''' <summary>
  ''' The only overload that reads a single Shared column; it also loads the view's columns through
  ''' the provider's SearchResultViewColumn.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal objectData As Model.SearchResultView, ByVal dr As SearchResultView_LoadById)
    With objectData
      .SearchResultViewId = dr.SearchResultViewId
      .Name = dr.Name
      .CreatedBy = dr.CreatedBy
      .Created = dr.Created
      .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
      .LastEditedBy = dr.LastEditedBy
      .LastEdited = dr.LastEdited
      .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
      .Shared = dr.Shared
      ' Reads .SearchResultViewId back from the object, so it depends on the assignment at the top
      ' of this With block.
      .Columns = DatabaseProvider.SearchResultViewColumn.LoadBySearchResultViewId(.SearchResultViewId)
      .Type = SearchResultViewType.CustomView
    End With
  End Sub

  ''' <summary>
  ''' Sharing arrives as two flags. The view counts as shared if either is set: SharedToGroups False
  ''' with SharedToUsers True gives Shared True, and only both False gives False.
  ''' </summary>
  Private Overloads Sub FillProperties(ByVal objectData As Model.SearchResultView, ByVal dr As SearchResultView_LoadAllForUser)
    objectData.SearchResultViewId = dr.SearchResultViewId
    objectData.Name = dr.Name
    objectData.Shared = ((dr.SharedToGroups) Or (dr.SharedToUsers))
    objectData.CreatedBy = dr.CreatedBy
    objectData.Created = dr.Created
    ' Unlike the other lookups, the creator's lookup passes the label for "@General_UnknownUser"
    ' instead of an empty string as third argument; the editor's lookup below still passes an
    ' empty string.
    objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, Label.GetLabel("@General_UnknownUser", DatabaseProvider)).DisplayName
    objectData.LastEditedBy = dr.LastEditedBy
    objectData.LastEdited = dr.LastEdited
    objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
    objectData.Columns = DatabaseProvider.SearchResultViewColumn.LoadBySearchResultViewId(dr.SearchResultViewId)
    objectData.Type = SearchResultViewType.CustomView
  End Sub

  Private Function SearchResultView_LoadById_DR(ByVal userId As Integer) As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_LoadById", connection)
    command.Parameters.Add("@SearchResultViewId", SqlDbType.Int).Value = userId
    command.CommandType = CommandType.StoredProcedure

    connection.Open()
    Return command.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  Private Function SearchResultView_Search_DR(ByVal searchString As String) As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_Search", connection)
    command.Parameters.Add("@SearchString", SqlDbType.NVarChar).Value = searchString
    command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
    command.CommandType = CommandType.StoredProcedure

    connection.Open()
    Return command.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  Private Function SearchResultView_LoadAllForUser_DR(ByVal userId As Integer) As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_LoadAllForUser", connection)
    command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
    command.CommandType = CommandType.StoredProcedure

    connection.Open()
    Return command.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Takes no parameters; the procedure alone decides which rows come back.
  ''' </summary>
  Private Function SearchResultView_LoadAll_DR() As SqlDataReader
    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_LoadAll", connection)
    command.CommandType = CommandType.StoredProcedure

    connection.Open()
    Return command.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  ''' <summary>
  ''' Saves the view and returns the id the procedure reports as its return value, writing that id
  ''' back into the object. Any exception is caught and 0 is returned instead, with the Finally
  ''' still closing the connection.
  ''' </summary>
  Public Overrides Function Save(ByVal searchResultView As Fundamentals.Model.SearchResultView) As Integer

    Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim command As New SqlCommand("SearchResultView_Save", connection)
    Try
      With command.Parameters
        .Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultView.SearchResultViewId
        .Add("@Name", SqlDbType.NVarChar, 50).Value = searchResultView.Name
        ' Both creator and editor are set to the current provider user; for an existing row, what
        ' happens to the creator is decided by the procedure.
        .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      command.CommandType = CommandType.StoredProcedure

      connection.Open()

      command.ExecuteNonQuery()
      Dim id As Integer = CType(command.Parameters("@ReturnId").Value, Integer)
      searchResultView.SearchResultViewId = id

      ' Columns are replaced, not merged. When the list is not Nothing, all stored columns for the
      ' id are deleted, then each column is stamped with the id and saved. An empty list therefore
      ' clears the view's columns, while Nothing leaves the stored ones untouched.
      If Not searchResultView.Columns Is Nothing Then
        DatabaseProvider.SearchResultViewColumn.DeleteBySearchResultViewId(id)
        For Each column As Fundamentals.Model.SearchResultViewColumn In searchResultView.Columns
          column.SearchResultViewId = id
          ' A failure here ends the loop and makes Save return 0. The view row, the deletion of
          ' old columns and the columns saved so far stay as they are.
          column.Save()
        Next
      End If

      Return id
    Catch ex As Exception
      Return 0
    Finally
      connection.Close()
    End Try
  End Function

  ''' <summary>
  ''' Typed row accessor over the LoadById reader; the fields hold column ordinals rather than
  ''' values, which is why even Name and Created are Integer fields.
  ''' </summary>
  Private Class SearchResultView_LoadById
    Inherits Provider.StoredProcedureWrapperBase


    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _SearchResultViewId As Integer
    Private _Name As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _Shared As Integer

    ''' <summary>
    ''' Resolves each column position by name once so the getters read by index;
    ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure stops returning a
    ''' listed column.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _SearchResultViewId = SQLDataReader.GetOrdinal("SearchResultViewId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _Shared = SQLDataReader.GetOrdinal("Shared")
    End Sub

    Public ReadOnly Property SearchResultViewId() As Integer
      Get
        Return GetInteger(_SearchResultViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Created() As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    ''' <summary>
    ''' Bracketed because Shared is a Visual Basic keyword.
    ''' </summary>
    Public ReadOnly Property [Shared]() As Boolean
      Get
        Return GetBoolean(_Shared)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Same shape as SearchResultView_LoadById but with two sharing flags in place of Shared,
  ''' matching what SearchResultView_Search returns.
  ''' </summary>
  Private Class SearchResultView_Search
    Inherits Provider.StoredProcedureWrapperBase


    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _SearchResultViewId As Integer
    Private _Name As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _SharedToUsers As Integer
    Private _SharedToGroups As Integer

    ''' <summary>
    ''' Both sharing columns must be present in the Search result set, or this throws before any row
    ''' is mapped.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _SearchResultViewId = SQLDataReader.GetOrdinal("SearchResultViewId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _SharedToUsers = SQLDataReader.GetOrdinal("SharedToUsers")
      _SharedToGroups = SQLDataReader.GetOrdinal("SharedToGroups")
    End Sub

    Public ReadOnly Property SearchResultViewId() As Integer
      Get
        Return GetInteger(_SearchResultViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Created() As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    Public ReadOnly Property SharedToUsers() As Boolean
      Get
        Return GetBoolean(_SharedToUsers)
      End Get
    End Property

    Public ReadOnly Property SharedToGroups() As Boolean
      Get
        Return GetBoolean(_SharedToGroups)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Same column set as SearchResultView_Search; a separate type lets FillProperties select the
  ''' overload that also loads columns and combines the sharing flags.
  ''' </summary>
  Private Class SearchResultView_LoadAllForUser
    Inherits Provider.StoredProcedureWrapperBase


    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _SearchResultViewId As Integer
    Private _Name As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _SharedToUsers As Integer
    Private _SharedToGroups As Integer

    Protected Overrides Sub GetOrdinal()
      _SearchResultViewId = SQLDataReader.GetOrdinal("SearchResultViewId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _SharedToUsers = SQLDataReader.GetOrdinal("SharedToUsers")
      _SharedToGroups = SQLDataReader.GetOrdinal("SharedToGroups")
    End Sub

    Public ReadOnly Property SearchResultViewId() As Integer
      Get
        Return GetInteger(_SearchResultViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Created() As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

    Public ReadOnly Property SharedToUsers() As Boolean
      Get
        Return GetBoolean(_SharedToUsers)
      End Get
    End Property

    Public ReadOnly Property SharedToGroups() As Boolean
      Get
        Return GetBoolean(_SharedToGroups)
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Only the identity and audit columns; no sharing column is read from the LoadAll result set.
  ''' </summary>
  Private Class SearchResultView_LoadAll
    Inherits Provider.StoredProcedureWrapperBase


    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Private _SearchResultViewId As Integer
    Private _Name As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer

    ''' <summary>
    ''' Adding a column to this procedure's mapping needs a field, a line here and a matching
    ''' property.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _SearchResultViewId = SQLDataReader.GetOrdinal("SearchResultViewId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
    End Sub

    Public ReadOnly Property SearchResultViewId() As Integer
      Get
        Return GetInteger(_SearchResultViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Created() As DateTime
      Get
        Return GetDateTime(_Created)
      End Get
    End Property

    Public ReadOnly Property CreatedBy() As Integer
      Get
        Return GetInteger(_CreatedBy)
      End Get
    End Property

    Public ReadOnly Property LastEdited() As DateTime
      Get
        Return GetDateTime(_LastEdited)
      End Get
    End Property

    Public ReadOnly Property LastEditedBy() As Integer
      Get
        Return GetInteger(_LastEditedBy)
      End Get
    End Property

  End Class

End Class
End Namespace
