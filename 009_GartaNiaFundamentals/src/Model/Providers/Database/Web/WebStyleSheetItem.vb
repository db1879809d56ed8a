' Loads, saves and deletes web style sheet items in a SQL Server database through stored
' procedures, overriding the data operations of the web provider's WebStyleSheetItem base class.
' Each load opens a data reader whose connection closes with it. The reader is handed to a private
' nested wrapper that resolves column ordinals by name and exposes typed read-only properties.
' Those properties are then copied onto model objects through a FillProperties overload chosen by
' the wrapper's type. Save and Delete open their own connection per call and close it in a Finally
' block. Every operation reads the connection string from the database provider cast out of the
' inherited Provider, and Save also reads the current user id from it.
Imports Microsoft.Data

Namespace Model.Providers.Database.Web
  ''' <summary>
  ''' Each public override builds a stored procedure call named after the table and the operation.
  ''' The two load paths read the same column set, but each keeps its own wrapper class and
  ''' FillProperties overload. A new column therefore has to be added to both wrappers, both
  ''' FillProperties overloads and the Save parameter list to travel in both directions.
  ''' </summary>
  Public Class WebStyleSheetItem
    Inherits GartaNia.Fundamentals.Model.Providers.Web.WebStyleSheetItem

    ''' <summary>
    ''' The provider given here is kept by the base class and later cast by DatabaseProvider. It
    ''' must therefore be the database Provider type for any of the data calls below to succeed.
    ''' </summary>
    Public Sub New(Provider As Provider)
      MyBase.New(Provider)
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Narrows the inherited provider to the database provider, so the methods below can read
    ''' ConnectionString and UserId. DirectCast performs no conversion, so an instance of another
    ''' type throws InvalidCastException at the first data call rather than at construction.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
      Get
        Return DirectCast(Provider, Provider)
      End Get
    End Property
#End Region

