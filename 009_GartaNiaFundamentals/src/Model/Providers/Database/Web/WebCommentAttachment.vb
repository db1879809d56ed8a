' Loads and stores comment attachment rows in SQL Server through stored procedures, mapping each
' row onto a Model.Web.WebCommentAttachment. Every load follows one path: a _DR helper opens a new
' connection, runs one procedure and returns a reader that owns it; a nested wrapper resolves
' column positions by name and exposes typed properties; a FillProperties overload chosen by the
' wrapper's type copies them onto a fresh object; and a Finally block closes the wrapper. The
' wrappers resolve different column sets, so loads fill different model fields. Save and Delete
' run non-query procedures on connections they close themselves.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Web
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' SQL Server implementation of the attachment provider. Every call opens its own connection
    ''' from the provider's connection string and runs one stored procedure; no connection is kept
    ''' between calls.
    ''' </summary>
    Public Class WebCommentAttachment
        Inherits Providers.Web.WebCommentAttachment

#Region "Constructor"

        ''' <summary>
        ''' The provider passed in must be the database Provider, because every call here goes
        ''' through DatabaseProvider.
        ''' </summary>
        Public Sub New(provider As Provider)
            ' No type check happens here, so a provider of the wrong type is only caught when
            ' DatabaseProvider casts it on the first database call, not when the object is built.
            MyBase.New(provider)
        End Sub

#End Region


#Region "Properties"

        ''' <summary>
        ''' Narrows the base Provider to the database Provider that holds the connection string and
        ''' user id. The cast throws InvalidCastException if the constructor was given any other
        ''' provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                ' The cast runs on every access, so each method reads ConnectionString and UserId
                ' as they are at the moment it runs; a change to the provider's user between two
                ' calls affects the second call.
                Return CType(Me.Provider, Provider)
            End Get
        End Property

#End Region

#Region "LoadById"

        ''' <summary>
        ''' Loads one attachment with all fourteen base columns mapped, or returns Nothing when no
        ''' row matches.
        ''' </summary>
        Public Overrides Function LoadById(WebCommentAttachmentId As Integer) As Model.Web.WebCommentAttachment
            ' Stays Nothing when the procedure returns no row, so an unknown id gives Nothing
            ' rather than an empty object.
            Dim ObjectData As Model.Web.WebCommentAttachment
            ' Declared without a value so the Finally block can tell whether the wrapper was ever
            ' built before something failed.
            Dim dr As WebCommentAttachmentLoadById
            Try
                ' The helper opens the connection and executes the procedure; the wrapper only
                ' receives the already open reader, and no row is read until Read is called below.
                dr = New WebCommentAttachmentLoadById(WebCommentAttachmentLoadById_DR(WebCommentAttachmentId))
                ' Only the first row is read; any further rows the procedure returns are ignored.
                If dr.Read Then
                    ' This load builds the object with its constructor, while the list loads below
                    ' use the shared Create method; any field FillProperties does not set keeps
                    ' whatever that constructor gives it.
                    ObjectData = New Model.Web.WebCommentAttachment(DatabaseProvider)
                    ' The FillProperties overload is picked at compile time from the wrapper's
                    ' type, so each load gets the mapping written for its own result set.
                    FillProperties(ObjectData, dr)
                End If
            Finally
                ' dr is still Nothing if opening the connection, running the command or building
                ' the wrapper fails before the assignment. The check keeps the Finally block from
                ' throwing a null reference in place of the original exception.
                If dr IsNot Nothing Then
                    ' This is the only close call the load makes, so it must stay in Finally so
                    ' that an exception from Read or FillProperties still reaches it.
                    dr.Close()
                End If
            End Try
            ' Nothing when no row matched, so callers must test the result before touching its
            ' members.
            Return ObjectData
        End Function

        ''' <summary>
        ''' Returns an open reader positioned before the first row; the caller must wrap it and
        ''' close it, because nothing else will.
        ''' </summary>
        Private Function WebCommentAttachmentLoadById_DR(WebCommentAttachmentId As Integer) As SqlClient.SqlDataReader
            ' This connection is not closed or disposed in this method; it is handed over to the
            ' returned reader.
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            ' The command text is only a procedure name; it is run as a procedure because
            ' CommandType is set to StoredProcedure on the next line.
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadById", dc)
            cm.CommandType = CommandType.StoredProcedure
            ' Typed as Int so the id goes to the procedure as a SQL integer rather than having its
            ' type inferred from the value.
            cm.Parameters.Add("@WebCommentAttachmentId", SqlDbType.Int).Value = WebCommentAttachmentId
            ' Opened only after the command and its parameter are ready; if Open or ExecuteReader
            ' throws, LoadById's dr stays Nothing and its Finally block skips the close.
            dc.Open()
            ' CloseConnection ties the connection's lifetime to the reader: the connection stays
            ' open until the reader is closed, and closing the reader closes it. The caller owns
            ' the reader and must close it, as every Finally block in this class does.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Each value read here must have its ordinal resolved in the wrapper's GetOrdinal. An
        ''' ordinal field that is never set stays 0 and would read the first column instead.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadById)
            ' Each assignment calls a wrapper property, which reads the current row at that
            ' moment, so FillProperties must finish before the next Read moves the reader on.
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ' Type already arrives as WebCommentAttachmentType from the wrapper, unlike RecordType
            ' below, which the wrapper hands over as a plain Integer.
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ' IsImage comes through GetBoolean, the same Boolean that Save later sends back as a
            ' Bit parameter.
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ObjectData.RecordId = dr.RecordId
            ' RecordType is read as a plain Integer and cast here. An enum cast does not check the
            ' value, so a number with no NodeType member passes through unchanged.
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ' Created is kept on the object because Save resends it unchanged on update; an object
            ' loaded here therefore keeps its original creation time when saved again.
            ObjectData.Created = dr.Created
            ' CreatedBy is likewise resent by Save on update, so the value read here is what stays
            ' in the database after later edits.
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Typed view over the reader returned by WebCommentAttachment_LoadById. Each property
        ''' reads the current row at the position resolved in GetOrdinal.
        ''' </summary>
        Private Class WebCommentAttachmentLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds a column position, not a value; the property with the same name
            ''' passes it to GartaNiaDB to read the current row.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            ''' <summary>
            ''' Hands the open reader to the base wrapper; this constructor itself resolves nothing
            ''' and reads no row.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column positions are looked up by name, so the procedure may return columns in any
            ''' order. Every name here must exist in its result set, or the lookup throws
            ''' IndexOutOfRangeException. A column added here must also be added to the procedure.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' Example: if the procedure returns WebCommentAttachmentId as its third column,
                ' this field becomes 2, and every row read afterwards takes its id from position
                ' 2.
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                ' RecordType is resolved like any other column; the NodeType cast happens later in
                ' FillProperties, not here.
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            ''' <summary>
            ''' Reads from whichever row the last successful Read moved to; calling it before the
            ''' first Read or after the last has no row to read.
            ''' </summary>
            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' The attachment type is cast without checking, so any stored integer is
                    ' accepted, whether it matches a named member or not.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    ' Whatever GetString returns for this column reaches the model's Name
                    ' unchanged; Save later sends a Nothing name as an empty string.
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    ' Read through GetBoolean, matching the Bit that Save writes for this column.
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            ''' <summary>
            ''' Kept as Integer here; FillProperties does the NodeType cast, so this wrapper needs
            ''' no reference to that enum.
            ''' </summary>
            Public ReadOnly Property RecordType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordType)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    ' Created is read as a DateTime; Save sends this same value back through
                    ' GetSqlDateOrDBNull on update.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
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

        End Class

