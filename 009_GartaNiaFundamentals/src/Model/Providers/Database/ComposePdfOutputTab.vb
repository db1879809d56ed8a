' Reads and writes PDF output tab records through stored procedures on SQL Server. Each public
' method opens its own connection from the database provider's connection string. The load methods
' work in three steps: a private _DR helper opens a data reader, a nested wrapper class maps its
' columns to typed properties, and a FillProperties overload copies one row into a new model
' object. The reader owns its connection, so the caller must close the wrapper. Sorting can be
' saved on its own, one record at a time, without rewriting the rest of the record.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.GartaNiaDB

Namespace Model.Providers.Database
''' <summary>
''' Database-backed implementation of the output tab provider. It keeps no state of its own between
''' calls.
''' </summary>
Public Class ComposePdfOutputTab
  Inherits Model.Providers.ComposePdfOutputTab

  Public Sub New(ByVal provider As Model.Providers.Database.Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' The constructor only accepts a Database.Provider, so this cast of the inherited Provider
  ''' succeeds for instances built through it.
  ''' </summary>
  Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
    Get
      Return CType(Provider, Model.Providers.Database.Provider)
    End Get
  End Property

  ''' <summary>
  ''' Sends every editable field to the save procedure and returns the integer the procedure RETURNs
  ''' as the record id. If execution throws, the exception propagates after the connection is
  ''' closed, and no id is returned.
  ''' </summary>
  Public Overrides Function Save(ByVal composePdfOutputTab As Model.ComposePdfOutputTab) As Integer
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_Save", cn)
    Dim id As Integer = 0
    Try
      With cmd.Parameters
        ' The current id is passed in, so the procedure itself decides between insert and update.
        .Add("@ComposePdfOutputTabId", SqlDbType.Int).Value = composePdfOutputTab.ComposePdfOutputTabId
        .Add("@Name", SqlDbType.NVarChar, 255).Value = composePdfOutputTab.Name
        .Add("@Sorting", SqlDbType.Int).Value = composePdfOutputTab.Sorting
        .Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(composePdfOutputTab.Created)
        .Add("@CreatedBy", SqlDbType.Int).Value = composePdfOutputTab.CreatedBy
        .Add("@LastEdited", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(composePdfOutputTab.LastEdited)
        .Add("@LastEditedBy", SqlDbType.Int).Value = composePdfOutputTab.LastEditedBy
        ' For a ReturnValue parameter only the direction matters to SqlClient, not the name. It
        ' receives the procedure's RETURN status, which is 0 when the procedure ends without an
        ' explicit RETURN.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      cmd.ExecuteNonQuery()
      ' The value is read while the command is still in scope. The parameter keeps it after the
      ' connection closes.
      id = CInt(cmd.Parameters("@ReturnId").Value)
    Finally
      cn.Close()
    End Try
    Return id
  End Function

  ''' <summary>
  ''' Deletes by id in a single call. Closing the connection in Finally still happens if the
  ''' procedure raises an error.
  ''' </summary>
  Public Overrides Sub Delete(ByVal composePdfOutputTabId As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_Delete", cn)
    Try
      cmd.Parameters.Add("@ComposePdfOutputTabId", SqlDbType.Int).Value = composePdfOutputTabId
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      cmd.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Returns Nothing when the procedure yields no row. When it yields several rows, only the first
  ''' is used.
  ''' </summary>
  Public Overrides Function LoadById(ByVal composePdfOutputTabId As Integer) As Model.ComposePdfOutputTab
    Dim ret As Model.ComposePdfOutputTab = Nothing
    Dim dr As ComposePdfOutputTab_LoadById = Nothing
    Try
      ' The _DR helper hands over an open connection bound to the reader. If the helper throws, dr
      ' stays Nothing, which is why Finally checks for it.
      dr = New ComposePdfOutputTab_LoadById(ComposePdfOutputTab_LoadById_DR(composePdfOutputTabId))
      If dr.Read Then
        ret = New Model.ComposePdfOutputTab(DatabaseProvider)
        FillProperties(ret, dr)
      End If
    Finally
      ' The connection stays open until the reader closes, because it was opened with
      ' CommandBehavior.CloseConnection. Closing here also covers the case where filling a
      ' property throws.
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' Copies one row into the model. This overload and the LoadAll one are identical because the two
  ''' wrappers are separate types, so a new column must be added to both.
  ''' </summary>
  Private Sub FillProperties(ByVal objectData As Model.ComposePdfOutputTab, ByVal dr As ComposePdfOutputTab_LoadById)
    With objectData
      .ComposePdfOutputTabId = dr.ComposePdfOutputTabId
      .Name = dr.Name
      .Sorting = dr.Sorting
      .Created = dr.Created
      .CreatedBy = dr.CreatedBy
      .CreatedBy_Name = dr.CreatedBy_Name
      .LastEdited = dr.LastEdited
      .LastEditedBy = dr.LastEditedBy
      .LastEditedBy_Name = dr.LastEditedBy_Name
      .IsPredefinedTab = dr.IsPredefinedTab
    End With
  End Sub

  'Her oprettes datereaderen.
  Private Function ComposePdfOutputTab_LoadById_DR(composePdfOutputTabId As Integer) As SqlDataReader
    ' The connection is not closed in this method. Its lifetime passes to the returned reader.
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_LoadById", cn)
    cmd.Parameters.Add("@ComposePdfOutputTabId", SqlDbType.Int).Value = composePdfOutputTabId
    cmd.CommandType = CommandType.StoredProcedure
    cn.Open()
    ' CloseConnection ties the connection to the reader, so closing the reader also closes the
    ' connection.
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

  'Denne indlæser alle objekter
  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.ComposePdfOutputTab)
    ' Builds one model object per row and returns an empty list, not Nothing, when there are no
    ' rows.
    Dim composePdfOutputTabs As New GartaNiaObjectList(Of Model.ComposePdfOutputTab)
    Dim outputTab As Model.ComposePdfOutputTab
    Dim dr As ComposePdfOutputTab_LoadAll = Nothing
    Try
      dr = New ComposePdfOutputTab_LoadAll(ComposePdfOutputTab_LoadAll_DR())
      While dr.Read()
        outputTab = New Model.ComposePdfOutputTab(DatabaseProvider)
        FillProperties(outputTab, dr)
        composePdfOutputTabs.Add(outputTab)
      End While
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    ' The list is sorted here whatever order the procedure returned. For example, rows with
    ' Sorting 3, 1, 2 come back in the order 1, 2, 3.
    composePdfOutputTabs.Sort("Sorting", System.ComponentModel.ListSortDirection.Ascending)
    Return composePdfOutputTabs
  End Function

  Private Sub FillProperties(ByVal objectData As Model.ComposePdfOutputTab, ByVal dr As ComposePdfOutputTab_LoadAll)
    With objectData
      .ComposePdfOutputTabId = dr.ComposePdfOutputTabId
      .Name = dr.Name
      .Sorting = dr.Sorting
      .Created = dr.Created
      .CreatedBy = dr.CreatedBy
      .CreatedBy_Name = dr.CreatedBy_Name
      .LastEdited = dr.LastEdited
      .LastEditedBy = dr.LastEditedBy
      .LastEditedBy_Name = dr.LastEditedBy_Name
      .IsPredefinedTab = dr.IsPredefinedTab
    End With
  End Sub

  'Her oprettes datereaderen.
  Private Function ComposePdfOutputTab_LoadAll_DR() As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_LoadAll", cn)
    cmd.CommandType = CommandType.StoredProcedure
    cn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function


  ''' <summary>
  ''' Asks the database whether the name passes the procedure's check for the given tab id. The id
  ''' is passed as well, presumably so the procedure can handle the tab's own name.
  ''' </summary>
  Public Overrides Function CheckName(ByVal composePdfOutputTabId As Integer, ByVal name As String) As Boolean
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_CheckName", cn)
    Try
      cmd.Parameters.Add("@ComposePdfOutputTabId", SqlDbType.Int).Value = composePdfOutputTabId
      cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
      cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      cmd.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
    ' The integer RETURN value is converted with CBool, so 0 becomes False and any other value
    ' becomes True. For example, RETURN 1 gives True. The value stays on the parameter after the
    ' Finally has closed the connection.
    Return CBool(cmd.Parameters("@ReturnResult").Value)
  End Function

  ''' <summary>
  ''' Updates only the Sorting column of one tab. Each call uses its own connection and round trip.
  ''' </summary>
  Public Overrides Sub SaveSorting(ByVal composePdfOutputTabId As Integer, ByVal sorting As Integer)
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand("ComposePdfOutputTab_SaveSorting", cn)
    Try
      cmd.Parameters.Add("@ComposePdfOutputTabId", SqlDbType.Int).Value = composePdfOutputTabId
      cmd.Parameters.Add("@Sorting", SqlDbType.Int).Value = sorting
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      cmd.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Does nothing for Nothing or an empty list. Otherwise it makes one SaveSorting call per item,
  ''' with no transaction opened here. If item three of five fails, items one and two are already
  ''' saved.
  ''' </summary>
  Public Overrides Sub SaveSorting(ByVal list As GartaNiaObjectList(Of Model.ComposePdfOutputTab))
    If list IsNot Nothing AndAlso list.Count > 0 Then
      For Each obj As Model.ComposePdfOutputTab In list
        SaveSorting(obj.ComposePdfOutputTabId, obj.Sorting)
      Next
    End If
  End Sub


#Region " ComposePdfOutputTab_LoadById "
  ' Denne håndterer indlæsning og oprettelse af en ComposePdfOutputTab data reader ud fra LoadById proceduren
  Private Class ComposePdfOutputTab_LoadById
    Inherits Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' These fields hold column ordinals, not values. They are resolved once by name and then used
    ''' to read each row.
    ''' </summary>
    Private _ComposePdfOutputTabId As Integer
    Private _Name As Integer
    Private _Sorting As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _IsPredefinedTab As Integer

    ' Initialisering
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a column name is missing. The
    ''' LoadById procedure must therefore return all ten columns with exactly these names.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _ComposePdfOutputTabId = SQLDataReader.GetOrdinal("ComposePdfOutputTabId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Sorting = SQLDataReader.GetOrdinal("Sorting")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _IsPredefinedTab = SQLDataReader.GetOrdinal("IsPredefinedTab")
    End Sub

    ''' <summary>
    ''' Each property reads the current row through the base class helper at the stored ordinal, so
    ''' it is only meaningful after a successful Read.
    ''' </summary>
    Public ReadOnly Property ComposePdfOutputTabId() As Integer
      Get
        Return GetInteger(_ComposePdfOutputTabId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Sorting() As Integer
      Get
        Return GetInteger(_Sorting)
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

    Public ReadOnly Property CreatedBy_Name() As String
      Get
        Return GetString(_CreatedBy_Name)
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

    Public ReadOnly Property LastEditedBy_Name() As String
      Get
        Return GetString(_LastEditedBy_Name)
      End Get
    End Property

    ''' <summary>
    ''' IsPredefinedTab is loaded into the model but is not among the parameters Save sends.
    ''' </summary>
    Public ReadOnly Property IsPredefinedTab() As Boolean
      Get
        Return GetBoolean(_IsPredefinedTab)
      End Get
    End Property

  End Class
#End Region

#Region " ComposePdfOutputTab_LoadAll "
  ' Denne håndterer indlæsning og oprettelse af en ComposePdfOutputTab data reader ud fra LoadAll proceduren
  Private Class ComposePdfOutputTab_LoadAll
    Inherits Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Mirrors the LoadById wrapper column for column, so the LoadAll procedure must return the
    ''' same ten column names.
    ''' </summary>
    Private _ComposePdfOutputTabId As Integer
    Private _Name As Integer
    Private _Sorting As Integer
    Private _Created As Integer
    Private _CreatedBy As Integer
    Private _CreatedBy_Name As Integer
    Private _LastEdited As Integer
    Private _LastEditedBy As Integer
    Private _LastEditedBy_Name As Integer
    Private _IsPredefinedTab As Integer

    ' Initialisering
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Resolves the same ten ordinals as the LoadById wrapper. A column renamed in one procedure
    ''' has to be renamed here too.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _ComposePdfOutputTabId = SQLDataReader.GetOrdinal("ComposePdfOutputTabId")
      _Name = SQLDataReader.GetOrdinal("Name")
      _Sorting = SQLDataReader.GetOrdinal("Sorting")
      _Created = SQLDataReader.GetOrdinal("Created")
      _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
      _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
      _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
      _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
      _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
      _IsPredefinedTab = SQLDataReader.GetOrdinal("IsPredefinedTab")
    End Sub

    Public ReadOnly Property ComposePdfOutputTabId() As Integer
      Get
        Return GetInteger(_ComposePdfOutputTabId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property Sorting() As Integer
      Get
        Return GetInteger(_Sorting)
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

    Public ReadOnly Property CreatedBy_Name() As String
      Get
        Return GetString(_CreatedBy_Name)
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

    Public ReadOnly Property LastEditedBy_Name() As String
      Get
        Return GetString(_LastEditedBy_Name)
      End Get
    End Property

    Public ReadOnly Property IsPredefinedTab() As Boolean
      Get
        Return GetBoolean(_IsPredefinedTab)
      End Get
    End Property

  End Class
#End Region

End Class
End Namespace
