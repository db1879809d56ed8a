' Implements the SQL Server side of the contact type provider: each public override opens its own
' SqlConnection from the provider's connection string, runs one named stored procedure, and either
' maps the rows into Model.AddressBook.ContactType objects or returns a value from the procedure's
' RETURN. Every load follows the same chain. A *_DR function builds the command and returns a
' reader that owns its connection, a private wrapper class resolves column ordinals and exposes
' typed getters, and a FillProperties overload copies those getters onto a fresh model object. The
' wrappers differ in which columns they expect, so model objects from different loads carry
' different sets of populated fields. User identity comes from the shared DatabaseProvider:
' CurrentUser.UserId for most loads, and UserId for Save, Delete and LoadByIdString.
Imports Microsoft.Data

Namespace Model.Providers.Database
  ''' <summary>
  ''' Each public member overrides the AddressBook contact type provider. The nested wrapper
  ''' classes, *_DR helpers and FillProperties overloads are private, so callers reach the database
  ''' only through those overrides.
  ''' </summary>
  Public Class ContactType
    Inherits Providers.AddressBook.ContactType

    ''' <summary>
    ''' DatabaseProvider later casts back the provider passed here, and every model object created
    ''' by the loads is given that same provider.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base class's Provider to this namespace's Provider so ConnectionString,
    ''' CurrentUser and UserId can be used. The cast throws InvalidCastException if the stored
    ''' provider is another type. It is re-evaluated on each access.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property


