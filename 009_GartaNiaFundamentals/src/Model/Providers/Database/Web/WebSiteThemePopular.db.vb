' Reads, lists, saves and deletes popular website theme records through SQL Server stored
' procedures, mapping each result row onto a Model.Web.WebSiteThemePopular object. LoadById and
' LoadAll each get an open SqlDataReader from a private helper, wrap it in a nested reader class
' that looks up column positions by name, and copy every column into a fresh model object through
' a FillProperties overload. Save sends every model property as a procedure parameter, picks the
' audit stamps by whether the id is 0, and writes the id the procedure returns back into the
' object. Delete sends only the id. The single piece of shared state is the provider handed to the
' constructor, which supplies the connection string, the current user id and the provider given to
' new model objects.
#Region "Imports"

Imports SqlClient = Microsoft.Data.SqlClient
Imports System.Data
Imports GartaNiaDB

#End Region

Namespace Model.Providers.Database.Web
''' <summary>
''' Implements the data operations declared by Providers.Web.WebSiteThemePopular against the
''' database. Each public method opens and closes its own connection, so no connection or reader
''' outlives a call except through the reader a helper returns to its caller.
''' </summary>
Public Class WebSiteThemePopular
    Inherits Providers.Web.WebSiteThemePopular

    ''' <summary>
    ''' Takes a Database.Provider specifically, which is what the cast in DatabaseProvider depends
    ''' on when it reads the provider back.
    ''' </summary>
    Public Sub New(ByVal provider As Database.Provider)
        MyBase.New(provider)
    End Sub

#Region " Private Properties "
    ''' <summary>
    ''' Typed access to the provider, used for ConnectionString, UserId and as the provider given to
    ''' model objects. CType raises InvalidCastException if Provider is not a Database.Provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
        Get
            Return CType(Provider, Database.Provider)
        End Get
    End Property
#End Region

#Region "LoadById"
   ''' <summary>
   ''' Returns Nothing when the procedure yields no row, because the object is only built inside the
   ''' Read branch. Only the first row is read, and any further rows are ignored.
   ''' </summary>
   Public Overrides Function LoadById(ByVal webSiteThemePopularId As Integer) As Model.Web.WebSiteThemePopular

        Dim WebSiteThemePopular As Model.Web.WebSiteThemePopular = Nothing
        ' Declared before the Try and set to Nothing so the Finally can tell whether a reader was
        ' ever created.
        Dim dr As WebSiteThemePopularLoadById = Nothing

        Try
            ' If the helper throws, dr is still Nothing and the Finally skips Close; the helper
            ' has already closed its own connection in that case.
            dr = New WebSiteThemePopularLoadById(WebSiteThemePopularLoadById_DR(webSiteThemePopularId))

            If dr.Read Then
                ' Builds the object with New here, while LoadAll goes through the Create factory,
                ' so a change to how these objects are constructed has to be made in both places.
                WebSiteThemePopular = New Fundamentals.Model.Web.WebSiteThemePopular(DatabaseProvider)
                FillProperties(WebSiteThemePopular, dr)
            End If
        Finally
            If dr IsNot Nothing Then
                ' Runs even when Read or FillProperties throws, so a failure partway through the
                ' copy still closes the reader and with it the connection.
                dr.Close()
            End If
        End Try

        Return WebSiteThemePopular

    End Function

    ''' <summary>
    ''' Copies one row from the LoadById reader wrapper. It is a separate overload from the LoadAll
    ''' one only because the two wrapper classes are distinct types. Adding or renaming a column
    ''' means changing both overloads, both wrappers and Save together.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSiteThemePopular, ByVal dr As WebSiteThemePopularLoadById)
        ObjectData.WebSiteThemePopularId = dr.WebSiteThemePopularId
        ObjectData.BodyText = dr.BodyText
        ObjectData.Background = dr.Background
        ObjectData.WebPartHeader = dr.WebPartHeader
        ObjectData.WebPart = dr.WebPart
        ObjectData.Header1 = dr.Header1
        ObjectData.Header2 = dr.Header2
        ObjectData.Header3 = dr.Header3
        ObjectData.Header4 = dr.Header4
        ObjectData.Header5 = dr.Header5
        ObjectData.Header6 = dr.Header6
        ObjectData.WebPartRow = dr.WebPartRow
        ObjectData.WebPartEvenRow = dr.WebPartEvenRow
        ObjectData.Hyperlink = dr.Hyperlink
        ObjectData.HyperlinkFollowed = dr.HyperlinkFollowed
        ObjectData.FontBody = dr.FontBody
        ObjectData.FontHeading = dr.FontHeading
        ' The audit fields are loaded so that Save can send Created and CreatedBy back unchanged
        ' when an existing record is updated.
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Builds a call to the by-id procedure with a single Int parameter and hands the open reader
    ''' back to LoadById, which owns it from then on.
    ''' </summary>
    Private Function WebSiteThemePopularLoadById_DR(ByVal webSiteThemePopularId As Integer) As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim comm As New SqlClient.SqlCommand("WebSiteThemePopular_LoadById", conn)

        comm.CommandType = CommandType.StoredProcedure
        comm.Parameters.Add("@webSiteThemePopularId", SqlDbType.Int).Value = webSiteThemePopularId

        ' Open sits outside the Try because a connection that failed to open has nothing to close.
        conn.Open()
        ' CloseConnection ties the connection to the reader. Once the reader is returned, neither
        ' conn nor comm is closed here, and the connection is released only when the caller closes
        ' the returned reader, so every caller must close it in a Finally as LoadById and LoadAll do.
        Try
            Return comm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

