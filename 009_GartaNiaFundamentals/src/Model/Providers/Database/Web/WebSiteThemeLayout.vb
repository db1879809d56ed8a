' Stores web site theme layouts in SQL Server by overriding the web-layer provider with stored
' procedure calls. Those calls check a name, load one or all layouts, delete and save. Each public
' method builds its own SqlConnection from the provider's connection string, so no connection is
' shared between calls. A load runs a private *_DR function that returns an open SqlDataReader. A
' nested wrapper class then resolves column ordinals and typed getters over that reader, and a
' FillProperties overload copies the wrapper's values onto a Model.Web.WebSiteThemeLayout. Save
' writes the model back and stores the returned id on it, so an object first saved as new is
' treated as existing on its next save.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web

    ''' <summary>
    ''' This class shares its name with the base type and the model entity. Inside it, the bare name
    ''' WebSiteThemeLayout resolves to this class, so the nested wrappers are reached as
    ''' WebSiteThemeLayout.WebSiteThemeLayoutLoadById and the entity is always written as
    ''' Model.Web.WebSiteThemeLayout.
    ''' </summary>
    Public Class WebSiteThemeLayout
        Inherits Model.Providers.Web.WebSiteThemeLayout

        ''' <summary>
        ''' Takes the database provider specifically, so the downcast in DatabaseProvider matches
        ''' what was passed in here.
        ''' </summary>
        Public Sub New(provider As Database.Provider)
            MyBase.New(provider)

        End Sub

        ''' <summary>
        ''' Gives typed access to the connection string and UserId. CType throws
        ''' InvalidCastException if the base Provider holds anything other than a Database.Provider.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                Return CType(Me.Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Runs WebSiteThemeLayout_CheckName with the layout id and candidate name and returns the
        ''' procedure's integer return value as a Boolean. What counts as a pass, and how the id
        ''' takes part in the check, is decided inside the procedure.
        ''' </summary>
        Public Overrides Function CheckName(Id As Integer, name As String) As Boolean
            Dim objConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim objCommand As New SqlClient.SqlCommand("WebSiteThemeLayout_CheckName", objConnection)
            objCommand.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            ' The size of 50 caps the name text sent to the procedure at 50 characters.
            objCommand.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
            ' A ReturnValue parameter receives the procedure's RETURN status rather than a row,
            ' and it need not be declared in the procedure itself.
            objCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            objCommand.CommandType = CommandType.StoredProcedure
            Try
                objConnection.Open()
                ' ExecuteNonQuery is enough because only the return value is wanted; any rows the
                ' procedure selects are discarded.
                objCommand.ExecuteNonQuery()
            Finally
                ' Closing in Finally releases the connection even when the call throws. The return
                ' value stays readable afterwards because it is written onto the parameter once
                ' execution completes.
                objConnection.Close()
            End Try
            ' The boxed integer converts as 0 to False and any other value to True, so a return of
            ' 1 gives True and 0 gives False.
            Dim ReturnId As Boolean = CType(objCommand.Parameters("@ReturnId").Value, Boolean)
            objConnection.Dispose()
            Return ReturnId
        End Function