#Region "  LoadAll  "

    ''' <summary>
    ''' Returns one model object per row from ContactType_LoadAll for the current user, in the order
    ''' the reader delivers the rows. No rows gives an empty list, never Nothing. For example, three
    ''' rows produce a list of three objects, each built with DatabaseProvider and filled by the
    ''' LoadAll overload of FillProperties.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      ' Stays Nothing if ContactTypeLoadAll_DR or the wrapper constructor throws, which is why the
      ' Finally uses a null-conditional Close.
      Dim dr As ContactTypeLoadAll
      Try
        ' Once the reader is wrapped, the wrapper's Close in the Finally is the only call here
        ' that can release it. Because the reader was opened with CommandBehavior.CloseConnection,
        ' closing it also closes its connection.
        dr = New ContactTypeLoadAll(ContactTypeLoadAll_DR)
        While dr.Read
          ' A new instance per row is needed because each one is kept in the list; reusing one
          ' object would leave every entry holding the last row's values.
          Dim objectData As New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(objectData, dr)
          returnValue.Add(objectData)
        End While
      Finally
        ' Runs whether the loop finishes or a getter throws partway, so a failed mapping does not
        ' leave the reader and its connection open.
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' Typed view over the ContactType_LoadAll result set. The procedure must return every column
    ''' named in GetOrdinal, including HasPermission and ColumnViewId, because
    ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name it cannot find.
    ''' </summary>
    Private Class ContactTypeLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      ''' <summary>
      ''' These hold column positions, not values. They are 0 until GetOrdinal fills them, and a
      ''' getter reading before that would read column 0 for every property.
      ''' </summary>
      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId,
    _RibbonMenuId, _ExportList, _ListIconId, _CompanyIconId, _PrimaryCompanyIconId, _PrimaryPersonIconId, _PersonIconId, _HasPermission, _ColumnViewId As Integer

      ''' <summary>
      ''' Resolves each column by name so the getters can read by index. If the procedure returns
      ''' ContactTypeId first and Description second, _ContactTypeId becomes 0 and _Description 1.
      ''' Reordering columns in the procedure therefore needs no change here, but renaming one does.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ListIconId = SQLDataReader.GetOrdinal("ListIconId")
        _CompanyIconId = SQLDataReader.GetOrdinal("CompanyIconId")
        _PrimaryCompanyIconId = SQLDataReader.GetOrdinal("PrimaryCompanyIconId")
        _PrimaryPersonIconId = SQLDataReader.GetOrdinal("PrimaryPersonIconId")
        _PersonIconId = SQLDataReader.GetOrdinal("PersonIconId")
        _HasPermission = SQLDataReader.GetOrdinal("HasPermission")
        _ColumnViewId = SQLDataReader.GetOrdinal("ColumnViewId")
      End Sub

      ''' <summary>
      ''' Each getter reads the current row through the base class helpers, using the ordinal stored
      ''' by GetOrdinal. How a NULL column comes back is decided by those helpers.
      ''' </summary>
      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ListIconId() As Integer
        Get
          Return GetInteger(_ListIconId)
        End Get
      End Property
      Public ReadOnly Property CompanyIconId() As Integer
        Get
          Return GetInteger(_CompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryCompanyIconId() As Integer
        Get
          Return GetInteger(_PrimaryCompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryPersonIconId() As Integer
        Get
          Return GetInteger(_PrimaryPersonIconId)
        End Get
      End Property
      Public ReadOnly Property PersonIconId() As Integer
        Get
          Return GetInteger(_PersonIconId)
        End Get
      End Property
      Public ReadOnly Property HasPermission() As Boolean
        Get
          Return GetBoolean(_HasPermission)
        End Get
      End Property
      Public ReadOnly Property ColumnViewId() As Integer
        Get
          Return GetInteger(_ColumnViewId)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Builds and runs ContactType_LoadAll with the current user's id.
    ''' CommandBehavior.CloseConnection hands the open connection to the returned reader, so the
    ''' caller must close the reader. The Catch covers only a failing ExecuteReader: it closes the
    ''' connection itself and rethrows the original exception.
    ''' </summary>
    Private Function ContactTypeLoadAll_DR() As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_LoadAll", sqlConnection)
      With sqlCommand.Parameters
        ' The user id comes from CurrentUser here, while Save, Delete and LoadByIdString use
        ' DatabaseProvider.UserId directly.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      ' Open sits outside the Try because if it throws there is no open connection to close, and
      ' the exception goes straight to the caller.
      sqlConnection.Open()

      Try
        ' Nothing is closed on success because the reader still needs the connection open while
        ' the caller reads rows.
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadAll)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ListIconId = dr.ListIconId
      ObjectData.CompanyIconId = dr.CompanyIconId
      ObjectData.PrimaryCompanyIconId = dr.PrimaryCompanyIconId
      ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
      ObjectData.PersonIconId = dr.PersonIconId
      ObjectData.HasPermission = dr.HasPermission
      ObjectData.ColumnViewId = dr.ColumnViewId
    End Sub

#End Region

#Region "  LoadAllAllowed  "

    ''' <summary>
    ''' Same flow as LoadAll but against ContactType_LoadAllAllowed; which rows the procedure
    ''' returns for the current user is decided there. This code never sets HasPermission on these
    ''' objects, so it keeps whatever the model constructor gives it.
    ''' </summary>
    Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      Dim dr As ContactTypeLoadAllAllowed
      Try
        dr = New ContactTypeLoadAllAllowed(ContactTypeLoadAllAllowed_DR)
        While dr.Read
          Dim objectData As New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(objectData, dr)
          returnValue.Add(objectData)
        End While
      Finally
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' Wrapper for ContactType_LoadAllAllowed. It reads no HasPermission column, so the procedure
    ''' need not return one, but every column named in GetOrdinal must exist.
    ''' </summary>
    Private Class ContactTypeLoadAllAllowed
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      ''' <summary>
      ''' Declaration order differs from the LoadAll wrapper, which has no effect because only the
      ''' names passed to GetOrdinal matter.
      ''' </summary>
      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId,
    _RibbonMenuId, _ExportList, _ListIconId, _CompanyIconId, _PrimaryPersonIconId, _PersonIconId,
        _PrimaryCompanyIconId, _ColumnViewId As Integer

      ''' <summary>
      ''' Resolves fifteen columns, one fewer than LoadAll because HasPermission is absent.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ListIconId = SQLDataReader.GetOrdinal("ListIconId")
        _CompanyIconId = SQLDataReader.GetOrdinal("CompanyIconId")
        _PrimaryPersonIconId = SQLDataReader.GetOrdinal("PrimaryPersonIconId")
        _PersonIconId = SQLDataReader.GetOrdinal("PersonIconId")
        _PrimaryCompanyIconId = SQLDataReader.GetOrdinal("PrimaryCompanyIconId")
        _ColumnViewId = SQLDataReader.GetOrdinal("ColumnViewId")
      End Sub

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ListIconId() As Integer
        Get
          Return GetInteger(_ListIconId)
        End Get
      End Property
      Public ReadOnly Property CompanyIconId() As Integer
        Get
          Return GetInteger(_CompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryPersonIconId() As Integer
        Get
          Return GetInteger(_PrimaryPersonIconId)
        End Get
      End Property
      Public ReadOnly Property PersonIconId() As Integer
        Get
          Return GetInteger(_PersonIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryCompanyIconId() As Integer
        Get
          Return GetInteger(_PrimaryCompanyIconId)
        End Get
      End Property
      Public ReadOnly Property ColumnViewId() As Integer
        Get
          Return GetInteger(_ColumnViewId)
        End Get
      End Property
    End Class

    Private Function ContactTypeLoadAllAllowed_DR() As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_LoadAllAllowed", sqlConnection)
      With sqlCommand.Parameters
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Sets the same fields as the LoadAll overload except HasPermission, which this wrapper does
    ''' not expose.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadAllAllowed)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ListIconId = dr.ListIconId
      ObjectData.CompanyIconId = dr.CompanyIconId
      ObjectData.PrimaryCompanyIconId = dr.PrimaryCompanyIconId
      ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
      ObjectData.PersonIconId = dr.PersonIconId
      ObjectData.ColumnViewId = dr.ColumnViewId
    End Sub

#End Region

#Region "  LoadAllInUse  "

    ''' <summary>
    ''' Loads contact types from ContactType_LoadAllInUse. Unlike the other list loads, it sends no
    ''' user id, so nothing here ties the result to the current user. The returned objects have only
    ''' ten fields set.
    ''' </summary>
    Public Overrides Function LoadAllInUse() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      Dim dr As ContactTypeLoadAllInUse
      Try
        dr = New ContactTypeLoadAllInUse(ContactTypeLoadAllInUse_DR)
        While dr.Read
          Dim objectData As New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(objectData, dr)
          returnValue.Add(objectData)
        End While
      Finally
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' Wrapper with ten columns and no icon ids or HasPermission, so the procedure may omit those.
    ''' </summary>
    Private Class ContactTypeLoadAllInUse
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Ten ordinals, one for each name read in GetOrdinal below.
      ''' </summary>
      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId, _RibbonMenuId, _ExportList, _ColumnViewId As Integer

      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ColumnViewId = SQLDataReader.GetOrdinal("ColumnViewId")
      End Sub

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ColumnViewId() As Integer
        Get
          Return GetInteger(_ColumnViewId)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Unlike the other *_DR helpers, this one adds no parameters, so the procedure is called
    ''' without arguments.
    ''' </summary>
    Private Function ContactTypeLoadAllInUse_DR() As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_LoadAllInUse", sqlConnection)
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Leaves ListIconId, CompanyIconId, PrimaryCompanyIconId, PrimaryPersonIconId, PersonIconId
    ''' and HasPermission untouched. Code using objects from LoadAllInUse must not rely on those
    ''' values.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadAllInUse)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ColumnViewId = dr.ColumnViewId
    End Sub

#End Region

#Region "  LoadById  "

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, so callers must check for it. If several
    ''' rows come back, only the first is mapped. Example: an id with no match makes dr.Read return
    ''' False, so returnValue stays at its initial Nothing.
    ''' </summary>
    Public Overrides Function LoadById(ByVal contactTypeId As Integer) As Model.AddressBook.ContactType
      Dim returnValue As Model.AddressBook.ContactType = Nothing
      Dim dr As ContactTypeLoadById
      Try
        dr = New ContactTypeLoadById(ContactTypeLoadById_DR(contactTypeId))
        ' An If rather than a While means at most one object is ever built.
        If dr.Read Then
          returnValue = New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(returnValue, dr)
        End If
      Finally
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' Same fifteen columns as the LoadAllAllowed wrapper, with no HasPermission read for a
    ''' single-id load.
    ''' </summary>
    Private Class ContactTypeLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId,
         _RibbonMenuId, _ExportList, _ListIconId, _CompanyIconId, _PrimaryPersonIconId, _PersonIconId, _PrimaryCompanyIconId,
        _ColumnViewId As Integer

      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ListIconId = SQLDataReader.GetOrdinal("ListIconId")
        _CompanyIconId = SQLDataReader.GetOrdinal("CompanyIconId")
        _PrimaryPersonIconId = SQLDataReader.GetOrdinal("PrimaryPersonIconId")
        _PersonIconId = SQLDataReader.GetOrdinal("PersonIconId")
        _PrimaryCompanyIconId = SQLDataReader.GetOrdinal("PrimaryCompanyIconId")
        _ColumnViewId = SQLDataReader.GetOrdinal("ColumnViewId")
      End Sub

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ListIconId() As Integer
        Get
          Return GetInteger(_ListIconId)
        End Get
      End Property
      Public ReadOnly Property CompanyIconId() As Integer
        Get
          Return GetInteger(_CompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryPersonIconId() As Integer
        Get
          Return GetInteger(_PrimaryPersonIconId)
        End Get
      End Property
      Public ReadOnly Property PersonIconId() As Integer
        Get
          Return GetInteger(_PersonIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryCompanyIconId() As Integer
        Get
          Return GetInteger(_PrimaryCompanyIconId)
        End Get
      End Property
      Public ReadOnly Property ColumnViewId() As Integer
        Get
          Return GetInteger(_ColumnViewId)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Sends only the id to ContactType_LoadById, with no user id, so this load does not pass the
    ''' current user. Connection ownership moves to the returned reader as in the other *_DR
    ''' helpers.
    ''' </summary>
    Private Function ContactTypeLoadById_DR(ByVal contactTypeId As Integer) As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_LoadById", sqlConnection)
      With sqlCommand.Parameters
        .Add("@contactTypeId", SqlDbType.Int).Value = contactTypeId
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same field set as the LoadAllAllowed overload; HasPermission is left unset.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadById)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ListIconId = dr.ListIconId
      ObjectData.CompanyIconId = dr.CompanyIconId
      ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
      ObjectData.PersonIconId = dr.PersonIconId
      ObjectData.PrimaryCompanyIconId = dr.PrimaryCompanyIconId
      ObjectData.ColumnViewId = dr.ColumnViewId
    End Sub

