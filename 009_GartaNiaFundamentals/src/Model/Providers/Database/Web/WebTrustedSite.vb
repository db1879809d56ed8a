' Saves, checks, deletes and reads trusted-site URLs through SQL Server stored procedures,
' converting parameters and result columns to and from Fundamentals.Model.Web.WebTrustedSite
' objects. CheckUrl, Delete and Save each open a connection inside a Using block. Save stamps the
' audit fields according to whether the id is 0, which it treats as a new record. LoadById and
' LoadAll get a CloseConnection reader from a private _DR helper, wrap it in a nested class that
' maps column names to positions, and copy the rows through FillProperties overloads, closing the
' wrapper in Finally.
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database.Web
Public Class WebTrustedSite
    Inherits Providers.Web.WebTrustedSite
    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to the database provider for its connection string and UserId; if
    ''' the object was built with another Provider type, every call here throws
    ''' InvalidCastException.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
        Get
            Return CType(Me.Provider, Database.Provider)
        End Get
    End Property


    ''' <summary>
    ''' Passes an id and a URL to WebTrustedSite_CheckUrl and turns the procedure's integer return
    ''' value into the result. A return value of 0 gives False, and any other value, such as 1,
    ''' gives True.
    ''' </summary>
    Public Overrides Function CheckUrl(ByVal Id As Integer, ByVal url As String) As Boolean
        Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebTrustedSite_CheckUrl", connection)
            command.Parameters.Add("@WebTrustedSiteId", SqlDbType.Int).Value = Id
            command.Parameters.Add("@url", SqlDbType.NVarChar, 200).Value = url
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
            ' Assigning to the function name sets the result without leaving the function. The
            ' value can be read after Close because return-value parameters are filled when
            ' ExecuteNonQuery finishes.
            CheckUrl = CBool(command.Parameters("@ReturnId").Value)
            connection.Dispose()
        End Using

    End Function
    ''' <summary>
    ''' The Using block disposes the connection even if Open or ExecuteNonQuery throws.
    ''' </summary>
    Public Overrides Sub Delete(ByVal WebTrustedSiteId As Integer)

        Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebTrustedSite_Delete", connection)
            command.Parameters.Add("@WebTrustedSiteId", SqlDbType.Int).Value = WebTrustedSiteId
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
        End Using

    End Sub
    ''' <summary>
    ''' An id of 0 means a new record: Created and CreatedBy get the current UTC time and the
    ''' provider's user, while the object's own LastEdited and LastEditedBy are passed through. Any
    ''' other id keeps the object's creation fields and stamps LastEdited and LastEditedBy instead.
    ''' The procedure's return value becomes the object's id.
    ''' </summary>
    Public Overrides Function Save(ByVal WebTrustedSite As Fundamentals.Model.Web.WebTrustedSite) As Integer

        Using connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("WebTrustedSite_Save", connection)
            With command.Parameters
                .Add("@WebTrustedSiteId", SqlDbType.Int).Value = WebTrustedSite.WebTrustedSiteId
                .Add("@Url", SqlDbType.NVarChar).Value = WebTrustedSite.Url
                ' Date.UtcNow is cast to Object so both branches of If have the same type. For
                ' example, id 0 sends the current UTC time, while id 12 sends the object's Created
                ' as converted by the helper.
                .Add("@Created", SqlDbType.DateTime).Value = If(WebTrustedSite.WebTrustedSiteId = 0, CType(Date.UtcNow, Object), Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebTrustedSite.Created))
                .Add("@CreatedBy", SqlDbType.Int).Value = If(WebTrustedSite.WebTrustedSiteId = 0, DatabaseProvider.UserId, WebTrustedSite.CreatedBy)
                .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebTrustedSite.WebTrustedSiteId = 0, Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(WebTrustedSite.LastEdited), CType(Date.UtcNow, Object))
                ' Example with provider UserId 5: saving existing site 12 sends LastEditedBy 5 and
                ' keeps CreatedBy from the object, while saving a new site sends CreatedBy 5 and
                ' the object's LastEditedBy.
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebTrustedSite.WebTrustedSiteId = 0, WebTrustedSite.LastEditedBy, DatabaseProvider.UserId)
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            connection.Close()
            ' Once saved, the object carries the returned id, so saving the same object again
            ' takes the update branches above.
            WebTrustedSite.WebTrustedSiteId = CInt(command.Parameters("@ReturnId").Value)
            connection.Dispose()
            Return WebTrustedSite.WebTrustedSiteId
        End Using

    End Function
    ''' <summary>
    ''' Returns Nothing if no row comes back and reads only the first row otherwise. Closing the
    ''' wrapper in the Finally is what releases the connection opened by WebTrustedSiteLoadById_DR.
    ''' </summary>
    Public Overrides Function LoadById(ByVal WebTrustedSiteId As Integer) As Fundamentals.Model.Web.WebTrustedSite

        Dim dr As WebTrustedSiteLoadById = Nothing
        Try
            dr = New WebTrustedSiteLoadById(WebTrustedSiteLoadById_DR(WebTrustedSiteId))
            If dr.Read Then
                Dim WebTrustedSite As New Fundamentals.Model.Web.WebTrustedSite(DatabaseProvider)
                FillProperties(WebTrustedSite, dr)
                Return WebTrustedSite
            End If
        Finally
            ' dr is Nothing if the helper or the wrapper constructor threw, and Close is skipped
            ' in that case.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Copies all six columns. The two FillProperties overloads are identical apart from the
    ''' wrapper type, so a new column has to be added to both of them and to both wrapper classes.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebTrustedSite, ByVal dr As WebTrustedSiteLoadById)
        ObjectData.WebTrustedSiteId = dr.WebTrustedSiteId
        ObjectData.Url = dr.Url
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub
    ''' <summary>
    ''' Opens the connection and leaves it open for the returned reader;
    ''' CommandBehavior.CloseConnection closes it when that reader is closed.
    ''' </summary>
    Private Function WebTrustedSiteLoadById_DR(ByVal WebTrustedSiteId As Integer) As SqlDataReader

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebTrustedSite_LoadById", connection)
        With command.Parameters
            .Add("@WebTrustedSiteId", SqlDbType.Int).Value = WebTrustedSiteId
        End With
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function
    ''' <summary>
    ''' Returns one object per row of WebTrustedSite_LoadAll, each made through the Create factory,
    ''' in the order the procedure returns them. An empty result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Web.WebTrustedSite)

        Dim list As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Web.WebTrustedSite)

        Dim dr As WebTrustedSiteLoadAll = Nothing
        Try
            dr = New WebTrustedSiteLoadAll(WebTrustedSiteLoadAll_DR())
            While dr.Read
                Dim WebTrustedSite As Fundamentals.Model.Web.WebTrustedSite = Fundamentals.Model.Web.WebTrustedSite.Create(DatabaseProvider)
                FillProperties(WebTrustedSite, dr)
                list.Add(WebTrustedSite)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return list

    End Function
    Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebTrustedSite, ByVal dr As WebTrustedSiteLoadAll)
        ObjectData.WebTrustedSiteId = dr.WebTrustedSiteId
        ObjectData.Url = dr.Url
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub
    ''' <summary>
    ''' Reader view for the single-site result. GetOrdinal stores each column's position by name in
    ''' the fields below, and the properties read the current row at those positions.
    ''' </summary>
    Private Class WebTrustedSiteLoadById
        Inherits Provider.StoredProcedureWrapperBase
        Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Private _WebTrustedSiteId As Integer
        Private _Url As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Protected Overrides Sub GetOrdinal()
            _WebTrustedSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebTrustedSiteId")
            _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub
        ReadOnly Property WebTrustedSiteId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebTrustedSiteId)
            End Get
        End Property
        ReadOnly Property Url() As String
            Get
                Return GartaNiaDB.GetString(_Url)
            End Get
        End Property
        ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
        ReadOnly Property LastEdited() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property
        ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Has the same columns and mapping as WebTrustedSiteLoadById, but as a distinct type it
    ''' selects the LoadAll overload of FillProperties.
    ''' </summary>
    Private Class WebTrustedSiteLoadAll
        Inherits Provider.StoredProcedureWrapperBase
        Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Private _WebTrustedSiteId As Integer
        Private _Url As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        Protected Overrides Sub GetOrdinal()
            _WebTrustedSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebTrustedSiteId")
            _Url = GartaNiaDB.SQLDataReader.GetOrdinal("Url")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub
        ReadOnly Property WebTrustedSiteId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebTrustedSiteId)
            End Get
        End Property
        ReadOnly Property Url() As String
            Get
                Return GartaNiaDB.GetString(_Url)
            End Get
        End Property
        ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
        ReadOnly Property LastEdited() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property
        ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Sends no parameters, and the connection stays open until the returned reader is closed.
    ''' </summary>
    Private Function WebTrustedSiteLoadAll_DR() As SqlDataReader

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebTrustedSite_LoadAll", connection)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

End Class
End Namespace
