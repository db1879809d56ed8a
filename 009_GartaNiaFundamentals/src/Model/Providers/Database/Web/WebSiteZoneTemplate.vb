' Loads, lists, saves, deletes and name-checks web site zone templates by running SQL Server
' stored procedures over connections built from the database provider's connection string. Reads
' start in a private _DR function that opens a connection and returns a data reader bound to it. A
' nested wrapper class caches the column positions and exposes typed values from that reader, and
' an overloaded FillProperties copies those values into a model object. The callers close the
' wrapper in a Finally block. Save, Delete and CheckName each open a connection, run one procedure
' and close the connection, and Save and CheckName then read the procedure's return value.
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
Public Class WebSiteZoneTemplate
    Inherits Providers.Web.WebSiteZoneTemplate

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base class's Provider to the Provider type this constructor takes, so that
    ''' ConnectionString and UserId can be reached. CType throws InvalidCastException if the
    ''' instance holds a provider of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, and uses only the first row when it yields
    ''' several. The model is built with New here, while LoadAll uses the Create factory.
    ''' </summary>
    Public Overrides Function LoadById(WebSiteZoneTemplateId As Integer) As Fundamentals.Model.Web.WebSiteZoneTemplate
        'Initialisation
        Dim objectData As Fundamentals.Model.Web.WebSiteZoneTemplate = Nothing
        Dim dr As WebSiteZoneTemplateLoadById = Nothing
        ' If the _DR call throws, dr stays Nothing and the Finally block skips Close.
        Try
            dr = New WebSiteZoneTemplateLoadById(WebSiteZoneTemplateLoadById_DR(WebSiteZoneTemplateId))

            If dr.Read() Then
                objectData = New Fundamentals.Model.Web.WebSiteZoneTemplate(DatabaseProvider)
                'Populate the Properties of the Object
                Call FillProperties(objectData, dr)
            End If

        Finally
            ' The reader was opened with CloseConnection, so its connection stays open until this
            ' Close, which runs on success and on exception alike.
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try

        Return objectData
    End Function

    ''' <summary>
    ''' Copies each column of the current row onto the model, so it may only be called after Read
    ''' has returned True. The LoadAll wrapper is a separate type and has its own overload, which
    ''' overload resolution picks by the type of dr.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebSiteZoneTemplate, ByVal dr As WebSiteZoneTemplateLoadById)
        ObjectData.WebSiteZoneTemplateId = dr.WebSiteZoneTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Definition = dr.Definition
        ObjectData.InUse = dr.InUse
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Wraps the reader returned by WebSiteZoneTemplateLoadById_DR. The underscore fields hold
    ''' column ordinals, not values, and each property reads its column from the current row through
    ''' the GartaNiaDB helpers.
    ''' </summary>
    Private Class WebSiteZoneTemplateLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Looks up each column's position by name so that the properties can read by cached index.
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure's result lacks
        ''' one of these column names.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebSiteZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteZoneTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Definition = GartaNiaDB.SQLDataReader.GetOrdinal("Definition")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub

        Dim _WebSiteZoneTemplateId As Integer
        Public ReadOnly Property WebSiteZoneTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteZoneTemplateId)
            End Get
        End Property

        Dim _Name As Integer
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Dim _Definition As Integer
        Public ReadOnly Property Definition() As String
            Get
                Return GartaNiaDB.GetString(_Definition)
            End Get
        End Property

        Dim _InUse As Integer
        Public ReadOnly Property InUse() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

        Dim _Created As Integer
        Public ReadOnly Property Created() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Dim _CreatedBy As Integer
        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Dim _LastEdited As Integer
        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Dim _LastEditedBy As Integer
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Opens the connection and returns the open reader without closing anything.
    ''' CommandBehavior.CloseConnection makes closing the reader also close the connection, so the
    ''' caller owns both.
    ''' </summary>
    Private Function WebSiteZoneTemplateLoadById_DR(WebSiteZoneTemplateId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebSiteZoneTemplate_LoadById", myConnection)
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        myCommand.Parameters.Add("@WebSiteZoneTemplateId", System.Data.SqlDbType.Int).Value = WebSiteZoneTemplateId

        myConnection.Open()
        Return myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Open sits inside the Try, so the Finally block also runs when opening fails;
    ''' SqlConnection.Close on a connection that never opened does nothing.
    ''' </summary>
    Public Overrides Sub Delete(webSiteZoneTemplateId As Integer)
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebSiteZoneTemplate_Delete", myConnection)
        myCommand.Parameters.Add("@WebSiteZoneTemplateId", System.Data.SqlDbType.Int).Value = webSiteZoneTemplateId
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        Try
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the template's fields to WebSiteZoneTemplate_Save. An id of 0 is treated as a new
    ''' template. The id the procedure returns is written onto the passed object and also returned.
    ''' </summary>
    Public Overrides Function Save(WebSiteZoneTemplate As Fundamentals.Model.Web.WebSiteZoneTemplate) As Integer
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebSiteZoneTemplate_Save", myConnection)

        'Mark the Command as a SPROC
        With myCommand.Parameters
            .Add("@WebSiteZoneTemplateId", System.Data.SqlDbType.Int).Value = WebSiteZoneTemplate.WebSiteZoneTemplateId
            ' @Name is declared as NVarChar with size 50, the same as in CheckName.
            .Add("@Name", System.Data.SqlDbType.NVarChar, 50).Value = WebSiteZoneTemplate.Name
            .Add("@Definition", System.Data.SqlDbType.Xml).Value = WebSiteZoneTemplate.Definition
            ' The audit fields depend on whether the id is 0. With id 0 and a current UserId of 7,
            ' Created is the UTC time now and CreatedBy is 7, while LastEdited and LastEditedBy
            ' come from the object through the OrDBNull helpers. With id 12, Created and CreatedBy
            ' are sent back as the object holds them, LastEdited is the UTC time now and
            ' LastEditedBy is 7.
            .Add("@Created", System.Data.SqlDbType.DateTime).Value = If(WebSiteZoneTemplate.WebSiteZoneTemplateId = 0, System.DateTime.UtcNow, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteZoneTemplate.Created))
            .Add("@CreatedBy", System.Data.SqlDbType.Int).Value = If(WebSiteZoneTemplate.WebSiteZoneTemplateId = 0, DatabaseProvider.UserId, WebSiteZoneTemplate.CreatedBy)
            .Add("@LastEdited", System.Data.SqlDbType.DateTime).Value = If(WebSiteZoneTemplate.WebSiteZoneTemplateId = 0, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebSiteZoneTemplate.LastEdited), System.DateTime.UtcNow)
            .Add("@LastEditedBy", System.Data.SqlDbType.Int).Value = If(WebSiteZoneTemplate.WebSiteZoneTemplateId = 0, Fundamentals.Functions.Integer.GetIntegerOrDBNull(WebSiteZoneTemplate.LastEditedBy), DatabaseProvider.UserId)
            ' ReturnValue direction captures the integer the procedure RETURNs. It can still be
            ' read after ExecuteNonQuery even though the connection has been closed by then.
            .Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
        End With
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        'Execute the Command
        Try
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try

        ' The model's id is overwritten in place, so a template that was new carries its database
        ' id after Save.
        WebSiteZoneTemplate.WebSiteZoneTemplateId = CType(myCommand.Parameters("@ReturnId").Value, Integer)
        myConnection.Dispose()
        Return WebSiteZoneTemplate.WebSiteZoneTemplateId

    End Function


    ''' <summary>
    ''' Sends the template id and name to WebSiteZoneTemplate_CheckName and turns the procedure's
    ''' integer return value into a Boolean. A return of 0 becomes False, and any other value, for
    ''' example 1, becomes True.
    ''' </summary>
    Public Overrides Function CheckName(webSiteZoneTemplateId As Integer, name As String) As Boolean
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebSiteZoneTemplate_CheckName", myConnection)

        'Mark the Command as a SPROC
        With myCommand.Parameters
            .Add("@WebSiteZoneTemplateId", System.Data.SqlDbType.Int).Value = webSiteZoneTemplateId
            .Add("@Name", System.Data.SqlDbType.NVarChar, 50).Value = name
            .Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
        End With
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        'Execute the Command
        Try
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try

        Dim retValue As Boolean = CType(myCommand.Parameters("@ReturnId").Value, Boolean)
        myConnection.Dispose()
        Return retValue

    End Function

