' Reads and writes web site theme font family records in SQL Server through stored procedures,
' implementing the storage operations the inherited provider class declares. Each public method
' builds its own SqlConnection from the database provider's connection string and runs exactly one
' stored procedure. The three load paths share one pattern: a private _DR helper opens the
' connection and returns a SqlDataReader created with CommandBehavior.CloseConnection, a nested
' wrapper class exposes that reader's columns as typed properties, and a FillProperties overload
' copies them into a model object. Save and CheckName read the procedure's integer return value
' after execution, and Save fills the audit columns differently depending on whether the record id
' is 0.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' Every operation reaches the database through DatabaseProvider, so the provider handed to the
    ''' constructor must be the database provider type or the first call fails on the cast.
    ''' </summary>
    Public Class WebSiteThemeFontFamily : Inherits Model.Providers.Web.WebSiteThemeFontFamily

#Region "Constructors"
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Properties"

        ''' <summary>
        ''' Narrows the base Provider to the database provider to reach ConnectionString and UserId;
        ''' CType throws InvalidCastException when the stored provider is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                Return CType(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get

        End Property
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Runs WebSiteThemeFontFamily_CheckName with the record id and a name and turns the
        ''' procedure's integer return code into the Boolean result; no result set is read.
        ''' </summary>
        Public Overrides Function CheckName(Id As Integer, name As String) As Boolean
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_CheckName", DB)

            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            cmd.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name

            ' A ReturnValue parameter receives the integer from the procedure's RETURN statement,
            ' which is only available once ExecuteNonQuery has finished.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure

            ' Close sits in Finally so the connection goes back to the pool even when opening or
            ' executing throws; the exception itself still propagates to the caller.
            Try
                DB.Open()
                cmd.ExecuteNonQuery()
            Finally
                DB.Close()
            End Try

            ' The return parameter keeps its value after the connection is closed, so reading it
            ' here is valid; VB converts the integer so that 0 gives False and any nonzero value,
            ' such as 1 or -1, gives True.
            CheckName = CType(cmd.Parameters("@ReturnId").Value, Boolean)

            DB.Dispose()

        End Function

#Region "LoadById"
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, because the function's return variable
        ''' is only assigned inside the If; callers must check for Nothing before using the result.
        ''' </summary>
        Public Overrides Function LoadById(webSiteThemeFontFamilyId As Integer) As Model.Web.WebSiteThemeFontFamily
            ' Stays Nothing if the _DR helper throws before the wrapper is built, which is why the
            ' Finally block tests it before closing.
            Dim dr As WebSiteThemeFontFamilyLoadById

            Try
                dr = New WebSiteThemeFontFamilyLoadById(WebSiteThemeFontFamilyLoadById_DR(webSiteThemeFontFamilyId))
                ' Only the first row is read; any further rows the procedure returns are ignored.
                If dr.Read() Then
                    LoadById = New Model.Web.WebSiteThemeFontFamily(DatabaseProvider)
                    FillProperties(LoadById, dr)
                End If
            Finally
                ' The reader was opened with CommandBehavior.CloseConnection, so closing it is
                ' also what releases the connection opened in WebSiteThemeFontFamilyLoadById_DR.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return LoadById
        End Function

        ''' <summary>
        ''' Copies all nine columns of the by-id result, including the guid and InUse, onto the
        ''' model; the overload is chosen by the wrapper type of dr.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily, dr As WebSiteThemeFontFamilyLoadById)
            With ObjectData
                .WebSiteThemeFontFamilyId = dr.WebSiteThemeFontFamilyId
                .FontFamily = dr.FontFamily
                .Name = dr.Name
                .WebSiteThemeFontFamilyGuid = dr.WebSiteThemeFontFamilyGuid
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .InUse = dr.InUse
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection it never closes itself; ownership passes to the returned reader, and
        ''' the caller must close that reader to free the connection.
        ''' </summary>
        Private Function WebSiteThemeFontFamilyLoadById_DR(webSiteThemeFontFamilyId As Integer) As SqlDataReader
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_LoadById", DB)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@WebSiteThemeFontFamilyId", SqlDbType.Int).Value = webSiteThemeFontFamilyId

            DB.Open()
            ' CloseConnection ties the connection's lifetime to the reader, so no Using block is
            ' needed here, but a reader left open keeps the connection busy.
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region 'LoadById