#Region " WebStyleSheetItemLoadById "
    ''' <summary>
    ''' Returns a filled item for the given id, or Nothing when the procedure yields no row. Only
    ''' the first row is read, so any further rows in the result set are ignored.
    ''' </summary>
    Public Overrides Function LoadById(ByVal webStyleSheetItemId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem
      ' Starts as Nothing, so the no-row case falls through to the Return unchanged.
      Dim Webstylesheetitem As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem = Nothing
      ' Declared outside the Try so the Finally block can reach it. It stays Nothing if opening
      ' the reader throws, and in that case the reader helper has already closed its own
      ' connection.
      Dim Wrapper As WebStyleSheetItemLoadById = Nothing
      Try
        Wrapper = New WebStyleSheetItemLoadById(WebStyleSheetItemLoadById_DR(webStyleSheetItemId))
        ' A single Read decides between a filled object and Nothing. An id with no matching row
        ' leaves Read False, and the method returns Nothing instead of raising an error.
        If Wrapper.Read = True Then
          ' Built directly with New here, whereas the list load below goes through
          ' WebStyleSheetItem.Create. Both receive the database provider rather than the
          ' base-typed one.
          Webstylesheetitem = New GartaNia.Fundamentals.Model.Web.WebStyleSheetItem(Me.DatabaseProvider)
          ' Overload resolution picks the FillProperties that takes WebStyleSheetItemLoadById,
          ' because Wrapper is declared with that type.
          FillProperties(Webstylesheetitem, Wrapper)
        End If
      Finally
        ' Runs on success, on the no-row case and on an exception thrown while filling. This is
        ' how the rule stated at the reader call, that every caller closes the wrapper, is kept on
        ' this path.
        If Wrapper IsNot Nothing Then Wrapper.Close()
      End Try
      Return Webstylesheetitem
    End Function

    ''' <summary>
    ''' Copies each column exposed by the by-id wrapper onto the model object, including Created and
    ''' CreatedBy. Save sends those two back unchanged for an existing item, so leaving them out
    ''' here would make an update send whatever the object otherwise held.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem, ByVal dr As WebStyleSheetItemLoadById)
      ' Every dr property reads the row the reader is currently positioned on. This method must
      ' therefore run after a Read that returned True and before the next Read.
      ObjectData.WebStyleSheetItemId = dr.WebStyleSheetItemId
      ObjectData.WebStyleSheetId = dr.WebStyleSheetId
      ' Type arrives already cast to the WebStyleSheetItemType enum by the wrapper, so no
      ' conversion is needed here.
      ObjectData.Type = dr.Type
      ObjectData.Css = dr.Css
      ObjectData.Italic = dr.Italic
      ObjectData.Underline = dr.Underline
      ObjectData.FontWeight = dr.FontWeight
      ObjectData.HoverItalic = dr.HoverItalic
      ObjectData.HoverUnderline = dr.HoverUnderline
      ObjectData.HoverFontWeight = dr.HoverFontWeight
      ObjectData.VisitedItalic = dr.VisitedItalic
      ObjectData.VisitedUnderline = dr.VisitedUnderline
      ObjectData.VisitedFontWeight = dr.VisitedFontWeight
      ObjectData.FontFamilyId = dr.FontFamilyId
      ObjectData.FontSize = dr.FontSize
      ObjectData.WebColorTypeId = dr.WebColorTypeId
      ObjectData.WebColorVariant = dr.WebColorVariant
      ObjectData.HoverWebColorTypeId = dr.HoverWebColorTypeId
      ObjectData.HoverWebColorVariant = dr.HoverWebColorVariant
      ObjectData.VisitedWebColorTypeId = dr.VisitedWebColorTypeId
      ObjectData.VisitedWebColorVariant = dr.VisitedWebColorVariant
      ObjectData.TextShadowHShadow = dr.TextShadowHShadow
      ObjectData.TextShadowVShadow = dr.TextShadowVShadow
      ObjectData.TextShadowBlur = dr.TextShadowBlur
      ObjectData.TextShadowColorId = dr.TextShadowColorId
      ObjectData.TextShadowColorVariant = dr.TextShadowColorVariant
      ' CustomLineHeight and LineHeight are copied in opposite orders by the two overloads. Each
      ' value comes from its own column either way.
      ObjectData.CustomLineHeight = dr.CustomLineHeight
      ObjectData.LineHeight = dr.LineHeight
      ObjectData.TopMargin = dr.TopMargin
      ObjectData.Width = dr.Width
      ObjectData.Height = dr.Height
      ObjectData.Align = dr.Align
      ObjectData.ListStyleType = dr.ListStyleType
      ObjectData.ListStyleImageWebFileId = dr.ListStyleImageWebFileId
      ObjectData.BorderCollapse = dr.BorderCollapse
      ObjectData.HorizontalBorderSpacing = dr.HorizontalBorderSpacing
      ObjectData.VerticalBorderSpacing = dr.VerticalBorderSpacing
      ObjectData.TextAlign = dr.TextAlign
      ' The four audit fields are copied as stored. What Save does with them depends on whether
      ' the item's id is 0.
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Opens a connection and returns an open reader over the by-id procedure's result; the caller
    ''' owns that reader from this point. Connection.Open runs before the Try, so a failure to open
    ''' propagates directly, and no reader exists in that case.
    ''' </summary>
    Private Overloads Function WebStyleSheetItemLoadById_DR(ByVal webStyleSheetItemId As Integer) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("WebStyleSheetItem_LoadById", Connection)
      ' StoredProcedure makes the command text a procedure name, and the parameters are bound by
      ' name rather than by position.
      Command.CommandType = CommandType.StoredProcedure
      ' The name must match the procedure's declared parameter. The id goes out as SqlDbType.Int
      ' with no range check, so zero or negative ids simply reach the procedure.
      Command.Parameters.Add("@WebStyleSheetItemId", SqlDbType.Int).Value = webStyleSheetItemId
      Connection.Open()
      ' CloseConnection ties the connection's lifetime to the reader. The connection is closed
      ' here only if ExecuteReader fails; otherwise it is released only when the reader is closed,
      ' so every caller must close the wrapper.
      Try
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Reached only when ExecuteReader throws, because then no reader exists to take over the
        ' connection. Throw on its own rethrows the original exception with its stack intact.
        Connection.Close()
        Throw
      End Try
    End Function
#End Region

#Region " Delete "
    ''' <summary>
    ''' Deletes by id through the delete procedure. The row count from ExecuteNonQuery is discarded,
    ''' so deleting an id that has no row completes without error unless the procedure itself raises
    ''' one.
    ''' </summary>
    Public Overrides Sub Delete(ByVal webStyleSheetItemId As Integer)
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("WebStyleSheetItem_Delete", Connection)
      ' The parameter can be added before CommandType is set, since the command type only matters
      ' once the command executes.
      Command.Parameters.Add("@WebStyleSheetItemId", SqlDbType.Int).Value = webStyleSheetItemId
      Command.CommandType = CommandType.StoredProcedure
      Try
        ' Open sits inside the Try, so the Finally also runs if opening fails. Close on a
        ' connection that never opened raises no error.
        Connection.Open()
        Command.ExecuteNonQuery()
      Finally
        ' Close is reached whether or not ExecuteNonQuery succeeds.
        Connection.Close()
      End Try
    End Sub
#End Region