#End Region

#Region "  Save  "

    ''' <summary>
    ''' Writes the contact type through ContactType_Save. It sends every persisted field plus the
    ''' acting user's id and returns the procedure's RETURN value as an Integer. HasPermission is
    ''' not sent. If Open or ExecuteNonQuery throws, the exception propagates after the Finally
    ''' closes the connection, so the initial 0 is not returned in that case.
    ''' </summary>
    Public Overrides Function Save(ByVal contactType As Model.AddressBook.ContactType) As Integer
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand
      Dim returnValue As Integer = 0

      ' The connection is created outside the Try but opened inside it, so the Finally may call
      ' Close on a connection that never opened. SqlConnection.Close on a closed connection raises
      ' no exception.
      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_Save", sqlConnection)

      Try
        With contactType
          sqlCommand.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = .ContactTypeId
          ' The size 255 limits what is sent: a longer Description is cut to 255 characters before
          ' it reaches the procedure.
          sqlCommand.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = .Description
          ' The model's CompanyDesignId goes out as @DesignId, mirroring how the loads read the
          ' DesignId column into CompanyDesignId.
          sqlCommand.Parameters.Add("@DesignId", SqlDbType.Int).Value = .CompanyDesignId
          sqlCommand.Parameters.Add("@ProfileId", SqlDbType.Int).Value = .ProfileId
          sqlCommand.Parameters.Add("@PersonDesignId", SqlDbType.Int).Value = .PersonDesignId
          sqlCommand.Parameters.Add("@ContextMenuId", SqlDbType.Int).Value = .ContextMenuId
          sqlCommand.Parameters.Add("@PropertiesMenuId", SqlDbType.Int).Value = .PropertiesMenuId
          sqlCommand.Parameters.Add("@RibbonMenuId", SqlDbType.Int).Value = .RibbonMenuId
          ' Sent as Bit, the same type the loads read back as Boolean.
          sqlCommand.Parameters.Add("@ExportList", SqlDbType.Bit).Value = .ExportList
          sqlCommand.Parameters.Add("@ListIconId", SqlDbType.Int).Value = .ListIconId
          sqlCommand.Parameters.Add("@CompanyIconId", SqlDbType.Int).Value = .CompanyIconId
          sqlCommand.Parameters.Add("@PrimaryCompanyIconId", SqlDbType.Int).Value = .PrimaryCompanyIconId
          sqlCommand.Parameters.Add("@PrimaryPersonIconId", SqlDbType.Int).Value = .PrimaryPersonIconId
          sqlCommand.Parameters.Add("@PersonIconId", SqlDbType.Int).Value = .PersonIconId
          sqlCommand.Parameters.Add("@ColumnViewId", SqlDbType.Int).Value = .ColumnViewId
          ' Uses DatabaseProvider.UserId, not CurrentUser.UserId as the loads do.
          sqlCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
          ' ReturnValue direction captures the procedure's RETURN statement rather than a result
          ' set; its Value is filled only once ExecuteNonQuery completes.
          sqlCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()
        ' Convert.ToInt32 unboxes the return value; a DBNull here would throw InvalidCastException
        ' instead of returning 0.
        returnValue = System.Convert.ToInt32(sqlCommand.Parameters("@ReturnId").Value)
      Finally
        sqlConnection.Close()
      End Try

      Return returnValue
    End Function