#Region "LoadByGuid"
        ''' <summary>
        ''' Same flow as LoadById but keyed by the record guid: the first matching row fills a new
        ''' model, and Nothing comes back when no row matches.
        ''' </summary>
        Public Overrides Function LoadByGuid(webSiteThemeFontFamilyGuid As Guid) As Model.Web.WebSiteThemeFontFamily
            Dim dr As WebSiteThemeFontFamilyLoadByGuid

            Try
                dr = New WebSiteThemeFontFamilyLoadByGuid(WebSiteThemeFontFamilyLoadByGuid_DR(webSiteThemeFontFamilyGuid))
                If dr.Read() Then
                    LoadByGuid = New Model.Web.WebSiteThemeFontFamily(DatabaseProvider)
                    FillProperties(LoadByGuid, dr)
                End If
            Finally
                ' Closing the wrapped reader closes the connection opened by
                ' WebSiteThemeFontFamilyLoadByGuid_DR, through CommandBehavior.CloseConnection.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return LoadByGuid
        End Function

        ''' <summary>
        ''' Maps the by-guid result onto the model with the same nine fields as the by-id overload,
        ''' so both single-record loads produce fully populated objects.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily, dr As WebSiteThemeFontFamilyLoadByGuid)
            With ObjectData
                .WebSiteThemeFontFamilyId = dr.WebSiteThemeFontFamilyId
                .FontFamily = dr.FontFamily
                .Name = dr.Name
                .WebSiteThemeFontFamilyGuid = dr.WebSiteThemeFontFamilyGuid
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
                .InUse = dr.InUse
            End With
        End Sub

        ''' <summary>
        ''' The guid is sent as UniqueIdentifier; as with the by-id helper, the returned reader owns
        ''' the open connection.
        ''' </summary>
        Private Function WebSiteThemeFontFamilyLoadByGuid_DR(webSiteThemeFontFamilyGuid As Guid) As SqlDataReader
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_LoadByGuid", DB)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@WebSiteThemeFontFamilyGuid", SqlDbType.UniqueIdentifier).Value = webSiteThemeFontFamilyGuid

            DB.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region 'LoadByGuid

#Region "Delete"
        ''' <summary>
        ''' Runs WebSiteThemeFontFamily_Delete for one id and reports nothing back: no row count or
        ''' return value is read, so a missing id is not signalled to the caller.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeFontFamilyId As Integer)
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_Delete", DB)

            cmd.Parameters.Add("@webSiteThemeFontFamilyId", SqlDbType.Int).Value = webSiteThemeFontFamilyId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                DB.Open()
                cmd.ExecuteNonQuery()
            Finally
                ' Close and Dispose both sit in Finally here, so the connection is released on
                ' success and on failure.
                DB.Close()
                DB.Dispose()
            End Try

        End Sub
#End Region 'Delete

