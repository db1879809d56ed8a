' Reads, saves and deletes web style sheet color rows in SQL Server through stored procedures, and
' maps each result row onto the model's WebStyleSheetColor objects. Each operation opens its own
' SqlConnection from the provider's connection string. The two loads get a SqlDataReader from a
' private _DR function and wrap it in a private class that resolves column positions by name.
' Every column is then copied through a FillProperties overload, and the reader is closed in a
' Finally block. Save chooses between insert and update stamps by testing whether the id is zero,
' and writes the procedure's return value back into the object's id.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
''' <summary>
''' Database-backed implementation of the provider's WebStyleSheetColor operations; every override
''' reaches the connection string, and in Save the current user id, through DatabaseProvider.
''' </summary>
Public Class WebStyleSheetColor
    Inherits Providers.Web.WebStyleSheetColor

#Region "Constructors"
    ''' <summary>
    ''' The provider passed in here is the one DatabaseProvider later casts back to this namespace's
    ''' Provider type.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Casts the provider held by the base class so ConnectionString and UserId become reachable;
    ''' CType throws InvalidCastException if that provider is of an incompatible type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property
#End Region

#Region "Methods"

#Region "LoadById"
    ''' <summary>
    ''' Returns the matching color, or Nothing when the procedure yields no row; only the first row
    ''' is read, so any further rows are ignored.
    ''' </summary>
    Public Overrides Function LoadById(webStyleSheetColorId As Integer) As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor
        Dim ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor = Nothing
        ' Declared before the Try with Nothing so the Finally can test it: if the _DR call or the
        ' wrapper constructor throws, dr is still Nothing and Close is skipped.
        Dim dr As WebStyleSheetColorLoadById = Nothing
        Try
            dr = New WebStyleSheetColorLoadById(WebStyleSheetColorLoadById_DR(webStyleSheetColorId))
            If dr.Read Then
                ObjectData = New GartaNia.Fundamentals.Model.Web.WebStyleSheetColor(DatabaseProvider)
                FillProperties(ObjectData, dr)
            End If
        Finally
            If dr IsNot Nothing Then
                ' Runs on success and on a failure inside FillProperties alike, so the connection
                ' opened in the _DR function is never left open by this method.
                dr.Close()
            End If
        End Try
        Return ObjectData
    End Function

    ''' <summary>
    ''' Copies the eleven columns of the single-row result; overload resolution picks this version
    ''' because dr is the LoadById wrapper, whose result carries no color-type or InUse columns.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor, ByVal dr As WebStyleSheetColorLoadById)
        With ObjectData
            .WebStyleSheetColorId = dr.WebStyleSheetColorId
            .WebStyleSheetId = dr.WebStyleSheetId
            .WebColorTypeId = dr.WebColorTypeId
            .NormalValue = dr.NormalValue
            .GradientValue = dr.GradientValue
            .LighterValue = dr.LighterValue
            .DarkerValue = dr.DarkerValue
            .Created = dr.Created
            .CreatedBy = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy = dr.LastEditedBy
        End With
    End Sub

    ''' <summary>
    ''' Opens a dedicated connection and runs WebStyleSheetColor_LoadById with the id as its only
    ''' parameter; ownership of that connection passes to the returned reader.
    ''' </summary>
    Private Function WebStyleSheetColorLoadById_DR(webStyleSheetColorId As Integer) As SqlDataReader
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("WebStyleSheetColor_LoadById", cn)
        cm.CommandType = CommandType.StoredProcedure

        With cm.Parameters
            .Add("@WebStyleSheetColorId", SqlDbType.Int).Value = webStyleSheetColorId
        End With

        cn.Open()

        ' CloseConnection ties the connection's lifetime to the reader. Once the reader is returned,
        ' nothing else closes this connection, so every caller must close the returned reader, as
        ' LoadById does in its Finally block.
        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Typed view over the LoadById result: the fields hold column positions and the properties
    ''' read the current row's values at those positions through the GartaNiaDB helpers.
    ''' </summary>
    Private Class WebStyleSheetColorLoadById
        Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
#End Region

#Region "Class properties"
        ''' <summary>
        ''' Each of these Integer fields is a column position, not a column value; _NormalValue, for
        ''' example, holds the index of the NormalValue string column.
        ''' </summary>
        Private _WebStyleSheetColorId As Integer
        Private _WebStyleSheetId As Integer
        Private _WebColorTypeId As Integer
        Private _NormalValue As Integer
        Private _GradientValue As Integer
        Private _LighterValue As Integer
        Private _DarkerValue As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer

#End Region

#Region "OnGetOrdinal"
        ''' <summary>
        ''' Looks up every position by column name, so the procedure may return its columns in any
        ''' order; a column missing from the result makes SqlDataReader.GetOrdinal throw
        ''' IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebStyleSheetColorId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetColorId")
            _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
            _WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
            _NormalValue = GartaNiaDB.SQLDataReader.GetOrdinal("NormalValue")
            _GradientValue = GartaNiaDB.SQLDataReader.GetOrdinal("GradientValue")
            _LighterValue = GartaNiaDB.SQLDataReader.GetOrdinal("LighterValue")
            _DarkerValue = GartaNiaDB.SQLDataReader.GetOrdinal("DarkerValue")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        End Sub
#End Region

#Region "Class methods"
        ''' <summary>
        ''' Every property reads from the row the reader is currently on, so its value only belongs
        ''' to a row after Read has returned True; converting the raw value, DBNull included, is
        ''' left to the GartaNiaDB helpers.
        ''' </summary>
        Public ReadOnly Property WebStyleSheetColorId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStyleSheetColorId)
            End Get
        End Property

        Public ReadOnly Property WebStyleSheetId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStyleSheetId)
            End Get
        End Property

        Public ReadOnly Property WebColorTypeId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebColorTypeId)
            End Get
        End Property

        ''' <summary>
        ''' The four value columns are read as strings, while Save sends them back as NVarChar
        ''' parameters of size six.
        ''' </summary>
        Public ReadOnly Property NormalValue() As String
            Get
                Return GartaNiaDB.GetString(_NormalValue)
            End Get
        End Property

        Public ReadOnly Property GradientValue() As String
            Get
                Return GartaNiaDB.GetString(_GradientValue)
            End Get
        End Property

        Public ReadOnly Property LighterValue() As String
            Get
                Return GartaNiaDB.GetString(_LighterValue)
            End Get
        End Property

        Public ReadOnly Property DarkerValue() As String
            Get
                Return GartaNiaDB.GetString(_DarkerValue)
            End Get
        End Property

        ''' <summary>
        ''' Created and LastEdited come back as DateTime through GetDateTime, the type Save binds
        ''' them with as SqlDbType.DateTime.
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

        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

#End Region

    End Class

#End Region

#Region "Delete"
    ''' <summary>
    ''' Runs WebStyleSheetColor_Delete for one id; the connection is closed in the Finally whether
    ''' or not the procedure fails, and any exception still reaches the caller.
    ''' </summary>
    Public Overrides Sub Delete(webStyleSheetColorId As Integer)
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("WebStyleSheetColor_Delete", cn)

        cm.Parameters.Add("@WebStyleSheetColorId", SqlDbType.Int).Value = webStyleSheetColorId
        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        Try
            cm.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Inserts or updates one color and returns its id. Zero means new, so the creation stamps come
    ''' from the clock and the provider's user. Any other id keeps the stored creation stamps and
    ''' refreshes the edit stamps instead.
    ''' </summary>
    Public Overrides Function Save(ByVal webStyleSheetColor As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor) As Integer
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("WebStyleSheetColor_Save", cn)

        With cm.Parameters
            .Add("@WebStyleSheetColorId", SqlDbType.Int).Value = webStyleSheetColor.WebStyleSheetColorId
            .Add("@WebStyleSheetId", SqlDbType.Int).Value = webStyleSheetColor.WebStyleSheetId
            .Add("@WebColorTypeId", SqlDbType.Int).Value = webStyleSheetColor.WebColorTypeId
            ' Each value parameter has a size of six; SqlClient cuts a longer input string to that
            ' size before sending it.
            .Add("@NormalValue", SqlDbType.NVarChar, 6).Value = webStyleSheetColor.NormalValue
            .Add("@GradientValue", SqlDbType.NVarChar, 6).Value = webStyleSheetColor.GradientValue
            .Add("@LighterValue", SqlDbType.NVarChar, 6).Value = webStyleSheetColor.LighterValue
            .Add("@DarkerValue", SqlDbType.NVarChar, 6).Value = webStyleSheetColor.DarkerValue
            ' With WebStyleSheetColorId = 0, Created is DateTime.UtcNow and CreatedBy is
            ' DatabaseProvider.UserId; with an id of 12, both are taken from the object, Created
            ' passing through GetSqlDateOrDBNull.
            .Add("@Created", SqlDbType.DateTime).Value = If(webStyleSheetColor.WebStyleSheetColorId = 0, DateTime.UtcNow, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(webStyleSheetColor.Created))
            .Add("@CreatedBy", SqlDbType.Int).Value = If(webStyleSheetColor.WebStyleSheetColorId = 0, DatabaseProvider.UserId, webStyleSheetColor.CreatedBy)
            ' The edit stamps work the other way round: with an id of 12, LastEdited is
            ' DateTime.UtcNow and LastEditedBy is the provider's user; with id 0, both come from
            ' the object through the GetSqlDateOrDBNull and GetIntegerOrDBNull helpers.
            .Add("@LastEdited", SqlDbType.DateTime).Value = If(webStyleSheetColor.WebStyleSheetColorId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(webStyleSheetColor.LastEdited), DateTime.UtcNow)
            .Add("@LastEditedBy", SqlDbType.Int).Value = If(webStyleSheetColor.WebStyleSheetColorId = 0, GartaNia.Fundamentals.Functions.Integer.GetIntegerOrDBNull(webStyleSheetColor.LastEditedBy), DatabaseProvider.UserId)
            ' Receives the procedure's RETURN value, which becomes the object's id; it is only
            ' populated once ExecuteNonQuery has completed.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure

        cn.Open()
        Try
            cm.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try
        ' The parameter keeps its value after the connection is closed, so it can be read here.
        ' Writing it back means a newly inserted object carries its database id in place, and that
        ' same id is what the function returns.
        webStyleSheetColor.WebStyleSheetColorId = CInt(cm.Parameters.Item("@ReturnId").Value)
        cn.Dispose()

        Return webStyleSheetColor.WebStyleSheetColorId
    End Function