#Region "Load"

        ''' <summary>
        ''' Returns a populated layout for the id, or Nothing when the procedure yields no row. Only
        ''' the first row is read, so any further rows with the same id are ignored.
        ''' </summary>
        Public Overrides Function LoadById(webSiteThemeLayoutId As Integer) As Model.Web.WebSiteThemeLayout
            Dim Retval As Model.Web.WebSiteThemeLayout = Nothing
            ' Declared outside the Try so the Finally block can see it; it stays Nothing if
            ' creating the reader throws, and the close is then skipped.
            Dim dr As WebSiteThemeLayout.WebSiteThemeLayoutLoadById = Nothing
            Try
                ' The raw reader is opened with CommandBehavior.CloseConnection, so closing that
                ' reader also closes the connection created in WebSiteThemeLayoutLoadById_DR.
                dr = New WebSiteThemeLayout.WebSiteThemeLayoutLoadById(Me.WebSiteThemeLayoutLoadById_DR(webSiteThemeLayoutId))
                If dr.Read Then
                    ' Built with the constructor here, while LoadAll uses the Create factory; both
                    ' are given the same provider.
                    Retval = New Model.Web.WebSiteThemeLayout(Me.DatabaseProvider)
                    ' Overload resolution picks the FillProperties that takes
                    ' WebSiteThemeLayoutLoadById, which copies every column including the margins.
                    Me.FillProperties(Retval, dr)
                End If
            Finally
                ' Closes the wrapper whether or not a row was found and whether or not copying
                ' threw.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return Retval
        End Function

        ''' <summary>
        ''' Copies every value the by-id wrapper exposes onto the model, including the canvas and
        ''' web part margins that the LoadAll overload leaves out. Each getter reads the reader's
        ''' current row, so a successful Read must come before this call.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Web.WebSiteThemeLayout, dr As WebSiteThemeLayoutLoadById)
            ObjectData.WebSiteThemeLayoutId = dr.WebSiteThemeLayoutId
            ObjectData.Name = dr.Name
            ObjectData.Description = dr.Description
            ObjectData.Css = dr.CSS
            ObjectData.CanvasAlignment = dr.CanvasAlignment
            ObjectData.CanvasMinWidth = dr.CanvasMinWidth
            ObjectData.CanvasMaxWidth = dr.CanvasMaxWidth
            ObjectData.CanvasMinHeight = dr.CanvasMinHeight
            ObjectData.FontSizeBody = dr.FontSizeBody
            ObjectData.FontSizeH1 = dr.FontSizeH1
            ObjectData.FontSizeH2 = dr.FontSizeH2
            ObjectData.FontSizeH3 = dr.FontSizeH3
            ObjectData.FontSizeH4 = dr.FontSizeH4
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.InUse = dr.InUse
            ObjectData.CanvasTopMargin = dr.CanvasTopMargin
            ObjectData.CanvasRightMargin = dr.CanvasRightMargin
            ObjectData.CanvasBottomMargin = dr.CanvasBottomMargin
            ObjectData.CanvasLeftMargin = dr.CanvasLeftMargin
            ObjectData.WebPartTopMargin = dr.WebPartTopMargin
            ObjectData.WebPartRightMargin = dr.WebPartRightMargin
            ObjectData.WebPartBottomMargin = dr.WebPartBottomMargin
            ObjectData.WebPartLeftMargin = dr.WebPartLeftMargin
            ObjectData.WebPartHorizontalMargin = dr.WebPartHorizontalMargin
            ObjectData.WebPartVerticalMargin = dr.WebPartVerticalMargin
        End Sub

        ''' <summary>
        ''' Opens a connection and hands back an open reader for WebSiteThemeLayout_LoadById. The
        ''' connection outlives this function: the caller owns the reader and must close it, and
        ''' CommandBehavior.CloseConnection makes that close release the connection too.
        ''' </summary>
        Private Function WebSiteThemeLayoutLoadById_DR(webSiteThemeLayoutId As Integer) As SqlClient.SqlDataReader
            Dim objConnection As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim objCommand As New SqlClient.SqlCommand("WebSiteThemeLayout_LoadById", objConnection)
            objCommand.CommandType = CommandType.StoredProcedure
            objCommand.Parameters.Add("@webSiteThemeLayoutId", SqlDbType.Int).Value = webSiteThemeLayoutId
            objConnection.Open()
            Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Returns every layout the procedure yields, in result order. When there are none it
        ''' returns an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSiteThemeLayout)
            Dim Retval As New GartaNiaObjectList(Of Model.Web.WebSiteThemeLayout)
            Dim dr As WebSiteThemeLayout.WebSiteThemeLayoutLoadAll = Nothing
            Try
                dr = New WebSiteThemeLayout.WebSiteThemeLayoutLoadAll(Me.WebSiteThemeLayoutLoadAll_DR())
                ' Read moves forward one row per pass and returns False after the last row, ending
                ' the loop; an empty result set leaves Retval empty.
                While dr.Read
                    ' A fresh model for each row, so list entries never share one object.
                    Dim ObjectData As Model.Web.WebSiteThemeLayout = Model.Web.WebSiteThemeLayout.Create(Me.DatabaseProvider)
                    ' Resolves to the LoadAll overload, which does not set the margin properties.
                    Me.FillProperties(ObjectData, dr)
                    Retval.Add(ObjectData)
                End While
            Finally
                ' Closes the wrapper even if a row fails partway; the exception then propagates,
                ' and the partly built list is not returned.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return Retval
        End Function

        ''' <summary>
        ''' Copies the subset of columns the LoadAll wrapper reads. Canvas and web part margins are
        ''' not set, so layouts from LoadAll keep whatever margin values the newly created object
        ''' already has; LoadById is the path that fills them.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.Web.WebSiteThemeLayout, dr As WebSiteThemeLayoutLoadAll)
            ObjectData.WebSiteThemeLayoutId = dr.WebSiteThemeLayoutId
            ObjectData.Name = dr.Name
            ObjectData.Description = dr.Description
            ObjectData.Css = dr.CSS
            ObjectData.CanvasAlignment = dr.CanvasAlignment
            ObjectData.CanvasMinWidth = dr.CanvasMinWidth
            ObjectData.CanvasMaxWidth = dr.CanvasMaxWidth
            ObjectData.CanvasMinHeight = dr.CanvasMinHeight
            ObjectData.FontSizeBody = dr.FontSizeBody
            ObjectData.FontSizeH1 = dr.FontSizeH1
            ObjectData.FontSizeH2 = dr.FontSizeH2
            ObjectData.FontSizeH3 = dr.FontSizeH3
            ObjectData.FontSizeH4 = dr.FontSizeH4
            ObjectData.InUse = dr.InUse
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
        End Sub

        ''' <summary>
        ''' Follows the same ownership rule as WebSiteThemeLayoutLoadById_DR: the open connection is
        ''' released only when the returned reader is closed.
        ''' </summary>
        Private Function WebSiteThemeLayoutLoadAll_DR() As SqlClient.SqlDataReader
            Dim objConnection As New SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim objCommand As New SqlClient.SqlCommand("WebSiteThemeLayout_LoadAll", objConnection)
            objCommand.CommandType = CommandType.StoredProcedure
            objConnection.Open()
            Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Typed view over the LoadById result set. Each Integer field holds a column position, and
        ''' each property reads the current row at that position through GartaNiaDB's typed getters.
        ''' </summary>
        Private Class WebSiteThemeLayoutLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These are column ordinals, not values. Like any Integer field, each is 0 until
            ''' GetOrdinal assigns it, which would point every getter at the first column.
            ''' </summary>
            Private _WebSiteThemeLayoutId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CSS As Integer
            Private _CanvasAlignment As Integer
            Private _CanvasMinWidth As Integer
            Private _CanvasMaxWidth As Integer
            Private _CanvasMinHeight As Integer
            Private _FontSizeBody As Integer
            Private _FontSizeH1 As Integer
            Private _FontSizeH2 As Integer
            Private _FontSizeH3 As Integer
            Private _FontSizeH4 As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _InUse As Integer
            Private _CanvasTopMargin As Integer
            Private _CanvasRightMargin As Integer
            Private _CanvasBottomMargin As Integer
            Private _CanvasLeftMargin As Integer
            Private _WebPartTopMargin As Integer
            Private _WebPartRightMargin As Integer
            Private _WebPartBottomMargin As Integer
            Private _WebPartLeftMargin As Integer
            Private _WebPartHorizontalMargin As Integer
            Private _WebPartVerticalMargin As Integer

            ''' <summary>
            ''' Looks up each column by name once, so the getters can read by position on every row.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, so the
            ''' procedure's result set must contain all 28 columns named here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeLayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeLayoutId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _CSS = GartaNiaDB.SQLDataReader.GetOrdinal("CSS")
                _CanvasAlignment = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasAlignment")
                _CanvasMinWidth = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMinWidth")
                _CanvasMaxWidth = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMaxWidth")
                _CanvasMinHeight = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMinHeight")
                _FontSizeBody = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeBody")
                _FontSizeH1 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH1")
                _FontSizeH2 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH2")
                _FontSizeH3 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH3")
                _FontSizeH4 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH4")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _CanvasTopMargin = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasTopMargin")
                _CanvasRightMargin = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasRightMargin")
                _CanvasBottomMargin = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasBottomMargin")
                _CanvasLeftMargin = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasLeftMargin")
                _WebPartTopMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartTopMargin")
                _WebPartRightMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartRightMargin")
                _WebPartBottomMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartBottomMargin")
                _WebPartLeftMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartLeftMargin")
                _WebPartHorizontalMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartHorizontalMargin")
                _WebPartVerticalMargin = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartVerticalMargin")
            End Sub

            Public ReadOnly Property WebSiteThemeLayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeLayoutId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property CSS() As String
                Get
                    Return GartaNiaDB.GetString(_CSS)
                End Get
            End Property

            ''' <summary>
            ''' Casts the stored integer straight to the enum. CType does not check that the number
            ''' matches a defined member, so an unlisted value passes through as an undefined enum
            ''' value.
            ''' </summary>
            Public ReadOnly Property CanvasAlignment() As Model.Web.WebSiteThemeLayoutAlignmentType
                Get
                    Return CType(GartaNiaDB.GetInteger(_CanvasAlignment), Model.Web.WebSiteThemeLayoutAlignmentType)
                End Get
            End Property

            Public ReadOnly Property CanvasMinWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMinWidth)
                End Get
            End Property

            Public ReadOnly Property CanvasMaxWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMaxWidth)
                End Get
            End Property

            Public ReadOnly Property CanvasMinHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMinHeight)
                End Get
            End Property

            ''' <summary>
            ''' Font sizes are read as Double, matching the Float type that Save sends them as.
            ''' </summary>
            Public ReadOnly Property FontSizeBody() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeBody)
                End Get
            End Property

            Public ReadOnly Property FontSizeH1() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH1)
                End Get
            End Property

            Public ReadOnly Property FontSizeH2() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH2)
                End Get
            End Property

            Public ReadOnly Property FontSizeH3() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH3)
                End Get
            End Property

            Public ReadOnly Property FontSizeH4() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH4)
                End Get
            End Property

            ''' <summary>
            ''' Returned as stored; values written by Save come from Date.UtcNow, so those are UTC.
            ''' </summary>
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
            ''' InUse is read here, but Save has no parameter for it, so saving a model never sends
            ''' its InUse value.
            ''' </summary>
            Public ReadOnly Property InUse() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_InUse)
                End Get
            End Property

            ''' <summary>
            ''' The margin getters exist only in this wrapper, which is why only LoadById fills
            ''' margins.
            ''' </summary>
            Public ReadOnly Property CanvasTopMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasTopMargin)
                End Get
            End Property

            Public ReadOnly Property CanvasRightMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasRightMargin)
                End Get
            End Property

            Public ReadOnly Property CanvasBottomMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasBottomMargin)
                End Get
            End Property

            Public ReadOnly Property CanvasLeftMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasLeftMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartTopMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartTopMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartRightMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartRightMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartBottomMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartBottomMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartLeftMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartLeftMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartHorizontalMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartHorizontalMargin)
                End Get
            End Property

            Public ReadOnly Property WebPartVerticalMargin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartVerticalMargin)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Typed view over the LoadAll result set, using the same scheme of ordinals and getters as
        ''' WebSiteThemeLayoutLoadById but with no margin columns, so the LoadAll procedure does not
        ''' have to return them.
        ''' </summary>
        Private Class WebSiteThemeLayoutLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _WebSiteThemeLayoutId As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _CSS As Integer
            Private _CanvasAlignment As Integer
            Private _CanvasMinWidth As Integer
            Private _CanvasMaxWidth As Integer
            Private _CanvasMinHeight As Integer
            Private _FontSizeBody As Integer
            Private _FontSizeH1 As Integer
            Private _FontSizeH2 As Integer
            Private _FontSizeH3 As Integer
            Private _FontSizeH4 As Integer
            Private _InUse As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer

            ''' <summary>
            ''' Resolves the 18 columns this wrapper reads; if any is missing from the result set,
            ''' GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeLayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeLayoutId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _CSS = GartaNiaDB.SQLDataReader.GetOrdinal("CSS")
                _CanvasAlignment = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasAlignment")
                _CanvasMinWidth = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMinWidth")
                _CanvasMaxWidth = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMaxWidth")
                _CanvasMinHeight = GartaNiaDB.SQLDataReader.GetOrdinal("CanvasMinHeight")
                _FontSizeBody = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeBody")
                _FontSizeH1 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH1")
                _FontSizeH2 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH2")
                _FontSizeH3 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH3")
                _FontSizeH4 = GartaNiaDB.SQLDataReader.GetOrdinal("FontSizeH4")
                _InUse = GartaNiaDB.SQLDataReader.GetOrdinal("InUse")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            End Sub

            Public ReadOnly Property WebSiteThemeLayoutId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeLayoutId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property CSS() As String
                Get
                    Return GartaNiaDB.GetString(_CSS)
                End Get
            End Property

            ''' <summary>
            ''' Uses the same unchecked conversion from integer to enum as the by-id wrapper.
            ''' </summary>
            Public ReadOnly Property CanvasAlignment() As Model.Web.WebSiteThemeLayoutAlignmentType
                Get
                    Return CType(GartaNiaDB.GetInteger(_CanvasAlignment), Model.Web.WebSiteThemeLayoutAlignmentType)
                End Get
            End Property

            Public ReadOnly Property CanvasMinWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMinWidth)
                End Get
            End Property

            Public ReadOnly Property CanvasMaxWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMaxWidth)
                End Get
            End Property

            Public ReadOnly Property CanvasMinHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CanvasMinHeight)
                End Get
            End Property

            Public ReadOnly Property FontSizeBody() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeBody)
                End Get
            End Property

            Public ReadOnly Property FontSizeH1() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH1)
                End Get
            End Property

            Public ReadOnly Property FontSizeH2() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH2)
                End Get
            End Property

            Public ReadOnly Property FontSizeH3() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH3)
                End Get
            End Property

            Public ReadOnly Property FontSizeH4() As Double
                Get
                    Return GartaNiaDB.GetDouble(_FontSizeH4)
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

        End Class