#Region "Save"
        ''' <summary>
        ''' Inserts or updates one record and returns its id; an id of 0 marks a new record, and the
        ''' audit parameters below switch on that same test.
        ''' </summary>
        Public Overrides Function Save(WebSiteThemeFontFamily As Model.Web.WebSiteThemeFontFamily) As Integer
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_Save", DB)

            With cmd.Parameters
                .Add("@WebSiteThemeFontFamilyId", SqlDbType.Int).Value = WebSiteThemeFontFamily.WebSiteThemeFontFamilyId
                .Add("@Name", SqlDbType.NVarChar, 255).Value = WebSiteThemeFontFamily.Name
                .Add("@FontFamily", SqlDbType.NVarChar, 200).Value = WebSiteThemeFontFamily.FontFamily
                .Add("@WebSiteThemeFontFamilyGuid", SqlDbType.UniqueIdentifier).Value = WebSiteThemeFontFamily.WebSiteThemeFontFamilyGuid
                ' New record (id 0): Created is stamped with the current UTC time; existing
                ' record: the object's stored Created value is passed through GetSqlDateOrDBNull,
                ' so the original creation time is kept.
                .Add("@Created", SqlDbType.DateTime).Value = If(WebSiteThemeFontFamily.WebSiteThemeFontFamilyId = 0, CObj(DateTime.UtcNow), GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemeFontFamily.Created))
                ' For a new record the creator is the provider's current UserId; for an existing
                ' one the object's CreatedBy is resent unchanged.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(WebSiteThemeFontFamily.WebSiteThemeFontFamilyId = 0, DatabaseProvider.UserId, WebSiteThemeFontFamily.CreatedBy)
                ' The roles swap for LastEdited: a new record passes the object's own value
                ' through GetSqlDateOrDBNull, while an update stamps the current UTC time.
                .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebSiteThemeFontFamily.WebSiteThemeFontFamilyId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemeFontFamily.LastEdited), CObj(DateTime.UtcNow))
                ' Likewise an update records the provider's UserId as last editor, and a new
                ' record passes the object's LastEditedBy through GetIntegerOrDBNull.
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebSiteThemeFontFamily.WebSiteThemeFontFamilyId = 0, GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebSiteThemeFontFamily.LastEditedBy), CObj(DatabaseProvider.UserId))
                ' Receives the record id from the procedure's RETURN statement; Save relies on the
                ' procedure returning the id for both inserts and updates.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            cmd.CommandType = CommandType.StoredProcedure

            Try
                DB.Open()
                cmd.ExecuteNonQuery()
            Finally
                DB.Close()
            End Try

            ' Writes the returned id back into the model, so after saving a new object its id
            ' changes from 0 to, say, 42, and a second Save of the same object takes the update
            ' branch.
            WebSiteThemeFontFamily.WebSiteThemeFontFamilyId = CType(cmd.Parameters("@ReturnId").Value, Integer)
            DB.Dispose()

            Return WebSiteThemeFontFamily.WebSiteThemeFontFamilyId

        End Function
#End Region 'Save

#Region "LoadAll"
        ''' <summary>
        ''' Returns every row of WebSiteThemeFontFamily_LoadAll as a list; an empty result set gives
        ''' an empty list, never Nothing, unlike the single-record loads.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemeFontFamily)
            Dim WebSiteThemeFontFamilys As GartaNiaObjectList(Of Model.Web.WebSiteThemeFontFamily) = New GartaNiaObjectList(Of Model.Web.WebSiteThemeFontFamily)
            Dim dr As WebSiteThemeFontFamilyLoadAll

            Try
                dr = New WebSiteThemeFontFamilyLoadAll(WebSiteThemeFontFamilyLoadAll_DR())

                ' Each Read advances one row and the wrapper's properties then read that row, so
                ' every model must be filled before the next Read.
                While dr.Read()
                    ' List items are built through the model's Create factory, whereas the
                    ' single-record loads call the constructor directly.
                    Dim WebSiteThemeFontFamily As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily = GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily.Create(DatabaseProvider)
                    FillProperties(WebSiteThemeFontFamily, dr)
                    WebSiteThemeFontFamilys.Add(WebSiteThemeFontFamily)
                End While

            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return WebSiteThemeFontFamilys
        End Function

        ''' <summary>
        ''' The LoadAll result set has no guid column, so items loaded here keep whatever guid the
        ''' model starts with.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeFontFamily, dr As WebSiteThemeFontFamilyLoadAll)
            With ObjectData
                .WebSiteThemeFontFamilyId = dr.WebSiteThemeFontFamilyId
                .Name = dr.Name
                .FontFamily = dr.FontFamily
                .InUse = dr.InUse
                .Created = dr.Created
                .CreatedBy = dr.CreatedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy = dr.LastEditedBy
            End With
        End Sub

        ''' <summary>
        ''' Takes no parameters; like the other helpers it leaves the open connection owned by the
        ''' returned reader.
        ''' </summary>
        Private Function WebSiteThemeFontFamilyLoadAll_DR() As SqlDataReader
            Dim DB As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("WebSiteThemeFontFamily_LoadAll", DB)
            cmd.CommandType = CommandType.StoredProcedure

            DB.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region 'LoadAll


#End Region