#End Region


#Region "LoadByWebStyleSheetId"
    ''' <summary>
    ''' Returns every color row of one style sheet in reader order; an empty result gives an empty
    ''' list, never Nothing.
    ''' </summary>
    Public Overrides Function LoadByWebStyleSheetId(webStyleSheetId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetColor)
        Dim objectDataList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebStyleSheetColor)
        Dim dr As WebStyleSheetColorLoadByWebStyleSheetId = Nothing
        Try
            dr = New WebStyleSheetColorLoadByWebStyleSheetId(WebStyleSheetColorLoadByWebStyleSheetId_DR(webStyleSheetId))
            While dr.Read
                ' Each row gets its own object from WebStyleSheetColor.Create, so the list never
                ' holds the same instance twice.
                Dim ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor = GartaNia.Fundamentals.Model.Web.WebStyleSheetColor.Create(DatabaseProvider)
                FillProperties(ObjectData, dr)
                objectDataList.Add(ObjectData)
            End While
        Finally
            If dr IsNot Nothing Then
                ' Closing the reader here releases the connection even when filling or adding a
                ' row throws partway through the loop.
                dr.Close()
            End If
        End Try
        Return objectDataList
    End Function

    ''' <summary>
    ''' Besides the eleven columns shared with LoadById, copies the four columns only this query
    ''' returns: the color type's name, Guid and system type, and InUse.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebStyleSheetColor, ByVal dr As WebStyleSheetColorLoadByWebStyleSheetId)
        With ObjectData
            .WebStyleSheetColorId = dr.WebStyleSheetColorId
            .WebStyleSheetId = dr.WebStyleSheetId
            .WebColorTypeId = dr.WebColorTypeId
            .NormalValue = dr.NormalValue
            .GradientValue = dr.GradientValue
            .LighterValue = dr.LighterValue
            .DarkerValue = dr.DarkerValue
            .Created = dr.Created
            .CreatedBy = dr.CreatedBy
            .LastEdited = dr.LastEdited
            .LastEditedBy = dr.LastEditedBy
            .WebColorTypeName = dr.WebColorTypeName
            .WebColorTypeGuid = dr.WebColorTypeGuid
            .WebColorTypeSystemType = dr.WebColorTypeSystemType
            .InUse = dr.InUse
        End With
    End Sub

    ''' <summary>
    ''' Same pattern as the LoadById reader function: it runs
    ''' WebStyleSheetColor_LoadByWebStyleSheetId on a fresh connection, and the returned reader owns
    ''' that connection.
    ''' </summary>
    Private Function WebStyleSheetColorLoadByWebStyleSheetId_DR(webStyleSheetId As Integer) As SqlDataReader
        Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cm As New SqlCommand("WebStyleSheetColor_LoadByWebStyleSheetId", cn)
        cm.CommandType = CommandType.StoredProcedure

        With cm.Parameters
            .Add("@WebStyleSheetId", SqlDbType.Int).Value = webStyleSheetId
        End With

        cn.Open()

        Try
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same ordinal pattern as the LoadById wrapper, extended by four columns; a result missing any
    ''' of these fails in GetOrdinal even if the caller never reads that property.
    ''' </summary>
    Private Class WebStyleSheetColorLoadByWebStyleSheetId
        Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
