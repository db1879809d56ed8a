' Loads and saves page blocks in SQL Server, one stored procedure per operation, and maps result
' rows onto Model.Web.WebPart objects. Every load runs the same chain. A private _DR helper builds
' the command and returns a SqlDataReader. A private wrapper class then resolves the column
' ordinals by name and exposes typed properties over the current row. Finally, a FillProperties
' overload copies those properties onto a new model object. The writes fill a parameter
' collection, run ExecuteNonQuery and close the connection in Finally. The provider supplies the
' connection string for every call and the user id that Save stamps into the audit columns.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Functions

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' Data access for page blocks through SQL Server stored procedures. Every call opens its own
    ''' connection from DatabaseProvider.ConnectionString, and no connection is kept between calls.
    ''' Readers returned by the _DR helpers keep their connection open until the reader is closed.
    ''' </summary>
    Public Class WebPart
        Inherits Providers.Web.WebPart

        ''' <summary>
        ''' The constructor only hands the provider to the base class. Nothing else is stored here,
        ''' so every method later reaches the provider through DatabaseProvider. The provider given
        ''' here is therefore the one whose connection string and user id every call in this class
        ''' uses.
        ''' </summary>
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The base class holds the provider as its own Provider type. This casts it back to the
        ''' database Provider to reach ConnectionString and UserId. CType throws
        ''' InvalidCastException if the held provider is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                ' The cast runs on each access and its result is not kept. ConnectionString and
                ' UserId are therefore read from the provider at the moment each method needs
                ' them, not once at construction.
                Return CType(Provider, Provider)
            End Get
        End Property

#Region " Public Methods "
#Region " LoadById "
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. Only the first row is read, and any
        ''' further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadById(ByVal WebPartId As Integer) As Model.Web.WebPart
            ' Both branches of the Read test assign ObjectData, so by the time Return runs it
            ' holds either a filled part or Nothing.
            Dim ObjectData As Model.Web.WebPart
            Dim dr As WebPartLoadById
            ' dr starts as Nothing, so if WebPartLoadById_DR throws before a wrapper exists, the
            ' Finally block skips Close instead of failing on a null reference.
            Try
                ' WebPartLoadById_DR returns an open reader, and the wrapper takes it over. From
                ' this point the dr.Close in Finally is the only call in this method that ends the
                ' reader, and through CommandBehavior.CloseConnection it ends the connection too.
                dr = New WebPartLoadById(WebPartLoadById_DR(WebPartId))
                ' Read moves to the first row and returns False when the procedure produced none,
                ' for example when no row matches WebPartId, which leads to the Nothing branch.
                If dr.Read Then
                    ' The new part is given DatabaseProvider, the same provider this class reads
                    ' through, so it works against the same database as the loader that built it.
                    ObjectData = New Model.Web.WebPart(DatabaseProvider)
                    ' The overload is chosen at compile time from dr's declared type,
                    ' WebPartLoadById, so this call reaches the overload directly below.
                    FillProperties(ObjectData, dr)
                Else
                    ' Callers have to test the result with Is Nothing before touching its
                    ' properties, since a missing row yields no object at all rather than an empty
                    ' one.
                    ObjectData = Nothing
                End If
            Finally
                ' Close sits in Finally so that an exception while reading or filling still
                ' reaches it.
                If Not dr Is Nothing Then dr.Close()
            End Try
            ' Return runs after Finally has closed the reader, so the part holds values already
            ' copied out of the row and keeps no reference to the reader or its connection.
            Return ObjectData
        End Function

        ''' <summary>
        ''' The four FillProperties overloads copy the same columns, one overload per wrapper type.
        ''' The compiler picks the overload from the declared type of dr, not from the procedure
        ''' that produced the rows. A new column needs a field, an ordinal lookup and a property in
        ''' every wrapper, and a line in every overload.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPart, _
         ByVal dr As WebPartLoadById)
            ' Each dr property reads the row the reader currently sits on, so this method is valid
            ' only after a Read that returned True and before the next Read. With evaluates
            ' ObjectData once for the whole block.
            With ObjectData
                ' WebPartId is the key Save uses to choose insert or update. A part loaded with id
                ' 42 saves as an update of 42; only an id of 0 makes Save take the insert branch.
                .WebPartId = dr.WebPartId
                .Type = dr.Type
                .WebSiteId = dr.WebSiteId
                .ZoneName = dr.ZoneName
                .Properties = dr.Properties
                .Index = dr.Index
                ' ParentWebPartId is copied as read, and Save sends it back unchanged as
                ' @ParentWebPartId. Moving a part under another parent therefore means setting
                ' this property before calling Save.
                .ParentWebPartId = dr.ParentWebPartId
                .CanContainWebParts = dr.CanContainWebParts
                .Published = dr.Published
                .IsFixed = dr.IsFixed
                .X = dr.X
                .Y = dr.Y
                ' Corner is stored as an int. CType to an enum does not check the value, so a
                ' number with no CornerType member is kept as it is.
                .Corner = CType(dr.Corner, Model.Web.WebPart.CornerType)
                ' Created and CreatedBy are copied so that Save can send them back on the update
                ' path. A part that is loaded and then saved keeps the Created value it had at
                ' insert.
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastPublished = dr.LastPublished
                .LastPublishedBy = dr.LastPublishedBy
                ' The design, template, header and menu ids are copied as plain Integers. Nothing
                ' here checks that they point at existing rows; whatever the column holds is what
                ' the part gets.
                .WebPartDesignId = dr.WebPartDesignId
                .WebPartContentTemplateId = dr.WebPartContentTemplateId
                .WebPartContentHeaderId = dr.WebPartContentHeaderId
                .WebMenuDesignId = dr.WebMenuDesignId
                .SecondaryWebPartDesignId = dr.SecondaryWebPartDesignId
                .SecondaryWebPartContentHeaderId = dr.SecondaryWebPartContentHeaderId
                .SecondaryWebPartContentTemplateId = dr.SecondaryWebPartContentTemplateId
                ' The four margins are copied one by one, and Save sends them back the same way. A
                ' margin column added later therefore needs lines in both places.
                .MarginTop = dr.MarginTop
                .MarginRight = dr.MarginRight
                .MarginBottom = dr.MarginBottom
                .MarginLeft = dr.MarginLeft
            End With
        End Sub

        ''' <summary>
        ''' CommandBehavior.CloseConnection ties the connection to the reader, and the connection
        ''' closes when the reader is closed. The connection is left open on return because the
        ''' reader still reads through it, so the caller must close the reader to release the
        ''' connection.
        ''' </summary>
        Private Function WebPartLoadById_DR(ByVal WebPartId As Integer) As SqlDataReader
            ' No Using block wraps the connection. Disposing it before returning would close it
            ' while the reader still depends on it, so its release is left to the reader's Close.
            Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("WebPart_LoadById", Connection)
            ' With CommandType.StoredProcedure the command text is a procedure name, and each
            ' parameter binds by name to a parameter the procedure declares.
            Command.CommandType = Data.CommandType.StoredProcedure
            ' Parameters.Add returns the new SqlParameter, so the value is set on it in the same
            ' statement. A WebPartId of 0 is sent as 0, and what comes back for it depends only on
            ' the procedure.
            Command.Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = WebPartId
            ' Open is outside the Try. If opening fails, no open connection exists to close, and
            ' the exception goes straight up to LoadById.
            Connection.Open()
            Try
                Return Command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, for instance when the procedure raises an error, no
                ' reader exists to take over the connection. It is closed here before the error
                ' moves on.
                Connection.Close()
                ' Throw with no operand rethrows the same exception with its original stack trace,
                ' so LoadById sees the real failure.
                Throw
            End Try
        End Function
#End Region
#Region " Delete "
        Public Overrides Sub Delete(
            ByVal WebPartId As Integer)
            ' Delete sends only the id. Whether rows linked to the part are changed or removed as
            ' well is decided inside WebPart_Delete.
            Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("WebPart_Delete", Connection)
            ' Here the parameter is added before CommandType is set, while other methods do it the
            ' other way round. Both only need to be in place before ExecuteNonQuery runs.
            Command.Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = WebPartId
            Command.CommandType = Data.CommandType.StoredProcedure
            Connection.Open()
            Try
                ' The affected-row count that ExecuteNonQuery returns is discarded. Deleting an id
                ' that has no row therefore completes without any error raised by this code.
                Command.ExecuteNonQuery()
            Finally
                ' Finally closes the connection whether or not the procedure failed. An exception
                ' from the procedure then leaves Delete as it was raised.
                Connection.Close()
            End Try
        End Sub
#End Region
#Region " Save "
        ''' <summary>
        ''' Inserts when WebPartId is 0 and updates otherwise. The id the procedure returns is
        ''' written back into WebPart.WebPartId and also returned, so a new part gains its id in
        ''' place on the object that was passed.
        ''' </summary>
        Public Overrides Function Save(
            ByVal WebPart As Model.Web.WebPart) As Integer
            ' Unlike in the load helpers, this connection is opened, used and closed within Save,
            ' because nothing is handed back that still reads through it.
            Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("WebPart_Save", Connection)
            ' Parameters is the command's own collection, not a copy, so every Add below lands on
            ' Command.
            Dim Parameters As SqlParameterCollection = Command.Parameters

            ' WebPartId does double duty. It is sent as @WebPartId, and its comparison with 0
            ' picks the insert or update branch for each of the audit parameters further down.
            Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = WebPart.WebPartId
            ' Type and ZoneName go as NVarChar with no size set, so the size is taken from the
            ' string that is sent.
            Parameters.Add("@Type", Data.SqlDbType.NVarChar).Value = WebPart.Type
            ' WebSiteId is sent as held on the object. The same kind of value is what
            ' LoadByWebSiteId and LoadByZoneName send to their procedures as @WebSiteId.
            Parameters.Add("@WebSiteId", Data.SqlDbType.Int).Value = WebPart.WebSiteId
            Parameters.Add("@ZoneName", Data.SqlDbType.NVarChar).Value = WebPart.ZoneName
            ' SqlDbType.Xml makes SQL Server parse the value as XML, so Properties must be
            ' well-formed XML or the call fails on the server.
            Parameters.Add("@Properties", Data.SqlDbType.Xml).Value = WebPart.Properties
            ' Index is sent as held on the object. Nothing in this method adjusts the Index of
            ' other parts, so any reordering of siblings is left to the procedure or to the
            ' caller.
            Parameters.Add("@Index", Data.SqlDbType.Int).Value = WebPart.Index
            Parameters.Add("@ParentWebPartId", Data.SqlDbType.Int).Value = WebPart.ParentWebPartId
            ' Published is not among the parameters, so Save never changes the published flag.
            ' Publishing goes through SavePublishedWebPartProperties or the procedures themselves.
            Parameters.Add("@CanContainWebParts", Data.SqlDbType.Bit).Value = WebPart.CanContainWebParts
            Parameters.Add("@IsFixed", Data.SqlDbType.Bit).Value = WebPart.IsFixed
            ' X and Y are saved here together with every other field. SaveWebPartsPosition is the
            ' other path that moves parts, and it sends many positions at once in one string.
            Parameters.Add("@X", Data.SqlDbType.Int).Value = WebPart.X
            Parameters.Add("@Y", Data.SqlDbType.Int).Value = WebPart.Y
            ' Corner holds a CornerType value and goes out under SqlDbType.Int. This is the same
            ' int column that FillProperties casts back to CornerType when the part is loaded.
            Parameters.Add("@Corner", Data.SqlDbType.Int).Value = WebPart.Corner
            ' The audit fields switch on insert versus update. On insert, Created is Date.UtcNow
            ' and CreatedBy is the provider's UserId, while LastEdited and LastEditedBy come from
            ' the object. On update, Created and CreatedBy are sent back from the object, and
            ' LastEdited and LastEditedBy become Date.UtcNow and the provider's UserId. For
            ' example, if user 7 saves a part with WebPartId 0, Created = now and CreatedBy = 7
            ' are sent. If user 7 saves part 42, its loaded Created and CreatedBy are sent with
            ' LastEdited = now and LastEditedBy = 7.
            Parameters.Add("@Created", Data.SqlDbType.DateTime).Value = If(WebPart.WebPartId = 0, Date.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(WebPart.Created))
            ' On update, CreatedBy is whatever the object holds. An object built by hand rather
            ' than loaded sends its own value here.
            Parameters.Add("@CreatedBy", Data.SqlDbType.Int).Value = If(WebPart.WebPartId = 0, DatabaseProvider.UserId, WebPart.CreatedBy)
            Parameters.Add("@LastEdited", Data.SqlDbType.DateTime).Value = If(WebPart.WebPartId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebPart.LastEdited), Date.UtcNow)
            Parameters.Add("@LastEditedBy", Data.SqlDbType.Int).Value = If(WebPart.WebPartId = 0, Functions.[Integer].GetIntegerOrDBNull(WebPart.LastEditedBy), DatabaseProvider.UserId)
            ' LastPublished and LastPublishedBy are sent as held on the object in both cases. Save
            ' does not stamp them.
            Parameters.Add("@LastPublished", Data.SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(WebPart.LastPublished)
            ' Only a zero LastPublishedBy goes through GetIntegerOrDBNull. Any other id is sent
            ' unchanged.
            Parameters.Add("@LastPublishedBy", Data.SqlDbType.Int).Value = If(WebPart.LastPublishedBy = 0, Functions.[Integer].GetIntegerOrDBNull(WebPart.LastPublishedBy), WebPart.LastPublishedBy)
            ' The seven design, template, header and menu ids are sent as plain Int values with no
            ' DBNull mapping, unlike the audit fields. An id of 0 therefore reaches the procedure
            ' as 0.
            Parameters.Add("@WebPartDesignId", Data.SqlDbType.Int).Value = WebPart.WebPartDesignId
            Parameters.Add("@WebPartContentTemplateId", Data.SqlDbType.Int).Value = WebPart.WebPartContentTemplateId
            Parameters.Add("@WebPartContentHeaderId", Data.SqlDbType.Int).Value = WebPart.WebPartContentHeaderId
            Parameters.Add("@WebMenuDesignId", Data.SqlDbType.Int).Value = WebPart.WebMenuDesignId
            Parameters.Add("@SecondaryWebPartDesignId", Data.SqlDbType.Int).Value = WebPart.SecondaryWebPartDesignId
            Parameters.Add("@SecondaryWebPartContentHeaderId", Data.SqlDbType.Int).Value = WebPart.SecondaryWebPartContentHeaderId
            Parameters.Add("@SecondaryWebPartContentTemplateId", Data.SqlDbType.Int).Value = WebPart.SecondaryWebPartContentTemplateId
            ' Margins are sent unchecked. A negative value reaches the procedure as it is, and any
            ' limits would have to be enforced on the server.
            Parameters.Add("@MarginTop", Data.SqlDbType.Int).Value = WebPart.MarginTop
            Parameters.Add("@MarginRight", Data.SqlDbType.Int).Value = WebPart.MarginRight
            Parameters.Add("@MarginBottom", Data.SqlDbType.Int).Value = WebPart.MarginBottom
            Parameters.Add("@MarginLeft", Data.SqlDbType.Int).Value = WebPart.MarginLeft
            ' ReturnValue direction reads the procedure's RETURN value, not an OUTPUT parameter or
            ' a result set. The name @ReturnId is only the key used to find the parameter again at
            ' the end of Save. The value is available only after execution has finished.
            Parameters.Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            ' CommandType is set after the parameters here. The order has no effect, since both
            ' are read only when the command runs.
            Command.CommandType = Data.CommandType.StoredProcedure

            ' As in Delete, Open sits before Try, so a failed open skips the Finally. Since no
            ' connection was opened, there is nothing to close.
            Connection.Open()
            Try
                ' The ReturnValue parameter is filled when ExecuteNonQuery completes.
                Command.ExecuteNonQuery()
            Finally
                ' Closing before @ReturnId is read does not lose it. The parameter value is held
                ' on the command object and stays readable after the connection closes.
                Connection.Close()
            End Try

            ' This is read after ExecuteNonQuery. If the procedure raises an error, the exception
            ' leaves the method before this line, and WebPart.WebPartId keeps its old value.
            WebPart.WebPartId = CType(Command.Parameters("@ReturnId").Value, Integer)
            ' Dispose follows the Close done in Finally and runs only on the success path, since
            ' an exception from ExecuteNonQuery leaves Save before this line.
            Connection.Dispose()

            ' After this point the returned value and the object's WebPartId are the same number,
            ' so a caller may use either.
            Return WebPart.WebPartId
        End Function
#End Region

        ''' <summary>
        ''' Sends only the id and the Properties XML. Every other field on webPart is ignored by
        ''' this call. The Xml parameter type has the same well-formed rule as in Save.
        ''' </summary>
        Public Overrides Sub SavePublishedWebPartProperties(ByVal webPart As Model.Web.WebPart)
            ' This method uses neither Save's parameters nor its audit logic. No Created,
            ' LastEdited or LastPublished value is sent with the XML.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_SavePublishedWebPartProperties", connection)

            ' An id of 0 is sent as is. There is no insert branch here as there is in Save, so a
            ' part that has not been saved yet has no id of its own to send.
            command.Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = webPart.WebPartId
            ' The whole Properties XML goes each time, whether or not it differs from what is
            ' stored.
            command.Parameters.Add("@Properties", Data.SqlDbType.Xml).Value = webPart.Properties

            command.CommandType = Data.CommandType.StoredProcedure

            connection.Open()
            Try
                ' The affected-row count is discarded, so an id without a row is not reported by
                ' this method.
                command.ExecuteNonQuery()
            Finally
                ' Finally closes the connection even when the server rejects the XML, and that
                ' error then reaches the caller.
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' All positions go to the server in one call as a single string. Its layout is whatever
        ''' WebPart_SaveWebPartsPosition expects, and nothing here checks it before sending.
        ''' </summary>
        Public Overrides Sub SaveWebPartsPosition(ByVal webPartsData As String)
            ' One connection and one command carry every part's position. The method itself has no
            ' loop over parts.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_SaveWebPartsPosition", connection)

            ' NVarChar with no size set takes its size from the string. The length of webPartsData
            ' grows with the number of parts it lists, and no limit is enforced here.
            command.Parameters.Add("@WebPartsData", Data.SqlDbType.NVarChar).Value = webPartsData

            command.CommandType = Data.CommandType.StoredProcedure

            connection.Open()
            Try
                ' A single ExecuteNonQuery applies the whole string, so every position in it is
                ' handled inside one call to WebPart_SaveWebPartsPosition.
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Only the id is sent. How the layer order of the other parts changes is decided inside
        ''' WebPart_BringToFront.
        ''' </summary>
        Public Overrides Sub BringToFront(ByVal webPartId As Integer)
            ' BringToFront and SendToBack have the same shape and differ only in the procedure
            ' name. A change to how either handles its connection belongs in both.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_BringToFront", connection)
            command.Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = webPartId
            command.CommandType = Data.CommandType.StoredProcedure
            connection.Open()
            Try
                ' Nothing is read back. A caller that needs the new layer order has to load the
                ' parts again, for instance through LoadByWebSiteId.
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Only the id is sent. How the layer order of the other parts changes is decided inside
        ''' WebPart_SendToBack.
        ''' </summary>
        Public Overrides Sub SendToBack(ByVal webPartId As Integer)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_SendToBack", connection)

            command.Parameters.Add("@WebPartId", Data.SqlDbType.Int).Value = webPartId
            command.CommandType = Data.CommandType.StoredProcedure
            connection.Open()
            ' As in BringToFront, the result count is discarded, and the new order becomes visible
            ' only after the parts are loaded again.
            Try
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' The source and target pages are identified by WebSiteId values. The user id comes from
        ''' the argument, not from DatabaseProvider.UserId as in Save, so the caller chooses which
        ''' user is passed to the procedure.
        ''' </summary>
        Public Overrides Sub CopyWebPartsFromPageToPage(ByVal fromWebSiteId As Integer, ByVal toWebSiteId As Integer, userId As Integer)
            ' The copy itself happens on the server in one procedure call. This method does not
            ' load or build any parts in memory.
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_CopyWebPartsFromPageToPage", connection)

            ' The source and target ids are sent as given. A call with the same value for both is
            ' passed through unchanged, and how that case is handled is left to the procedure.
            command.Parameters.Add("@FromWebSiteId", Data.SqlDbType.Int).Value = fromWebSiteId
            command.Parameters.Add("@ToWebSiteId", Data.SqlDbType.Int).Value = toWebSiteId
            ' Passing DatabaseProvider.UserId here gives the procedure the same user that Save
            ' would stamp into CreatedBy or LastEditedBy.
            command.Parameters.Add("@UserId", Data.SqlDbType.Int).Value = userId
            command.CommandType = Data.CommandType.StoredProcedure

            connection.Open()
            Try
                ' Nothing is returned about the copied parts, so their new ids can be found only
                ' by loading the target page afterwards.
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

#Region " LoadAll "
        ''' <summary>
        ''' Returns an empty list, never Nothing, when there are no rows. Parts are added in the
        ''' order the procedure returns them.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebPart)
            Dim List As New GartaNiaObjectList(Of Model.Web.WebPart)
            ' dr is declared without New, so it holds Nothing until the wrapper is built. The Is
            ' Nothing test in Finally depends on this.
            Dim dr As WebPartLoadAll
            Try
                ' From here the wrapper owns the reader from WebPartLoadAll_DR. The Close in
                ' Finally is what ends it and, through CloseConnection, the connection.
                dr = New WebPartLoadAll(WebPartLoadAll_DR)
                ' Read moves one row forward each pass. The loop ends once Read returns False,
                ' either after the last row or at once for an empty result, and the list is
                ' returned as built.
                Do While dr.Read
                    ' List loaders build parts with WebPart.Create, while LoadById uses the
                    ' constructor directly.
                    Dim ObjectData As Model.Web.WebPart = Model.Web.WebPart.Create(DatabaseProvider)
                    ' dr is declared as WebPartLoadAll, so this call binds to the overload just
                    ' below. The other overloads copy the same columns but take different
                    ' wrappers.
                    FillProperties(ObjectData, dr)
                    List.Add(ObjectData)
                Loop
            Finally
                ' If an exception is thrown partway through the rows, this still closes the
                ' reader. The partly filled list is then dropped as the exception leaves the
                ' method.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return List
        End Function

        ''' <summary>
        ''' Both LoadAll and LoadByZoneName reach this overload, because both read through a
        ''' WebPartLoadAll wrapper. A change here affects the results of both.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPart, _
         ByVal dr As WebPartLoadAll)
            With ObjectData
                .WebPartId = dr.WebPartId
                .Type = dr.Type
                .WebSiteId = dr.WebSiteId
                .ZoneName = dr.ZoneName
                .Properties = dr.Properties
                .Index = dr.Index
                .ParentWebPartId = dr.ParentWebPartId
                .CanContainWebParts = dr.CanContainWebParts
                .Published = dr.Published
                .IsFixed = dr.IsFixed
                .X = dr.X
                .Y = dr.Y
                .Corner = CType(dr.Corner, Model.Web.WebPart.CornerType)
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastPublished = dr.LastPublished
                .LastPublishedBy = dr.LastPublishedBy
                .WebPartDesignId = dr.WebPartDesignId
                .WebPartContentTemplateId = dr.WebPartContentTemplateId
                .WebPartContentHeaderId = dr.WebPartContentHeaderId
                .WebMenuDesignId = dr.WebMenuDesignId
                .SecondaryWebPartDesignId = dr.SecondaryWebPartDesignId
                .SecondaryWebPartContentHeaderId = dr.SecondaryWebPartContentHeaderId
                .SecondaryWebPartContentTemplateId = dr.SecondaryWebPartContentTemplateId
                .MarginTop = dr.MarginTop
                .MarginRight = dr.MarginRight
                .MarginBottom = dr.MarginBottom
                .MarginLeft = dr.MarginLeft
            End With
        End Sub

        ''' <summary>
        ''' No parameters are added, so WebPart_LoadAll receives no filter from this class. LoadAll
        ''' turns every row it returns into a part.
        ''' </summary>
        Private Function WebPartLoadAll_DR() As SqlDataReader
            Dim Connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Command As New SqlCommand("WebPart_LoadAll", Connection)
            Command.CommandType = Data.CommandType.StoredProcedure
            Connection.Open()
            ' CloseConnection hands the connection's lifetime to the reader, which LoadAll wraps
            ' and closes in its Finally block.
            Return Command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region
#Region " LoadByWebSiteId "
        ''' <summary>
        ''' published is sent to the procedure as a bit. Which rows it selects is decided by
        ''' WebPart_LoadByWebSiteId. With no matching rows, the result is an empty list.
        ''' </summary>
        Public Overrides Function LoadByWebSiteId(
         ByVal webSiteId As Integer, published As Boolean) As GartaNiaObjectList(Of Model.Web.WebPart)
            Dim List As New GartaNiaObjectList(Of Model.Web.WebPart)
            Dim dr As WebPartLoadByWebSiteId
            Try
                ' Both filter values go straight to the helper, and the wrapper takes over the
                ' reader it opens.
                dr = New WebPartLoadByWebSiteId(WebPartLoadByWebSiteId_DR(webSiteId, published))
                Do While dr.Read
                    ' Each row gets its own part from WebPart.Create with the same provider. The
                    ' list therefore holds separate objects, and changing one does not touch the
                    ' others.
                    Dim ObjectData As Model.Web.WebPart = Model.Web.WebPart.Create(DatabaseProvider)
                    ' dr's declared type, WebPartLoadByWebSiteId, binds this call to the overload
                    ' directly below.
                    FillProperties(ObjectData, dr)
                    List.Add(ObjectData)
                Loop
            Finally
                ' Closing in Finally releases the connection even when a row fails to copy, for
                ' example if a column read throws.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return List
        End Function

        ''' <summary>
        ''' Copies the same columns, in the same order, as the LoadById overload. Only the wrapper
        ''' type differs, and that is what lets LoadByWebSiteId pick it.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPart, _
         ByVal dr As WebPartLoadByWebSiteId)
            With ObjectData
                .WebPartId = dr.WebPartId
                .Type = dr.Type
                .WebSiteId = dr.WebSiteId
                .ZoneName = dr.ZoneName
                .Properties = dr.Properties
                .Index = dr.Index
                .ParentWebPartId = dr.ParentWebPartId
                .CanContainWebParts = dr.CanContainWebParts
                .Published = dr.Published
                .IsFixed = dr.IsFixed
                .X = dr.X
                .Y = dr.Y
                .Corner = CType(dr.Corner, Model.Web.WebPart.CornerType)
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastPublished = dr.LastPublished
                .LastPublishedBy = dr.LastPublishedBy
                .WebPartDesignId = dr.WebPartDesignId
                .WebPartContentTemplateId = dr.WebPartContentTemplateId
                .WebPartContentHeaderId = dr.WebPartContentHeaderId
                .WebMenuDesignId = dr.WebMenuDesignId
                .SecondaryWebPartDesignId = dr.SecondaryWebPartDesignId
                .SecondaryWebPartContentHeaderId = dr.SecondaryWebPartContentHeaderId
                .SecondaryWebPartContentTemplateId = dr.SecondaryWebPartContentTemplateId
                .MarginTop = dr.MarginTop
                .MarginRight = dr.MarginRight
                .MarginBottom = dr.MarginBottom
                .MarginLeft = dr.MarginLeft
            End With
        End Sub

        ''' <summary>
        ''' Two filters go to the procedure: the page id and the published flag. As with the other
        ''' load helpers, the open connection leaves with the reader.
        ''' </summary>
        Private Function WebPartLoadByWebSiteId_DR(
         ByVal webSiteId As Integer, published As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_LoadByWebSiteId", connection)
            command.CommandType = Data.CommandType.StoredProcedure
            command.Parameters.Add("@WebSiteId", Data.SqlDbType.Int).Value = webSiteId
            ' SqlDbType.Bit sends True as 1 and False as 0.
            command.Parameters.Add("@Published", Data.SqlDbType.Bit).Value = published
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region
#Region " LoadByZoneName "
        ''' <summary>
        ''' Rows are read through the WebPartLoadAll wrapper, so the WebPartLoadAll overload of
        ''' FillProperties fills them. The result set of WebPart_LoadByZoneName must therefore carry
        ''' every column that WebPartLoadAll looks up by name.
        ''' </summary>
        Public Overrides Function LoadByZoneName(
         ByVal zoneName As String, ByVal webSiteId As Integer, published As Boolean) As GartaNiaObjectList(Of Model.Web.WebPart)
            Dim List As New GartaNiaObjectList(Of Model.Web.WebPart)
            Dim dr As WebPartLoadAll
            Try
                ' The reader comes from WebPart_LoadByZoneName even though the wrapper type is
                ' WebPartLoadAll. Only the column names matter to the wrapper, not the procedure
                ' that produced them.
                dr = New WebPartLoadAll(WebPartLoadByZoneName_DR(zoneName, webSiteId, published))
                Do While dr.Read
                    ' Parts are made with WebPart.Create and the current provider, as in the other
                    ' list loaders.
                    Dim ObjectData As Model.Web.WebPart = Model.Web.WebPart.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    List.Add(ObjectData)
                Loop
            Finally
                ' The wrapper is closed here whether or not every row was read. This in turn
                ' closes the connection opened by WebPartLoadByZoneName_DR.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return List
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPart, _
         ByVal dr As WebPartLoadByZoneName)
            With ObjectData
                .WebPartId = dr.WebPartId
                .Type = dr.Type
                .WebSiteId = dr.WebSiteId
                .ZoneName = dr.ZoneName
                .Properties = dr.Properties
                .Index = dr.Index
                .ParentWebPartId = dr.ParentWebPartId
                .CanContainWebParts = dr.CanContainWebParts
                .Published = dr.Published
                .IsFixed = dr.IsFixed
                .X = dr.X
                .Y = dr.Y
                .Corner = CType(dr.Corner, Model.Web.WebPart.CornerType)
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastPublished = dr.LastPublished
                .LastPublishedBy = dr.LastPublishedBy
                .WebPartDesignId = dr.WebPartDesignId
                .WebPartContentTemplateId = dr.WebPartContentTemplateId
                .WebPartContentHeaderId = dr.WebPartContentHeaderId
                .WebMenuDesignId = dr.WebMenuDesignId
                .SecondaryWebPartDesignId = dr.SecondaryWebPartDesignId
                .SecondaryWebPartContentHeaderId = dr.SecondaryWebPartContentHeaderId
                .SecondaryWebPartContentTemplateId = dr.SecondaryWebPartContentTemplateId
                .MarginTop = dr.MarginTop
                .MarginRight = dr.MarginRight
                .MarginBottom = dr.MarginBottom
                .MarginLeft = dr.MarginLeft
            End With
        End Sub

        ''' <summary>
        ''' Three filters go to the procedure: zone name, page id and published flag. The connection
        ''' leaves open inside the reader, as in the other load helpers.
        ''' </summary>
        Private Function WebPartLoadByZoneName_DR(
         ByVal zoneName As String, ByVal webSiteId As Integer, published As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_LoadByZoneName", connection)
            command.CommandType = Data.CommandType.StoredProcedure
            ' zoneName is NVarChar with no size, so its length sets the parameter size. How it is
            ' matched against stored zone names is up to the procedure.
            command.Parameters.Add("@ZoneName", Data.SqlDbType.NVarChar).Value = zoneName
            command.Parameters.Add("@WebSiteId", Data.SqlDbType.Int).Value = webSiteId
            command.Parameters.Add("@Published", Data.SqlDbType.Bit).Value = published
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region
#Region " LoadByParentId "
        ''' <summary>
        ''' Children of one part are loaded through the same create, fill and add loop as the other
        ''' list loaders.
        ''' </summary>
        Public Overrides Function LoadByParentId(
         ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Web.WebPart)
            Dim List As New GartaNiaObjectList(Of Model.Web.WebPart)
            Dim dr As WebPartLoadByParentId
            Try
                ' parentId goes to the procedure as @ParentId. This method compares it with
                ' nothing, so a parentId of 0 is passed through like any other value.
                dr = New WebPartLoadByParentId(WebPartLoadByParentId_DR(parentId))
                Do While dr.Read
                    Dim ObjectData As Model.Web.WebPart = Model.Web.WebPart.Create(DatabaseProvider)
                    ' Binds to the WebPartLoadByParentId overload through dr's declared type.
                    FillProperties(ObjectData, dr)
                    List.Add(ObjectData)
                Loop
            Finally
                ' Closing the wrapper here releases the connection that WebPartLoadByParentId_DR
                ' opened.
                If Not dr Is Nothing Then dr.Close()
            End Try
            Return List
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPart, ByVal dr As WebPartLoadByParentId)
            With ObjectData
                .WebPartId = dr.WebPartId
                .Type = dr.Type
                .WebSiteId = dr.WebSiteId
                .ZoneName = dr.ZoneName
                .Properties = dr.Properties
                .Index = dr.Index
                .ParentWebPartId = dr.ParentWebPartId
                .CanContainWebParts = dr.CanContainWebParts
                .Published = dr.Published
                .IsFixed = dr.IsFixed
                .X = dr.X
                .Y = dr.Y
                .Corner = CType(dr.Corner, Model.Web.WebPart.CornerType)
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .LastPublished = dr.LastPublished
                .LastPublishedBy = dr.LastPublishedBy
                .WebPartDesignId = dr.WebPartDesignId
                .WebPartContentTemplateId = dr.WebPartContentTemplateId
                .WebPartContentHeaderId = dr.WebPartContentHeaderId
                .WebMenuDesignId = dr.WebMenuDesignId
                .SecondaryWebPartDesignId = dr.SecondaryWebPartDesignId
                .SecondaryWebPartContentHeaderId = dr.SecondaryWebPartContentHeaderId
                .SecondaryWebPartContentTemplateId = dr.SecondaryWebPartContentTemplateId
                .MarginTop = dr.MarginTop
                .MarginRight = dr.MarginRight
                .MarginBottom = dr.MarginBottom
                .MarginLeft = dr.MarginLeft
            End With
        End Sub

        ''' <summary>
        ''' Only the parent id is sent, with none of the published flag that LoadByWebSiteId and
        ''' LoadByZoneName carry. Whether unpublished children come back is decided by the procedure
        ''' alone.
        ''' </summary>
        Private Function WebPartLoadByParentId_DR(ByVal parentId As Integer) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebPart_LoadByParentId", connection)
            command.CommandType = Data.CommandType.StoredProcedure
            command.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
            connection.Open()
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region
#End Region
#Region " StoredProcedureWrapper Classes "
        ''' <summary>
        ''' Reads rows of WebPart_LoadById. The private Integer fields hold column ordinals, not
        ''' values, which is why the text, date and bit columns also have Integer fields. Each
        ''' property reads the current row through its ordinal.
        ''' </summary>
        Private Class WebPartLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader passed in comes straight from a _DR helper and is handed to
            ''' StoredProcedureWrapperBase. This class adds only ordinals and typed properties on
            ''' top of it.
            ''' </summary>
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each ordinal field starts at 0, the Integer default, and gets its real position in
            ''' GetOrdinal. A property read before GetOrdinal has run would use ordinal 0 and read
            ''' the first column of the row.
            ''' </summary>
            Private _WebPartId As Integer
            Private _Type As Integer
            Private _WebSiteId As Integer
            Private _ZoneName As Integer
            Private _Properties As Integer
            Private _Index As Integer
            Private _ParentWebPartId As Integer
            Private _CanContainWebParts As Integer
            Private _Published As Integer
            Private _IsFixed As Integer
            Private _X As Integer
            Private _Y As Integer
            Private _Corner As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _WebPartDesignId As Integer
            Private _WebPartContentTemplateId As Integer
            Private _WebPartContentHeaderId As Integer
            Private _WebMenuDesignId As Integer
            Private _SecondaryWebPartDesignId As Integer
            Private _SecondaryWebPartContentHeaderId As Integer
            Private _SecondaryWebPartContentTemplateId As Integer
            Private _MarginTop As Integer
            Private _MarginRight As Integer
            Private _MarginBottom As Integer
            Private _MarginLeft As Integer

            ''' <summary>
            ''' Ordinals are looked up by column name, so the procedure may return the columns in
            ''' any order. Every name listed here must still be present in the result set, or the
            ''' lookup fails.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal tries a case-sensitive match first and then a
                ' case-insensitive one. It throws IndexOutOfRangeException when neither finds the
                ' name.
                _WebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _ZoneName = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneName")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                ' INDEX is a reserved word in T-SQL, but here it is only a result column name. It
                ' has to come back from the procedure under this name.
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
                _ParentWebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebPartId")
                _CanContainWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("CanContainWebParts")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _IsFixed = GartaNiaDB.SQLDataReader.GetOrdinal("IsFixed")
                _X = GartaNiaDB.SQLDataReader.GetOrdinal("X")
                _Y = GartaNiaDB.SQLDataReader.GetOrdinal("Y")
                _Corner = GartaNiaDB.SQLDataReader.GetOrdinal("Corner")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
                _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
                _WebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentHeaderId")
                _WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
                _SecondaryWebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartDesignId")
                _SecondaryWebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentHeaderId")
                _SecondaryWebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentTemplateId")
                _MarginTop = GartaNiaDB.SQLDataReader.GetOrdinal("MarginTop")
                _MarginRight = GartaNiaDB.SQLDataReader.GetOrdinal("MarginRight")
                _MarginBottom = GartaNiaDB.SQLDataReader.GetOrdinal("MarginBottom")
                _MarginLeft = GartaNiaDB.SQLDataReader.GetOrdinal("MarginLeft")
            End Sub

            Public ReadOnly Property WebPartId() As Integer
                Get
                    ' Each property reads the current row at its stored ordinal, so the same
                    ' property returns a different value after each Read.
                    Return GartaNiaDB.GetInteger(_WebPartId)
                End Get
            End Property

            Public ReadOnly Property Type() As String
                Get
                    ' Type is read as text through GetString and goes back to the server as
                    ' NVarChar in Save.
                    Return GartaNiaDB.GetString(_Type)
                End Get
            End Property

            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property

            Public ReadOnly Property ZoneName() As String
                Get
                    Return GartaNiaDB.GetString(_ZoneName)
                End Get
            End Property

            ''' <summary>
            ''' Properties comes back as a string even though Save sends it as Xml. Callers that
            ''' need XML parse this string themselves.
            ''' </summary>
            Public ReadOnly Property Properties() As String
                Get
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property

            Public ReadOnly Property Index() As Integer
                Get
                    ' Index is read as an Integer, the same type Save sends as @Index.
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

            Public ReadOnly Property ParentWebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentWebPartId)
                End Get
            End Property

            Public ReadOnly Property CanContainWebParts() As Boolean
                Get
                    ' Bit columns come back through GetBoolean as Boolean values, and Save sends
                    ' them as SqlDbType.Bit.
                    Return GartaNiaDB.GetBoolean(_CanContainWebParts)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property IsFixed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsFixed)
                End Get
            End Property

            Public ReadOnly Property X() As Integer
                Get
                    ' X and Y are read as plain Integers, and FillProperties passes them to the
                    ' model's X and Y unchanged.
                    Return GartaNiaDB.GetInteger(_X)
                End Get
            End Property

            Public ReadOnly Property Y() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Y)
                End Get
            End Property

            ''' <summary>
            ''' Corner is returned as a raw Integer. The conversion to CornerType happens in
            ''' FillProperties.
            ''' </summary>
            Public ReadOnly Property Corner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Corner)
                End Get
            End Property

            ''' <summary>
            ''' Created, LastEdited and LastPublished are read as Date values. Save writes Created
            ''' and LastEdited from Date.UtcNow, so new values are in UTC.
            ''' </summary>
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    ' For parts inserted through Save, CreatedBy holds the user id that Save took
                    ' from DatabaseProvider.UserId.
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

            Public ReadOnly Property LastPublished() As Date
                Get
                    ' LastPublished is read like the other dates, but Save does not stamp it. Its
                    ' value comes from whatever else writes that column.
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            Public ReadOnly Property WebPartDesignId() As Integer
                Get
                    ' The design, template, header and menu ids are read through GetInteger like
                    ' the other id columns. Save sends them back as plain Int values.
                    Return GartaNiaDB.GetInteger(_WebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property WebMenuDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebMenuDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property MarginTop() As Integer
                Get
                    ' Margins are read as Integers, and Save sends them back under the same four
                    ' names.
                    Return GartaNiaDB.GetInteger(_MarginTop)
                End Get
            End Property

            Public ReadOnly Property MarginRight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginRight)
                End Get
            End Property

            Public ReadOnly Property MarginBottom() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginBottom)
                End Get
            End Property

            Public ReadOnly Property MarginLeft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginLeft)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Reads rows of WebPart_LoadAll and, in LoadByZoneName, of WebPart_LoadByZoneName. It has
        ''' the same columns and ordinal rules as WebPartLoadById, so both procedures must return
        ''' all of these names.
        ''' </summary>
        Private Class WebPartLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Wraps a reader from either WebPartLoadAll_DR or WebPartLoadByZoneName_DR, each
            ''' passed in straight from its helper.
            ''' </summary>
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These ordinal fields mirror those in WebPartLoadById. Each starts at 0 and gets its
            ''' real value in GetOrdinal.
            ''' </summary>
            Private _WebPartId As Integer
            Private _Type As Integer
            Private _WebSiteId As Integer
            Private _ZoneName As Integer
            Private _Properties As Integer
            Private _Index As Integer
            Private _ParentWebPartId As Integer
            Private _CanContainWebParts As Integer
            Private _Published As Integer
            Private _IsFixed As Integer
            Private _X As Integer
            Private _Y As Integer
            Private _Corner As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _WebPartDesignId As Integer
            Private _WebPartContentTemplateId As Integer
            Private _WebPartContentHeaderId As Integer
            Private _WebMenuDesignId As Integer
            Private _SecondaryWebPartDesignId As Integer
            Private _SecondaryWebPartContentHeaderId As Integer
            Private _SecondaryWebPartContentTemplateId As Integer
            Private _MarginTop As Integer
            Private _MarginRight As Integer
            Private _MarginBottom As Integer
            Private _MarginLeft As Integer

            ''' <summary>
            ''' Column lookup is by name, as in WebPartLoadById. Any change here also affects
            ''' LoadByZoneName.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' If a column is dropped from just one of the two procedures, this lookup throws
                ' for that loader alone, while the other keeps working.
                _WebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _ZoneName = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneName")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
                _ParentWebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebPartId")
                _CanContainWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("CanContainWebParts")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _IsFixed = GartaNiaDB.SQLDataReader.GetOrdinal("IsFixed")
                _X = GartaNiaDB.SQLDataReader.GetOrdinal("X")
                _Y = GartaNiaDB.SQLDataReader.GetOrdinal("Y")
                _Corner = GartaNiaDB.SQLDataReader.GetOrdinal("Corner")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
                _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
                _WebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentHeaderId")
                _WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
                _SecondaryWebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartDesignId")
                _SecondaryWebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentHeaderId")
                _SecondaryWebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentTemplateId")
                _MarginTop = GartaNiaDB.SQLDataReader.GetOrdinal("MarginTop")
                _MarginRight = GartaNiaDB.SQLDataReader.GetOrdinal("MarginRight")
                _MarginBottom = GartaNiaDB.SQLDataReader.GetOrdinal("MarginBottom")
                _MarginLeft = GartaNiaDB.SQLDataReader.GetOrdinal("MarginLeft")
            End Sub

            Public ReadOnly Property WebPartId() As Integer
                Get
                    ' Reads the current row at the ordinal stored by GetOrdinal, so its value
                    ' moves with each Read in LoadAll and LoadByZoneName.
                    Return GartaNiaDB.GetInteger(_WebPartId)
                End Get
            End Property

            Public ReadOnly Property Type() As String
                Get
                    Return GartaNiaDB.GetString(_Type)
                End Get
            End Property

            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property

            Public ReadOnly Property ZoneName() As String
                Get
                    Return GartaNiaDB.GetString(_ZoneName)
                End Get
            End Property

            Public ReadOnly Property Properties() As String
                Get
                    ' Properties is read as text, as in WebPartLoadById, even though Save sends it
                    ' as Xml.
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property

            Public ReadOnly Property Index() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

            Public ReadOnly Property ParentWebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentWebPartId)
                End Get
            End Property

            Public ReadOnly Property CanContainWebParts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CanContainWebParts)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property IsFixed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsFixed)
                End Get
            End Property

            Public ReadOnly Property X() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_X)
                End Get
            End Property

            Public ReadOnly Property Y() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Y)
                End Get
            End Property

            Public ReadOnly Property Corner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Corner)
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

            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            Public ReadOnly Property WebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property WebMenuDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebMenuDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property MarginTop() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginTop)
                End Get
            End Property

            Public ReadOnly Property MarginRight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginRight)
                End Get
            End Property

            Public ReadOnly Property MarginBottom() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginBottom)
                End Get
            End Property

            Public ReadOnly Property MarginLeft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginLeft)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Reads rows of WebPart_LoadByWebSiteId. It has the same columns and ordinal rules as
        ''' WebPartLoadById.
        ''' </summary>
        Private Class WebPartLoadByWebSiteId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader here comes only from WebPartLoadByWebSiteId_DR, through LoadByWebSiteId.
            ''' </summary>
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Ordinal fields work as in WebPartLoadById: each is 0 until GetOrdinal sets it.
            ''' </summary>
            Private _WebPartId As Integer
            Private _Type As Integer
            Private _WebSiteId As Integer
            Private _ZoneName As Integer
            Private _Properties As Integer
            Private _Index As Integer
            Private _ParentWebPartId As Integer
            Private _CanContainWebParts As Integer
            Private _Published As Integer
            Private _IsFixed As Integer
            Private _X As Integer
            Private _Y As Integer
            Private _Corner As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _WebPartDesignId As Integer
            Private _WebPartContentTemplateId As Integer
            Private _WebPartContentHeaderId As Integer
            Private _WebMenuDesignId As Integer
            Private _SecondaryWebPartDesignId As Integer
            Private _SecondaryWebPartContentHeaderId As Integer
            Private _SecondaryWebPartContentTemplateId As Integer
            Private _MarginTop As Integer
            Private _MarginRight As Integer
            Private _MarginBottom As Integer
            Private _MarginLeft As Integer

            Protected Overrides Sub GetOrdinal()
                ' Every name listed must appear in the result set of WebPart_LoadByWebSiteId.
                _WebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _ZoneName = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneName")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
                _ParentWebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebPartId")
                _CanContainWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("CanContainWebParts")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _IsFixed = GartaNiaDB.SQLDataReader.GetOrdinal("IsFixed")
                _X = GartaNiaDB.SQLDataReader.GetOrdinal("X")
                _Y = GartaNiaDB.SQLDataReader.GetOrdinal("Y")
                _Corner = GartaNiaDB.SQLDataReader.GetOrdinal("Corner")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
                _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
                _WebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentHeaderId")
                _WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
                _SecondaryWebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartDesignId")
                _SecondaryWebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentHeaderId")
                _SecondaryWebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentTemplateId")
                _MarginTop = GartaNiaDB.SQLDataReader.GetOrdinal("MarginTop")
                _MarginRight = GartaNiaDB.SQLDataReader.GetOrdinal("MarginRight")
                _MarginBottom = GartaNiaDB.SQLDataReader.GetOrdinal("MarginBottom")
                _MarginLeft = GartaNiaDB.SQLDataReader.GetOrdinal("MarginLeft")
            End Sub

            Public ReadOnly Property WebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartId)
                End Get
            End Property

            Public ReadOnly Property Type() As String
                Get
                    Return GartaNiaDB.GetString(_Type)
                End Get
            End Property

            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property

            Public ReadOnly Property ZoneName() As String
                Get
                    Return GartaNiaDB.GetString(_ZoneName)
                End Get
            End Property

            Public ReadOnly Property Properties() As String
                Get
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property

            Public ReadOnly Property Index() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

            Public ReadOnly Property ParentWebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentWebPartId)
                End Get
            End Property

            Public ReadOnly Property CanContainWebParts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CanContainWebParts)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    ' Published is read from the row, so each loaded part carries its own flag
                    ' alongside the @Published filter the load was asked for.
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property IsFixed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsFixed)
                End Get
            End Property

            Public ReadOnly Property X() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_X)
                End Get
            End Property

            Public ReadOnly Property Y() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Y)
                End Get
            End Property

            Public ReadOnly Property Corner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Corner)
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

            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            Public ReadOnly Property WebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property WebMenuDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebMenuDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property MarginTop() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginTop)
                End Get
            End Property

            Public ReadOnly Property MarginRight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginRight)
                End Get
            End Property

            Public ReadOnly Property MarginBottom() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginBottom)
                End Get
            End Property

            Public ReadOnly Property MarginLeft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginLeft)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' A wrapper with the same columns and ordinal rules as WebPartLoadById. LoadByZoneName in
        ''' this class reads through WebPartLoadAll instead, so changes here do not affect that
        ''' method.
        ''' </summary>
        Private Class WebPartLoadByZoneName
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _WebPartId As Integer
            Private _Type As Integer
            Private _WebSiteId As Integer
            Private _ZoneName As Integer
            Private _Properties As Integer
            Private _Index As Integer
            Private _ParentWebPartId As Integer
            Private _CanContainWebParts As Integer
            Private _Published As Integer
            Private _IsFixed As Integer
            Private _X As Integer
            Private _Y As Integer
            Private _Corner As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _WebPartDesignId As Integer
            Private _WebPartContentTemplateId As Integer
            Private _WebPartContentHeaderId As Integer
            Private _WebMenuDesignId As Integer
            Private _SecondaryWebPartDesignId As Integer
            Private _SecondaryWebPartContentHeaderId As Integer
            Private _SecondaryWebPartContentTemplateId As Integer
            Private _MarginTop As Integer
            Private _MarginRight As Integer
            Private _MarginBottom As Integer
            Private _MarginLeft As Integer

            Protected Overrides Sub GetOrdinal()
                _WebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _ZoneName = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneName")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
                _ParentWebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebPartId")
                _CanContainWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("CanContainWebParts")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _IsFixed = GartaNiaDB.SQLDataReader.GetOrdinal("IsFixed")
                _X = GartaNiaDB.SQLDataReader.GetOrdinal("X")
                _Y = GartaNiaDB.SQLDataReader.GetOrdinal("Y")
                _Corner = GartaNiaDB.SQLDataReader.GetOrdinal("Corner")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
                _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
                _WebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentHeaderId")
                _WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
                _SecondaryWebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartDesignId")
                _SecondaryWebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentHeaderId")
                _SecondaryWebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentTemplateId")
                _MarginTop = GartaNiaDB.SQLDataReader.GetOrdinal("MarginTop")
                _MarginRight = GartaNiaDB.SQLDataReader.GetOrdinal("MarginRight")
                _MarginBottom = GartaNiaDB.SQLDataReader.GetOrdinal("MarginBottom")
                _MarginLeft = GartaNiaDB.SQLDataReader.GetOrdinal("MarginLeft")
            End Sub

            Public ReadOnly Property WebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartId)
                End Get
            End Property

            Public ReadOnly Property Type() As String
                Get
                    Return GartaNiaDB.GetString(_Type)
                End Get
            End Property

            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property

            Public ReadOnly Property ZoneName() As String
                Get
                    Return GartaNiaDB.GetString(_ZoneName)
                End Get
            End Property

            Public ReadOnly Property Properties() As String
                Get
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property

            Public ReadOnly Property Index() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

            Public ReadOnly Property ParentWebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentWebPartId)
                End Get
            End Property

            Public ReadOnly Property CanContainWebParts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CanContainWebParts)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property IsFixed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsFixed)
                End Get
            End Property

            Public ReadOnly Property X() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_X)
                End Get
            End Property

            Public ReadOnly Property Y() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Y)
                End Get
            End Property

            Public ReadOnly Property Corner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Corner)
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

            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            Public ReadOnly Property WebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property WebMenuDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebMenuDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property MarginTop() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginTop)
                End Get
            End Property

            Public ReadOnly Property MarginRight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginRight)
                End Get
            End Property

            Public ReadOnly Property MarginBottom() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginBottom)
                End Get
            End Property

            Public ReadOnly Property MarginLeft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginLeft)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Reads rows of WebPart_LoadByParentId. It has the same columns and ordinal rules as
        ''' WebPartLoadById.
        ''' </summary>
        Private Class WebPartLoadByParentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader here comes only from WebPartLoadByParentId_DR, through LoadByParentId.
            ''' </summary>
            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Ordinal fields work as in the other wrappers: each is 0 until GetOrdinal assigns it.
            ''' </summary>
            Private _WebPartId As Integer
            Private _Type As Integer
            Private _WebSiteId As Integer
            Private _ZoneName As Integer
            Private _Properties As Integer
            Private _Index As Integer
            Private _ParentWebPartId As Integer
            Private _CanContainWebParts As Integer
            Private _Published As Integer
            Private _IsFixed As Integer
            Private _X As Integer
            Private _Y As Integer
            Private _Corner As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _WebPartDesignId As Integer
            Private _WebPartContentTemplateId As Integer
            Private _WebPartContentHeaderId As Integer
            Private _WebMenuDesignId As Integer
            Private _SecondaryWebPartDesignId As Integer
            Private _SecondaryWebPartContentHeaderId As Integer
            Private _SecondaryWebPartContentTemplateId As Integer
            Private _MarginTop As Integer
            Private _MarginRight As Integer
            Private _MarginBottom As Integer
            Private _MarginLeft As Integer

            Protected Overrides Sub GetOrdinal()
                ' Every name listed must appear in the result set of WebPart_LoadByParentId, under
                ' exactly these names.
                _WebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _ZoneName = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneName")
                _Properties = GartaNiaDB.SQLDataReader.GetOrdinal("Properties")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
                _ParentWebPartId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentWebPartId")
                _CanContainWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("CanContainWebParts")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _IsFixed = GartaNiaDB.SQLDataReader.GetOrdinal("IsFixed")
                _X = GartaNiaDB.SQLDataReader.GetOrdinal("X")
                _Y = GartaNiaDB.SQLDataReader.GetOrdinal("Y")
                _Corner = GartaNiaDB.SQLDataReader.GetOrdinal("Corner")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _WebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartDesignId")
                _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
                _WebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentHeaderId")
                _WebMenuDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebMenuDesignId")
                _SecondaryWebPartDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartDesignId")
                _SecondaryWebPartContentHeaderId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentHeaderId")
                _SecondaryWebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("SecondaryWebPartContentTemplateId")
                _MarginTop = GartaNiaDB.SQLDataReader.GetOrdinal("MarginTop")
                _MarginRight = GartaNiaDB.SQLDataReader.GetOrdinal("MarginRight")
                _MarginBottom = GartaNiaDB.SQLDataReader.GetOrdinal("MarginBottom")
                _MarginLeft = GartaNiaDB.SQLDataReader.GetOrdinal("MarginLeft")
            End Sub

            Public ReadOnly Property WebPartId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartId)
                End Get
            End Property

            Public ReadOnly Property Type() As String
                Get
                    Return GartaNiaDB.GetString(_Type)
                End Get
            End Property

            Public ReadOnly Property WebSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property

            Public ReadOnly Property ZoneName() As String
                Get
                    Return GartaNiaDB.GetString(_ZoneName)
                End Get
            End Property

            Public ReadOnly Property Properties() As String
                Get
                    Return GartaNiaDB.GetString(_Properties)
                End Get
            End Property

            Public ReadOnly Property Index() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

            Public ReadOnly Property ParentWebPartId() As Integer
                Get
                    ' ParentWebPartId is read for each row, so callers can compare it with the
                    ' parentId they passed to LoadByParentId.
                    Return GartaNiaDB.GetInteger(_ParentWebPartId)
                End Get
            End Property

            Public ReadOnly Property CanContainWebParts() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CanContainWebParts)
                End Get
            End Property

            Public ReadOnly Property Published() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Published)
                End Get
            End Property

            Public ReadOnly Property IsFixed() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsFixed)
                End Get
            End Property

            Public ReadOnly Property X() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_X)
                End Get
            End Property

            Public ReadOnly Property Y() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Y)
                End Get
            End Property

            Public ReadOnly Property Corner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Corner)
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

            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property

            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property

            Public ReadOnly Property WebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property WebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property WebMenuDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebMenuDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartDesignId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentHeaderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentHeaderId)
                End Get
            End Property

            Public ReadOnly Property SecondaryWebPartContentTemplateId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SecondaryWebPartContentTemplateId)
                End Get
            End Property

            Public ReadOnly Property MarginTop() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginTop)
                End Get
            End Property

            Public ReadOnly Property MarginRight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginRight)
                End Get
            End Property

            Public ReadOnly Property MarginBottom() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginBottom)
                End Get
            End Property

            Public ReadOnly Property MarginLeft() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MarginLeft)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