#Region "LoadAll"
    ''' <summary>
    ''' Reads every row of WebSiteZoneTemplate_LoadAll into a new list, so a result with no rows
    ''' gives an empty list rather than Nothing. Each object is made by the model's Create factory.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.WebSiteZoneTemplate)
        'Initialisation
        Dim objectDataList As GartaNiaObjectList(Of Fundamentals.Model.Web.WebSiteZoneTemplate) = New GartaNiaObjectList(Of Fundamentals.Model.Web.WebSiteZoneTemplate)
        Dim dr As WebSiteZoneTemplateLoadAll = Nothing

        Try
            dr = New WebSiteZoneTemplateLoadAll(WebSiteZoneTemplateLoadAll_DR())

            Do While dr.Read()
                'Create Instance of Populate and Add Object
                Dim objectData As Fundamentals.Model.Web.WebSiteZoneTemplate = Fundamentals.Model.Web.WebSiteZoneTemplate.Create(DatabaseProvider)
                'Populate the Properties of the Object
                Call FillProperties(objectData, dr)
                'Add the Object to the Collection
                objectDataList.Add(objectData)
            Loop

        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try

        Return objectDataList
    End Function

    ''' <summary>
    ''' Same mapping as the LoadById overload, chosen for the LoadAll wrapper type. A column added
    ''' to the model must be added to both overloads.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebSiteZoneTemplate, ByVal dr As WebSiteZoneTemplateLoadAll)
        ObjectData.WebSiteZoneTemplateId = dr.WebSiteZoneTemplateId
        ObjectData.Name = dr.Name
        ObjectData.Definition = dr.Definition
        ObjectData.InUse = dr.InUse
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Works like WebSiteZoneTemplateLoadById_DR but takes no parameters. The caller must close the
    ''' returned reader to release the connection.
    ''' </summary>
    Private Function WebSiteZoneTemplateLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebSiteZoneTemplate_LoadAll", myConnection)
        'Mark the Command as a SPROC
        myCommand.CommandType = System.Data.CommandType.StoredProcedure
        'Execute the Command
        myConnection.Open()
        Return myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Reader wrapper for the LoadAll result. It repeats the columns and ordinal caching of the
    ''' LoadById wrapper, so the two must be kept in step.
    ''' </summary>
    Private Class WebSiteZoneTemplateLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _WebSiteZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteZoneTemplateId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Definition = GartaNiaDB.SQLDataReader.GetOrdinal("Definition")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub

        Dim _WebSiteZoneTemplateId As Integer
        Public ReadOnly Property WebSiteZoneTemplateId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteZoneTemplateId)
            End Get
        End Property

        Dim _Name As Integer
        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Dim _Definition As Integer
        Public ReadOnly Property Definition() As String
            Get
                Return GartaNiaDB.GetString(_Definition)
            End Get
        End Property

        Dim _InUse As Integer
        Public ReadOnly Property InUse() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

        Dim _Created As Integer
        Public ReadOnly Property Created() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        Dim _CreatedBy As Integer
        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        Dim _LastEdited As Integer
        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Dim _LastEditedBy As Integer
        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
    End Class

#End Region

End Class
End Namespace