#Region "LoadAll"
    ''' <summary>
    ''' Always returns a list and never Nothing. The list is empty when the procedure returns no
    ''' rows. If any row fails to load, the exception propagates after the Finally closes the
    ''' reader, and no partial list is returned.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemePopular)

        Dim WebSiteThemePopularList As New GartaNiaObjectList(Of Model.Web.WebSiteThemePopular)
        Dim dr As WebSiteThemePopularLoadAll = Nothing

        Try
            dr = New WebSiteThemePopularLoadAll(WebSiteThemePopularLoadAll_DR())

            While dr.Read
                ' A new object is made for every row through the Create factory, so no two list
                ' entries share an instance.
                Dim WebSiteThemePopular As Model.Web.WebSiteThemePopular = Model.Web.WebSiteThemePopular.Create(DatabaseProvider)
                FillProperties(WebSiteThemePopular, dr)
                WebSiteThemePopularList.Add(WebSiteThemePopular)

            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return WebSiteThemePopularList

    End Function

    ''' <summary>
    ''' Same column-to-property mapping as the LoadById overload, read from the LoadAll wrapper
    ''' instead.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSiteThemePopular, ByVal dr As WebSiteThemePopularLoadAll)
        ObjectData.WebSiteThemePopularId = dr.WebSiteThemePopularId
        ObjectData.BodyText = dr.BodyText
        ObjectData.Background = dr.Background
        ObjectData.WebPartHeader = dr.WebPartHeader
        ObjectData.WebPart = dr.WebPart
        ObjectData.Header1 = dr.Header1
        ObjectData.Header2 = dr.Header2
        ObjectData.Header3 = dr.Header3
        ObjectData.Header4 = dr.Header4
        ObjectData.Header5 = dr.Header5
        ObjectData.Header6 = dr.Header6
        ObjectData.WebPartRow = dr.WebPartRow
        ObjectData.WebPartEvenRow = dr.WebPartEvenRow
        ObjectData.Hyperlink = dr.Hyperlink
        ObjectData.HyperlinkFollowed = dr.HyperlinkFollowed
        ObjectData.FontBody = dr.FontBody
        ObjectData.FontHeading = dr.FontHeading
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
    End Sub

    ''' <summary>
    ''' Takes no parameters. It follows the same ownership rule as the by-id helper: on success the
    ''' caller's Close releases the connection, and on failure the connection is closed here.
    ''' </summary>
    Private Function WebSiteThemePopularLoadAll_DR() As SqlClient.SqlDataReader
        Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim comm As New SqlClient.SqlCommand("WebSiteThemePopular_LoadAll", conn)

        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        Try
            Return comm.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

#End Region

#Region "Delete"
    ''' <summary>
    ''' Sends only the id. The affected-row count from ExecuteNonQuery is discarded, so an id that
    ''' matches no row completes without any signal from this method.
    ''' </summary>
    Public Overrides Sub Delete(ByVal webSiteThemePopularId As Integer)
        Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim comm As New SqlClient.SqlCommand("WebSiteThemePopular_Delete", conn)

        ' Adding the parameter before setting CommandType is harmless, because CommandType is only
        ' used when the command executes.
        comm.Parameters.Add("@WebSiteThemePopularId", SqlDbType.Int).Value = webSiteThemePopularId
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        Try
            comm.ExecuteNonQuery()
        Finally
            ' The Finally closes the connection whether or not the procedure raised an error; the
            ' error itself still propagates to the caller.
            conn.Close()
        End Try

    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Treats WebSiteThemePopularId = 0 as a new record and any other id as an existing one. That
    ''' choice decides only which audit values are sent; the same procedure handles both cases.
    ''' Returns the id the procedure reports, after also storing it on the object.
    ''' </summary>
    Public Overrides Function Save(ByVal WebSiteThemePopular As Model.Web.WebSiteThemePopular) As Integer
        Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim comm As New SqlClient.SqlCommand("WebSiteThemePopular_Save", conn)
        Dim param As SqlClient.SqlParameterCollection = comm.Parameters
        param.Add("@WebSiteThemePopularId", SqlDbType.Int).Value = WebSiteThemePopular.WebSiteThemePopularId
        ' Every colour string parameter is declared NVarChar with size 6, so the declared size
        ' caps how much of each string is sent to the procedure.
        param.Add("@BodyText", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.BodyText
        param.Add("@Background", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Background
        param.Add("@WebPartHeader", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.WebPartHeader
        param.Add("@WebPart", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.WebPart
        param.Add("@Header1", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header1
        param.Add("@Header2", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header2
        param.Add("@Header3", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header3
        param.Add("@Header4", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header4
        param.Add("@Header5", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header5
        param.Add("@Header6", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Header6
        param.Add("@Hyperlink", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.Hyperlink
        param.Add("@HyperlinkFollowed", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.HyperlinkFollowed
        ' The two font settings travel as integers, matching the Integer properties the reader
        ' wrappers return.
        param.Add("@FontBody", SqlDbType.Int).Value = WebSiteThemePopular.FontBody
        param.Add("@FontHeading", SqlDbType.Int).Value = WebSiteThemePopular.FontHeading
        ' The four audit parameters flip together on the id. With id 0, Created becomes the
        ' current UTC time, CreatedBy becomes the provider's UserId, and LastEdited and
        ' LastEditedBy come from the object through the conversion helpers. With id 42, Created
        ' and CreatedBy come from the object, while LastEdited becomes the current UTC time and
        ' LastEditedBy becomes UserId.
        param.Add("@Created", SqlDbType.DateTime).Value = If(WebSiteThemePopular.WebSiteThemePopularId = 0, DateTime.UtcNow, (Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemePopular.Created)))
        param.Add("@CreatedBy", SqlDbType.Int).Value = If(WebSiteThemePopular.WebSiteThemePopularId = 0, DatabaseProvider.UserId, WebSiteThemePopular.CreatedBy)
        param.Add("@LastEdited", SqlDbType.DateTime).Value = If(WebSiteThemePopular.WebSiteThemePopularId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemePopular.LastEdited), DateTime.UtcNow)
        param.Add("@LastEditedBy", SqlDbType.Int).Value = If(WebSiteThemePopular.WebSiteThemePopularId = 0, Functions.[Integer].GetIntegerOrDBNull(WebSiteThemePopular.LastEditedBy), DatabaseProvider.UserId)
        param.Add("@WebPartRow", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.WebPartRow
        param.Add("@WebPartEvenRow", SqlDbType.NVarChar, 6).Value = WebSiteThemePopular.WebPartEvenRow
        ' A ReturnValue parameter receives the integer RETURN status of the procedure. Save takes
        ' that value as the record's id.
        param.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        comm.CommandType = CommandType.StoredProcedure

        ' The connection is opened only after every parameter has been set, so an exception while
        ' reading a property leaves no open connection behind.
        conn.Open()

        Try
            comm.ExecuteNonQuery()
        Finally
            conn.Close()
        End Try
        ' The return value stays readable after the connection is closed. The line is not reached
        ' if ExecuteNonQuery throws, so the object's id is then left unchanged. A procedure that
        ' ends without an explicit RETURN yields 0 here, which the next Save would again treat as
        ' a new record.
        WebSiteThemePopular.WebSiteThemePopularId = CType(comm.Parameters("@ReturnId").Value, Integer)

        conn.Dispose()
        Return WebSiteThemePopular.WebSiteThemePopularId
    End Function
#End Region

#Region "LoadById sproc"
    ''' <summary>
    ''' Wraps the by-id reader. GetOrdinal looks up each column's position by name and stores it in
    ''' the matching field, and each property passes that position to GetInteger, GetString or
    ''' GetDateTime on the base class to read the current row.
    ''' </summary>
    Private Class WebSiteThemePopularLoadById
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Columns are matched by name, so reordering the procedure's SELECT list does no harm, but
        ''' renaming or dropping any of these columns makes SqlDataReader.GetOrdinal throw
        ''' IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebSiteThemePopularId = SQLDataReader.GetOrdinal("WebSiteThemePopularId")
            _BodyText = SQLDataReader.GetOrdinal("BodyText")
            _Background = SQLDataReader.GetOrdinal("Background")
            _WebPartHeader = SQLDataReader.GetOrdinal("WebPartHeader")
            _WebPart = SQLDataReader.GetOrdinal("WebPart")
            _Header1 = SQLDataReader.GetOrdinal("Header1")
            _Header2 = SQLDataReader.GetOrdinal("Header2")
            _Header3 = SQLDataReader.GetOrdinal("Header3")
            _Header4 = SQLDataReader.GetOrdinal("Header4")
            _Header5 = SQLDataReader.GetOrdinal("Header5")
            _Header6 = SQLDataReader.GetOrdinal("Header6")
            _Hyperlink = SQLDataReader.GetOrdinal("Hyperlink")
            _HyperlinkFollowed = SQLDataReader.GetOrdinal("HyperlinkFollowed")
            _FontBody = SQLDataReader.GetOrdinal("FontBody")
            _FontHeading = SQLDataReader.GetOrdinal("FontHeading")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _WebPartRow = SQLDataReader.GetOrdinal("WebPartRow")
            _WebPartEvenRow = SQLDataReader.GetOrdinal("WebPartEvenRow")
        End Sub

        ''' <summary>
        ''' Every underscore field in this class holds a column position, not a value, which is why
        ''' each one is an Integer even when its property returns a String or DateTime.
        ''' </summary>
        Private _WebSiteThemePopularId As Integer

        Public ReadOnly Property WebSiteThemePopularId() As Integer
            Get
                Return GetInteger(_WebSiteThemePopularId)
            End Get
        End Property

        Private _BodyText As Integer

        Public ReadOnly Property BodyText() As String
            Get
                Return GetString(_BodyText)
            End Get
        End Property

        Private _Background As Integer

        Public ReadOnly Property Background() As String
            Get
                Return GetString(_Background)
            End Get
        End Property

        Private _WebPartHeader As Integer

        Public ReadOnly Property WebPartHeader() As String
            Get
                Return GetString(_WebPartHeader)
            End Get
        End Property

        Private _WebPart As Integer

        Public ReadOnly Property WebPart() As String
            Get
                Return GetString(_WebPart)
            End Get
        End Property

        Private _Header1 As Integer

        Public ReadOnly Property Header1() As String
            Get
                Return GetString(_Header1)
            End Get
        End Property

        Private _Header2 As Integer

        Public ReadOnly Property Header2() As String
            Get
                Return GetString(_Header2)
            End Get
        End Property

        Private _Header3 As Integer

        Public ReadOnly Property Header3() As String
            Get
                Return GetString(_Header3)
            End Get
        End Property

        Private _Header4 As Integer

        Public ReadOnly Property Header4() As String
            Get
                Return GetString(_Header4)
            End Get
        End Property

        Private _Header5 As Integer

        Public ReadOnly Property Header5() As String
            Get
                Return GetString(_Header5)
            End Get
        End Property

        Private _Header6 As Integer

        Public ReadOnly Property Header6() As String
            Get
                Return GetString(_Header6)
            End Get
        End Property

        Private _Hyperlink As Integer

        Public ReadOnly Property Hyperlink() As String
            Get
                Return GetString(_Hyperlink)
            End Get
        End Property

        Private _HyperlinkFollowed As Integer

        Public ReadOnly Property HyperlinkFollowed() As String
            Get
                Return GetString(_HyperlinkFollowed)
            End Get
        End Property

        Private _FontBody As Integer

        Public ReadOnly Property FontBody() As Integer
            Get
                Return GetInteger(_FontBody)
            End Get
        End Property

        Private _FontHeading As Integer

        Public ReadOnly Property FontHeading() As Integer
            Get
                Return GetInteger(_FontHeading)
            End Get
        End Property

        Private _Created As Integer

        ''' <summary>
        ''' Created and LastEdited come back as DateTime values, and Save only passes them back to
        ''' the procedure for the cases its id test selects.
        ''' </summary>
        Public ReadOnly Property Created() As DateTime
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Private _CreatedBy As Integer

        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Private _LastEdited As Integer

        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Private _LastEditedBy As Integer

        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Private _WebPartRow As Integer

        Public ReadOnly Property WebPartRow() As String
            Get
                Return GetString(_WebPartRow)
            End Get
        End Property

        Private _WebPartEvenRow As Integer

        Public ReadOnly Property WebPartEvenRow() As String
            Get
                Return GetString(_WebPartEvenRow)
            End Get
        End Property
    End Class
#End Region

#Region "LoadAll sproc"
    ''' <summary>
    ''' Wraps the list reader with exactly the same columns and mapping as the by-id wrapper. The
    ''' two are kept as separate classes, so any column change must be repeated here and in the
    ''' FillProperties overload that takes this type.
    ''' </summary>
    Private Class WebSiteThemePopularLoadAll
        Inherits Database.Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Matches by name as in the by-id wrapper, so the list procedure must return every one of
        ''' these columns or the wrapper fails before any row is read.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebSiteThemePopularId = SQLDataReader.GetOrdinal("WebSiteThemePopularId")
            _BodyText = SQLDataReader.GetOrdinal("BodyText")
            _Background = SQLDataReader.GetOrdinal("Background")
            _WebPartHeader = SQLDataReader.GetOrdinal("WebPartHeader")
            _WebPart = SQLDataReader.GetOrdinal("WebPart")
            _Header1 = SQLDataReader.GetOrdinal("Header1")
            _Header2 = SQLDataReader.GetOrdinal("Header2")
            _Header3 = SQLDataReader.GetOrdinal("Header3")
            _Header4 = SQLDataReader.GetOrdinal("Header4")
            _Header5 = SQLDataReader.GetOrdinal("Header5")
            _Header6 = SQLDataReader.GetOrdinal("Header6")
            _Hyperlink = SQLDataReader.GetOrdinal("Hyperlink")
            _HyperlinkFollowed = SQLDataReader.GetOrdinal("HyperlinkFollowed")
            _FontBody = SQLDataReader.GetOrdinal("FontBody")
            _FontHeading = SQLDataReader.GetOrdinal("FontHeading")
            _Created = SQLDataReader.GetOrdinal("Created")
            _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
            _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
            _WebPartRow = SQLDataReader.GetOrdinal("WebPartRow")
            _WebPartEvenRow = SQLDataReader.GetOrdinal("WebPartEvenRow")
        End Sub

        ''' <summary>
        ''' As in the by-id wrapper, each field stores the position of its column, found once by
        ''' GetOrdinal, and the property reads the current row at that position.
        ''' </summary>
        Private _WebSiteThemePopularId As Integer

        Public ReadOnly Property WebSiteThemePopularId() As Integer
            Get
                Return GetInteger(_WebSiteThemePopularId)
            End Get
        End Property

        Private _BodyText As Integer

        Public ReadOnly Property BodyText() As String
            Get
                Return GetString(_BodyText)
            End Get
        End Property

        Private _Background As Integer

        Public ReadOnly Property Background() As String
            Get
                Return GetString(_Background)
            End Get
        End Property

        Private _WebPartHeader As Integer

        Public ReadOnly Property WebPartHeader() As String
            Get
                Return GetString(_WebPartHeader)
            End Get
        End Property

        Private _WebPart As Integer

        Public ReadOnly Property WebPart() As String
            Get
                Return GetString(_WebPart)
            End Get
        End Property

        Private _Header1 As Integer

        Public ReadOnly Property Header1() As String
            Get
                Return GetString(_Header1)
            End Get
        End Property

        Private _Header2 As Integer

        Public ReadOnly Property Header2() As String
            Get
                Return GetString(_Header2)
            End Get
        End Property

        Private _Header3 As Integer

        Public ReadOnly Property Header3() As String
            Get
                Return GetString(_Header3)
            End Get
        End Property

        Private _Header4 As Integer

        Public ReadOnly Property Header4() As String
            Get
                Return GetString(_Header4)
            End Get
        End Property

        Private _Header5 As Integer

        Public ReadOnly Property Header5() As String
            Get
                Return GetString(_Header5)
            End Get
        End Property

        Private _Header6 As Integer

        Public ReadOnly Property Header6() As String
            Get
                Return GetString(_Header6)
            End Get
        End Property

        Private _Hyperlink As Integer

        Public ReadOnly Property Hyperlink() As String
            Get
                Return GetString(_Hyperlink)
            End Get
        End Property

        Private _HyperlinkFollowed As Integer

        Public ReadOnly Property HyperlinkFollowed() As String
            Get
                Return GetString(_HyperlinkFollowed)
            End Get
        End Property

        Private _FontBody As Integer

        ''' <summary>
        ''' Like FontHeading below, this is read as an integer, matching the Int parameter Save
        ''' uses.
        ''' </summary>
        Public ReadOnly Property FontBody() As Integer
            Get
                Return GetInteger(_FontBody)
            End Get
        End Property

        Private _FontHeading As Integer

        Public ReadOnly Property FontHeading() As Integer
            Get
                Return GetInteger(_FontHeading)
            End Get
        End Property

        Private _Created As Integer

        Public ReadOnly Property Created() As DateTime
            Get
                Return GetDateTime(_Created)
            End Get
        End Property

        Private _CreatedBy As Integer

        Public ReadOnly Property CreatedBy() As Integer
            Get
                Return GetInteger(_CreatedBy)
            End Get
        End Property

        Private _LastEdited As Integer

        Public ReadOnly Property LastEdited() As DateTime
            Get
                Return GetDateTime(_LastEdited)
            End Get
        End Property

        Private _LastEditedBy As Integer

        Public ReadOnly Property LastEditedBy() As Integer
            Get
                Return GetInteger(_LastEditedBy)
            End Get
        End Property

        Private _WebPartRow As Integer

        Public ReadOnly Property WebPartRow() As String
            Get
                Return GetString(_WebPartRow)
            End Get
        End Property

        Private _WebPartEvenRow As Integer

        Public ReadOnly Property WebPartEvenRow() As String
            Get
                Return GetString(_WebPartEvenRow)
            End Get
        End Property
    End Class
#End Region

End Class
End Namespace