#End Region

#Region "Delete"

        ''' <summary>
        ''' Runs WebSiteThemeLayout_Delete for the id and returns nothing. The procedure decides how
        ''' an unknown id is handled, and any SqlException it raises reaches the caller after the
        ''' connection has been closed.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeLayoutId As Integer)
            Dim objConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim objCommand As New SqlClient.SqlCommand("WebSiteThemeLayout_Delete", objConnection)
            objCommand.Parameters.Add("@WebSiteThemeLayoutId", SqlDbType.Int).Value = webSiteThemeLayoutId
            objCommand.CommandType = CommandType.StoredProcedure
            Try
                objConnection.Open()
                objCommand.ExecuteNonQuery()
            Finally
                objConnection.Close()
            End Try
        End Sub

#End Region

#Region "Save"
        ''' <summary>
        ''' Inserts or updates through WebSiteThemeLayout_Save, where WebSiteThemeLayoutId = 0 means
        ''' a new layout. It writes the procedure's return value back into the model's id and then
        ''' returns it, so a second save of the same object takes the update branch for the audit
        ''' columns.
        ''' </summary>
        Public Overrides Function Save(WebSiteThemeLayout As Model.Web.WebSiteThemeLayout) As Integer
            Dim objConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim objCommand As New SqlClient.SqlCommand("WebSiteThemeLayout_Save", objConnection)
            With objCommand.Parameters
                .Add("@WebSiteThemeLayoutId", SqlDbType.Int).Value = WebSiteThemeLayout.WebSiteThemeLayoutId
                ' The parameter sizes cap Name at 50 characters and Description at 200.
                .Add("@Name", SqlDbType.NVarChar, 50).Value = WebSiteThemeLayout.Name
                .Add("@Description", SqlDbType.NVarChar, 200).Value = WebSiteThemeLayout.Description
                ' A null Css is sent as an empty string. With no size given, the parameter takes
                ' its length from the value, so a long style sheet is sent whole.
                .Add("@CSS", SqlDbType.NVarChar).Value = If(WebSiteThemeLayout.Css Is Nothing, "", WebSiteThemeLayout.Css)
                ' The enum goes out as its integer value, the same number the wrappers cast back
                ' on load.
                .Add("@CanvasAlignment", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasAlignment
                .Add("@CanvasMinWidth", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasMinWidth
                .Add("@CanvasMaxWidth", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasMaxWidth
                .Add("@CanvasMinHeight", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasMinHeight
                ' Float is SQL Server's double-precision type, matching the Double getters used on
                ' load.
                .Add("@FontSizeBody", SqlDbType.Float).Value = WebSiteThemeLayout.FontSizeBody
                .Add("@FontSizeH1", SqlDbType.Float).Value = WebSiteThemeLayout.FontSizeH1
                .Add("@FontSizeH2", SqlDbType.Float).Value = WebSiteThemeLayout.FontSizeH2
                .Add("@FontSizeH3", SqlDbType.Float).Value = WebSiteThemeLayout.FontSizeH3
                .Add("@FontSizeH4", SqlDbType.Float).Value = WebSiteThemeLayout.FontSizeH4
                .Add("@CanvasTopMargin", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasTopMargin
                .Add("@CanvasRightMargin", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasRightMargin
                .Add("@CanvasBottomMargin", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasBottomMargin
                .Add("@CanvasLeftMargin", SqlDbType.Int).Value = WebSiteThemeLayout.CanvasLeftMargin
                ' The audit columns switch on whether the layout is new. With id 0, Created is the
                ' current UTC time and CreatedBy is the provider's UserId. With an existing id
                ' such as 12, the model's own Created and CreatedBy are sent back, and the helper
                ' may turn Created into DBNull.
                .Add("@Created", SqlDbType.DateTime).Value = If(WebSiteThemeLayout.WebSiteThemeLayoutId = 0, Date.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemeLayout.Created))
                .Add("@CreatedBy", SqlDbType.Int).Value = If(WebSiteThemeLayout.WebSiteThemeLayoutId = 0, DatabaseProvider.UserId, WebSiteThemeLayout.CreatedBy)
                ' The edit columns mirror this. A new layout sends its own LastEdited and
                ' LastEditedBy, passed through the helpers that can yield DBNull, while an
                ' existing one gets the current UTC time and the provider's UserId. Saving id 12
                ' therefore stamps LastEdited with Date.UtcNow and sends Created as loaded.
                .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebSiteThemeLayout.WebSiteThemeLayoutId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebSiteThemeLayout.LastEdited), Date.UtcNow)
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebSiteThemeLayout.WebSiteThemeLayoutId = 0, Functions.[Integer].GetIntegerOrDBNull(WebSiteThemeLayout.LastEditedBy), DatabaseProvider.UserId)
                .Add("@WebPartTopMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartTopMargin
                .Add("@WebPartRightMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartRightMargin
                .Add("@WebPartBottomMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartBottomMargin
                .Add("@WebPartLeftMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartLeftMargin
                .Add("@WebPartHorizontalMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartHorizontalMargin
                .Add("@WebPartVerticalMargin", SqlDbType.Int).Value = WebSiteThemeLayout.WebPartVerticalMargin
                ' Receives the id that the procedure RETURNs, on both insert and update.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            objCommand.CommandType = CommandType.StoredProcedure
            Try
                objConnection.Open()
                objCommand.ExecuteNonQuery()
            Finally
                ' Closed in Finally so a failed save still releases the connection. On failure the
                ' exception propagates before the model's id is touched.
                objConnection.Close()
            End Try
            ' Replaces the model's id with the returned value, which is how a new layout receives
            ' its database id.
            WebSiteThemeLayout.WebSiteThemeLayoutId = CType(objCommand.Parameters("@ReturnId").Value, Integer)
            objConnection.Dispose()
            Return WebSiteThemeLayout.WebSiteThemeLayoutId
        End Function
#End Region

    End Class

End Namespace