#End Region

#Region "  CheckName  "

    ''' <summary>
    ''' Passes an id and a description to ContactType_CheckName and returns the procedure's RETURN
    ''' value as a Boolean. CType maps 0 to False and any other value to True, so a return of 1
    ''' gives True. What True means is defined by the procedure.
    ''' </summary>
    Public Overrides Function CheckName(ByVal contactTypeId As Integer, ByVal description As String) As Boolean
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_CheckName", sqlConnection)
      Try
        With sqlCommand.Parameters
          .Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
          ' A description over 255 characters is cut at that length when sent, as in Save.
          .Add("@Description", SqlDbType.NVarChar, 255).Value = description
          .Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
        End With

        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()

        ' A Return inside the Try still runs the Finally, so the parameter is read first and the
        ' connection is closed afterwards.
        Return CType(sqlCommand.Parameters("@ReturnResult").Value, Boolean)
      Finally
        sqlConnection.Close()
      End Try
    End Function

#End Region

#Region "  InUse  "

    ''' <summary>
    ''' Asks ContactType_InUse about one contact type and turns its integer RETURN value into a
    ''' Boolean: 0 becomes False, and any other value, for example 3, becomes True.
    ''' </summary>
    Public Overrides Function InUse(ByVal contactTypeId As Integer) As Boolean
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_InUse", sqlConnection)
      Try
        With sqlCommand.Parameters
          .Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
          .Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnection.Close()
      End Try

      ' Read after the Finally has closed the connection; the return parameter keeps its value
      ' once ExecuteNonQuery has run. If ExecuteNonQuery throws, this line is never reached.
      Return CType(sqlCommand.Parameters("@ReturnResult").Value, Boolean)
    End Function

#End Region

#Region "  Delete  "

    ''' <summary>
    ''' Runs ContactType_Delete with the id and the acting user's id. Nothing is returned and no
    ''' InUse check is made here.
    ''' </summary>
    Public Overrides Sub Delete(ByVal contactTypeId As Integer)
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_Delete", sqlConnection)
      With sqlCommand.Parameters
        .Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      ' Opened before the Try, so a failed Open leaves nothing to close. Once the connection is
      ' open, the Finally closes it even if the delete throws.
      sqlConnection.Open()
      Try
        sqlCommand.ExecuteNonQuery()
      Finally
        sqlConnection.Close()
      End Try
    End Sub

#End Region

#Region "  LoadAllReferenced  "

    ''' <summary>
    ''' Loads the contact types ContactType_LoadAllReferenced returns for one contact and the
    ''' current user, passing checkPermissions through unchanged. These objects get the same sixteen
    ''' fields as LoadAll, including HasPermission.
    ''' </summary>
    Public Overrides Function LoadAllReferenced(ByVal contactId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      Dim dr As ContactTypeLoadAllReferenced
      Try
        dr = New ContactTypeLoadAllReferenced(ContactTypeLoadAllReferenced_DR(contactId, checkPermissions))
        While dr.Read
          Dim objectData As New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(objectData, dr)
          returnValue.Add(objectData)
        End While
      Finally
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' Same sixteen columns as the LoadAll wrapper. The order of fields and GetOrdinal calls
    ''' differs, which has no effect because lookups are by name.
    ''' </summary>
    Private Class ContactTypeLoadAllReferenced
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId,
           _RibbonMenuId, _ExportList, _ListIconId, _CompanyIconId, _PrimaryPersonIconId, _PersonIconId, _HasPermission, _PrimaryCompanyIconId,
          _ColumnViewId As Integer

      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ListIconId = SQLDataReader.GetOrdinal("ListIconId")
        _CompanyIconId = SQLDataReader.GetOrdinal("CompanyIconId")
        _PrimaryPersonIconId = SQLDataReader.GetOrdinal("PrimaryPersonIconId")
        _PersonIconId = SQLDataReader.GetOrdinal("PersonIconId")
        _HasPermission = SQLDataReader.GetOrdinal("HasPermission")
        _PrimaryCompanyIconId = SQLDataReader.GetOrdinal("PrimaryCompanyIconId")
        _ColumnViewId = SQLDataReader.GetOrdinal("ColumnViewId")
      End Sub
      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ListIconId() As Integer
        Get
          Return GetInteger(_ListIconId)
        End Get
      End Property
      Public ReadOnly Property CompanyIconId() As Integer
        Get
          Return GetInteger(_CompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryPersonIconId() As Integer
        Get
          Return GetInteger(_PrimaryPersonIconId)
        End Get
      End Property
      Public ReadOnly Property PersonIconId() As Integer
        Get
          Return GetInteger(_PersonIconId)
        End Get
      End Property
      Public ReadOnly Property HasPermission() As Boolean
        Get
          Return GetBoolean(_HasPermission)
        End Get
      End Property
      Public ReadOnly Property PrimaryCompanyIconId() As Integer
        Get
          Return GetInteger(_PrimaryCompanyIconId)
        End Get
      End Property
      Public ReadOnly Property ColumnViewId() As Integer
        Get
          Return GetInteger(_ColumnViewId)
        End Get
      End Property
    End Class

    Private Function ContactTypeLoadAllReferenced_DR(ByVal contactId As Integer, ByVal checkPermissions As Boolean) As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("ContactType_LoadAllReferenced", sqlConnection)
      With sqlCommand.Parameters
        .Add("@ContactId", SqlDbType.Int).Value = contactId
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
        .Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same field mapping as the LoadAll overload, HasPermission and ColumnViewId included.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadAllReferenced)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ListIconId = dr.ListIconId
      ObjectData.CompanyIconId = dr.CompanyIconId
      ObjectData.PrimaryCompanyIconId = dr.PrimaryCompanyIconId
      ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
      ObjectData.PersonIconId = dr.PersonIconId
      ObjectData.HasPermission = dr.HasPermission
      ObjectData.ColumnViewId = dr.ColumnViewId
    End Sub

#End Region

#Region "  LoadByIdString  "

    ''' <summary>
    ''' Loads contact types from Contact_LoadByContactTypeString, passing the caller's string
    ''' unchanged. The string's format is defined by the procedure; this code only limits it to 2000
    ''' characters when sending. The objects get HasPermission but not ColumnViewId.
    ''' </summary>
    Public Overrides Function LoadByIdString(ByVal contactTypeString As String) As GartaNiaObjectList(Of Model.AddressBook.ContactType)
      Dim returnValue As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
      Dim dr As ContactTypeLoadByIdString
      Try
        dr = New ContactTypeLoadByIdString(ContactTypeLoadByIdString_DR(contactTypeString))
        While dr.Read
          Dim objectData As New Model.AddressBook.ContactType(DatabaseProvider)
          FillProperties(objectData, dr)
          returnValue.Add(objectData)
        End While
      Finally
        dr?.Close()
      End Try
      Return returnValue
    End Function

    ''' <summary>
    ''' The only wrapper without a ColumnViewId ordinal, so this procedure need not return that
    ''' column.
    ''' </summary>
    Private Class ContactTypeLoadByIdString
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _ContactTypeId, _Description, _DesignId, _ProfileId, _PersonDesignId, _ContextMenuId, _PropertiesMenuId,
        _RibbonMenuId, _ExportList, _ListIconId, _CompanyIconId, _PrimaryPersonIconId, _PersonIconId, _HasPermission, _PrimaryCompanyIconId As Integer

      Protected Overrides Sub GetOrdinal()
        _ContactTypeId = SQLDataReader.GetOrdinal("ContactTypeId")
        _Description = SQLDataReader.GetOrdinal("Description")
        _DesignId = SQLDataReader.GetOrdinal("DesignId")
        _ProfileId = SQLDataReader.GetOrdinal("ProfileId")
        _PersonDesignId = SQLDataReader.GetOrdinal("PersonDesignId")
        _ContextMenuId = SQLDataReader.GetOrdinal("ContextMenuId")
        _PropertiesMenuId = SQLDataReader.GetOrdinal("PropertiesMenuId")
        _RibbonMenuId = SQLDataReader.GetOrdinal("RibbonMenuId")
        _ExportList = SQLDataReader.GetOrdinal("ExportList")
        _ListIconId = SQLDataReader.GetOrdinal("ListIconId")
        _CompanyIconId = SQLDataReader.GetOrdinal("CompanyIconId")
        _PrimaryPersonIconId = SQLDataReader.GetOrdinal("PrimaryPersonIconId")
        _PersonIconId = SQLDataReader.GetOrdinal("PersonIconId")
        _HasPermission = SQLDataReader.GetOrdinal("HasPermission")
        _PrimaryCompanyIconId = SQLDataReader.GetOrdinal("PrimaryCompanyIconId")
      End Sub

      Public ReadOnly Property ContactTypeId() As Integer
        Get
          Return GetInteger(_ContactTypeId)
        End Get
      End Property
      Public ReadOnly Property Description() As String
        Get
          Return GetString(_Description)
        End Get
      End Property
      Public ReadOnly Property DesignId() As Integer
        Get
          Return GetInteger(_DesignId)
        End Get
      End Property
      Public ReadOnly Property ProfileId() As Integer
        Get
          Return GetInteger(_ProfileId)
        End Get
      End Property
      Public ReadOnly Property PersonDesignId() As Integer
        Get
          Return GetInteger(_PersonDesignId)
        End Get
      End Property
      Public ReadOnly Property ContextMenuId() As Integer
        Get
          Return GetInteger(_ContextMenuId)
        End Get
      End Property
      Public ReadOnly Property PropertiesMenuId() As Integer
        Get
          Return GetInteger(_PropertiesMenuId)
        End Get
      End Property
      Public ReadOnly Property RibbonMenuId() As Integer
        Get
          Return GetInteger(_RibbonMenuId)
        End Get
      End Property
      Public ReadOnly Property ExportList() As Boolean
        Get
          Return GetBoolean(_ExportList)
        End Get
      End Property
      Public ReadOnly Property ListIconId() As Integer
        Get
          Return GetInteger(_ListIconId)
        End Get
      End Property
      Public ReadOnly Property CompanyIconId() As Integer
        Get
          Return GetInteger(_CompanyIconId)
        End Get
      End Property
      Public ReadOnly Property PrimaryPersonIconId() As Integer
        Get
          Return GetInteger(_PrimaryPersonIconId)
        End Get
      End Property
      Public ReadOnly Property PersonIconId() As Integer
        Get
          Return GetInteger(_PersonIconId)
        End Get
      End Property
      Public ReadOnly Property HasPermission() As Boolean
        Get
          Return GetBoolean(_HasPermission)
        End Get
      End Property
      Public ReadOnly Property PrimaryCompanyIconId() As Integer
        Get
          Return GetInteger(_PrimaryCompanyIconId)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' A string longer than 2000 characters is cut at that length when sent. As elsewhere, the
    ''' reader returned on success owns the connection.
    ''' </summary>
    Private Function ContactTypeLoadByIdString_DR(ByVal contactString As String) As SqlClient.SqlDataReader
      Dim sqlConnection As SqlClient.SqlConnection
      Dim sqlCommand As SqlClient.SqlCommand

      sqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      sqlCommand = New SqlClient.SqlCommand("Contact_LoadByContactTypeString", sqlConnection)
      With sqlCommand.Parameters
        .Add("@ContactTypeString", SqlDbType.NVarChar, 2000).Value = contactString
        ' Uses DatabaseProvider.UserId like Save and Delete, not CurrentUser.UserId.
        .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      End With
      sqlCommand.CommandType = CommandType.StoredProcedure
      sqlConnection.Open()

      Try
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        sqlConnection.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Sets fifteen fields: everything the LoadAll overload sets except ColumnViewId, which is left
    ''' untouched.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.AddressBook.ContactType, ByVal dr As ContactTypeLoadByIdString)
      ObjectData.ContactTypeId = dr.ContactTypeId
      ObjectData.Description = dr.Description
      ObjectData.CompanyDesignId = dr.DesignId
      ObjectData.ProfileId = dr.ProfileId
      ObjectData.PersonDesignId = dr.PersonDesignId
      ObjectData.ContextMenuId = dr.ContextMenuId
      ObjectData.PropertiesMenuId = dr.PropertiesMenuId
      ObjectData.RibbonMenuId = dr.RibbonMenuId
      ObjectData.ExportList = dr.ExportList
      ObjectData.ListIconId = dr.ListIconId
      ObjectData.CompanyIconId = dr.CompanyIconId
      ObjectData.PrimaryCompanyIconId = dr.PrimaryCompanyIconId
      ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
      ObjectData.PersonIconId = dr.PersonIconId
      ObjectData.HasPermission = dr.HasPermission
    End Sub

#End Region

  End Class
End Namespace