#Region " Save "
    ''' <summary>
    ''' Sends every property of the item to the save procedure, using its WebStyleSheetItemId to
    ''' choose the audit values. It then writes the id returned by the procedure back into the
    ''' object and also returns it, so callers can use either.
    ''' </summary>
    Public Overrides Function Save(ByVal WebStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem) As Integer
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("WebStyleSheetItem_Save", Connection)
      ' Every model property goes out as a typed parameter named after its column. Enum properties
      ' such as Type, FontWeight and Align are sent as SqlDbType.Int and Boolean ones as
      ' SqlDbType.Bit, matching how the wrappers read them back.
      With Command.Parameters
        ' The id is sent as-is, including 0 for an item that has never been saved. The four audit
        ' parameters at the end branch on that same 0.
        .Add("@WebStyleSheetItemId", SqlDbType.Int).Value = WebStyleSheetItem.WebStyleSheetItemId
        .Add("@WebStyleSheetId", SqlDbType.Int).Value = WebStyleSheetItem.WebStyleSheetId
        .Add("@Type", SqlDbType.Int).Value = WebStyleSheetItem.Type
        ' Added without a size, so SqlClient takes the parameter length from the string value at
        ' execution.
        .Add("@Css", SqlDbType.NVarChar).Value = WebStyleSheetItem.Css
        .Add("@Italic", SqlDbType.Bit).Value = WebStyleSheetItem.Italic
        .Add("@Underline", SqlDbType.Bit).Value = WebStyleSheetItem.Underline
        .Add("@FontWeight", SqlDbType.Int).Value = WebStyleSheetItem.FontWeight
        .Add("@HoverItalic", SqlDbType.Bit).Value = WebStyleSheetItem.HoverItalic
        .Add("@HoverUnderline", SqlDbType.Bit).Value = WebStyleSheetItem.HoverUnderline
        .Add("@HoverFontWeight", SqlDbType.Int).Value = WebStyleSheetItem.HoverFontWeight
        .Add("@VisitedItalic", SqlDbType.Bit).Value = WebStyleSheetItem.VisitedItalic
        .Add("@VisitedUnderline", SqlDbType.Bit).Value = WebStyleSheetItem.VisitedUnderline
        .Add("@VisitedFontWeight", SqlDbType.Int).Value = WebStyleSheetItem.VisitedFontWeight
        .Add("@FontFamilyId", SqlDbType.Int).Value = WebStyleSheetItem.FontFamilyId
        .Add("@FontSize", SqlDbType.Int).Value = WebStyleSheetItem.FontSize
        .Add("@WebColorTypeId", SqlDbType.Int).Value = WebStyleSheetItem.WebColorTypeId
        .Add("@WebColorVariant", SqlDbType.Int).Value = WebStyleSheetItem.WebColorVariant
        .Add("@HoverWebColorTypeId", SqlDbType.Int).Value = WebStyleSheetItem.HoverWebColorTypeId
        .Add("@HoverWebColorVariant", SqlDbType.Int).Value = WebStyleSheetItem.HoverWebColorVariant
        .Add("@VisitedWebColorTypeId", SqlDbType.Int).Value = WebStyleSheetItem.VisitedWebColorTypeId
        .Add("@VisitedWebColorVariant", SqlDbType.Int).Value = WebStyleSheetItem.VisitedWebColorVariant
        .Add("@TextShadowHShadow", SqlDbType.Int).Value = WebStyleSheetItem.TextShadowHShadow
        .Add("@TextShadowVShadow", SqlDbType.Int).Value = WebStyleSheetItem.TextShadowVShadow
        .Add("@TextShadowBlur", SqlDbType.Int).Value = WebStyleSheetItem.TextShadowBlur
        .Add("@TextShadowColorId", SqlDbType.Int).Value = WebStyleSheetItem.TextShadowColorId
        .Add("@TextShadowColorVariant", SqlDbType.Int).Value = WebStyleSheetItem.TextShadowColorVariant
        ' LineHeight comes before CustomLineHeight here. The order in the collection does not
        ' matter because stored procedure parameters are bound by name.
        .Add("@LineHeight", SqlDbType.Int).Value = WebStyleSheetItem.LineHeight
        .Add("@CustomLineHeight", SqlDbType.Bit).Value = WebStyleSheetItem.CustomLineHeight
        .Add("@TopMargin", SqlDbType.Int).Value = WebStyleSheetItem.TopMargin
        .Add("@Width", SqlDbType.Int).Value = WebStyleSheetItem.Width
        .Add("@Height", SqlDbType.Int).Value = WebStyleSheetItem.Height
        .Add("@Align", SqlDbType.Int).Value = WebStyleSheetItem.Align
        .Add("@ListStyleType", SqlDbType.Int).Value = WebStyleSheetItem.ListStyleType
        .Add("@ListStyleImageWebFileId", SqlDbType.Int).Value = WebStyleSheetItem.ListStyleImageWebFileId
        .Add("@BorderCollapse", SqlDbType.Int).Value = WebStyleSheetItem.BorderCollapse
        .Add("@HorizontalBorderSpacing", SqlDbType.Int).Value = WebStyleSheetItem.HorizontalBorderSpacing
        .Add("@VerticalBorderSpacing", SqlDbType.Int).Value = WebStyleSheetItem.VerticalBorderSpacing
        .Add("@TextAlign", SqlDbType.Int).Value = WebStyleSheetItem.TextAlign
        ' Audit values depend on the id. For a new item (id 0), Created is stamped with the
        ' current UTC time; otherwise the loaded Created is passed through GetSqlDateOrDBNull and
        ' sent back. For example, an item loaded with id 42 keeps the Created read at load time on
        ' every later save. VB's If operator evaluates only the chosen branch.
        .Add("@Created", SqlDbType.DateTime).Value = If(WebStyleSheetItem.WebStyleSheetItemId = 0, DateTime.UtcNow, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebStyleSheetItem.Created))
        ' CreatedBy follows the same split: the provider's UserId for a new item, and the object's
        ' stored CreatedBy for an existing one.
        .Add("@CreatedBy", SqlDbType.Int).Value = If(WebStyleSheetItem.WebStyleSheetItemId = 0, Me.DatabaseProvider.UserId, WebStyleSheetItem.CreatedBy)
        ' LastEdited takes the reverse branches. A new item sends its own LastEdited through
        ' GetSqlDateOrDBNull, while an existing item is stamped with DateTime.UtcNow. Saving id 42
        ' twice therefore sends two different LastEdited values even if nothing else changed.
        .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebStyleSheetItem.WebStyleSheetItemId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebStyleSheetItem.LastEdited), DateTime.UtcNow)
        ' LastEditedBy mirrors LastEdited. A new item sends the object's value through
        ' GetIntegerOrDBNull, and every update sends the provider's UserId.
        .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebStyleSheetItem.WebStyleSheetItemId = 0, GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebStyleSheetItem.LastEditedBy), Me.DatabaseProvider.UserId)
        ' ReturnValue direction captures the value of the procedure's RETURN statement, which
        ' becomes the item's id after execution. This parameter carries no input value.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      Command.CommandType = CommandType.StoredProcedure
      Try
        Connection.Open()
        ' The return value parameter is filled once ExecuteNonQuery completes. If execution
        ' throws, the Finally closes the connection and the exception leaves before the id is
        ' read, so the object's id is left unchanged.
        Command.ExecuteNonQuery()
      Finally
        Connection.Close()
      End Try
      ' For example, saving a new item with id 0 whose procedure returns 57 sets
      ' WebStyleSheetItemId to 57. A second Save of the same object then takes the existing-item
      ' branch of the audit parameters.
      WebStyleSheetItem.WebStyleSheetItemId = CInt(Command.Parameters("@ReturnId").Value)
      ' Dispose follows the Close done in the Finally. It is reached only on success, since an
      ' exception from the Try leaves the method before this point.
      Connection.Dispose()
      Return WebStyleSheetItem.WebStyleSheetItemId
    End Function
#End Region

#Region " WebStyleSheetItemLoadByWebStyleSheetId "
    ''' <summary>
    ''' Returns one model object per row of the procedure's result for the given style sheet, in the
    ''' order the rows arrive. No rows yield an empty list rather than Nothing, because the list is
    ''' created before the reader is opened.
    ''' </summary>
    Public Overrides Function LoadByWebStyleSheetId(ByVal webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetItem)
      Dim FileWebStyleSheetItems As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetItem)
      Dim Wrapper As WebStyleSheetItemLoadByWebStyleSheetId = Nothing
      Try
        ' The reader helper owns the connection until the reader is closed, so the Finally below
        ' is what ends it on this path.
        Wrapper = New WebStyleSheetItemLoadByWebStyleSheetId(WebStyleSheetItemLoadByWebStyleSheetId_DR(webStyleSheetId))
        ' Each pass advances to the next row. FillProperties must finish reading the current row
        ' before the loop calls Read again.
        While Wrapper.Read = True
          ' A new object is obtained from the Create factory with the database provider for every
          ' row, whereas the by-id load uses New.
          Dim WebStyleSheetItem As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem = GartaNia.Fundamentals.Model.Web.WebStyleSheetItem.Create(Me.DatabaseProvider)
          ' Resolves to the FillProperties overload that takes
          ' WebStyleSheetItemLoadByWebStyleSheetId, because of Wrapper's declared type.
          FillProperties(WebStyleSheetItem, Wrapper)
          FileWebStyleSheetItems.Add(WebStyleSheetItem)
        End While
      Finally
        ' An exception while filling any row discards the partial list, since the Return is never
        ' reached, but the wrapper is still closed here.
        If Wrapper IsNot Nothing Then Wrapper.Close()
      End Try
      Return FileWebStyleSheetItems
    End Function

    ''' <summary>
    ''' Performs the same copy as the by-id overload, over the by-style-sheet wrapper. A column
    ''' added to one overload must be added here too, or items loaded through the list will lack it.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetItem, ByVal dr As WebStyleSheetItemLoadByWebStyleSheetId)
      ObjectData.WebStyleSheetItemId = dr.WebStyleSheetItemId
      ObjectData.WebStyleSheetId = dr.WebStyleSheetId
      ObjectData.Type = dr.Type
      ObjectData.Css = dr.Css
      ObjectData.Italic = dr.Italic
      ObjectData.Underline = dr.Underline
      ObjectData.FontWeight = dr.FontWeight
      ObjectData.HoverItalic = dr.HoverItalic
      ObjectData.HoverUnderline = dr.HoverUnderline
      ObjectData.HoverFontWeight = dr.HoverFontWeight
      ObjectData.VisitedItalic = dr.VisitedItalic
      ObjectData.VisitedUnderline = dr.VisitedUnderline
      ObjectData.VisitedFontWeight = dr.VisitedFontWeight
      ObjectData.FontFamilyId = dr.FontFamilyId
      ObjectData.FontSize = dr.FontSize
      ObjectData.WebColorTypeId = dr.WebColorTypeId
      ObjectData.WebColorVariant = dr.WebColorVariant
      ObjectData.HoverWebColorTypeId = dr.HoverWebColorTypeId
      ObjectData.HoverWebColorVariant = dr.HoverWebColorVariant
      ObjectData.VisitedWebColorTypeId = dr.VisitedWebColorTypeId
      ObjectData.VisitedWebColorVariant = dr.VisitedWebColorVariant
      ObjectData.TextShadowHShadow = dr.TextShadowHShadow
      ObjectData.TextShadowVShadow = dr.TextShadowVShadow
      ObjectData.TextShadowBlur = dr.TextShadowBlur
      ObjectData.TextShadowColorId = dr.TextShadowColorId
      ObjectData.TextShadowColorVariant = dr.TextShadowColorVariant
      ObjectData.LineHeight = dr.LineHeight
      ObjectData.CustomLineHeight = dr.CustomLineHeight
      ObjectData.TopMargin = dr.TopMargin
      ObjectData.Width = dr.Width
      ObjectData.Height = dr.Height
      ObjectData.Align = dr.Align
      ObjectData.ListStyleType = dr.ListStyleType
      ObjectData.ListStyleImageWebFileId = dr.ListStyleImageWebFileId
      ObjectData.BorderCollapse = dr.BorderCollapse
      ObjectData.HorizontalBorderSpacing = dr.HorizontalBorderSpacing
      ObjectData.VerticalBorderSpacing = dr.VerticalBorderSpacing
      ObjectData.TextAlign = dr.TextAlign
      ' Audit fields are copied as stored, so a list item saved later keeps its Created and
      ' CreatedBy while LastEdited and LastEditedBy are restamped.
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = dr.CreatedBy
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Mirrors the by-id reader helper, with the style sheet id as the only parameter. The same
    ''' ownership rule applies: the reader returned here carries the connection with it.
    ''' </summary>
    Private Overloads Function WebStyleSheetItemLoadByWebStyleSheetId_DR(ByVal webStyleSheetId As Integer) As SqlClient.SqlDataReader
      Dim Connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim Command As New SqlClient.SqlCommand("WebStyleSheetItem_LoadByWebStyleSheetId", Connection)
      Command.CommandType = CommandType.StoredProcedure
      ' A style sheet id with no items is not an error; the reader just has no rows and the caller
      ' returns an empty list.
      Command.Parameters.Add("@WebStyleSheetId", SqlDbType.Int).Value = webStyleSheetId
      Connection.Open()
      Try
        Return Command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' Closes the connection only when ExecuteReader fails, then rethrows the original
        ' exception.
        Connection.Close()
        Throw
      End Try
    End Function
#End Region

#Region " StoredProcedureWrappers "
    ''' <summary>
    ''' Reads the by-id procedure's result set. The constructor hands the reader to
    ''' StoredProcedureWrapperBase, and the overridden GetOrdinal resolves each column name to a
    ''' position. Each property then reads the current row at that position through GartaNiaDB and
    ''' converts the value to the model's type.
    ''' </summary>
    Private Class WebStyleSheetItemLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field holds a column position, not a column value. That is why _Css, _Created and
      ''' _LastEdited are Integer here even though their properties return String and DateTime.
      ''' </summary>
      Private _WebStyleSheetItemId As Integer
      Private _WebStyleSheetId As Integer
      Private _Type As Integer
      Private _Css As Integer
      Private _Italic As Integer
      Private _Underline As Integer
      Private _FontWeight As Integer
      Private _HoverItalic As Integer
      Private _HoverUnderline As Integer
      Private _HoverFontWeight As Integer
      Private _VisitedItalic As Integer
      Private _VisitedUnderline As Integer
      Private _VisitedFontWeight As Integer
      Private _FontFamilyId As Integer
      Private _FontSize As Integer
      Private _WebColorTypeId As Integer
      Private _WebColorVariant As Integer
      Private _HoverWebColorTypeId As Integer
      Private _HoverWebColorVariant As Integer
      Private _VisitedWebColorTypeId As Integer
      Private _VisitedWebColorVariant As Integer
      Private _TextShadowHShadow As Integer
      Private _TextShadowVShadow As Integer
      Private _TextShadowBlur As Integer
      Private _TextShadowColorId As Integer
      Private _TextShadowColorVariant As Integer
      Private _LineHeight As Integer
      Private _CustomLineHeight As Integer
      Private _TopMargin As Integer
      Private _Width As Integer
      Private _Height As Integer
      Private _Align As Integer
      Private _ListStyleType As Integer
      Private _ListStyleImageWebFileId As Integer
      Private _BorderCollapse As Integer
      Private _HorizontalBorderSpacing As Integer
      Private _VerticalBorderSpacing As Integer
      Private _TextAlign As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer

      ''' <summary>
      ''' Passes the reader to the base wrapper; the ordinal fields are filled by the overridden
      ''' GetOrdinal below.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves every column by name, so the procedure may return its columns in any order. For
      ''' example, LineHeight is looked up before CustomLineHeight here and after it in the other
      ''' wrapper, and both still find the same columns. The result set must include every name
      ''' listed here for the properties to have a position to read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebStyleSheetItemId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetItemId")
        _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Css = GartaNiaDB.SQLDataReader.GetOrdinal("Css")
        _Italic = GartaNiaDB.SQLDataReader.GetOrdinal("Italic")
        _Underline = GartaNiaDB.SQLDataReader.GetOrdinal("Underline")
        _FontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("FontWeight")
        _HoverItalic = GartaNiaDB.SQLDataReader.GetOrdinal("HoverItalic")
        _HoverUnderline = GartaNiaDB.SQLDataReader.GetOrdinal("HoverUnderline")
        _HoverFontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("HoverFontWeight")
        _VisitedItalic = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedItalic")
        _VisitedUnderline = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedUnderline")
        _VisitedFontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedFontWeight")
        _FontFamilyId = GartaNiaDB.SQLDataReader.GetOrdinal("FontFamilyId")
        _FontSize = GartaNiaDB.SQLDataReader.GetOrdinal("FontSize")
        _WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
        _WebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorVariant")
        _HoverWebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("HoverWebColorTypeId")
        _HoverWebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("HoverWebColorVariant")
        _VisitedWebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedWebColorTypeId")
        _VisitedWebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedWebColorVariant")
        _TextShadowHShadow = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowHShadow")
        _TextShadowVShadow = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowVShadow")
        _TextShadowBlur = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowBlur")
        _TextShadowColorId = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowColorId")
        _TextShadowColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowColorVariant")
        _LineHeight = GartaNiaDB.SQLDataReader.GetOrdinal("LineHeight")
        _CustomLineHeight = GartaNiaDB.SQLDataReader.GetOrdinal("CustomLineHeight")
        _TopMargin = GartaNiaDB.SQLDataReader.GetOrdinal("TopMargin")
        _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
        _Height = GartaNiaDB.SQLDataReader.GetOrdinal("Height")
        _Align = GartaNiaDB.SQLDataReader.GetOrdinal("Align")
        _ListStyleType = GartaNiaDB.SQLDataReader.GetOrdinal("ListStyleType")
        _ListStyleImageWebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("ListStyleImageWebFileId")
        _BorderCollapse = GartaNiaDB.SQLDataReader.GetOrdinal("BorderCollapse")
        _HorizontalBorderSpacing = GartaNiaDB.SQLDataReader.GetOrdinal("HorizontalBorderSpacing")
        _VerticalBorderSpacing = GartaNiaDB.SQLDataReader.GetOrdinal("VerticalBorderSpacing")
        _TextAlign = GartaNiaDB.SQLDataReader.GetOrdinal("TextAlign")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      End Sub

      ''' <summary>
      ''' Reads the id column of the current row as Integer. The other Integer properties below
      ''' follow the same pattern, each with its own ordinal.
      ''' </summary>
      Public ReadOnly Property WebStyleSheetItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetItemId)
        End Get
      End Property

      Public ReadOnly Property WebStyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetId)
        End Get
      End Property

      ''' <summary>
      ''' CType from Integer to an enum does no range check. A stored value with no matching
      ''' WebStyleSheetItemType member therefore still comes back as that number, typed as the enum.
      ''' </summary>
      Public ReadOnly Property Type() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType
        Get
          Return CType(GartaNiaDB.GetInteger(_Type), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType)
        End Get
      End Property

      ''' <summary>
      ''' Css is the only String column and is read through GetString at the position stored in
      ''' _Css.
      ''' </summary>
      Public ReadOnly Property Css() As String
        Get
          Return GartaNiaDB.GetString(_Css)
        End Get
      End Property

      ''' <summary>
      ''' Bit columns come back as Boolean through GetBoolean. Underline and the hover and visited
      ''' flags below use the same conversion.
      ''' </summary>
      Public ReadOnly Property Italic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Italic)
        End Get
      End Property

      Public ReadOnly Property Underline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Underline)
        End Get
      End Property

      ''' <summary>
      ''' FontWeight and its hover and visited counterparts share the
      ''' WebStyleSheetItemFontWeightType enum, and each is cast from Integer without validation.
      ''' </summary>
      Public ReadOnly Property FontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_FontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property HoverItalic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HoverItalic)
        End Get
      End Property

      Public ReadOnly Property HoverUnderline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HoverUnderline)
        End Get
      End Property

      Public ReadOnly Property HoverFontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_HoverFontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property VisitedItalic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_VisitedItalic)
        End Get
      End Property

      Public ReadOnly Property VisitedUnderline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_VisitedUnderline)
        End Get
      End Property

      Public ReadOnly Property VisitedFontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_VisitedFontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property FontFamilyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FontFamilyId)
        End Get
      End Property

      Public ReadOnly Property FontSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FontSize)
        End Get
      End Property

      Public ReadOnly Property WebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebColorTypeId)
        End Get
      End Property

      ''' <summary>
      ''' WebColorVariant and its hover and visited counterparts are cast to
      ''' WebStyleSheetItemColorVariantType, while their colour type ids stay plain Integer.
      ''' </summary>
      Public ReadOnly Property WebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_WebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property HoverWebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HoverWebColorTypeId)
        End Get
      End Property

      Public ReadOnly Property HoverWebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_HoverWebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property VisitedWebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_VisitedWebColorTypeId)
        End Get
      End Property

      Public ReadOnly Property VisitedWebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_VisitedWebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property TextShadowHShadow() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowHShadow)
        End Get
      End Property

      Public ReadOnly Property TextShadowVShadow() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowVShadow)
        End Get
      End Property

      Public ReadOnly Property TextShadowBlur() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowBlur)
        End Get
      End Property

      Public ReadOnly Property TextShadowColorId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowColorId)
        End Get
      End Property

      ''' <summary>
      ''' Unlike the three other colour variant properties, this one returns the raw Integer with no
      ''' enum cast, so the column value is copied through unchanged.
      ''' </summary>
      Public ReadOnly Property TextShadowColorVariant() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowColorVariant)
        End Get
      End Property

      Public ReadOnly Property CustomLineHeight() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_CustomLineHeight)
        End Get
      End Property

      Public ReadOnly Property LineHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LineHeight)
        End Get
      End Property

      Public ReadOnly Property TopMargin() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TopMargin)
        End Get
      End Property

      Public ReadOnly Property Width() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Width)
        End Get
      End Property

      Public ReadOnly Property Height() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Height)
        End Get
      End Property

      ''' <summary>
      ''' Align, ListStyleType, BorderCollapse and TextAlign each cast their Integer column to a
      ''' dedicated enum in the same way as Type.
      ''' </summary>
      Public ReadOnly Property Align() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType
        Get
          Return CType(GartaNiaDB.GetInteger(_Align), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType)
        End Get
      End Property

      Public ReadOnly Property ListStyleType() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType
        Get
          Return CType(GartaNiaDB.GetInteger(_ListStyleType), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType)
        End Get
      End Property

      Public ReadOnly Property ListStyleImageWebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ListStyleImageWebFileId)
        End Get
      End Property

      Public ReadOnly Property BorderCollapse() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType
        Get
          Return CType(GartaNiaDB.GetInteger(_BorderCollapse), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType)
        End Get
      End Property

      Public ReadOnly Property HorizontalBorderSpacing() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HorizontalBorderSpacing)
        End Get
      End Property

      Public ReadOnly Property VerticalBorderSpacing() As Integer
        Get
          Return GartaNiaDB.GetInteger(_VerticalBorderSpacing)
        End Get
      End Property

      Public ReadOnly Property TextAlign() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType
        Get
          Return CType(GartaNiaDB.GetInteger(_TextAlign), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType)
        End Get
      End Property

      ''' <summary>
      ''' The Created value read here is what Save sends back for an existing item, so an update
      ''' keeps the original creation time.
      ''' </summary>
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

      ''' <summary>
      ''' For an existing item, Save replaces this value with DateTime.UtcNow. What is read here
      ''' reaches the database again only through a Save whose id is 0.
      ''' </summary>
      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      ''' <summary>
      ''' Likewise, Save sends the provider's UserId instead of this value for an existing item.
      ''' </summary>
      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Same shape as WebStyleSheetItemLoadById, but read over the multi-row result of the
    ''' by-style-sheet procedure. The same ordinals serve every row, since column positions do not
    ''' change between rows of one result set.
    ''' </summary>
    Private Class WebStyleSheetItemLoadByWebStyleSheetId
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' As in the by-id wrapper, these fields are column positions, so every one is Integer
      ''' whatever its property returns.
      ''' </summary>
      Private _WebStyleSheetItemId As Integer
      Private _WebStyleSheetId As Integer
      Private _Type As Integer
      Private _Css As Integer
      Private _Italic As Integer
      Private _Underline As Integer
      Private _FontWeight As Integer
      Private _HoverItalic As Integer
      Private _HoverUnderline As Integer
      Private _HoverFontWeight As Integer
      Private _VisitedItalic As Integer
      Private _VisitedUnderline As Integer
      Private _VisitedFontWeight As Integer
      Private _FontFamilyId As Integer
      Private _FontSize As Integer
      Private _WebColorTypeId As Integer
      Private _WebColorVariant As Integer
      Private _HoverWebColorTypeId As Integer
      Private _HoverWebColorVariant As Integer
      Private _VisitedWebColorTypeId As Integer
      Private _VisitedWebColorVariant As Integer
      Private _TextShadowHShadow As Integer
      Private _TextShadowVShadow As Integer
      Private _TextShadowBlur As Integer
      Private _TextShadowColorId As Integer
      Private _TextShadowColorVariant As Integer
      Private _CustomLineHeight As Integer
      Private _LineHeight As Integer
      Private _TopMargin As Integer
      Private _Width As Integer
      Private _Height As Integer
      Private _Align As Integer
      Private _ListStyleType As Integer
      Private _ListStyleImageWebFileId As Integer
      Private _BorderCollapse As Integer
      Private _HorizontalBorderSpacing As Integer
      Private _VerticalBorderSpacing As Integer
      Private _TextAlign As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer

      ''' <summary>
      ''' Hands the reader to the base wrapper, which the caller later closes through Close.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' CustomLineHeight is resolved before LineHeight here, the reverse of the by-id wrapper.
      ''' Lookups are by name, so the two orders give the same mapping.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebStyleSheetItemId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetItemId")
        _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Css = GartaNiaDB.SQLDataReader.GetOrdinal("Css")
        _Italic = GartaNiaDB.SQLDataReader.GetOrdinal("Italic")
        _Underline = GartaNiaDB.SQLDataReader.GetOrdinal("Underline")
        _FontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("FontWeight")
        _HoverItalic = GartaNiaDB.SQLDataReader.GetOrdinal("HoverItalic")
        _HoverUnderline = GartaNiaDB.SQLDataReader.GetOrdinal("HoverUnderline")
        _HoverFontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("HoverFontWeight")
        _VisitedItalic = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedItalic")
        _VisitedUnderline = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedUnderline")
        _VisitedFontWeight = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedFontWeight")
        _FontFamilyId = GartaNiaDB.SQLDataReader.GetOrdinal("FontFamilyId")
        _FontSize = GartaNiaDB.SQLDataReader.GetOrdinal("FontSize")
        _WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
        _WebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorVariant")
        _HoverWebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("HoverWebColorTypeId")
        _HoverWebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("HoverWebColorVariant")
        _VisitedWebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedWebColorTypeId")
        _VisitedWebColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("VisitedWebColorVariant")
        _TextShadowHShadow = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowHShadow")
        _TextShadowVShadow = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowVShadow")
        _TextShadowBlur = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowBlur")
        _TextShadowColorId = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowColorId")
        _TextShadowColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("TextShadowColorVariant")
        _CustomLineHeight = GartaNiaDB.SQLDataReader.GetOrdinal("CustomLineHeight")
        _LineHeight = GartaNiaDB.SQLDataReader.GetOrdinal("LineHeight")
        _TopMargin = GartaNiaDB.SQLDataReader.GetOrdinal("TopMargin")
        _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
        _Height = GartaNiaDB.SQLDataReader.GetOrdinal("Height")
        _Align = GartaNiaDB.SQLDataReader.GetOrdinal("Align")
        _ListStyleType = GartaNiaDB.SQLDataReader.GetOrdinal("ListStyleType")
        _ListStyleImageWebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("ListStyleImageWebFileId")
        _BorderCollapse = GartaNiaDB.SQLDataReader.GetOrdinal("BorderCollapse")
        _HorizontalBorderSpacing = GartaNiaDB.SQLDataReader.GetOrdinal("HorizontalBorderSpacing")
        _VerticalBorderSpacing = GartaNiaDB.SQLDataReader.GetOrdinal("VerticalBorderSpacing")
        _TextAlign = GartaNiaDB.SQLDataReader.GetOrdinal("TextAlign")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
      End Sub

      Public ReadOnly Property WebStyleSheetItemId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetItemId)
        End Get
      End Property

      Public ReadOnly Property WebStyleSheetId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebStyleSheetId)
        End Get
      End Property

      ''' <summary>
      ''' The integer column is cast to WebStyleSheetItemType with no check that a matching member
      ''' exists.
      ''' </summary>
      Public ReadOnly Property Type() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType
        Get
          Return CType(GartaNiaDB.GetInteger(_Type), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemType)
        End Get
      End Property

      ''' <summary>
      ''' Read through GetString, the only String column in this wrapper.
      ''' </summary>
      Public ReadOnly Property Css() As String
        Get
          Return GartaNiaDB.GetString(_Css)
        End Get
      End Property

      ''' <summary>
      ''' Boolean flags, including the hover and visited ones below, all go through GetBoolean.
      ''' </summary>
      Public ReadOnly Property Italic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Italic)
        End Get
      End Property

      Public ReadOnly Property Underline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_Underline)
        End Get
      End Property

      Public ReadOnly Property FontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_FontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property HoverItalic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HoverItalic)
        End Get
      End Property

      Public ReadOnly Property HoverUnderline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_HoverUnderline)
        End Get
      End Property

      Public ReadOnly Property HoverFontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_HoverFontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property VisitedItalic() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_VisitedItalic)
        End Get
      End Property

      Public ReadOnly Property VisitedUnderline() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_VisitedUnderline)
        End Get
      End Property

      Public ReadOnly Property VisitedFontWeight() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType
        Get
          Return CType(GartaNiaDB.GetInteger(_VisitedFontWeight), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemFontWeightType)
        End Get
      End Property

      Public ReadOnly Property FontFamilyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FontFamilyId)
        End Get
      End Property

      Public ReadOnly Property FontSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_FontSize)
        End Get
      End Property

      Public ReadOnly Property WebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebColorTypeId)
        End Get
      End Property

      ''' <summary>
      ''' The colour variant is cast to WebStyleSheetItemColorVariantType, as for the hover and
      ''' visited variants.
      ''' </summary>
      Public ReadOnly Property WebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_WebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property HoverWebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HoverWebColorTypeId)
        End Get
      End Property

      Public ReadOnly Property HoverWebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_HoverWebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property VisitedWebColorTypeId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_VisitedWebColorTypeId)
        End Get
      End Property

      Public ReadOnly Property VisitedWebColorVariant() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType
        Get
          Return CType(GartaNiaDB.GetInteger(_VisitedWebColorVariant), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemColorVariantType)
        End Get
      End Property

      Public ReadOnly Property TextShadowHShadow() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowHShadow)
        End Get
      End Property

      Public ReadOnly Property TextShadowVShadow() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowVShadow)
        End Get
      End Property

      Public ReadOnly Property TextShadowBlur() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowBlur)
        End Get
      End Property

      Public ReadOnly Property TextShadowColorId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowColorId)
        End Get
      End Property

      ''' <summary>
      ''' Returns a plain Integer, matching the by-id wrapper, while the other colour variant
      ''' properties cast to their enum.
      ''' </summary>
      Public ReadOnly Property TextShadowColorVariant() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TextShadowColorVariant)
        End Get
      End Property

      Public ReadOnly Property CustomLineHeight() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_CustomLineHeight)
        End Get
      End Property

      Public ReadOnly Property LineHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LineHeight)
        End Get
      End Property

      Public ReadOnly Property TopMargin() As Integer
        Get
          Return GartaNiaDB.GetInteger(_TopMargin)
        End Get
      End Property

      Public ReadOnly Property Width() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Width)
        End Get
      End Property

      Public ReadOnly Property Height() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Height)
        End Get
      End Property

      Public ReadOnly Property Align() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType
        Get
          Return CType(GartaNiaDB.GetInteger(_Align), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemAlignType)
        End Get
      End Property

      Public ReadOnly Property ListStyleType() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType
        Get
          Return CType(GartaNiaDB.GetInteger(_ListStyleType), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemListStyleType)
        End Get
      End Property

      Public ReadOnly Property ListStyleImageWebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ListStyleImageWebFileId)
        End Get
      End Property

      Public ReadOnly Property BorderCollapse() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType
        Get
          Return CType(GartaNiaDB.GetInteger(_BorderCollapse), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemBorderCollapseType)
        End Get
      End Property

      Public ReadOnly Property HorizontalBorderSpacing() As Integer
        Get
          Return GartaNiaDB.GetInteger(_HorizontalBorderSpacing)
        End Get
      End Property

      Public ReadOnly Property VerticalBorderSpacing() As Integer
        Get
          Return GartaNiaDB.GetInteger(_VerticalBorderSpacing)
        End Get
      End Property

      Public ReadOnly Property TextAlign() As GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType
        Get
          Return CType(GartaNiaDB.GetInteger(_TextAlign), GartaNia.Fundamentals.Model.Web.WebStyleSheetItemTextAlignType)
        End Get
      End Property

      ''' <summary>
      ''' Created read here is preserved by Save for items with a nonzero id.
      ''' </summary>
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

      ''' <summary>
      ''' Restamped with DateTime.UtcNow by Save once the item has a nonzero id.
      ''' </summary>
      Public ReadOnly Property LastEdited() As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      ''' <summary>
      ''' Replaced by the provider's UserId when Save updates an existing item.
      ''' </summary>
      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

    End Class

#End Region

  End Class
End Namespace