#End Region

#Region "Class properties"
        Private _WebStyleSheetColorId As Integer
        Private _WebStyleSheetId As Integer
        Private _WebColorTypeId As Integer
        Private _NormalValue As Integer
        Private _GradientValue As Integer
        Private _LighterValue As Integer
        Private _DarkerValue As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _LastEdited As Integer
        Private _LastEditedBy As Integer
        ''' <summary>
        ''' These four positions exist only in this wrapper, which is why LoadById cannot share it.
        ''' </summary>
        Private _WebColorTypeName As Integer
        Private _WebColorTypeGuid As Integer
        Private _WebColorTypeSystemType As Integer
        Private _InUse As Integer

#End Region

#Region "OnGetOrdinal"
        Protected Overrides Sub GetOrdinal()
            _WebStyleSheetColorId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetColorId")
            _WebStyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStyleSheetId")
            _WebColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeId")
            _NormalValue = GartaNiaDB.SQLDataReader.GetOrdinal("NormalValue")
            _GradientValue = GartaNiaDB.SQLDataReader.GetOrdinal("GradientValue")
            _LighterValue = GartaNiaDB.SQLDataReader.GetOrdinal("LighterValue")
            _DarkerValue = GartaNiaDB.SQLDataReader.GetOrdinal("DarkerValue")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _WebColorTypeName = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeName")
            _WebColorTypeGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeGuid")
            _WebColorTypeSystemType = GartaNiaDB.SQLDataReader.GetOrdinal("WebColorTypeSystemType")
            _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
        End Sub
#End Region

#Region "Class methods"
        Public ReadOnly Property WebStyleSheetColorId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStyleSheetColorId)
            End Get
        End Property

        Public ReadOnly Property WebStyleSheetId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStyleSheetId)
            End Get
        End Property

        Public ReadOnly Property WebColorTypeId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebColorTypeId)
            End Get
        End Property

        Public ReadOnly Property NormalValue() As String
            Get
                Return GartaNiaDB.GetString(_NormalValue)
            End Get
        End Property

        Public ReadOnly Property GradientValue() As String
            Get
                Return GartaNiaDB.GetString(_GradientValue)
            End Get
        End Property

        Public ReadOnly Property LighterValue() As String
            Get
                Return GartaNiaDB.GetString(_LighterValue)
            End Get
        End Property

        Public ReadOnly Property DarkerValue() As String
            Get
                Return GartaNiaDB.GetString(_DarkerValue)
            End Get
        End Property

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

        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        Public ReadOnly Property WebColorTypeName() As String
            Get
                Return GartaNiaDB.GetString(_WebColorTypeName)
            End Get
        End Property

        ''' <summary>
        ''' The color type's Guid is read through GetGuid, so the column must hold a value that
        ''' helper accepts as a Guid.
        ''' </summary>
        Public ReadOnly Property WebColorTypeGuid() As Guid
            Get
                Return GartaNiaDB.GetGuid(_WebColorTypeGuid)
            End Get
        End Property

        Public ReadOnly Property WebColorTypeSystemType() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebColorTypeSystemType)
            End Get
        End Property

        ''' <summary>
        ''' InUse comes from the procedure's result rather than a stored color column, and is read
        ''' as a Boolean through GetBoolean.
        ''' </summary>
        Public ReadOnly Property InUse() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_InUse)
            End Get
        End Property

#End Region

    End Class

#End Region

#End Region
End Class
End Namespace