#Region "DataReaders"

        ''' <summary>
        ''' Wraps the by-id reader: GetOrdinal caches each column's position, and each property
        ''' reads the current row through the GartaNiaDB helper using that cached position.
        ''' </summary>
        Private Class WebSiteThemeFontFamilyLoadById : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves columns by name, so the order of columns in the procedure's result set does
            ''' not matter, but each name listed here must be present in it.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeFontFamilyId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeFontFamilyId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _FontFamily = GartaNiaDB.SQLDataReader.GetOrdinal("FontFamily")
                _WebSiteThemeFontFamilyGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeFontFamilyGuid")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            End Sub

            ''' <summary>
            ''' These fields hold column ordinals, not data; they are Integer for every column,
            ''' whatever that column's own type.
            ''' </summary>
            Private _WebSiteThemeFontFamilyId As Integer
            Private _Name As Integer
            Private _FontFamily As Integer
            Private _WebSiteThemeFontFamilyGuid As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _InUse As Integer

            ''' <summary>
            ''' Every read goes to the reader's current row, so the value changes after each Read
            ''' and is only meaningful after a successful Read.
            ''' </summary>
            Public ReadOnly Property WebSiteThemeFontFamilyId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeFontFamilyId)
                End Get

            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get

            End Property

            Public ReadOnly Property FontFamily() As String
                Get
                    Return GartaNiaDB.GetString(_FontFamily)
                End Get

            End Property

            Public ReadOnly Property WebSiteThemeFontFamilyGuid() As Guid
                Get
                    Return GartaNiaDB.GetGuid(_WebSiteThemeFontFamilyGuid)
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

            ''' <summary>
            ''' InUse is read as a Boolean; it appears in all three result sets, but Save never
            ''' sends it.
            ''' </summary>
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get

            End Property
        End Class 'WebSiteThemeFontFamilyLoadById

        ''' <summary>
        ''' Same column set and mapping as the by-id wrapper, kept as a separate type so each load
        ''' path has its own FillProperties overload.
        ''' </summary>
        Private Class WebSiteThemeFontFamilyLoadByGuid : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeFontFamilyId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeFontFamilyId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _FontFamily = GartaNiaDB.SQLDataReader.GetOrdinal("FontFamily")
                _WebSiteThemeFontFamilyGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeFontFamilyGuid")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            End Sub

            Private _WebSiteThemeFontFamilyId As Integer
            Private _Name As Integer
            Private _FontFamily As Integer
            Private _WebSiteThemeFontFamilyGuid As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _InUse As Integer

            Public ReadOnly Property WebSiteThemeFontFamilyId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeFontFamilyId)
                End Get

            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get

            End Property

            Public ReadOnly Property FontFamily() As String
                Get
                    Return GartaNiaDB.GetString(_FontFamily)
                End Get

            End Property

            Public ReadOnly Property WebSiteThemeFontFamilyGuid() As Guid
                Get
                    Return GartaNiaDB.GetGuid(_WebSiteThemeFontFamilyGuid)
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
        End Class 'WebSiteThemeFontFamilyLoadByGuid

        ''' <summary>
        ''' Wraps the LoadAll reader, which exposes eight columns; the guid is absent.
        ''' </summary>
        Private Class WebSiteThemeFontFamilyLoadAll : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Maps only the columns the LoadAll procedure returns; asking for the guid here would
            ''' fail because that column is not in its result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeFontFamilyId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeFontFamilyId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _FontFamily = GartaNiaDB.SQLDataReader.GetOrdinal("FontFamily")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Private _WebSiteThemeFontFamilyId As Integer
            Private _Name As Integer
            Private _FontFamily As Integer
            Private _InUse As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            ''' <summary>
            ''' Read again for each row as LoadAll's loop advances the reader, so one wrapper
            ''' instance serves the whole result set.
            ''' </summary>
            Public ReadOnly Property WebSiteThemeFontFamilyId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeFontFamilyId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property FontFamily() As String
                Get
                    Return GartaNiaDB.GetString(_FontFamily)
                End Get
            End Property

            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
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

        End Class 'WebSiteThemeFontFamilyLoadAll

#End Region 'DataReaders


    End Class
End Namespace
