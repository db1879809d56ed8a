' Stores web part content templates in SQL Server through stored procedures and maps rows to and
' from Model.Web.WebPartContentTemplate objects. Delete, Save and CheckName each open a
' connection, run one procedure and close the connection in a Finally block; any result comes back
' through the procedure's return value. Each read goes through three steps. A private _DR helper
' opens a connection and returns a SqlDataReader opened with CommandBehavior.CloseConnection. A
' nested wrapper class looks up column ordinals and exposes typed columns of the current row. An
' overload of FillProperties then copies those columns onto a model object. Each load method
' closes its wrapper in a Finally block, and because of CloseConnection the helper's connection
' lives until that reader is closed.
Namespace Model.Providers.Database.Web
''' <summary>
''' SQL-backed implementation of the web part content template provider. Every member gets its
''' connection string and current user id from DatabaseProvider.
''' </summary>
Public Class WebPartContentTemplate
    Inherits Providers.Web.WebPartContentTemplate

    ''' <summary>
    ''' Passes the provider to the base class; DatabaseProvider later reads it back through the
    ''' inherited Provider property.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider property to the database Provider type so that
    ''' ConnectionString and UserId can be reached. CType throws InvalidCastException if the stored
    ''' provider is of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Deletes one template by id through WebPartContentTemplate_Delete. The procedure decides what
    ''' happens to an id that does not exist; this method only passes on SqlClient exceptions.
    ''' </summary>
    Public Overrides Sub Delete(ByVal WebPartContentTemplateId As Integer)
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_Delete", SQLConnection)
        SQLCommand.Parameters.Add("@WebPartContentTemplateId", System.Data.SqlDbType.Int).Value = WebPartContentTemplateId
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure

        ' Open sits outside the Try, so a failed open throws before there is a connection to
        ' close. Once the connection is open, Finally closes it even if the procedure raises an
        ' error.
        SQLConnection.Open()
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            SQLConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates a template in one procedure call, writes the resulting id back into the
    ''' passed object, and returns it. An id of 0 marks a new record. A new object with id 0 sends
    ''' Created as the current UTC time and CreatedBy as the provider's UserId, while its own
    ''' LastEdited and LastEditedBy go through the OrDBNull helpers. An existing object with id 7
    ''' keeps its Created and CreatedBy but sends LastEdited as the current UTC time and
    ''' LastEditedBy as UserId.
    ''' </summary>
    Public Overrides Function Save(ByVal WebPartContentTemplate As Model.Web.WebPartContentTemplate) As Integer
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_Save", SQLConnection)
        With SQLCommand.Parameters
            .Add("@WebPartContentTemplateId", System.Data.SqlDbType.Int).Value = WebPartContentTemplate.WebPartContentTemplateId
            ' The NVarChar parameters here have no explicit size, so SqlClient infers each size
            ' from the value it is given.
            .Add("@Name", System.Data.SqlDbType.NVarChar).Value = WebPartContentTemplate.Name
            .Add("@Type", System.Data.SqlDbType.Int).Value = WebPartContentTemplate.Type
            .Add("@Template", System.Data.SqlDbType.NVarChar).Value = WebPartContentTemplate.Template
            .Add("@EvenRowTemplate", System.Data.SqlDbType.NVarChar).Value = WebPartContentTemplate.EvenRowTemplate
            ' CObj boxes the UTC time so that both branches of If share an Object result type with
            ' the helper's return. All timestamps this method generates are UTC.
            .Add("@Created", System.Data.SqlDbType.DateTime).Value = If(WebPartContentTemplate.WebPartContentTemplateId = 0, CObj(System.DateTime.UtcNow), Functions.DateTime.GetSqlDateOrDBNull(WebPartContentTemplate.Created))
            ' For a new record, CreatedBy is always the provider's current UserId, whatever the
            ' object carries.
            .Add("@CreatedBy", System.Data.SqlDbType.Int).Value = If(WebPartContentTemplate.WebPartContentTemplateId = 0, DatabaseProvider.UserId, WebPartContentTemplate.CreatedBy)
            ' Mirrors the Created rule. On update the edit stamp is regenerated as UTC now and the
            ' object's LastEdited is ignored; on insert the object's own value goes through the
            ' helper.
            .Add("@LastEdited", System.Data.SqlDbType.DateTime).Value = If(WebPartContentTemplate.WebPartContentTemplateId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebPartContentTemplate.LastEdited), CObj(System.DateTime.UtcNow))
            ' Same pattern for the editor: on update LastEditedBy becomes the provider's UserId,
            ' boxed with CObj so both branches match the helper's Object type.
            .Add("@LastEditedBy", System.Data.SqlDbType.Int).Value = If(WebPartContentTemplate.WebPartContentTemplateId = 0, Functions.Integer.GetIntegerOrDBNull(WebPartContentTemplate.LastEditedBy), CObj(DatabaseProvider.UserId))
            ' A ReturnValue parameter captures the procedure's RETURN statement, which is how the
            ' saved id comes back. Any rows the procedure selects are not read.
            .Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
        End With
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure

        SQLConnection.Open()
        ' ExecuteNonQuery completes the command, so the return parameter is filled before the
        ' connection is closed in Finally.
        Try
            SQLCommand.ExecuteNonQuery()
        Finally
            SQLConnection.Close()
        End Try

        'Return the parameter value
        WebPartContentTemplate.WebPartContentTemplateId = CInt(SQLCommand.Parameters("@ReturnId").Value)
        SQLConnection.Dispose()
        ' The id always comes from the procedure, on update too. If the procedure returns 0 for an
        ' existing object, its id becomes 0, and a later Save would take the new-record branch.
        Return WebPartContentTemplate.WebPartContentTemplateId
    End Function

    ''' <summary>
    ''' Returns the first row matching both name and type, or Nothing when the procedure returns no
    ''' rows; any further rows are ignored. InUse is never set here, because the by-name wrapper and
    ''' its FillProperties overload have no InUse column.
    ''' </summary>
    Public Overrides Function LoadByName(ByVal name As String, type As Model.Web.WebPartContentTemplateType) As Model.Web.WebPartContentTemplate
        Dim Output As Model.Web.WebPartContentTemplate = Nothing
        ' Declared outside the Try and set to Nothing so the Finally block can tell whether the
        ' wrapper was ever created.
        Dim WebPartContentTemplateLoadByName As WebPartContentTemplateLoadByName = Nothing

        Try
            ' If the helper throws, for example when the connection cannot open, the wrapper stays
            ' Nothing and Finally skips Close.
            WebPartContentTemplateLoadByName = New WebPartContentTemplateLoadByName(WebPartContentTemplateLoadByName_DR(name, type))
            If WebPartContentTemplateLoadByName.Read Then
                ' Built with New and the provider; the list loaders use the Create factory
                ' instead. Both attach the same DatabaseProvider.
                Output = New Model.Web.WebPartContentTemplate(Me.DatabaseProvider)
                ' Overload resolution picks the FillProperties that takes
                ' WebPartContentTemplateLoadByName, based on the wrapper's declared type.
                FillProperties(Output, WebPartContentTemplateLoadByName)
            End If
        Finally
            ' Closing the wrapper is the only cleanup here. The connection opened in the _DR
            ' helper is tied to the reader through CloseConnection.
            If Not WebPartContentTemplateLoadByName Is Nothing Then WebPartContentTemplateLoadByName.Close()
        End Try
        Return Output
    End Function

    Public Overrides Function LoadById(ByVal WebPartContentTemplateId As Integer, checkInUse As Boolean) As Model.Web.WebPartContentTemplate
        Dim Output As Model.Web.WebPartContentTemplate = Nothing
        Dim WebPartContentTemplateLoadById As WebPartContentTemplateLoadById = Nothing

        Try
            WebPartContentTemplateLoadById = New WebPartContentTemplateLoadById(WebPartContentTemplateLoadById_DR(WebPartContentTemplateId, checkInUse))
            ' An unknown id yields Nothing, so callers must check the result before using it.
            If WebPartContentTemplateLoadById.Read Then
                Output = New Model.Web.WebPartContentTemplate(Me.DatabaseProvider)
                FillProperties(Output, WebPartContentTemplateLoadById)
            End If
        Finally
            If Not WebPartContentTemplateLoadById Is Nothing Then WebPartContentTemplateLoadById.Close()
        End Try
        Return Output
    End Function

    ''' <summary>
    ''' Returns every row as a new object, in reader order. With no rows the list is empty, not
    ''' Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)
        Dim Output As New GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)
        Dim WebPartContentTemplateLoadAll As WebPartContentTemplateLoadAll = Nothing

        Try
            WebPartContentTemplateLoadAll = New WebPartContentTemplateLoadAll(WebPartContentTemplateLoadAll_DR)
            While WebPartContentTemplateLoadAll.Read
                ' Each row gets its own object, so the list never shares an instance between rows.
                Dim NewObject As Model.Web.WebPartContentTemplate = Model.Web.WebPartContentTemplate.Create(Me.DatabaseProvider)
                FillProperties(NewObject, WebPartContentTemplateLoadAll)
                Output.Add(NewObject)
            End While
        Finally
            If Not WebPartContentTemplateLoadAll Is Nothing Then WebPartContentTemplateLoadAll.Close()
        End Try
        Return Output
    End Function

    Public Overrides Function LoadByType(ByVal WebPartContentTemplateType As Integer) As GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)
        Dim Output As New GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)
        Dim WebPartContentTemplateLoadByType As WebPartContentTemplateLoadByType = Nothing

        Try
            WebPartContentTemplateLoadByType = New WebPartContentTemplateLoadByType(WebPartContentTemplateLoadByType_DR(WebPartContentTemplateType))
            While WebPartContentTemplateLoadByType.Read
                Dim NewObject As Model.Web.WebPartContentTemplate = Model.Web.WebPartContentTemplate.Create(Me.DatabaseProvider)
                FillProperties(NewObject, WebPartContentTemplateLoadByType)
                Output.Add(NewObject)
            End While
        Finally
            If Not WebPartContentTemplateLoadByType Is Nothing Then WebPartContentTemplateLoadByType.Close()
        End Try
        Return Output
    End Function

#Region "Fill"

    ''' <summary>
    ''' Copies the current row of the by-id wrapper, including InUse, onto the model. CType turns
    ''' the integer Type into the enum without a range check, so an unknown code is stored as an
    ''' undefined enum value.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPartContentTemplate, ByVal dr As WebPartContentTemplateLoadById)
        ObjectData.WebPartContentTemplateId = dr.WebPartContentTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Type = CType(dr.Type, Model.Web.WebPartContentTemplateType)
        ObjectData.Template = dr.Template
        ObjectData.EvenRowTemplate = dr.EvenRowTemplate
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.InUse = dr.InUse
    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader over WebPartContentTemplate_LoadById without closing
    ''' anything. CommandBehavior.CloseConnection makes closing the reader close the connection, so
    ''' the caller must close the reader.
    ''' </summary>
    Private Function WebPartContentTemplateLoadById_DR(ByVal WebPartContentTemplateId As Integer, checkInUse As Boolean) As Microsoft.Data.SqlClient.SqlDataReader
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_LoadById", SQLConnection)
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure
        SQLCommand.Parameters.Add("@WebPartContentTemplateId", System.Data.SqlDbType.Int).Value = WebPartContentTemplateId
        SQLCommand.Parameters.Add("@CheckInUse", System.Data.SqlDbType.Bit).Value = checkInUse

        SQLConnection.Open()
        ' If ExecuteReader throws, the connection opened just above is not handed to any reader.
        Return SQLCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same mapping as the by-id overload except InUse, which this wrapper does not expose. The
    ''' target keeps whatever InUse value the new object started with.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPartContentTemplate, ByVal dr As WebPartContentTemplateLoadByName)
        ObjectData.WebPartContentTemplateId = dr.WebPartContentTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Type = CType(dr.Type, Model.Web.WebPartContentTemplateType)
        ObjectData.Template = dr.Template
        ObjectData.EvenRowTemplate = dr.EvenRowTemplate
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Same open-and-return pattern as the by-id helper, with name and type as the filters.
    ''' </summary>
    Private Function WebPartContentTemplateLoadByName_DR(ByVal name As String, type As Model.Web.WebPartContentTemplateType) As Microsoft.Data.SqlClient.SqlDataReader
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_LoadByName", SQLConnection)
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure
        SQLCommand.Parameters.Add("@Name", System.Data.SqlDbType.NVarChar).Value = name
        SQLCommand.Parameters.Add("@Type", System.Data.SqlDbType.Int).Value = type

        SQLConnection.Open()
        Return SQLCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Maps a LoadAll row, including InUse. There is one overload per wrapper type because each
    ''' wrapper declares its own column properties.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPartContentTemplate, ByVal dr As WebPartContentTemplateLoadAll)
        ObjectData.WebPartContentTemplateId = dr.WebPartContentTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Type = CType(dr.Type, Model.Web.WebPartContentTemplateType)
        ObjectData.Template = dr.Template
        ObjectData.EvenRowTemplate = dr.EvenRowTemplate
        ObjectData.InUse = dr.InUse
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Reader over the whole WebPartContentTemplate_LoadAll result; the command takes no parameters
    ''' and follows the same close-through-the-reader rule.
    ''' </summary>
    Private Function WebPartContentTemplateLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_LoadAll", SQLConnection)
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure

        SQLConnection.Open()
        Return SQLCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' LoadByType mapping; it sets the same ten properties as the LoadAll overload.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebPartContentTemplate, ByVal dr As WebPartContentTemplateLoadByType)
        ObjectData.WebPartContentTemplateId = dr.WebPartContentTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Type = CType(dr.Type, Model.Web.WebPartContentTemplateType)
        ObjectData.Template = dr.Template
        ObjectData.EvenRowTemplate = dr.EvenRowTemplate
        ObjectData.InUse = dr.InUse
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    Private Function WebPartContentTemplateLoadByType_DR(ByVal WebPartContentTemplateType As Integer) As Microsoft.Data.SqlClient.SqlDataReader
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_LoadByType", SQLConnection)
        SQLCommand.CommandType = System.Data.CommandType.StoredProcedure
        SQLCommand.Parameters.Add("@Type", System.Data.SqlDbType.Int).Value = WebPartContentTemplateType

        SQLConnection.Open()
        Return SQLCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

#End Region

    ''' <summary>
    ''' Runs WebPartContentTemplate_CheckName with an id and a name and returns the procedure's
    ''' return value as a Boolean. What True means is decided by the procedure.
    ''' </summary>
    Public Overrides Function CheckName(webPartContentTemplateId As Integer, name As String) As Boolean
        Dim SQLConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim SQLCommand As New Microsoft.Data.SqlClient.SqlCommand("WebPartContentTemplate_CheckName", SQLConnection)
        ' Unlike Delete and Save, Open is inside this Try. Close on a connection that never opened
        ' does not throw, so Finally still runs cleanly.
        Try
            SQLCommand.Parameters.Add("@WebPartContentTemplateId", SqlDbType.Int).Value = webPartContentTemplateId
            ' With an explicit size of 200, SqlClient sends at most 200 characters of the name, so
            ' the procedure only sees that prefix of a longer one.
            SQLCommand.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
            ' The procedure's RETURN value arrives through this Bit-typed parameter; CBool below
            ' gives False for 0 and True for any other value.
            SQLCommand.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            SQLCommand.CommandType = CommandType.StoredProcedure

            SQLConnection.Open()
            SQLCommand.ExecuteNonQuery()

            ' A Return inside Try still runs Finally, so the connection closes after the value has
            ' been read.
            Return CBool(SQLCommand.Parameters("@ReturnResult").Value)
        Finally
            SQLConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Typed view over a LoadById reader. The fields hold column ordinals, not values; GetOrdinal
    ''' fills them by name, and each property then reads its column by index from the current row.
    ''' </summary>
    Private Class WebPartContentTemplateLoadById
        Inherits Provider.StoredProcedureWrapperBase
        ''' <summary>
        ''' Each field holds the zero-based index of the column with the matching name.
        ''' </summary>
        Private _WebPartContentTemplateId As Integer
        Private _Name As Integer
        Private _Type As Integer
        Private _Template As Integer
        Private _EvenRowTemplate As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Private _InUse As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up every column by name, so the procedure may return its columns in any order.
        ''' Every column named here must exist, or SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Template = GartaNiaDB.SQLDataReader.GetOrdinal("Template")
            _EvenRowTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("EvenRowTemplate")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
        End Sub

        ''' <summary>
        ''' Properties read the row the reader is on now, so they are valid only after Read has
        ''' returned True and before the next Read.
        ''' </summary>
        Public ReadOnly Property WebPartContentTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public ReadOnly Property Template() As String
            Get
                Return GartaNiaDB.GetString(_Template)
            End Get
        End Property

        Public ReadOnly Property EvenRowTemplate() As String
            Get
                Return GartaNiaDB.GetString(_EvenRowTemplate)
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
        ''' Of the four wrappers, only LoadByName lacks this column.
        ''' </summary>
        Public ReadOnly Property InUse() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as the by-id wrapper minus InUse, so the by-name procedure's result does not need
    ''' that column.
    ''' </summary>
    Private Class WebPartContentTemplateLoadByName
        Inherits Provider.StoredProcedureWrapperBase
        Private _WebPartContentTemplateId As Integer
        Private _Name As Integer
        Private _Type As Integer
        Private _Template As Integer
        Private _EvenRowTemplate As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up nine columns; any extra columns in the result are ignored.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Template = GartaNiaDB.SQLDataReader.GetOrdinal("Template")
            _EvenRowTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("EvenRowTemplate")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub

        Public ReadOnly Property WebPartContentTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public ReadOnly Property Template() As String
            Get
                Return GartaNiaDB.GetString(_Template)
            End Get
        End Property

        Public ReadOnly Property EvenRowTemplate() As String
            Get
                Return GartaNiaDB.GetString(_EvenRowTemplate)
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

    ''' <summary>
    ''' Wrapper for the LoadAll result, with the same ten columns as the by-id wrapper. The order of
    ''' lookups here does not have to match the column order in the row.
    ''' </summary>
    Private Class WebPartContentTemplateLoadAll
        Inherits Provider.StoredProcedureWrapperBase
        Private _WebPartContentTemplateId As Integer
        Private _Name As Integer
        Private _Type As Integer
        Private _Template As Integer
        Private _EvenRowTemplate As Integer
        Private _InUse As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' A missing InUse column in the LoadAll result makes this lookup throw, just as a missing
        ''' Name would.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Template = GartaNiaDB.SQLDataReader.GetOrdinal("Template")
            _EvenRowTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("EvenRowTemplate")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub

        Public ReadOnly Property WebPartContentTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public ReadOnly Property Template() As String
            Get
                Return GartaNiaDB.GetString(_Template)
            End Get
        End Property

        Public ReadOnly Property EvenRowTemplate() As String
            Get
                Return GartaNiaDB.GetString(_EvenRowTemplate)
            End Get
        End Property

        ''' <summary>
        ''' Read through the same GetBoolean helper as the by-id wrapper, and copied onto the model
        ''' by FillProperties.
        ''' </summary>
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
    End Class

    ''' <summary>
    ''' Wrapper for the LoadByType result; its columns match the LoadAll wrapper one for one.
    ''' </summary>
    Private Class WebPartContentTemplateLoadByType
        Inherits Provider.StoredProcedureWrapperBase
        Private _WebPartContentTemplateId As Integer
        Private _Name As Integer
        Private _Type As Integer
        Private _Template As Integer
        Private _EvenRowTemplate As Integer
        Private _InUse As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Same ten lookups as LoadAll, so both procedures must return the same set of column
        ''' names.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebPartContentTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartContentTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _Template = GartaNiaDB.SQLDataReader.GetOrdinal("Template")
            _EvenRowTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("EvenRowTemplate")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub

        Public ReadOnly Property WebPartContentTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebPartContentTemplateId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property Type() As Integer
            Get
                Return GartaNiaDB.GetInteger(_Type)
            End Get
        End Property

        Public ReadOnly Property Template() As String
            Get
                Return GartaNiaDB.GetString(_Template)
            End Get
        End Property

        Public ReadOnly Property EvenRowTemplate() As String
            Get
                Return GartaNiaDB.GetString(_EvenRowTemplate)
            End Get
        End Property

        ''' <summary>
        ''' Unlike by-name loads, objects filled from this wrapper always receive an InUse value
        ''' from the row.
        ''' </summary>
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

        ''' <summary>
        ''' Whatever GetInteger returns for this column is copied onto the model's LastEditedBy
        ''' without further checks, and a later Save on that object replaces it with the provider's
        ''' UserId.
        ''' </summary>
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
    End Class

End Class
End Namespace
