' Loads, lists, saves, deletes and name-checks web style sheet records through SQL Server stored
' procedures, for the database-backed provider. Each load method opens a data reader in a private
' _DR helper and wraps it in a nested wrapper class that resolves column ordinals by name. It then
' reads rows and copies each one into a model object through the FillProperties overload that
' matches the wrapper type. Every reader is opened with CommandBehavior.CloseConnection, so
' closing the wrapper in the caller's Finally block also releases the connection. The write and
' check methods open their own connection and close it in a Finally block.
Imports GartaNia.Fundamentals.Model.Web
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
  ''' <summary>
  ''' Overrides the base provider's operations with stored-procedure calls, using the connection
  ''' string and current user id of the database Provider passed to the constructor.
  ''' </summary>
  Public Class WebStyleSheet
    Inherits GartaNia.Fundamentals.Model.Providers.Web.WebStyleSheet

#Region "public"
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider to this namespace's Provider to reach ConnectionString and
    ''' UserId; the constructor only accepts that type, which is what the cast relies on.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row; only the first row is read, even if the
    ''' procedure returns several.
    ''' </summary>
    Public Overrides Function LoadById(ByVal WebStyleSheetId As Integer) As Model.Web.WebStyleSheet
      Dim WebStyleSheet As GartaNia.Fundamentals.Model.Web.WebStyleSheet = Nothing
      Dim dr As WebStyleSheetLoadById = Nothing
      Try
        ' If the _DR call or the wrapper constructor throws, dr stays Nothing, which is why the
        ' Finally block tests it before closing.
        dr = New WebStyleSheetLoadById(WebStyleSheetLoadById_DR(WebStyleSheetId))
        If dr.Read Then
          WebStyleSheet = New GartaNia.Fundamentals.Model.Web.WebStyleSheet(DatabaseProvider)
          FillProperties(WebStyleSheet, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return WebStyleSheet
    End Function

    ''' <summary>
    ''' Builds one model object per returned row, so a font family with no matching sheets gives an
    ''' empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByFontFamilyId(ByVal fontFamilyId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
      Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
      Dim dr As WebStyleSheetLoadByFontFamilyId = Nothing
      Try
        dr = New WebStyleSheetLoadByFontFamilyId(WebStyleSheetLoadByFontFamilyId_DR(fontFamilyId))
        While dr.Read
          ' List loads build objects with the model's Create factory, while LoadById uses the
          ' constructor directly.
          Dim o As Fundamentals.Model.Web.WebStyleSheet = Fundamentals.Model.Web.WebStyleSheet.Create(DatabaseProvider)
          FillProperties(o, dr)
          list.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return list
    End Function

    ''' <summary>
    ''' Opens a dedicated connection, runs WebStyleSheet_Delete for the id, and closes the
    ''' connection in Finally even when the procedure raises an error.
    ''' </summary>
    Public Overrides Sub Delete(ByVal WebStyleSheetId As Integer)
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_Delete", cn)
      cm.Parameters.Add("@WebStyleSheetId", SqlDbType.Int).Value = WebStyleSheetId
      cm.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' An id of 0 marks a new record; the procedure's return value becomes the sheet's id, which is
    ''' written back onto the passed object and also returned.
    ''' </summary>
    Public Overrides Function Save(WebStyleSheet As Model.Web.WebStyleSheet, skipLastEdited As Boolean) As Integer
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_Save", cn)

      With cm.Parameters
        .Add("@WebStyleSheetId", SqlDbType.Int).Value = WebStyleSheet.WebStyleSheetId
        .Add("@Name", SqlDbType.NVarChar, 200).Value = WebStyleSheet.Name
        .Add("@ParentId", SqlDbType.Int).Value = WebStyleSheet.ParentId
        .Add("@LayoutId", SqlDbType.Int).Value = WebStyleSheet.LayoutId

        ' For a new sheet the creation stamp is the current UTC time; for an existing one the
        ' stored Created value is resent through GetSqlDateOrDBNull. For example, id 0 sends
        ' UtcNow and id 7 sends the object's Created.
        .Add("@Created", SqlDbType.DateTime).Value = If(WebStyleSheet.WebStyleSheetId = 0, DateTime.UtcNow, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebStyleSheet.Created))
        ' A new sheet is credited to the provider's current user; an existing one keeps its
        ' recorded creator.
        .Add("@CreatedBy", SqlDbType.Int).Value = If(WebStyleSheet.WebStyleSheetId = 0, DatabaseProvider.UserId, WebStyleSheet.CreatedBy)

        ' Passing skipLastEdited as True sends DBNull for both edit columns, leaving it to the
        ' procedure how to treat those nulls.
        If skipLastEdited = False Then
          ' The logic is mirrored from Created: an existing sheet (id 7) gets UtcNow and the
          ' current user as editor, while a new sheet (id 0) sends whatever LastEdited and
          ' LastEditedBy the object carries, or DBNull through the helpers.
          .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebStyleSheet.WebStyleSheetId = 0, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebStyleSheet.LastEdited), DateTime.UtcNow)
          .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebStyleSheet.WebStyleSheetId = 0, Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebStyleSheet.LastEditedBy), DatabaseProvider.UserId)
        Else
          .Add("@LastEdited", SqlDbType.DateTime).Value = DBNull.Value
          .Add("@LastEditedBy", SqlDbType.Int).Value = DBNull.Value
        End If

        ' Captures the procedure's RETURN value, which is read after execution as the saved id.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      cm.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        cm.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

      ' Output and return parameter values remain readable after the connection is closed, so this
      ' read can follow the Finally block.
      WebStyleSheet.WebStyleSheetId = CInt(cm.Parameters("@ReturnId").Value)
      cn.Dispose()

      Return WebStyleSheet.WebStyleSheetId
    End Function

    ''' <summary>
    ''' Rows from WebStyleSheet_LoadAll carry no InUse column, so objects in this list keep whatever
    ''' InUse value Create gave them.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
      Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheet)
      Dim dr As WebStyleSheetLoadAll = Nothing
      Try
        dr = New WebStyleSheetLoadAll(WebStyleSheetLoadAll_DR())
        While dr.Read
          Dim o As Fundamentals.Model.Web.WebStyleSheet = Fundamentals.Model.Web.WebStyleSheet.Create(DatabaseProvider)
          FillProperties(o, dr)
          list.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return list
    End Function

    ''' <summary>
    ''' The procedure's RETURN value, declared as a bit, is the result; what True and False mean is
    ''' decided by WebStyleSheet_CheckName.
    ''' </summary>
    Public Overrides Function CheckName(ByVal WebStyleSheetId As Integer, ByVal name As String) As Boolean
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_CheckName", cn)
      Try

        cm.Parameters.Add("@WebStyleSheetId", SqlDbType.Int).Value = WebStyleSheetId
        cm.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
        cm.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()

        ' The Return inside Try still runs the Finally block, so the connection is closed after
        ' the result has been read.
        Return CBool(cm.Parameters("@ReturnResult").Value)

      Finally
        cn.Close()
      End Try

    End Function


#End Region

#Region "private"
    ''' <summary>
    ''' One of three overloads that differ only in their wrapper type; the compiler picks the
    ''' overload from dr's declared type. This one copies all nine columns, including InUse.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheet, ByVal dr As WebStyleSheetLoadById)

      ObjectData.WebStyleSheetId = dr.WebStyleSheetId
      ObjectData.Name = dr.Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy
      ObjectData.InUse = dr.InUse

    End Sub

    ''' <summary>
    ''' The connection is not closed here: ExecuteReader with CloseConnection ties its lifetime to
    ''' the returned reader, and the caller must close that reader.
    ''' </summary>
    Private Function WebStyleSheetLoadById_DR(ByVal WebStyleSheetId As Integer) As SqlClient.SqlDataReader
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_LoadById", cn)
      cm.CommandType = CommandType.StoredProcedure

      cm.Parameters.Add("@WebStyleSheetId", SqlDbType.Int).Value = WebStyleSheetId
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Wraps the LoadById reader and exposes the current row's columns as typed properties.
    ''' </summary>
    Private Class WebStyleSheetLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields hold column ordinals, not values; each property re-reads its column from the
      ''' current row on every access.
      ''' </summary>
      Private _WebStyleSheetId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _LayoutId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _InUse As Integer

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up each column by name, so the wrapper works however the procedure orders its
      ''' columns but fails if a named column is missing from the result set.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
      End Sub

      ''' <summary>
      ''' Returns the value at the cached ordinal from whichever row the reader is currently
      ''' positioned on, so it is only meaningful after Read has returned True.
      ''' </summary>
      Public ReadOnly Property WebStyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LayoutId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property InUse() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_InUse)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Same column mapping as the LoadById overload, taking the LoadByFontFamilyId wrapper instead.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheet, ByVal dr As WebStyleSheetLoadByFontFamilyId)
      ObjectData.WebStyleSheetId = dr.WebStyleSheetId
      ObjectData.Name = dr.Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy
      ObjectData.InUse = dr.InUse

    End Sub

    ''' <summary>
    ''' Filters by font family id; as with the other _DR helpers, the connection closes when the
    ''' returned reader is closed.
    ''' </summary>
    Private Function WebStyleSheetLoadByFontFamilyId_DR(ByVal fontFamilyId As Integer) As SqlClient.SqlDataReader
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_LoadByFontFamilyId", cn)
      cm.CommandType = CommandType.StoredProcedure

      cm.Parameters.Add("@FontFamilyId", SqlDbType.Int).Value = fontFamilyId
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Column layout is identical to the LoadById wrapper, but the class is separate so each
    ''' procedure has its own wrapper type and FillProperties overload.
    ''' </summary>
    Private Class WebStyleSheetLoadByFontFamilyId
      Inherits Provider.StoredProcedureWrapperBase

      Private _WebStyleSheetId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _LayoutId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _InUse As Integer

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub


      Protected Overrides Sub GetOrdinal()
        _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
      End Sub

      Public ReadOnly Property WebStyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LayoutId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property InUse() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_InUse)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Copies eight columns and leaves InUse untouched, because the LoadAll wrapper has no InUse
    ''' ordinal.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheet, ByVal dr As WebStyleSheetLoadAll)

      ObjectData.WebStyleSheetId = dr.WebStyleSheetId
      ObjectData.Name = dr.Name
      ObjectData.ParentId = dr.ParentId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy

    End Sub

    ''' <summary>
    ''' Takes no parameters and returns every row that WebStyleSheet_LoadAll yields, with the
    ''' connection closed along with the reader.
    ''' </summary>
    Private Function WebStyleSheetLoadAll_DR() As SqlClient.SqlDataReader
      Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlClient.SqlCommand("WebStyleSheet_LoadAll", cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Matches the other wrappers except that it neither resolves nor exposes InUse.
    ''' </summary>
    Private Class WebStyleSheetLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinal cache for the LoadAll result set; eight entries, one for each column read by
      ''' GetOrdinal below.
      ''' </summary>
      Private _WebStyleSheetId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _LayoutId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer

      Public Sub New(dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      End Sub

      Public ReadOnly Property WebStyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property LayoutId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LayoutId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property
    End Class

#End Region

  End Class
End Namespace
