' Reads and writes form-field definitions in SQL Server by calling stored procedures, each call on
' a new SqlConnection built from the provider's connection string. Most loaders follow one path: a
' private _DR helper opens the connection and returns a reader opened with CloseConnection,
' WrapReader puts a column-ordinal wrapper class over it, each row is copied onto a new Field by
' the FillProperties overload chosen by the wrapper's type, and a Finally closes the wrapper. The
' wrappers require different column sets, so each overload fills a different subset of Field
' properties. Writes and yes/no checks run ExecuteNonQuery, and Save and the checks read the
' procedure's return value after the connection is closed; Delete calls InUse first and stops with
' ObjectIsUsed when it reports True. The state shared across calls is the provider, which supplies
' the connection strings, the user id and user name sent with writes, and the value providers used
' to parse the Values and Properties XML.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.MetaForms
  ''' <summary>
  ''' This is the SQL Server implementation of the form-field provider. Every public member calls
  ''' one stored procedure on a new connection built from the provider's connection string. Loaders
  ''' map each result row onto a new Field through a private reader wrapper and a matching
  ''' FillProperties overload.
  ''' </summary>
  Public Class Field : Inherits GartaNia.Fundamentals.Model.Providers.MetaForms.Field

    ''' <summary>
    ''' The constructor accepts only a Database.Provider. This is what lets DatabaseProvider expose
    ''' the connection string, user id and value providers used below.
    ''' </summary>
    Public Sub New(provider As Database.Provider)
      ' The provider object passed here is the one every later call reaches through
      ' DatabaseProvider. Each method reads ConnectionString, UserId or CurrentUser at the moment
      ' it runs, so whatever those members return at that moment is what the call uses.
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the base Provider as the database provider. The connection string, user id, current
    ''' user and the MetaForms value providers are all read through it.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        ' Provider is declared on the base class, so this return narrows it to Database.Provider.
        ' The conversion holds because the constructor of this class accepts a Database.Provider
        ' and passes that same object to the base.
        Return Provider
      End Get
    End Property

    ''' <summary>
    ''' Runs the command as a reader that closes its connection. If the reader cannot be created,
    ''' the connection is closed before the error is passed on.
    ''' </summary>
    Friend Shared Function ExecuteClosingReader(cn As SqlConnection, cmd As SqlCommand) As SqlDataReader
      ' Callers open cn before calling this, so the connection is already live when ExecuteReader
      ' runs. The Try exists only to release the connection when no reader comes back to release
      ' it.
      Try
        ' With CommandBehavior.CloseConnection, closing the returned reader also closes cn. That
        ' is how each _DR helper can return without closing its own connection: the loader that
        ' received the reader ends both by closing it in its Finally.
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        ' On this path no reader exists, so nothing else would close cn. The bare Throw rethrows
        ' the same exception with its original stack trace, so the caller sees the error
        ' ExecuteReader raised, not a new one.
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Builds a reader wrapper. If the wrapper cannot be built, the reader, and with it the
    ''' connection, is closed before the error is passed on.
    ''' </summary>
    Private Shared Function WrapReader(Of T)(reader As SqlDataReader, create As System.Func(Of SqlDataReader, T)) As T
      ' The reader arrives already executing and tied to its connection by CloseConnection. create
      ' is the wrapper constructor each loader supplies as a lambda, for example Function(r) New
      ' GetById(r).
      Try
        ' If create throws, the loader's dr variable stays Nothing and its Finally skips the
        ' close, so this Catch is the one place that can release the reader on that path.
        Return create(reader)
      Catch
        ' Closing the reader here also closes the connection, because every reader passed to
        ' WrapReader in this class comes from ExecuteClosingReader, which opens it with
        ' CloseConnection.
        reader.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns every row of FormField_LoadOutlookFields, in procedure order. An empty result gives
    ''' an empty list.
    ''' </summary>
    Public Overrides Function LoadOutlookFields() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' The list exists before the query runs, so when FormField_LoadOutlookFields returns no rows
      ' the caller still gets a list object; when the query throws, the exception leaves the
      ' method and no list is returned.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      ' Starting at Nothing lets the Finally tell a built wrapper apart from a failure in
      ' GetOutlookFields_DR or WrapReader; in the WrapReader case the reader was already closed
      ' inside that method.
      Dim dr As GetOutlookFields = Nothing
      Try
        ' GetOutlookFields_DR opens the connection and starts the query; WrapReader then builds
        ' the GetOutlookFields wrapper over that same reader, closing the reader itself if the
        ' wrapper cannot be built.
        dr = WrapReader(Of GetOutlookFields)(GetOutlookFields_DR(), Function(r) New GetOutlookFields(r))
        ' The loop runs once for each row Read reports; between two calls the wrapper's properties
        ' return values from the current row only.
        While dr.Read
          ' Each row gets its own Field, constructed with the same provider, so no two list
          ' entries share an object. Properties the GetOutlookFields overload leaves alone, such
          ' as FieldTextType, keep whatever this constructor sets.
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Overload resolution picks FillProperties by the declared type of dr, here
          ' GetOutlookFields; a different wrapper type would select a different column mapping at
          ' compile time.
          Me.FillProperties(ObjectData, dr)
          ' Rows are appended in the order the reader delivers them; nothing here sorts the list
          ' or removes duplicates.
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closing the wrapper releases the reader. That reader was opened with CloseConnection, so
        ' its connection is released as well.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' Returned after the Finally has run, so the list holds plain Field objects and no reference
      ' to the reader or its connection.
      Return objectList
    End Function

    ''' <summary>
    ''' Returns a dictionary from field name to count for the names passed in. Names the procedure
    ''' returns no row for get no entry.
    ''' </summary>
    Public Overrides Function LoadItemsCountByFieldNameList(nameList As String) As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of String, Integer)
      ' A new dictionary per call. Keys come from the Name column; if the procedure returned the
      ' same name on two rows, the second Add would meet an existing key, and the outcome then
      ' depends on GartaNiaDictionary.Add.
      Dim dic As New GartaNia.Fundamentals.Model.GartaNiaDictionary(Of String, Integer)
      ' Stays Nothing until WrapReader succeeds, so the Finally closes only a wrapper that was
      ' actually built.
      Dim dr As GetItemsCountByFieldNameList = Nothing
      Try
        ' The name list goes to the procedure as one string, unchanged. How it is split is up to
        ' FormField_LoadItemsCountByNameList.
        dr = WrapReader(Of GetItemsCountByFieldNameList)(GetItemsCountByFieldNameList_DR(nameList), Function(r) New GetItemsCountByFieldNameList(r))
        ' The loop reads to the end of the result. For example, rows (Status, 5) and (Region, 0)
        ' give two entries; a zero count is stored like any other value.
        While dr.Read
          ' One entry is added per result row, keyed by the Name column. For example, a row with
          ' Name "Invoice" and Count 3 becomes the entry "Invoice" → 3.
          dic.Add(dr.Name, dr.Count)
        End While
      Finally
        ' Runs on both the normal path and the exception path, so the wrapper is closed whether
        ' the loop finished or an Add threw.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' Returned only after the Finally, so by the time the caller reads the dictionary the query
      ' is complete.
      Return dic
    End Function

    ''' <summary>
    ''' Asks FormField_CheckName about a name for the given field id and base type. The stored
    ''' procedure alone decides what a True result means.
    ''' </summary>
    Public Overrides Function CheckName(fieldId As Integer, name As String, type As GartaNia.Fundamentals.Enums.Designer.BaseFieldType) As Boolean
      ' Each call builds its own connection from the provider's connection string; nothing is kept
      ' open between calls.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      ' The command text is just the procedure name; setting CommandType to StoredProcedure
      ' further down, before execution, is what makes SqlClient run it as a procedure call.
      Dim cmd As New SqlCommand("FormField_CheckName", cn)
      ' The field id is sent with the name so the procedure can judge the name in relation to one
      ' specific field; how it uses the id is decided in FormField_CheckName.
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fieldId
      ' Declared as NVarChar(255): a name longer than 255 characters is truncated before the
      ' procedure sees it, so two names that differ only after character 255 are checked as the
      ' same text.
      cmd.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
      ' The BaseFieldType enum is assigned to Value and travels as its underlying integer under
      ' SqlDbType.Int.
      cmd.Parameters.Add("@type", SqlDbType.Int).Value = type
      ' The procedure's return value comes back through this parameter. It is the only result
      ' CheckName reads.
      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      ' CommandType only needs to be set before ExecuteNonQuery, so setting it after the
      ' parameters is fine.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        ' Open sits inside the Try, so a failure to connect still reaches the Finally, where Close
        ' and Dispose run on a connection that never opened.
        cn.Open()
        ' Any rows the procedure selects are discarded; the only result used is the integer
        ' captured in @ReturnId.
        cmd.ExecuteNonQuery()
      Finally
        ' Close ends the connection and Dispose releases the object; neither clears the parameter
        ' values already held by cmd, which is why the return value can still be read below.
        cn.Close()
        cn.Dispose()
      End Try
      ' The return value is available once ExecuteNonQuery has finished, so reading it after the
      ' connection is closed still works. CBool maps 0 to False and any other value, for example 1
      ' or -1, to True.
      CheckName = CBool(cmd.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Deletes a field by id, but only after InUse has reported it unused.
    ''' </summary>
    Public Overrides Sub Delete(fieldId As Integer)
      ' The connection and command are created before the usage check but opened only after it, so
      ' a field reported as used never opens this connection; InUse uses a connection of its own.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      ' The command is bound to cn now; its one @Id parameter is added only once the check has
      ' passed.
      Dim cmd As New SqlCommand("FormField_Delete", cn)

      ' The dependency check runs before this method's own connection is opened. A field that
      ' InUse reports as referenced raises ObjectIsUsed, and FormField_Delete is then never
      ' called.
      If Me.InUse(fieldId) Then
        ' Thrown with no arguments, so callers recognise this case by the exception type rather
        ' than by a message or a field id. cn was never opened on this path, so nothing needs
        ' closing.
        Throw New GartaNia.Fundamentals.Exceptions.ObjectIsUsed()
      End If
      ' The parameter is added only after the usage check, so nothing is prepared for a field that
      ' will not be deleted.
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fieldId
      ' As in the other methods, CommandType is set last; the procedure name above is only treated
      ' as a procedure once this is set.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Nothing is returned from the deletion; success is simply the absence of an exception.
        cmd.ExecuteNonQuery()
      Finally
        ' The Finally closes the connection even when the procedure raises an error. The error
        ' still reaches the caller.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates a field through FormField_Save and returns the resulting id.
    ''' </summary>
    Public Overrides Function Save(ByVal [field] As GartaNia.Fundamentals.Model.MetaForms.Field) As Integer
      ' Every property listed below is sent on each call, whether the field is new or already
      ' stored; there is no separate path that sends only changed values.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_Save", cn)

      ' FieldId is sent as it stands, and the procedure's return value overwrites it after the
      ' call, so the value sent here serves as input only.
      cmd.Parameters.Add("@Id", SqlDbType.Int).Value = [field].FieldId
      ' Type goes as its integer value under SqlDbType.Int, like the other enum-based arguments in
      ' this class.
      cmd.Parameters.Add("@BaseType", SqlDbType.Int).Value = [field].Type
      ' With an explicit size of 50, SqlClient truncates a longer Name or Label to 50 characters
      ' instead of failing. CheckName sizes its name parameter at 255, so a name can pass that
      ' check and still be cut here.
      cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = [field].Name
      ' Label has the same 50-character limit as Name; a 60-character label arrives at the
      ' procedure as its first 50 characters.
      cmd.Parameters.Add("@Label", SqlDbType.NVarChar, 50).Value = [field].Label
      ' No size is given for ToolTip, so the parameter size follows the length of the value
      ' actually sent.
      cmd.Parameters.Add("@ToolTip", SqlDbType.NVarChar).Value = [field].ToolTip
      ' Properties and Values are serialized with ToXmlString and sent as xml, so both collections
      ' must be set on the field before saving. A loaded field only gets new collections from
      ' non-empty columns.
      cmd.Parameters.Add("@Properties", SqlDbType.Xml).Value = [field].Properties.ToXmlString
      ' Both XML strings are produced at call time from the collections the field currently holds,
      ' so changes made to Values or Properties after loading are what get stored.
      cmd.Parameters.Add("@Values", SqlDbType.Xml).Value = [field].Values.ToXmlString
      ' Both LastEditedBy and CreatedBy are sent as the current provider user on every save,
      ' whether the field is new or already exists. The CreatedBy values held on the field object
      ' are never passed.
      cmd.Parameters.Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
      ' The same UserId value fills both audit parameters, so for one save @LastEditedBy and
      ' @CreatedBy are always equal.
      cmd.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
      ' @FieldTextType is added only when the field supports aliases. Otherwise the procedure is
      ' called without that argument at all, so whatever it does when the argument is missing
      ' applies, rather than a zero being sent.
      If field.AliasIsSupported Then cmd.Parameters.Add("@FieldTextType", SqlDbType.Int).Value = CInt([field].FieldTextType)
      ' Boolean properties go as Bit, so True arrives as 1 and False as 0. The property
      ' UseInDocumentArchiving feeds the parameter spelled UseInDocumentsArchiving; the spellings
      ' differ but carry the same flag.
      cmd.Parameters.Add("@UseInDocumentsArchiving", SqlDbType.Bit).Value = [field].UseInDocumentArchiving
      cmd.Parameters.Add("@UseInProjectsArchiving", SqlDbType.Bit).Value = [field].UseInProjectsArchiving
      cmd.Parameters.Add("@UseInContactsArchiving", SqlDbType.Bit).Value = [field].UseInContactsArchiving
      ' Description is capped at 250 characters by the parameter size. Longer text is truncated,
      ' as with Name and Label.
      cmd.Parameters.Add("@Description", SqlDbType.NVarChar, 250).Value = [Field].Description
      ' UseInSearch is sent on every save; a field loaded through an overload that does not set it
      ' sends whatever value its constructor gave.
      cmd.Parameters.Add("@UseInSearch", SqlDbType.Bit).Value = [field].UseInSearch
      ' The ReturnValue direction captures the integer from the procedure's RETURN statement; it
      ' is not a result-set column and not an output parameter.
      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Any result set is ignored; the new or existing id reaches this method only through
        ' @ReturnId.
        cmd.ExecuteNonQuery()
      Finally
        ' Only Close runs here; the captured return value stays on cmd after the connection is
        ' closed and is read just below.
        cn.Close()
      End Try
      ' The procedure's return value becomes the field's id. It is written back into the object
      ' that was passed in, so after saving a new field the caller's instance holds the id the
      ' database assigned. Save returns that same number.
      [field].FieldId = CInt(cmd.Parameters("@ReturnId").Value)
      ' Reads back the property just assigned, so the returned number and field.FieldId are equal;
      ' for example, a return value of 42 makes both 42.
      Save = [field].FieldId
    End Function

    ''' <summary>
    ''' Returns the field from FormField_SelectMirrorField, or Nothing when the procedure returns no
    ''' row. Only the first row is mapped.
    ''' </summary>
    Public Overrides Function LoadMirrorField() As GartaNia.Fundamentals.Model.MetaForms.Field
      ' Callers must test the result for Nothing before use, because a missing mirror field
      ' produces no object at all.
      Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = Nothing
      Dim dr As GetMirror = Nothing
      Try
        ' GetMirror_DR takes no arguments; which field counts as the mirror field is decided
        ' entirely by FormField_SelectMirrorField.
        dr = WrapReader(Of GetMirror)(GetMirror_DR(), Function(r) New GetMirror(r))
        ' If rather than While: at most one row is read, and the reader is closed with any further
        ' rows left unread.
        If dr.Read Then
          ' The Field is created only after a row exists, so an empty result never yields a Field
          ' with unset properties.
          ObjectData = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          Me.FillProperties(ObjectData, dr)
        End If
      Finally
        ' Runs whether or not a row was found, and also when FillProperties throws partway through
        ' the row.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' Either the one mapped Field or Nothing; there is no third outcome apart from an exception.
      Return ObjectData
    End Function

    ''' <summary>
    ''' Returns the field from FormField_LoadResponsibleField, or Nothing when there is no row. Any
    ''' rows after the first are ignored.
    ''' </summary>
    Public Overrides Function LoadResponsibleField() As GartaNia.Fundamentals.Model.MetaForms.Field
      ' Callers receive Nothing when the procedure returns no row and must check for it before
      ' use.
      Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = Nothing
      Dim dr As GetResponsibleField = Nothing
      Try
        ' Same pattern as the other single-row loaders: the _DR helper opens and executes,
        ' WrapReader builds the wrapper or closes the reader on failure.
        dr = WrapReader(Of GetResponsibleField)(GetResponsibleField_DR(), Function(r) New GetResponsibleField(r))
        ' Only the first row is examined; FormField_LoadResponsibleField is not asked for a
        ' particular field, so the procedure alone decides which row comes first.
        If dr.Read Then
          ObjectData = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the reduced GetResponsibleField overload, so the Field comes back without
          ' FieldTextType, archiving flags, Description or UseInSearch from the database.
          Me.FillProperties(ObjectData, dr)
        End If
      Finally
        ' Closes the wrapper on every path out of the Try, including the path where FillProperties
        ' throws.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return ObjectData
    End Function

    ''' <summary>
    ''' This overload fills only identity, label, type, audit and XML data. FieldTextType, the
    ''' archiving flags, Description and UseInSearch stay as the new Field was constructed, because
    ''' the GetResponsibleField result has no such columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetResponsibleField)
      ' The Field's FieldId comes from the column named Id; the wrapper keeps the database's name
      ' for it.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ' BaseType arrives as an Integer and is assigned to Type; any conversion to the declared
      ' type of Type happens on assignment.
      ObjectData.Type = dr.BaseType
      ' Created and LastEdited are copied as the DateTime values the wrapper returns; nothing here
      ' compares or adjusts them.
      ObjectData.Created = dr.Created
      ' The user object is built from both the id and the name carried in the row. The plain id
      ' and name are also copied into their own properties below.
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ' LastEdited is set independently of Created; nothing here checks that one comes after the
      ' other.
      ObjectData.LastEdited = dr.LastEdited
      ' The last editor is resolved with the same LoadById call, passing the Provider property
      ' rather than DatabaseProvider; both refer to the same object.
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' An empty Values column skips parsing and leaves the collection the Field was constructed
      ' with. The same rule applies to Properties on the next line.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
    End Sub

    ''' <summary>
    ''' Opens the connection and hands the reader out still open. With CloseConnection, the
    ''' connection closes when the caller closes the reader.
    ''' </summary>
    Private Function GetResponsibleField_DR() As SqlDataReader
      ' A new connection for this query alone; it is not closed here, because the reader returned
      ' below still needs it.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadResponsibleField", cn)

      cmd.CommandType = CommandType.StoredProcedure

      ' Open must succeed before ExecuteReader can run; if Open throws, ExecuteClosingReader is
      ' never reached and the exception goes straight back to the loader.
      cn.Open()
      ' ExecuteClosingReader closes cn itself if ExecuteReader fails, so this method needs no Try
      ' of its own.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the field with the given id, or Nothing when no row comes back.
    ''' </summary>
    Public Overrides Function LoadByFieldId(fieldId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Field
      ' Starts as Nothing, which is what the caller receives when the id matches no row.
      Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = Nothing
      Dim dr As GetById = Nothing
      Try
        ' fieldId flows unchanged through GetById_DR into the @id parameter; no range check
        ' happens in this class, so 0 or a negative id simply reaches the procedure.
        dr = WrapReader(Of GetById)(GetById_DR(fieldId), Function(r) New GetById(r))
        ' Only the first row is mapped; any further rows the procedure returns for one id are left
        ' unread.
        If dr.Read Then
          ObjectData = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the GetById overload, the full mapping, so FieldTextType, the archiving
          ' flags, Description and UseInSearch all come from the database.
          Me.FillProperties(ObjectData, dr)
        End If
      Finally
        ' Closes the wrapper on every exit from the Try, including the case where the id matched
        ' nothing.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return ObjectData
    End Function

    ''' <summary>
    ''' This overload maps every column FormField_SelectById returns, including FieldTextType, the
    ''' three archiving flags, Description and UseInSearch.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetById)
      ' The first group of assignments matches the reduced GetResponsibleField overload line for
      ' line; the block from FieldTextType onward is what makes this the full mapping.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ' UserInformation.LoadById is called once for the creator and once for the last editor on
      ' every row, so each loaded Field holds two user objects.
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values is parsed through the provider's MetaForms_Value and Properties through
      ' MetaForms_PropertySelection; each list type gets its own value provider.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ' The integer column is assigned straight to FieldTextType. Save sends it back with CInt.
      ObjectData.FieldTextType = dr.FieldTextType
      ' The Field property is named UseInDocumentArchiving while the wrapper property is
      ' UseInDocumentsArchiving; both carry the same flag.
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ' Description is copied as read, with no length check; Save later sends it with a
      ' 250-character parameter size.
      ObjectData.Description = dr.Description
      ' The last assignment of the full mapping; a Field loaded here can be saved back with every
      ' property taken from the database.
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' Because the reader outlives this method, the connection is not closed here. It closes with
    ''' the reader through CloseConnection.
    ''' </summary>
    Private Function GetById_DR(fieldId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_SelectById", cn)

      cmd.CommandType = CommandType.StoredProcedure
      ' The parameter name here is @id in lower case, while CheckName and Delete send @Id; each
      ' name is matched against the procedure it is sent to.
      cmd.Parameters.Add("@id", SqlDbType.Int).Value = fieldId
      cn.Open()
      ' Returns the reader still open; LoadByFieldId's Finally is what finally releases it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns fields of one base type. includeOutlook is passed through to the procedure as a bit.
    ''' </summary>
    Public Overrides Function LoadByType(type As GartaNia.Fundamentals.Enums.Designer.BaseFieldType, includeOutlook As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty result yields an empty list rather than Nothing.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As LoadByTypeField = Nothing
      Try
        ' The BaseFieldType is handed to LoadByType_DR, whose Integer parameter receives its
        ' number; includeOutlook goes on unchanged.
        dr = WrapReader(Of LoadByTypeField)(LoadByType_DR(type, includeOutlook), Function(r) New LoadByTypeField(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the LoadByTypeField overload, a full mapping.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try, including when a row fails to map.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' This overload is a full mapping like the GetById one. The LoadByTypeField result carries the
    ''' same columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As LoadByTypeField)
      ' This overload repeats the GetById assignments in the same order. The full mappings share
      ' no code, so changing what a full load sets means editing each overload separately.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' When Values is empty the Field keeps the collection its constructor created; when it holds
      ' XML, a newly parsed list replaces that collection.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ' FieldTextType is set from the row, so fields loaded by type carry it even though Save
      ' sends it back only when AliasIsSupported is True.
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' The type arrives as an Integer, so the BaseFieldType enum passed by LoadByType widens to its
    ''' numeric value.
    ''' </summary>
    Private Function LoadByType_DR(type As Integer, includeOutlook As Boolean) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_SelectByBaseType", cn)

      ' type is already an Integer here, so the Int parameter receives a plain number with no
      ' further conversion.
      cmd.Parameters.Add("@BaseType", SqlDbType.Int).Value = type
      ' includeOutlook maps to Bit: True is sent as 1 and False as 0.
      cmd.Parameters.Add("@IncludeOutlook", SqlDbType.Bit).Value = includeOutlook
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; the connection stays open until LoadByType closes the wrapper.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the fields placed on one form, in procedure order.
    ''' </summary>
    Public Overrides Function LoadByFormId(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when the form has no fields.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As Load_ByFormId = Nothing
      Try
        ' formId travels through Load_ByFormId_DR to @formId unchanged.
        dr = WrapReader(Of Load_ByFormId)(Load_ByFormId_DR(formId), Function(r) New Load_ByFormId(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the Load_ByFormId overload; the form id that came back on each row is not
          ' copied to the Field.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' The FormId column is present in the result but is not copied to the Field. Only the columns
    ''' shared with the other full mappings are set.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As Load_ByFormId)
      ' Apart from skipping FormId, the assignments here match the GetById overload.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ' The creator's user object is loaded per row, so a form with many fields calls LoadById
      ' once for each field's creator and again for each last editor.
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' An empty Values string skips parsing; the Field then keeps the collection it was
      ' constructed with.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' The form id is the only argument sent. The procedure's result must also include FormId, or
    ''' the wrapper's ordinal lookup fails.
    ''' </summary>
    Private Function Load_ByFormId_DR(formId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadByFormId", cn)

      ' formId is the sole argument; which fields belong to that form, and in what order, is
      ' decided by FormField_LoadByFormId.
      cmd.Parameters.Add("@formId", SqlDbType.Int).Value = formId
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the reader still open; LoadByFormId's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns every field from FormField_SelectAll, fully mapped.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when FormField_SelectAll produces no rows.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As GetAll = Nothing
      Try
        ' No arguments are passed; the procedure alone decides what all fields means.
        dr = WrapReader(Of GetAll)(GetAll_DR(), Function(r) New GetAll(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the GetAll overload, a full mapping.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' Maps one FormField_SelectAll row onto a Field with the full set of properties, the same
    ''' assignments as the GetById overload; LoadAll calls it once per row.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetAll)
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ' Each row triggers two LoadById calls, one for the creator and one for the last editor.
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values and Properties are parsed only when their columns are non-empty; otherwise the
      ' constructor's collections stay in place.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' Opens a connection, runs FormField_SelectAll with no parameters and returns the open reader;
    ''' LoadAll releases both by closing the wrapper in its Finally.
    ''' </summary>
    Private Function GetAll_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_SelectAll", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the fields from FormField_SelectAllNumeric with a reduced mapping. See its
    ''' FillProperties overload.
    ''' </summary>
    Public Overrides Function LoadAllNumeric() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when FormField_SelectAllNumeric produces no rows.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As GetAllNumeric = Nothing
      Try
        ' Same pattern as the other list loaders, with the GetAllNumeric wrapper over the reader.
        dr = WrapReader(Of GetAllNumeric)(GetAllNumeric_DR(), Function(r) New GetAllNumeric(r))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the GetAllNumeric overload, which copies identity, text, type, archiving
          ' flags, Description and UseInSearch only.
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' Only ids, names, labels, tooltip, type, archiving flags, Description and UseInSearch are
    ''' copied here. Created, LastEdited, the user data, Values, Properties and FieldTextType are
    ''' left unset, although the GetAllNumeric wrapper still requires those columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetAllNumeric)
      ' Values and Properties keep the collections the Field constructor created; nothing from
      ' this row reaches them, even though the wrapper reads those columns.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ' Type is the last identity property copied; the next assignments jump straight to the
      ' archiving flags.
      ObjectData.Type = dr.BaseType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ' UseInSearch is the final property set; Created, the user data and FieldTextType are left
      ' as constructed.
      ObjectData.UseInSearch = dr.UseInSearch

    End Sub

    ''' <summary>
    ''' Runs FormField_SelectAllNumeric with no parameters and returns the open reader; which fields
    ''' count as numeric is decided by the procedure.
    ''' </summary>
    Private Function GetAllNumeric_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_SelectAllNumeric", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadAllNumeric's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the fields the procedure selects for the given archiving usage. The usage enum is
    ''' sent as an int.
    ''' </summary>
    Public Overrides Function LoadForArchiving(usage As GartaNia.Fundamentals.Model.MetaForms.ArchivingFieldUsage) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when no field matches the requested usage.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As LoadForArchivingDR = Nothing
      Try
        ' usage is passed on unchanged; LoadForArchiving_DR sends it as an integer.
        dr = WrapReader(Of LoadForArchivingDR)(LoadForArchiving_DR(usage), Function(r) New LoadForArchivingDR(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the LoadForArchivingDR overload, which sets everything the full mapping
          ' does except UseInSearch.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' UseInSearch is not set by this overload, because the LoadForArchivingDR result has no
    ''' UseInSearch column.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, ByVal dr As LoadForArchivingDR)
      ' The assignments follow the full mapping up to Description and stop there.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values is parsed only when non-empty, the same rule as in the other overloads.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ' FieldTextType is copied here, unlike in the mirror and Outlook mappings.
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
    End Sub

    ''' <summary>
    ''' Runs FormField_LoadForArchiving with the usage value as its only argument and returns the
    ''' open reader; closing the reader also closes the connection.
    ''' </summary>
    Private Function LoadForArchiving_DR(ByVal usage As GartaNia.Fundamentals.Model.MetaForms.ArchivingFieldUsage) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadForArchiving", cn)

      ' usage is an ArchivingFieldUsage enum assigned to an Int parameter, so its underlying
      ' number is what the procedure receives.
      cmd.Parameters.Add("@Usage", SqlDbType.Int).Value = usage
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the fields of one base type for search, sorted by Caption rather than in procedure
    ''' order.
    ''' </summary>
    Public Overrides Function LoadAllForSearch(type As GartaNia.Fundamentals.Enums.Designer.BaseFieldType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' Created empty, so a type with no searchable fields returns an empty list.
      Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As LoadAllForSearchDR = Nothing
      Try
        ' The BaseFieldType is passed to LoadAllForSearch_DR as the enum itself, not as an
        ' Integer.
        dr = WrapReader(Of LoadAllForSearchDR)(LoadAllForSearch_DR(type), Function(r) New LoadAllForSearchDR(r))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          Me.FillProperties(objectData, dr)
          ' The list is declared as ObjectList but written objectList here; Visual Basic names are
          ' case-insensitive, so both refer to the same variable.
          objectList.Add(objectData)
        End While
      Finally
        ' Closes the wrapper before the sort runs, so the connection is released before any
        ' sorting work.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' The order returned by FormField_LoadAllForSearch is discarded. The list is re-sorted
      ' ascending on the property named Caption after all rows are read.
      ObjectList.Sort("Caption", System.ComponentModel.ListSortDirection.Ascending)
      ' The caller receives the list in Caption order, not the order the procedure returned.
      Return ObjectList
    End Function

    ''' <summary>
    ''' This overload is a full mapping, identical in shape to the GetAll one.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As LoadAllForSearchDR)
      ' A full mapping; UseInSearch is copied at the end, as in the GetAll overload.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values XML is parsed per row, so a long result parses one Values list per field.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ' The last assignment of this full mapping.
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub


    ''' <summary>
    ''' Runs FormField_LoadAllForSearch for one base type and returns the open reader. Unlike
    ''' LoadByType_DR it takes the BaseFieldType itself; assigning it to the Int parameter still
    ''' sends its number.
    ''' </summary>
    Private Function LoadAllForSearch_DR(type As GartaNia.Fundamentals.Enums.Designer.BaseFieldType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadAllForSearch", cn)

      cmd.Parameters.Add("@Type", SqlDbType.Int).Value = type
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadAllForSearch's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Loads fields whose ids appear in one list string. Ids with no matching row are simply absent
    ''' from the result.
    ''' </summary>
    Public Overrides Function LoadByIdList(fieldIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when no id in the list matches.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As GetByIdList = Nothing
      Try
        ' The id list string passes to GetByIdList_DR unchanged; no parsing or validation of it
        ' happens in this class.
        dr = WrapReader(Of GetByIdList)(GetByIdList_DR(fieldIdList), Function(r) New GetByIdList(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the GetByIdList overload, which ignores the extra Level, Value and Count
          ' columns.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function


    ''' <summary>
    ''' The Level, Value and Count columns that the wrapper requires are not copied. Only the
    ''' standard field columns are mapped.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetByIdList)
      ' A full mapping; the three extra columns of this result are not touched.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values is parsed only when non-empty, the same rule as in the other overloads.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ' UseInSearch is the final property copied from this row.
      ObjectData.UseInSearch = dr.UseInSearch

    End Sub

    ''' <summary>
    ''' Runs FormField_LoadByIdList with the whole list as one parameter and returns the open
    ''' reader; the connection closes when the reader is closed.
    ''' </summary>
    Private Function GetByIdList_DR(fieldIdList As String) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadByIdList", cn)

      ' The whole id list travels as a single string, declared with a size of 65535. Its separator
      ' format is whatever FormField_LoadByIdList parses.
      cmd.Parameters.Add("@fieldIdList", SqlDbType.NVarChar, 65535).Value = fieldIdList
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadByIdList's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Loads fields by a single string of names. Names with no match produce no entry.
    ''' </summary>
    Public Overrides Function LoadByNameList(fieldNameList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when no name in the list matches.
      Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As GetByNameList = Nothing
      Try
        ' The name list string goes to GetByNameList_DR unchanged.
        dr = WrapReader(Of GetByNameList)(GetByNameList_DR(fieldNameList), Function(r) New GetByNameList(r))
        While dr.Read
          Dim ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          ' Resolves to the GetByNameList overload.
          Me.FillProperties(ObjectData, dr)
          objectList.Add(ObjectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      Return objectList
    End Function

    ''' <summary>
    ''' Like the id-list mapping, this ignores Level, Value and Count.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetByNameList)
      ' Same assignments as the id-list overload.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' An empty Values string leaves the constructor's collection in place.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' Runs FormField_LoadByNameList with the whole name list as one parameter and returns the open
    ''' reader; the connection closes with the reader.
    ''' </summary>
    Private Function GetByNameList_DR(fieldNameList As String) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadByNameList", cn)

      ' Like the id list, the names travel as one string, and FormField_LoadByNameList does the
      ' splitting.
      cmd.Parameters.Add("@nameList", SqlDbType.NVarChar, 65535).Value = fieldNameList
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadByNameList's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' For the mirror field, FieldTextType and UseInSearch are not set, because GetMirror reads no
    ''' such columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetMirror)
      ' The assignments follow the full mapping but skip FieldTextType and end after Description.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values is parsed only when non-empty.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ' Description is the last property set for the mirror field.
      ObjectData.Description = dr.Description
    End Sub

    ''' <summary>
    ''' For Outlook fields, FieldTextType is not set. UseInSearch is copied because GetOutlookFields
    ''' does read that column.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As GetOutlookFields)
      ' Like the mirror mapping, but UseInSearch is copied at the end.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values is parsed only when non-empty.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ' The last assignment; FieldTextType stays as the Field constructor left it.
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' Asks FormField_CheckDependence whether the field is referenced. Delete relies on this
    ''' answer.
    ''' </summary>
    Public Overrides Function InUse(fieldId As Integer) As Boolean
      ' A connection of its own, separate from the one Delete prepares; Delete calls this before
      ' opening that connection.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_CheckDependence", cn)
      ' Adding parameters does not contact the server, so placing them inside the Try only matters
      ' if building them throws.
      Try
        ' This procedure takes @fieldId, while FormField_Delete takes @Id for the same value.
        cmd.Parameters.Add("@fieldId", SqlDbType.Int).Value = fieldId
        cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure
        cn.Open()
        ' Any rows the procedure selects are discarded; the answer comes only through
        ' @ReturnResult.
        cmd.ExecuteNonQuery()
      Finally
        ' Only Close is called; cmd and its captured return value stay usable after it.
        cn.Close()
      End Try
      ' The return value stays readable after the Finally has closed the connection. A result of 0
      ' gives False; any other number, for example 3, gives True.
      Return CBool(cmd.Parameters("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' Lists the ids of forms that use the field, taken from the first column of each row.
    ''' </summary>
    Public Overrides Function IsUsedOnForms(fieldId As Integer) As Integer()
      ' Declared outside the Try so the Finally can close it; Nothing there means ExecuteReader
      ' was never reached.
      Dim dataReader As SqlDataReader = Nothing
      ' Ids are collected in a List because their number is not known until all rows are read;
      ' ToArray at the end produces a fixed-size array.
      Dim formsList As New List(Of Integer)
      ' Created before the Try, so the Finally can close it whatever step fails.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Try
        ' The command is created inside the Try, so a failure building it still passes through the
        ' Finally.
        Dim cmd As New SqlCommand("FormField_IsUsedOnForms", cn)

        ' The field id is the procedure's only argument.
        cmd.Parameters.Add("@fieldId", SqlDbType.Int).Value = fieldId
        cmd.CommandType = CommandType.StoredProcedure
        ' Open happens inside the Try, so a failure to connect still reaches the Finally.
        cn.Open()
        ' This reader is opened without CloseConnection. The connection is therefore closed
        ' explicitly after the loop, separately from closing the reader.
        dataReader = cmd.ExecuteReader()
        ' The HasRows guard only skips the loop. With no rows, the method returns an empty array.
        If dataReader.HasRows Then
          ' Read returns False after the last row; with HasRows True the loop runs at least once.
          While dataReader.Read()
            ' Only the first column is read, as an Int32. For example, rows 4 and 9 produce the
            ' array {4, 9}.
            formsList.Add(dataReader.GetInt32(0))
          End While
        End If
        ' Closes the connection on the success path; the Finally closes it again, and calling
        ' Close on an already closed SqlConnection has no effect.
        cn.Close()
      Catch e As Exception
        e.ToString()
        Throw
      Finally
        ' Closes the reader whether or not rows were read and whether or not an exception
        ' occurred.
        If dataReader IsNot Nothing Then dataReader.Close()
        ' Covers the paths where an exception skipped the earlier Close.
        cn.Close()
      End Try
      ' An empty list becomes an empty array, not Nothing.
      Return formsList.ToArray()
    End Function

    ''' <summary>
    ''' Asks the procedure whether the field is the last company picker. The rule behind the answer
    ''' is kept in the procedure.
    ''' </summary>
    Public Overrides Function IsLastCompanyPicker(fieldId As Integer) As Boolean
      ' A new connection per call, like InUse.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_IsLastCompanyPicker", cn)
      Try
        cmd.Parameters.Add("@Id", SqlDbType.Int).Value = fieldId
        ' The answer travels back as the procedure's return value, captured here.
        cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure
        cn.Open()
        ' Any rows returned are ignored; only @ReturnResult is read afterwards.
        cmd.ExecuteNonQuery()
      Finally
        ' Only Close runs; the captured return value stays readable on cmd.
        cn.Close()
      End Try
      ' As in InUse, the return value is read after the connection is closed: 0 gives False and
      ' any non-zero value gives True. The parameter here is named @Id rather than @fieldId,
      ' matching this procedure's own signature.
      Return CBool(cmd.Parameters("@ReturnResult").Value)
    End Function

    ''' <summary>
    ''' Runs FormField_CreateArchiveFields. Which fields it creates, and what happens when they
    ''' already exist, is decided in the database.
    ''' </summary>
    Public Overrides Sub CreateStateArchiveFields()
      ' Opens a new connection just for this call; nothing ties this call to any other call in one
      ' transaction.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_CreateArchiveFields", cn)
      ' The creator is recorded by the current user's UserName, limited to 50 characters, so
      ' CurrentUser must be set before this is called.
      cmd.Parameters.Add("@CreatedByName", SqlDbType.NVarChar, 50).Value = DatabaseProvider.CurrentUser.UserName
      ' CommandType is set after the parameter, before execution, as elsewhere in this class.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Any rows the procedure returns are ignored, and the caller is not told how many fields
        ' were created.
        cmd.ExecuteNonQuery()
      Finally
        ' Closes the connection whether the procedure succeeded or raised an error.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Runs FormField_CreateMailRoomFields with the current user recorded as creator.
    ''' </summary>
    Public Overrides Sub CreateMailroomFields()
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      ' The procedure name differs from the other preset creators; everything else about the call
      ' is the same.
      Dim cmd As New SqlCommand("FormField_CreateMailRoomFields", cn)
      ' Uses the same calling pattern as CreateStateArchiveFields: one procedure call, with the
      ' current user's UserName as the creator.
      cmd.Parameters.Add("@CreatedByName", SqlDbType.NVarChar, 50).Value = DatabaseProvider.CurrentUser.UserName
      ' CommandType is set last, before execution.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Nothing comes back to the caller; an error from the procedure passes through as an
        ' exception.
        cmd.ExecuteNonQuery()
      Finally
        ' Closes the connection on every path out of the Try.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Runs FormField_CreateInvoiceFields with the current user recorded as creator.
    ''' </summary>
    Public Overrides Sub CreateInvoiceFields()
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      ' Only the procedure name distinguishes this call from the other preset creators.
      Dim cmd As New SqlCommand("FormField_CreateInvoiceFields", cn)
      ' Uses the same calling pattern as the other preset creators. No id or result is returned to
      ' the caller.
      cmd.Parameters.Add("@CreatedByName", SqlDbType.NVarChar, 50).Value = DatabaseProvider.CurrentUser.UserName
      ' CommandType is set last, before execution.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Any rows the procedure returns are ignored.
        cmd.ExecuteNonQuery()
      Finally
        ' Closes the connection on every path out of the Try.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Takes no arguments. The reader keeps the connection open until it is closed.
    ''' </summary>
    Private Function GetOutlookFields_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadOutlookFields", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadOutlookFields' Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Runs FormField_LoadItemsCountByNameList with the name list as its one argument and returns
    ''' the open reader; closing it also closes the connection.
    ''' </summary>
    Private Function GetItemsCountByFieldNameList_DR(nameList As String) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadItemsCountByNameList", cn)

      ' With no size given, the parameter size follows the length of the list string sent.
      cmd.Parameters.Add("@nameList", SqlDbType.NVarChar).Value = nameList
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadItemsCountByFieldNameList's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' The reader returned here is read only once by LoadMirrorField. Closing it releases the
    ''' connection.
    ''' </summary>
    Private Function GetMirror_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_SelectMirrorField", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadMirrorField's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

#Region "Data Reader classes"
#Region "GetResponsibleField"
    ''' <summary>
    ''' This wrapper gives named access to the columns of FormField_LoadResponsibleField. It has no
    ''' FieldTextType, archiving, Description or UseInSearch columns, so those properties do not
    ''' exist on it.
    ''' </summary>
    Private Class GetResponsibleField : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The reader goes up to StoredProcedureWrapperBase; this class then reads rows from it
      ''' through the base's GartaNiaDB member.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each of these fields stores a column position, not a value. For example, if Id is the
      ''' third column of the result, _Id holds 2, and every row is read at that position.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer

      ''' <summary>
      ''' Ordinals are looked up by column name, so the column order in the procedure's result does
      ''' not matter. A column missing from the result makes SqlDataReader.GetOrdinal throw
      ''' IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' The lookups run against GartaNiaDB.SQLDataReader; each quoted name must match a column
        ' returned by FormField_LoadResponsibleField.
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
        End With
      End Sub

      ''' <summary>
      ''' Reads the current row at the stored position; the conversion, including what happens with
      ''' a NULL, is done by GartaNiaDB.GetInteger.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      ''' <summary>
      ''' Returns the raw XML text of the Values column; FillProperties tests it against
      ''' String.Empty before handing it to FromXmlString.
      ''' </summary>
      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      ''' <summary>
      ''' The creator's id as an integer; FillProperties passes it, together with CreatedBy_Name, to
      ''' UserInformation.LoadById.
      ''' </summary>
      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' TabId is looked up last here, but the order of the lookups has no effect on the ordinal
      ''' stored.
      ''' </summary>
      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property
    End Class
#End Region
#Region "GetById"
    ''' <summary>
    ''' This wrapper serves FormField_SelectById and carries the full column set, including
    ''' FieldTextType and UseInSearch.
    ''' </summary>
    Private Class GetById : Inherits Database.Provider.StoredProcedureWrapperBase
      ''' <summary>
      ''' LoadByFieldId builds this over the reader from GetById_DR through WrapReader.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column positions for the twenty columns this wrapper requires; GetOrdinal fills them and
      ''' the properties below read through them.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      ''' <summary>
      ''' Position of FieldTextType, a column the reduced wrappers do not look up.
      ''' </summary>
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' The private fields end in Archive, but the column names looked up end in Archiving. The
      ''' quoted strings are what must match the procedure.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' GetOrdinal tries a case-sensitive match first and then a case-insensitive one, so a
        ' column returned as fieldtexttype would still resolve; a name absent in every casing
        ' throws.
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Returns the current row's Id through GetInteger at the stored position.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      ''' <summary>
      ''' The integer read here is the only source of Field.FieldTextType when a field is loaded by
      ''' id.
      ''' </summary>
      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      ''' <summary>
      ''' Reads through the ordinal stored in _UseInDocumentsArchive, which was looked up from the
      ''' UseInDocumentsArchiving column; GetBoolean converts the bit value.
      ''' </summary>
      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Converted by GetBoolean like the archiving flags.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property
    End Class
#End Region
#Region "LoadByTypeField"
    ''' <summary>
    ''' This wrapper serves FormField_SelectByBaseType and has the same twenty columns as GetById.
    ''' </summary>
    Private Class LoadByTypeField : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadByType builds this over the reader from LoadByType_DR; each row of
      ''' FormField_SelectByBaseType is read through these properties.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The same twenty ordinals as GetById, in the same order.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' A column FormField_SelectByBaseType does not return makes its lookup throw
      ''' IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      ''' <summary>
      ''' The field text type for the current row, copied to the Field by the LoadByTypeField
      ''' overload.
      ''' </summary>
      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' The last column this wrapper exposes.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "Load_ByFormId"
    ''' <summary>
    ''' Unlike the other full wrappers, this one also requires a FormId column, so
    ''' FormField_LoadByFormId must return it.
    ''' </summary>
    Private Class Load_ByFormId : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadByFormId builds this over the reader from Load_ByFormId_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Declaration order here differs from the other wrappers, with _TabId fourth and _FormId
      ''' after the audit fields; it has no effect on how the columns are found.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _TabId As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      ''' <summary>
      ''' _FormId is resolved like every other ordinal, so a FormId column is required even though
      ''' no Field property receives it.
      ''' </summary>
      Private _FormId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' TabId is looked up fourth here. Position does not matter, because every ordinal is
      ''' resolved by name.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        ' Twenty-one lookups, one more than GetById, because of FormId.
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _TabId = .GetOrdinal("TabId")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _FormId = .GetOrdinal("FormId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      ''' <summary>
      ''' FormId is available for the current row, but no code in this class reads it.
      ''' </summary>
      Public ReadOnly Property FormId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FormId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "GetAll"
    ''' <summary>
    ''' This wrapper serves FormField_SelectAll with the full column set.
    ''' </summary>
    Private Class GetAll : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadAll wraps the reader from GetAll_DR with this class; it requires the same columns as
      ''' GetById.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Twenty ordinals, one per required column.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' Any column FormField_SelectAll stops returning makes its lookup throw
      ''' IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      ''' <summary>
      ''' The field text type for the current row, copied by the GetAll overload.
      ''' </summary>
      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Read as a Boolean from the bit column; the last property the GetAll overload copies.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "GetAllNumeric"
    ''' <summary>
    ''' This wrapper serves FormField_SelectAllNumeric. It has no FieldTextType column, but it still
    ''' requires the XML and audit columns that its FillProperties skips.
    ''' </summary>
    Private Class GetAllNumeric : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadAllNumeric builds this over the reader from GetAllNumeric_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Nineteen ordinals: the GetById set without _FieldTextType.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' All nineteen columns must be present for these lookups, including Created, the user
      ''' columns, Values and Properties, which the numeric mapping does not copy.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      ''' <summary>
      ''' Available on the wrapper but not read by the GetAllNumeric overload of FillProperties.
      ''' </summary>
      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property


      ''' <summary>
      ''' The first of the flags the numeric mapping does copy.
      ''' </summary>
      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "LoadForArchiving"
    ''' <summary>
    ''' This wrapper serves FormField_LoadForArchiving and has no UseInSearch column. Adding
    ''' UseInSearch to FillProperties would require reading it here first.
    ''' </summary>
    Private Class LoadForArchivingDR : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Takes its reader from LoadForArchiving_DR. ByVal is the default passing mode, so this
      ''' behaves like the other wrapper constructors.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Nineteen ordinals: the full set without _UseInSearch.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer

      ''' <summary>
      ''' Nineteen lookups; a column FormField_LoadForArchiving does not return makes its lookup
      ''' throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      ''' <summary>
      ''' The last column this wrapper exposes; there is no UseInSearch property after it.
      ''' </summary>
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
    End Class
#End Region
#Region "LoadAllForSearch"
    ''' <summary>
    ''' This wrapper serves FormField_LoadAllForSearch with the full column set.
    ''' </summary>
    Private Class LoadAllForSearchDR : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadAllForSearch builds this over the reader from LoadAllForSearch_DR.
      ''' </summary>
      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Twenty ordinals, the same set as GetById.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' A column FormField_LoadAllForSearch does not return makes its lookup throw
      ''' IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' The last column of the full set, copied by the LoadAllForSearchDR overload.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "GetByIdList"
    ''' <summary>
    ''' Besides the standard columns, this wrapper requires Level, Value and Count.
    ''' FormField_LoadByIdList must return all three, even though nothing in this class reads them.
    ''' </summary>
    Private Class GetByIdList : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadByIdList builds this over the reader from GetByIdList_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Twenty-three ordinals: the twenty full-mapping columns plus Level, Value and Count.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      ''' <summary>
      ''' The first of the three extra positions this result requires.
      ''' </summary>
      Private _Level As Integer
      Private _Value As Integer
      Private _Count As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' All twenty-three lookups must succeed, so FormField_LoadByIdList must return the extra
      ''' columns even for rows where they carry nothing useful.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          ' These three lookups fail unless the result has columns named exactly Level, Value and
          ' Count.
          _Level = .GetOrdinal("Level")
          ' Value is a column separate from Values; both must exist, and only Values is parsed
          ' into the Field.
          _Value = .GetOrdinal("Value")
          _Count = .GetOrdinal("Count")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      ''' <summary>
      ''' Read as an integer; no FillProperties overload uses it.
      ''' </summary>
      Public ReadOnly Property Level As Integer
        Get
          Return GartaNiaDB.GetInteger(_Level)
        End Get
      End Property

      ''' <summary>
      ''' Read as text from its own column, separate from the Values XML.
      ''' </summary>
      Public ReadOnly Property Value As String
        Get
          Return GartaNiaDB.GetString(_Value)
        End Get
      End Property

      ''' <summary>
      ''' Count here belongs to this field-list result; the counts returned by
      ''' LoadItemsCountByFieldNameList come through a different wrapper.
      ''' </summary>
      Public ReadOnly Property Count As Integer
        Get
          Return GartaNiaDB.GetInteger(_Count)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property
    End Class
#End Region
#Region "GetByNameList"
    ''' <summary>
    ''' This wrapper has the same shape as GetByIdList. FormField_LoadByNameList must return Level,
    ''' Value and Count as well.
    ''' </summary>
    Private Class GetByNameList : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadByNameList builds this over the reader from GetByNameList_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub
      ''' <summary>
      ''' Twenty-three ordinals, the same set as GetByIdList.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _Level As Integer
      Private _Value As Integer
      Private _Count As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' All twenty-three lookups must succeed against FormField_LoadByNameList's result.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          ' As in GetByIdList, Level, Value and Count are looked up in the middle of the list;
          ' position does not matter because each is found by name.
          _Level = .GetOrdinal("Level")
          _Value = .GetOrdinal("Value")
          _Count = .GetOrdinal("Count")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      ''' <summary>
      ''' Read as an integer; no FillProperties overload uses it.
      ''' </summary>
      Public ReadOnly Property Level As Integer
        Get
          Return GartaNiaDB.GetInteger(_Level)
        End Get
      End Property

      Public ReadOnly Property Value As String
        Get
          Return GartaNiaDB.GetString(_Value)
        End Get
      End Property

      Public ReadOnly Property Count As Integer
        Get
          Return GartaNiaDB.GetInteger(_Count)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property
    End Class
#End Region
#Region "GetOutlookFields"
    ''' <summary>
    ''' This wrapper serves FormField_LoadOutlookFields and has no FieldTextType column.
    ''' </summary>
    Private Class GetOutlookFields : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadOutlookFields builds this over the reader from GetOutlookFields_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Nineteen ordinals, without _FieldTextType, the same set as GetAllNumeric.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' Nineteen lookups; a column FormField_LoadOutlookFields does not return makes its lookup
      ''' throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Read as a Boolean; the last property the Outlook mapping copies.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region
#Region "GetItemsCountByFieldNameList"
    ''' <summary>
    ''' Only two columns are needed here: Name as text and Count as an integer.
    ''' </summary>
    Private Class GetItemsCountByFieldNameList : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' The parameter is spelled datareader here; the name has no effect on the call to the base
      ''' constructor.
      ''' </summary>
      Public Sub New(datareader As SqlDataReader)
        MyBase.New(datareader)
      End Sub

      ''' <summary>
      ''' Two ordinals only, for the two columns the dictionary needs.
      ''' </summary>
      Private _Name As Integer
      Private _Count As Integer

      ''' <summary>
      ''' Only Name and Count are looked up, so other columns in the result do not affect this
      ''' wrapper.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Name = .GetOrdinal("Name")
          _Count = .GetOrdinal("Count")
        End With
      End Sub

      ''' <summary>
      ''' The dictionary key in LoadItemsCountByFieldNameList comes from here.
      ''' </summary>
      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' The dictionary value in LoadItemsCountByFieldNameList comes from here.
      ''' </summary>
      Public ReadOnly Property Count As Integer
        Get
          Return GartaNiaDB.GetInteger(_Count)
        End Get
      End Property
    End Class
#End Region
#Region "GetMirror"
    ''' <summary>
    ''' This wrapper serves FormField_SelectMirrorField and has neither FieldTextType nor
    ''' UseInSearch.
    ''' </summary>
    Private Class GetMirror : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadMirrorField builds this over the reader from GetMirror_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Eighteen ordinals: the full set without FieldTextType and UseInSearch.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer

      ''' <summary>
      ''' Eighteen lookups; a column FormField_SelectMirrorField does not return makes its lookup
      ''' throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
        End With
      End Sub

      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      ''' <summary>
      ''' The last column this wrapper exposes.
      ''' </summary>
      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property
    End Class
#End Region
#Region "LoadTextFromValueSP"
    ''' <summary>
    ''' A single-column wrapper. The result only needs a column named TextValue.
    ''' </summary>
    Private Class LoadTextFromValueSP : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadTextFromValue builds this over the reader from LoadTextFromValue_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The single column position this wrapper keeps.
      ''' </summary>
      Private _TextValue As Integer

      ''' <summary>
      ''' One lookup; any other columns the procedure returns are not read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _TextValue = .GetOrdinal("TextValue")
        End With
      End Sub

      ''' <summary>
      ''' The text LoadTextFromValue returns when a row exists.
      ''' </summary>
      Public ReadOnly Property TextValue As String
        Get
          Return GartaNiaDB.GetString(_TextValue)
        End Get
      End Property
    End Class
#End Region
#Region "LoadForDocumentDistribution"
    ''' <summary>
    ''' This wrapper serves FormField_LoadCustomFieldsForDocumentDistribution with the full
    ''' twenty-column set.
    ''' </summary>
    Private Class LoadForDocumentDistribution : Inherits Database.Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' LoadFieldsForDocumentDistribution builds this over the reader from
      ''' LoadFieldsForDocumentDistribution_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Twenty ordinals, the same set as GetById.
      ''' </summary>
      Private _Id As Integer
      Private _BaseType As Integer
      Private _Name As Integer
      Private _Label As Integer
      Private _ToolTip As Integer
      Private _Values As Integer
      Private _Properties As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _CreatedBy_Name As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastEditedBy_Name As Integer
      Private _TabId As Integer
      Private _FieldTextType As Integer
      Private _UseInDocumentsArchive As Integer
      Private _UseInProjectsArchive As Integer
      Private _UseInContactsArchive As Integer
      Private _Description As Integer
      Private _UseInSearch As Integer

      ''' <summary>
      ''' A column FormField_LoadCustomFieldsForDocumentDistribution does not return makes its
      ''' lookup throw IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        With GartaNiaDB.SQLDataReader
          _Id = .GetOrdinal("Id")
          _BaseType = .GetOrdinal("BaseType")
          _Name = .GetOrdinal("Name")
          _Label = .GetOrdinal("Label")
          _ToolTip = .GetOrdinal("ToolTip")
          _Values = .GetOrdinal("Values")
          _Properties = .GetOrdinal("Properties")
          _Created = .GetOrdinal("Created")
          _CreatedBy = .GetOrdinal("CreatedBy")
          _CreatedBy_Name = .GetOrdinal("CreatedBy_Name")
          _LastEdited = .GetOrdinal("LastEdited")
          _LastEditedBy = .GetOrdinal("LastEditedBy")
          _LastEditedBy_Name = .GetOrdinal("LastEditedBy_Name")
          _TabId = .GetOrdinal("TabId")
          _FieldTextType = .GetOrdinal("FieldTextType")
          _UseInDocumentsArchive = .GetOrdinal("UseInDocumentsArchiving")
          _UseInProjectsArchive = .GetOrdinal("UseInProjectsArchiving")
          _UseInContactsArchive = .GetOrdinal("UseInContactsArchiving")
          _Description = .GetOrdinal("Description")
          _UseInSearch = .GetOrdinal("UseInSearch")
        End With
      End Sub

      ''' <summary>
      ''' Read at the stored position for each row in turn.
      ''' </summary>
      Public ReadOnly Property Id As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Public ReadOnly Property BaseType As Integer
        Get
          Return GartaNiaDB.GetInteger(_BaseType)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property Label As String
        Get
          Return GartaNiaDB.GetString(_Label)
        End Get
      End Property

      Public ReadOnly Property ToolTip As String
        Get
          Return GartaNiaDB.GetString(_ToolTip)
        End Get
      End Property

      Public ReadOnly Property Values As String
        Get
          Return GartaNiaDB.GetString(_Values)
        End Get
      End Property

      Public ReadOnly Property Properties As String
        Get
          Return GartaNiaDB.GetString(_Properties)
        End Get
      End Property

      Public ReadOnly Property Created As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      Public ReadOnly Property CreatedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_CreatedBy_Name)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy_Name As String
        Get
          Return GartaNiaDB.GetString(_LastEditedBy_Name)
        End Get
      End Property

      Public ReadOnly Property TabId As Integer
        Get
          Return GartaNiaDB.GetInteger(_TabId)
        End Get
      End Property

      Public ReadOnly Property FieldTextType As Integer
        Get
          Return GartaNiaDB.GetInteger(_FieldTextType)
        End Get
      End Property

      Public ReadOnly Property UseInDocumentsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInDocumentsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInProjectsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInProjectsArchive)
        End Get
      End Property

      Public ReadOnly Property UseInContactsArchiving As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInContactsArchive)
        End Get
      End Property

      Public ReadOnly Property Description As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' The last column of the full set, copied by the LoadForDocumentDistribution overload.
      ''' </summary>
      Public ReadOnly Property UseInSearch As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_UseInSearch)
        End Get
      End Property

    End Class
#End Region

#End Region

    ''' <summary>
    ''' Looks up the display text for a value id within the named field. It returns String.Empty
    ''' when the procedure finds nothing.
    ''' </summary>
    Public Overrides Function LoadTextFromValue(name As String, valueId As Integer) As String
      ' Starts as String.Empty, which is what the caller receives when no row comes back.
      Dim Text As String = String.Empty
      ' Stays Nothing until WrapReader succeeds, so the Finally closes only a built wrapper.
      Dim dr As LoadTextFromValueSP = Nothing
      Try
        ' name and valueId go on to LoadTextFromValue_DR unchanged.
        dr = WrapReader(Of LoadTextFromValueSP)(LoadTextFromValue_DR(name, valueId), Function(r) New LoadTextFromValueSP(r))
        ' Only the first row counts. With no row, the method returns String.Empty rather than
        ' Nothing.
        If dr.Read Then
          ' Copies the TextValue column of the first row; later rows are not read.
          Text = dr.TextValue
        End If
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' Either the first row's text or String.Empty.
      Return Text
    End Function

    ''' <summary>
    ''' Runs FormField_LoadTextFromValue with the value id and field name and returns the open
    ''' reader; closing it also closes the connection.
    ''' </summary>
    Private Function LoadTextFromValue_DR(name As String, valueId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadTextFromValue", cn)
      ' @ValueId is added before @Name; with CommandType.StoredProcedure SqlClient binds
      ' parameters by name, so the order does not matter.
      cmd.Parameters.Add("@ValueId", SqlDbType.Int).Value = valueId
      ' The name is sent as VarChar with size 50, while the other name parameters in this class
      ' use NVarChar.
      cmd.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = name
      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadTextFromValue's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Reads the responsible form field id as a bare number, returning 0 when there is no row.
    ''' </summary>
    Public Overrides Function LoadResponsibleFormFieldId() As Integer
      ' Declared outside the Try so the Finally can close it; Nothing means the reader was never
      ' obtained.
      Dim dr As SqlDataReader = Nothing
      ' Starts at 0, so any path that leaves the Try without a row returns 0.
      Dim result As Integer = 0
      Try
        ' The raw SqlDataReader is used directly, with no WrapReader call, because only the first
        ' column is needed.
        dr = LoadResponsibleFormFieldId_DR()
        ' dr(0) yields an Object that Visual Basic converts to Integer on assignment; a value that
        ' cannot be converted throws InvalidCastException there.
        If dr.Read Then
          ' Only the first column of the first row is used. For example, a first row whose first
          ' value is 17 returns 17.
          result = dr(0)
          ' Exit Try leaves the block while still running the Finally, so the reader and its
          ' connection are closed on this path too.
          Exit Try
        End If
        ' This line is reached only when the procedure returned no row, so an empty result gives
        ' 0.
        result = 0
      Finally
        ' Closing the reader also closes the connection, because it was opened with
        ' CloseConnection.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' The first column of the first row, or 0 when there was no row.
      Return result
    End Function

    ''' <summary>
    ''' No wrapper is used for this reader. The caller reads column 0 directly.
    ''' </summary>
    Private Function LoadResponsibleFormFieldId_DR() As SqlDataReader
      ' A new connection for this query alone, left open for the returned reader.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadResponsibleFormFieldId", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()

      ' Returns the open reader; LoadResponsibleFormFieldId's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' Returns the fields chosen for document distribution, fully mapped, in procedure order.
    ''' </summary>
    Public Overrides Function LoadFieldsForDocumentDistribution() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
      ' An empty list is returned when no field is chosen for document distribution.
      Dim ObjectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)()
      Dim dr As LoadForDocumentDistribution = Nothing
      Try
        ' No arguments are passed; the procedure alone decides which fields qualify.
        dr = WrapReader(Of LoadForDocumentDistribution)(LoadFieldsForDocumentDistribution_DR(), Function(r) New LoadForDocumentDistribution(r))
        While dr.Read
          Dim objectData As GartaNia.Fundamentals.Model.MetaForms.Field = New GartaNia.Fundamentals.Model.MetaForms.Field(DatabaseProvider)
          Me.FillProperties(objectData, dr)
          ' Written objectList while declared as ObjectList; Visual Basic names are
          ' case-insensitive, so both are the same variable.
          objectList.Add(objectData)
        End While
      Finally
        ' Closes the wrapper on every exit from the Try.
        If dr IsNot Nothing Then dr.Close()
      End Try
      ' Returned in the order the procedure delivered the rows.
      Return ObjectList
    End Function

    ''' <summary>
    ''' Runs FormField_LoadCustomFieldsForDocumentDistribution with no parameters and returns the
    ''' open reader; closing it also closes the connection.
    ''' </summary>
    Private Function LoadFieldsForDocumentDistribution_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("FormField_LoadCustomFieldsForDocumentDistribution", cn)

      cmd.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' Returns the open reader; LoadFieldsForDocumentDistribution's Finally closes it.
      Return ExecuteClosingReader(cn, cmd)
    End Function

    ''' <summary>
    ''' This overload is a full mapping and sets the same properties as the GetById overload.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.MetaForms.Field, dr As LoadForDocumentDistribution)
      ' Each row becomes a fully populated Field, the same assignments in the same order as the
      ' GetById overload.
      ObjectData.FieldId = dr.Id
      ObjectData.TabId = dr.TabId
      ObjectData.Name = dr.Name
      ObjectData.Label = dr.Label
      ObjectData.ToolTip = dr.ToolTip
      ObjectData.Type = dr.BaseType
      ObjectData.Created = dr.Created
      ' Two LoadById calls per row, one for the creator and one for the last editor.
      ObjectData.CreatedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name)
      ObjectData.CreatedBy_Id = dr.CreatedBy
      ObjectData.CreatedBy_Name = dr.CreatedBy_Name
      ObjectData.LastEdited = dr.LastEdited
      ObjectData.LastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name)
      ObjectData.LastEditedBy_Id = dr.LastEditedBy
      ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
      ' Values and Properties are parsed only when their columns are non-empty.
      If dr.Values <> String.Empty Then ObjectData.Values = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Value).FromXmlString(DatabaseProvider.MetaForms_Value, dr.Values)
      If dr.Properties <> String.Empty Then ObjectData.Properties = GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.PropertySelection).FromXmlString(DatabaseProvider.MetaForms_PropertySelection, dr.Properties)
      ObjectData.FieldTextType = dr.FieldTextType
      ObjectData.UseInDocumentArchiving = dr.UseInDocumentsArchiving
      ObjectData.UseInProjectsArchiving = dr.UseInProjectsArchiving
      ObjectData.UseInContactsArchiving = dr.UseInContactsArchiving
      ObjectData.Description = dr.Description
      ' The last assignment of this full mapping.
      ObjectData.UseInSearch = dr.UseInSearch
    End Sub

    ''' <summary>
    ''' Sends one include-users setting to the procedure for the named user picker. The current user
    ''' id is passed along with it.
    ''' </summary>
    Public Overrides Sub UP_ApplyIncludeUsersToAllMetaforms(userPickerName As String, includeUsersValue As GartaNia.Fundamentals.Enums.IncludeUsersType)
      ' This is the only method here that connects with ConnectionStringWithDecupleTimeOut instead
      ' of ConnectionString. The procedure applies one setting across all metaforms in a single
      ' call.
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
      ' The command runs as a stored procedure on this connection, which is opened in the Try and
      ' closed in the Finally.
      Dim cmd As New SqlCommand("FormField_UP_ApplyIncludeUsersToAllMetaforms", cn)
      ' The enum is sent as its integer value. The user picker is identified by name, not by id.
      cmd.Parameters.Add("@IncludeUsersValue", SqlDbType.Int).Value = CInt(includeUsersValue)
      ' No size is given, so the parameter size follows the length of the name sent.
      cmd.Parameters.Add("@UserPickerName", SqlDbType.NVarChar).Value = userPickerName
      ' The acting user's id travels with the call, the same UserId value that Save sends for its
      ' audit columns.
      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      cmd.CommandType = CommandType.StoredProcedure

      Try
        cn.Open()
        ' The method returns nothing; the caller learns only that the procedure finished without
        ' raising an error.
        cmd.ExecuteNonQuery()
      Finally
        ' Closes the connection whether the procedure succeeded or failed.
        cn.Close()
      End Try

    End Sub

  End Class
End Namespace