#End Region

#Region "Delete"

        ''' <summary>
        ''' Deletes by id through the procedure. No affected-row count is checked, so an unknown id
        ''' raises nothing here.
        ''' </summary>
        Public Overrides Sub Delete(WebCommentAttachmentId As Integer)
            ' Unlike the loads, this method owns its connection for the whole call and closes it
            ' itself rather than handing it to a reader.
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_Delete", dc)
            ' The parameter can be added before CommandType is set; the command type only matters
            ' when the command runs.
            cm.Parameters.Add("@WebCommentAttachmentId", SqlDbType.Int).Value = WebCommentAttachmentId
            cm.CommandType = CommandType.StoredProcedure
            dc.Open()
            Try
                cm.ExecuteNonQuery()
            Finally
                ' Close in Finally releases the connection even when the procedure raises an
                ' error, and that error then propagates to the caller unchanged.
                dc.Close()
            End Try
        End Sub

#End Region

#Region "Save"

        ''' <summary>
        ''' A WebCommentAttachmentId of 0 is treated as new and drives the create stamps below; any
        ''' other value keeps the stored create stamps and sets the edit stamps. The id the
        ''' procedure returns is stored on the object and also returned.
        ''' </summary>
        Public Overrides Function Save(ByVal WebCommentAttachment As Model.Web.WebCommentAttachment, ByVal skipLastEdited As Boolean) As Integer
            ' Parameters bind to the procedure by name, so the order of the Add calls below does
            ' not have to match the procedure's parameter order.
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_Save", dc)
            With cm.Parameters
                ' Example: a new object sends 0 here, so the tests below take the insert branches;
                ' after execution the procedure's return value, say 57, replaces this 0 on the
                ' object.
                .Add("@WebCommentAttachmentId", SqlDbType.Int).Value = WebCommentAttachment.WebCommentAttachmentId
                .Add("@WebCommentId", SqlDbType.Int).Value = WebCommentAttachment.WebCommentId
                .Add("@WebFileId", SqlDbType.Int).Value = WebCommentAttachment.WebFileId
                ' Type goes back as the same integer the wrappers cast to WebCommentAttachmentType
                ' on load, so a stored number with no named member survives a load and save.
                .Add("@Type", SqlDbType.Int).Value = WebCommentAttachment.Type
                ' IsImage is sent as Bit, matching the Boolean that GetBoolean reads back.
                .Add("@IsImage", SqlDbType.Bit).Value = WebCommentAttachment.IsImage
                .Add("@FileId", SqlDbType.Int).Value = WebCommentAttachment.FileId
                ' RecordId and RecordType together form the pair that LoadByRecordId matches on,
                ' so both must be set before saving for that load to find the row.
                .Add("@RecordId", SqlDbType.Int).Value = WebCommentAttachment.RecordId
                ' RecordType is a NodeType value sent as an Int, the same number FillProperties
                ' casts back to NodeType when the row is read.
                .Add("@RecordType", SqlDbType.Int).Value = WebCommentAttachment.RecordType
                ' In Visual Basic, comparing Nothing with String.Empty using = gives True. A Name
                ' of Nothing is therefore sent as an empty string instead of a null, and a
                ' non-empty name passes through unchanged.
                .Add("@Name", SqlDbType.NVarChar).Value = If(WebCommentAttachment.Name = String.Empty, "", WebCommentAttachment.Name)
                ' Extension works the same way: Nothing becomes "", so this parameter always
                ' carries a string value.
                .Add("@Extension", SqlDbType.NVarChar).Value = If(WebCommentAttachment.Extension = String.Empty, "", WebCommentAttachment.Extension)
                ' A WebCommentAttachmentId of 0 marks a new record. On insert the creation time
                ' comes from the clock in UTC and the object's Created is ignored. On update the
                ' object's Created is sent back through GetSqlDateOrDBNull, so it must still hold
                ' the loaded value.
                .Add("@Created", SqlDbType.DateTime).Value = If(WebCommentAttachment.WebCommentAttachmentId = 0, DateTime.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(WebCommentAttachment.Created))
                ' On insert the creator is the provider's current user. On update the object's
                ' CreatedBy is resent unchanged. Example: user 7 inserts and CreatedBy becomes 7;
                ' a later save by user 9 still sends 7.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(WebCommentAttachment.WebCommentAttachmentId = 0, DatabaseProvider.UserId, WebCommentAttachment.CreatedBy)
                If Not skipLastEdited Then
                    ' The edit stamps mirror the create stamps. On insert they come from the
                    ' object; on update they are the current UTC time and the current user.
                    ' Example: record 42 saved by user 9 sends LastEdited = now in UTC and
                    ' LastEditedBy = 9.
                    .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebCommentAttachment.WebCommentAttachmentId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebCommentAttachment.LastEdited), DateTime.UtcNow)
                    ' The If operator evaluates only the branch it picks, so
                    ' DatabaseProvider.UserId is not read on insert and the object's LastEditedBy
                    ' is not read on update.
                    .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebCommentAttachment.WebCommentAttachmentId = 0, Functions.Integer.GetIntegerOrDBNull(WebCommentAttachment.LastEditedBy), DatabaseProvider.UserId)
                Else
                    ' With skipLastEdited both edit parameters are still added, as DBNull, so the
                    ' procedure always receives the same parameter set. What it does with the
                    ' nulls is decided inside the procedure.
                    .Add("@LastEdited", SqlDbType.DateTime).Value = DBNull.Value
                    ' Both values are typed parameters, so the procedure always sees the same two
                    ' parameters with the same SQL types whichever branch ran.
                    .Add("@LastEditedBy", SqlDbType.Int).Value = DBNull.Value
                End If
                ' The id comes back as the procedure's return value, not as a result row. That is
                ' why the command runs with ExecuteNonQuery instead of a reader.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            ' CommandType is set after the parameters; both only have to be in place before
            ' ExecuteNonQuery.
            cm.CommandType = CommandType.StoredProcedure
            ' The connection is opened only after every parameter has been built, so an exception
            ' while reading the object's properties leaves no open connection behind.
            dc.Open()
            Try
                ' Rows the procedure might select are not read; only the return value matters to
                ' this method.
                cm.ExecuteNonQuery()
            Finally
                dc.Close()
            End Try
            ' A return value parameter is only filled once the command has finished, so it is read
            ' after execution. Writing it back to the object means an inserted attachment leaves
            ' Save carrying its new id, and a second Save of the same object sends a non-zero id.
            WebCommentAttachment.WebCommentAttachmentId = CType(cm.Parameters("@ReturnId").Value, Integer)
            ' Dispose runs only when execution succeeded; if ExecuteNonQuery throws, the Close in
            ' Finally is the only cleanup and this line is not reached.
            dc.Dispose()
            ' Returns the id just stored on the object, so callers can use either the return value
            ' or the object.
            Return WebCommentAttachment.WebCommentAttachmentId
        End Function

#End Region

#Region "LoadAll"

        ''' <summary>
        ''' Returns every row of WebCommentAttachment_LoadAll, mapped with the reduced column set
        ''' described at FillProperties below.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' The list exists before the Try, but if the query throws, the exception propagates
            ' and the list is never returned.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadAll
            Try
                ' The helper is called without parentheses; in Visual Basic this still runs the
                ' parameterless function and passes its reader to the wrapper.
                dr = New WebCommentAttachmentLoadAll(WebCommentAttachmentLoadAll_DR)
                ' An empty result set gives an empty list, never Nothing.
                While dr.Read
                    ' A new object is built for every row, so list entries never share an
                    ' instance.
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ' Entries are added in the order the procedure returns rows; nothing here
                    ' sorts or removes duplicates.
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Takes no parameters, so the procedure alone decides which rows come back and in what
        ''' order.
        ''' </summary>
        Private Function WebCommentAttachmentLoadAll_DR() As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadAll", dc)
            cm.CommandType = CommandType.StoredProcedure
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' LoadAll's result set has no Name, Extension, IsImage, FileId, RecordId or RecordType
        ''' columns. Those properties keep whatever Create gave them, so load by id when they are
        ''' needed.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadAll)
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ' Type arrives already cast by the wrapper, so no cast is needed here, unlike the
            ' RecordType lines in the full mappings.
            ObjectData.Type = dr.Type

            ' The four stamp fields are the last of the eight copied; each comes from a wrapper
            ' property of the same name.
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Wrapper for the reduced LoadAll result set. It resolves only eight columns and has no
        ''' properties for the name, extension, file or record fields.
        ''' </summary>
        Private Class WebCommentAttachmentLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Eight ordinals, one per column this wrapper reads; the name, extension, file and
            ''' record columns have no field here.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer

            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            ''' <summary>
            ''' Like the other wrappers, the constructor only passes the reader on; the column
            ''' lookup happens in GetOrdinal.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves only these eight names; any further columns the procedure returns are never
            ''' looked up, while a missing one throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")

                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            ''' <summary>
            ''' Same reading rule as the other wrappers: the value comes from the row the last Read
            ''' moved to.
            ''' </summary>
            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' Cast without checking, as in the full wrappers, so any stored integer
                    ' becomes a WebCommentAttachmentType value.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    ' Read as DateTime, the same type the model's Created receives in the matching
                    ' FillProperties.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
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

        End Class

#End Region

#Region "LoadOld"
        ''' <summary>
        ''' Same shape as LoadAll. Which rows are returned is decided by
        ''' WebCommentAttachment_LoadOld.
        ''' </summary>
        Public Overrides Function LoadOld() As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' Built the same way as the LoadAll list: one fresh object per row, in the order the
            ' procedure returns them.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadOld
            Try
                ' Here the helper is called with explicit parentheses; both forms in this class
                ' run the function once and pass its reader to the wrapper.
                dr = New WebCommentAttachmentLoadOld(WebCommentAttachmentLoadOld_DR())
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    ' Closing in Finally ends the reader for this load even when filling an object
                    ' throws partway through the rows.
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' The line continuation only splits the signature; the helper takes no parameters, so the
        ''' row choice lies entirely in WebCommentAttachment_LoadOld.
        ''' </summary>
        Private Function WebCommentAttachmentLoadOld_DR() _
            As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadOld", dc)
            cm.CommandType = CommandType.StoredProcedure
            dc.Open()
            ' CloseConnection again ties the new connection to the reader, so LoadOld's Finally
            ' block closes both at once.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same reduced mapping as LoadAll: the name, extension, file and record fields are not
        ''' read.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadOld)
            ' Copies the same eight fields as the LoadAll overload; the two mappings are separate,
            ' so a change to one is not picked up by the other.
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type

            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Reduced wrapper with the same eight columns as WebCommentAttachmentLoadAll.
        ''' </summary>
        Private Class WebCommentAttachmentLoadOld
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Same eight ordinal fields as the LoadAll wrapper, kept in a class of their own so
            ''' each procedure can change its columns independently.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer

            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the same eight names as the LoadAll wrapper; each must be present in
            ''' WebCommentAttachment_LoadOld's result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")

                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' The integer read here is cast to WebCommentAttachmentType with no range
                    ' check, exactly as in LoadAll.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Created As DateTime
                Get
                    ' The stamp columns are read as DateTime and Integer, in the same types the
                    ' model's fields use.
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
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

        End Class
#End Region

#Region "LoadByRecordId"

        ''' <summary>
        ''' Rows are matched on both record id and record type, so the same number under another
        ''' NodeType refers to a different record.
        ''' </summary>
        Public Overrides Function LoadByRecordId(recordId As Integer, recordType As NodeType) As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' An empty result set leaves this list empty, so a record with no attachments gives an
            ' empty list rather than Nothing.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadByRecordId
            Try
                ' recordId and recordType are forwarded unchanged; no check here rejects a zero id
                ' or an unnamed NodeType value.
                dr = New WebCommentAttachmentLoadByRecordId(WebCommentAttachmentLoadByRecordId_DR(recordId, recordType))
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    ' Uses the full fourteen-column mapping, so objects from this load carry the
                    ' name, extension, file and record fields that LoadAll leaves out.
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Takes the enum, not an Integer, so callers cannot pass a bare number without an explicit
        ''' cast.
        ''' </summary>
        Private Function WebCommentAttachmentLoadByRecordId_DR(recordId As Integer, recordType As NodeType) As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadByRecordId", dc)
            cm.CommandType = CommandType.StoredProcedure
            ' The record id is sent as an Int; combined with the record type sent next, it selects
            ' the rows.
            cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            ' The NodeType is sent as its integer value, matching the Int column that
            ' FillProperties casts back.
            cm.Parameters.Add("@RecordType", SqlDbType.Int).Value = recordType
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same mapping as the LoadById overload; the two are separate methods, so a field added to
        ''' one full mapping must be added to the other as well.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadByRecordId)
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ObjectData.RecordId = dr.RecordId
            ' Casts the integer column back to NodeType, the same enum this method's caller passed
            ' in as recordType.
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Full wrapper with the same fourteen columns as the LoadById one.
        ''' </summary>
        Private Class WebCommentAttachmentLoadByRecordId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Fourteen ordinals, the same set as the LoadById wrapper, one for each column this
            ''' wrapper reads.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every one of the fourteen names must exist in WebCommentAttachment_LoadByRecordId's
            ''' result set, or this lookup throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' Same unchecked cast of the stored integer as in the other wrappers.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property RecordType As Integer
                Get
                    ' Left as Integer; the NodeType cast is done in FillProperties.
                    Return GartaNiaDB.GetInteger(_RecordType)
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

        End Class

#End Region


#Region "LoadByCommentId"

        ''' <summary>
        ''' Attachments of one comment, each with the document details listed in FillProperties
        ''' below.
        ''' </summary>
        Public Overrides Function LoadByCommentId(webCommentId As Integer) As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' One list per comment id; a comment without attachments gives an empty list.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadByCommentId
            Try
                ' The comment id and, inside the helper, the current user id both go to the
                ' procedure, so two users can get different lists for the same comment.
                dr = New WebCommentAttachmentLoadByCommentId(WebCommentAttachmentLoadByCommentId_DR(webCommentId))
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    ' Uses the eighteen-field mapping, so each object also carries the document
                    ' details read by this wrapper.
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Returns an open reader bound to its connection; LoadByCommentId's Finally block is what
        ''' closes it.
        ''' </summary>
        Private Function WebCommentAttachmentLoadByCommentId_DR(webCommentId As Integer) As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadByCommentId", dc)
            cm.CommandType = CommandType.StoredProcedure
            ' The comment id is sent as an Int, the same type the wrapper reads back as
            ' WebCommentId.
            cm.Parameters.Add("@WebCommentId", SqlDbType.Int).Value = webCommentId
            ' The current user's id is sent as well. Whatever the procedure does with it makes the
            ' result depend on the user set on the provider, not only on the comment id.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' This result set carries document details, so IsBroken, DocumentNumber, DocumentTitle and
        ''' DocumentType are filled here in addition to the attachment fields.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadByCommentId)
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ObjectData.RecordId = dr.RecordId
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ' IsBroken and the three document fields are filled only by this overload and the
            ' LoadByWebCommentIds one; every other load leaves them at their Create values.
            ObjectData.IsBroken = dr.IsBroken
            ObjectData.DocumentNumber = dr.DocumentNumber
            ObjectData.DocumentTitle = dr.DocumentTitle
            ' DocumentType arrives already cast by the wrapper to Enums.DocumentType.
            ObjectData.DocumentType = dr.DocumentType
        End Sub

        ''' <summary>
        ''' Adds IsBroken and the document number, title and type to the fourteen base columns, so
        ''' the procedure must return all eighteen.
        ''' </summary>
        Private Class WebCommentAttachmentLoadByCommentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Eighteen ordinals: the fourteen base columns and then the four document columns.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            ''' <summary>
            ''' The four extra ordinals for the document details start here; only this wrapper and
            ''' the LoadByWebCommentIds one declare them.
            ''' </summary>
            Private _IsBroken As Integer
            Private _DocumentNumber As Integer
            Private _DocumentTitle As Integer
            Private _DocumentType As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all eighteen names up front; the procedure must return every one of them,
            ''' whatever order it uses.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                ' These four names are looked up last, but lookup by name does not depend on
                ' position, so the procedure may return them anywhere.
                _IsBroken = GartaNiaDB.SQLDataReader.GetOrdinal("IsBroken")
                _DocumentNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumber")
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property RecordType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordType)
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

            Public ReadOnly Property IsBroken As Boolean
                Get
                    ' Read through GetBoolean, the same way as IsImage.
                    Return GartaNiaDB.GetBoolean(_IsBroken)
                End Get
            End Property

            Public ReadOnly Property DocumentNumber As String
                Get
                    ' DocumentNumber is read as a string, not a number, so whatever text the
                    ' column holds passes through unchanged.
                    Return GartaNiaDB.GetString(_DocumentNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentTitle As String
                Get
                    ' DocumentTitle is read through GetString like Name and Extension.
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property DocumentType As Enums.DocumentType
                Get
                    ' DocumentType is cast from an integer without checking, like the other enum
                    ' columns.
                    Return CType(GartaNiaDB.GetInteger(_DocumentType), Enums.DocumentType)
                End Get
            End Property

        End Class

#End Region

#Region "LoadByWebCommentIds"

        ''' <summary>
        ''' Loads the attachments of several comments in one round trip, passing the id list through
        ''' exactly as given.
        ''' </summary>
        Public Overrides Function LoadByWebCommentIds(webCommentIds As String) As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' Collects the attachments of every comment named in the id string into one flat list.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadByWebCommentIds
            Try
                ' The id string goes straight to the helper; all interpretation of it happens
                ' inside the procedure.
                dr = New WebCommentAttachmentLoadByWebCommentIds(WebCommentAttachmentLoadByWebCommentIds_DR(webCommentIds))
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    ' Entries from different comments arrive in one list and can be told apart by
                    ' the WebCommentId that FillProperties copies onto each object.
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' The list is flat; nothing here groups the entries by comment.
            Return ObjectList
        End Function

        ''' <summary>
        ''' Like the single-comment helper, it sends the current user id along with the comment ids.
        ''' </summary>
        Private Function WebCommentAttachmentLoadByWebCommentIds_DR(webCommentIds As String) As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadByWebCommentIds", dc)
            cm.CommandType = CommandType.StoredProcedure
            ' The ids travel as one NVarChar string. Its format is whatever
            ' WebCommentAttachment_LoadByWebCommentIds parses; no splitting or checking happens on
            ' this side.
            cm.Parameters.Add("@WebCommentIds", SqlDbType.NVarChar).Value = webCommentIds
            ' As in LoadByCommentId, the provider's current user id goes with the query.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' Opened only after both parameters are set; the returned reader then owns the
            ' connection.
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same eighteen-field mapping as the LoadByCommentId overload, kept as its own method for
        ''' this wrapper type.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadByWebCommentIds)
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ObjectData.RecordId = dr.RecordId
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ' Document details are filled here too, so objects from the batch load match those
            ' from the single-comment load field for field.
            ObjectData.IsBroken = dr.IsBroken
            ObjectData.DocumentNumber = dr.DocumentNumber
            ObjectData.DocumentTitle = dr.DocumentTitle
            ObjectData.DocumentType = dr.DocumentType
        End Sub

        ''' <summary>
        ''' Same eighteen columns as WebCommentAttachmentLoadByCommentId.
        ''' </summary>
        Private Class WebCommentAttachmentLoadByWebCommentIds
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Eighteen ordinals, matching the LoadByCommentId wrapper one for one.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _IsBroken As Integer
            Private _DocumentNumber As Integer
            Private _DocumentTitle As Integer
            Private _DocumentType As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All eighteen names must be present in WebCommentAttachment_LoadByWebCommentIds'
            ''' result set, or this lookup throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                ' The document columns are resolved after the base columns, as in the
                ' single-comment wrapper.
                _IsBroken = GartaNiaDB.SQLDataReader.GetOrdinal("IsBroken")
                _DocumentNumber = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNumber")
                _DocumentTitle = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTitle")
                _DocumentType = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentType")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' Unchecked enum cast, as in every wrapper in this class.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property RecordType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordType)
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

            Public ReadOnly Property IsBroken As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsBroken)
                End Get
            End Property

            Public ReadOnly Property DocumentNumber As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNumber)
                End Get
            End Property

            Public ReadOnly Property DocumentTitle As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTitle)
                End Get
            End Property

            Public ReadOnly Property DocumentType As Enums.DocumentType
                Get
                    ' Unchecked cast to Enums.DocumentType, the same as in the single-comment
                    ' wrapper.
                    Return CType(GartaNiaDB.GetInteger(_DocumentType), Enums.DocumentType)
                End Get
            End Property
        End Class

#End Region

#Region "LoadDocumentStreamImagesByDocumentIds"

        ''' <summary>
        ''' The rows are chosen by WebCommentAttachment_LoadDocumentStreamImagesByDocumentIds. Each
        ''' result also carries ParentDocumentId.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentIds(documentIds As String) As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' Returns one flat list of attachments across all document ids passed in; an empty
            ' result gives an empty list.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds
            Try
                ' The id string and the current user id reach the procedure through the helper; no
                ' filtering happens on this side.
                dr = New WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds(WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds_DR(documentIds))
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    ' Uses the fifteen-field mapping, so each object also gets ParentDocumentId,
                    ' though not the document details.
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Sends two parameters, the id string and the provider's current user id, and returns a
        ''' reader that owns its connection.
        ''' </summary>
        Private Function WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds_DR(documentIds As String) As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadDocumentStreamImagesByDocumentIds", dc)
            cm.CommandType = CommandType.StoredProcedure
            ' As with comment ids, the document ids go as a single string that the procedure
            ' parses.
            cm.Parameters.Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
            ' The current user's id is sent with this query too.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' Opened only after both parameters are set; closing the returned reader closes this
            ' connection.
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Copies the fourteen base fields plus ParentDocumentId; IsBroken and the document fields
        ''' are not read here.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds)
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ' Only this load fills ParentDocumentId. The single-document load below leaves it at
            ' the value Create set.
            ObjectData.ParentDocumentId = dr.ParentDocumentId
            ObjectData.RecordId = dr.RecordId
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' The only wrapper that resolves ParentDocumentId, for fifteen columns in all.
        ''' </summary>
        Private Class WebCommentAttachmentLoadDocumentStreamImagesByDocumentIds
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Fifteen ordinals: the fourteen base columns with ParentDocumentId placed after
            ''' FileId.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            ''' <summary>
            ''' Ordinal for the extra ParentDocumentId column; its lookup throws if the procedure
            ''' stops returning that column.
            ''' </summary>
            Private _ParentDocumentId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Fifteen lookups, every one of which must succeed against
            ''' WebCommentAttachment_LoadDocumentStreamImagesByDocumentIds' result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentDocumentId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            ''' <summary>
            ''' Declared through the Model.Web import as WebCommentAttachmentType, the same enum the
            ''' other wrappers name in full.
            ''' </summary>
            Public ReadOnly Property Type As WebCommentAttachmentType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property ParentDocumentId As Integer
                Get
                    ' Read as Integer and copied straight onto the model's ParentDocumentId.
                    Return GartaNiaDB.GetInteger(_ParentDocumentId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property RecordType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordType)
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

        End Class

#End Region

#Region "LoadDocumentStreamImagesByDocumentId"

        ''' <summary>
        ''' Single-document counterpart; its result set has no ParentDocumentId.
        ''' </summary>
        Public Overrides Function LoadDocumentStreamImagesByDocumentId(documentId As Integer) As GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            ' Returns every attachment row the procedure gives for one document; an empty result
            ' gives an empty list.
            Dim ObjectList As New GartaNiaObjectList(Of Model.Web.WebCommentAttachment)
            Dim dr As WebCommentAttachmentLoadDocumentStreamImagesByDocumentId
            Try
                ' The document id is passed to the helper unchanged.
                dr = New WebCommentAttachmentLoadDocumentStreamImagesByDocumentId(WebCommentAttachmentLoadDocumentStreamImagesByDocumentId_DR(documentId))
                While dr.Read
                    Dim ObjectData As Model.Web.WebCommentAttachment = Model.Web.WebCommentAttachment.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectList.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return ObjectList
        End Function

        ''' <summary>
        ''' Sends the document id and the current user id, and returns a reader tied to its own
        ''' connection.
        ''' </summary>
        Private Function WebCommentAttachmentLoadDocumentStreamImagesByDocumentId_DR(documentId As Integer) As SqlClient.SqlDataReader
            Dim dc As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlClient.SqlCommand("WebCommentAttachment_LoadDocumentStreamImagesByDocumentId", dc)
            cm.CommandType = CommandType.StoredProcedure
            cm.Parameters.Add("@DocumentId", SqlDbType.NVarChar).Value = documentId
            ' The user id goes with this query as with the multi-document variant, so results can
            ' depend on the provider's current user.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            dc.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' ParentDocumentId is not in this result set, so it keeps the value Create set.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebCommentAttachment, ByVal dr As WebCommentAttachmentLoadDocumentStreamImagesByDocumentId)
            ' Copies the same fourteen fields as the full mappings; ParentDocumentId, IsBroken and
            ' the document fields keep their Create values.
            ObjectData.WebCommentAttachmentId = dr.WebCommentAttachmentId
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Type = dr.Type
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.IsImage = dr.IsImage
            ObjectData.FileId = dr.FileId
            ObjectData.RecordId = dr.RecordId
            ObjectData.RecordType = CType(dr.RecordType, NodeType)
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Fourteen columns; unlike the variant for several document ids, it has no
        ''' ParentDocumentId.
        ''' </summary>
        Private Class WebCommentAttachmentLoadDocumentStreamImagesByDocumentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Fourteen ordinals, the same set as the LoadById wrapper.
            ''' </summary>
            Private _WebCommentAttachmentId As Integer
            Private _WebCommentId As Integer
            Private _WebFileId As Integer
            Private _Type As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _IsImage As Integer
            Private _FileId As Integer
            Private _RecordId As Integer
            Private _RecordType As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the fourteen base names; every one must be present in
            ''' WebCommentAttachment_LoadDocumentStreamImagesByDocumentId's result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentAttachmentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentAttachmentId")
                _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _RecordType = GartaNiaDB.SQLDataReader.GetOrdinal("RecordType")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Public ReadOnly Property WebCommentAttachmentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentAttachmentId)
                End Get
            End Property

            Public ReadOnly Property WebCommentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property

            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Web.WebCommentAttachmentType
                Get
                    ' Unchecked cast of the stored integer to WebCommentAttachmentType, as in the
                    ' other wrappers.
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Web.WebCommentAttachmentType)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsImage As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsImage)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property RecordType As Integer
                Get
                    ' Returned as Integer; FillProperties casts it to NodeType.
                    Return GartaNiaDB.GetInteger(_RecordType)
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

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    ' The last column read for each row; FillProperties copies it onto
                    ' LastEditedBy.
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
