' Maps web part area side design records between SQL Server stored procedures and the model object
' of the same name, as the database-backed implementation of the abstract provider it inherits.
' Each public method opens its own connection from the provider's connection string, runs one
' stored procedure and closes the connection before returning. The loaders get a SqlDataReader
' from a private _DR helper, wrap it in a nested wrapper class that resolves column positions by
' name, and copy each row into a model object through a FillProperties overload. Save sends every
' field as a parameter and writes the procedure's return value back into the object's id.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Web
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web

    ''' <summary>
    ''' Database implementation of the side design provider; every operation here goes through one
    ''' of four stored procedures named WebPartAreaSideDesign_LoadById, _LoadAll,
    ''' _LoadByWebPartAreaDesignId, _Save and _Delete.
    ''' </summary>
    Public Class WebPartAreaSideDesign
        Inherits Providers.Web.WebPartAreaSideDesign

        ''' <summary>
        ''' The provider handed in is kept by the base class and read back through DatabaseProvider
        ''' for the connection string.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database Provider type so ConnectionString is
        ''' reachable; CType throws InvalidCastException if the provider passed to the constructor
        ''' is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#Region "Public Methods"

        ''' <summary>
        ''' Returns the single record with the given id, or Nothing when the procedure yields no
        ''' row; only the first row is read even if several come back.
        ''' </summary>
        Public Overrides Function LoadById(WebPartAreaSideDesignId As Integer) As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign

            ' Declared before the Try so the Finally block can see it; it stays Nothing if opening
            ' the reader throws.
            Dim dr As WebPartAreaSideDesignLoadById = Nothing

            Try
                ' The helper opens the connection and returns a live reader; the wrapper is then
                ' the only handle through which the reader and its connection get closed.
                dr = New WebPartAreaSideDesignLoadById(WebPartAreaSideDesignLoadById_DR(WebPartAreaSideDesignId))

                If dr.Read Then
                    ' Built with the constructor here, whereas the list loaders obtain new objects
                    ' through Create.
                    LoadById = New GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign(DatabaseProvider)
                    FillProperties(LoadById, dr)
                Else
                    ' An unknown id is not an error: callers must check for Nothing.
                    LoadById = Nothing
                End If
            Finally
                ' Guards the case where WebPartAreaSideDesignLoadById_DR threw before the wrapper
                ' existed, so Close is only called on a real object.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
        End Function

        ''' <summary>
        ''' Copies all twelve columns of the current row into the model object; the three
        ''' FillProperties overloads are identical except for the wrapper type, so a new column has
        ''' to be added to all three and to each wrapper.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign, ByVal dr As WebPartAreaSideDesignLoadById)
            With ObjectData
                .WebPartAreaSideDesignId = dr.WebPartAreaSideDesignId
                .WebPartAreaDesignId = dr.WebPartAreaDesignId
                .SideType = dr.SideType
                .Margin = dr.Margin
                .BorderStyle = dr.BorderStyle
                .BorderSize = dr.BorderSize
                .BorderColor = dr.BorderColor
                .Padding = dr.Padding
                .HorizontalCorner = dr.HorizontalCorner
                .VerticalCorner = dr.VerticalCorner
                .BorderColorTypeId = dr.BorderColorTypeId
                .BorderColorVariant = dr.BorderColorVariant
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and starts the LoadById procedure, handing back the open reader; the
        ''' caller owns it and must close it.
        ''' </summary>
        Private Function WebPartAreaSideDesignLoadById_DR(WebPartAreaSideDesignId As Integer) As SqlDataReader
            Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)

            Dim sqlCommand As New SqlCommand("WebPartAreaSideDesign_LoadById", sqlConnection)
            sqlCommand.CommandType = System.Data.CommandType.StoredProcedure

            With sqlCommand.Parameters
                ' The id is passed as a typed Int parameter rather than concatenated into SQL
                ' text.
                .Add("@WebPartAreaSideDesignId", SqlDbType.Int).Value = WebPartAreaSideDesignId
            End With

            sqlConnection.Open()

            ' CloseConnection ties the connection to the reader, so closing the reader also closes
            ' the connection; without it the connection opened above would stay open after
            ' LoadById finishes.
            Return sqlCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs the delete procedure for one id and returns nothing; the row count and any effect
        ''' of an id that does not exist are left to the procedure.
        ''' </summary>
        Public Overrides Sub Delete(WebPartAreaSideDesignId As Integer)
            Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("WebPartAreaSideDesign_Delete", sqlConnection)

            With sqlCommand.Parameters
                .Add("@WebPartAreaSideDesignId", SqlDbType.Int).Value = WebPartAreaSideDesignId
            End With

            ' The command type only has to be set before execution, so setting it after the
            ' parameters makes no difference.
            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()
            ' The Finally closes the connection even when the procedure raises an error, and the
            ' error still propagates to the caller.
            Try
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

        End Sub


        ''' <summary>
        ''' Sends every field of the object to the save procedure and returns the id the procedure
        ''' reports; the same object is updated in place with that id.
        ''' </summary>
        Public Overrides Function Save(WebPartAreaSideDesign As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign) As Integer
            Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("WebPartAreaSideDesign_Save", sqlConnection)

            With sqlCommand.Parameters
                ' The current id is sent as is; how an id of zero or an existing id is treated is
                ' decided by the procedure.
                .Add("@WebPartAreaSideDesignId", SqlDbType.Int).Value = WebPartAreaSideDesign.WebPartAreaSideDesignId
                .Add("@WebPartAreaDesignId", SqlDbType.Int).Value = WebPartAreaSideDesign.WebPartAreaDesignId
                .Add("@SideType", SqlDbType.Int).Value = WebPartAreaSideDesign.SideType
                .Add("@Margin", SqlDbType.Int).Value = WebPartAreaSideDesign.Margin
                .Add("@BorderStyle", SqlDbType.Int).Value = WebPartAreaSideDesign.BorderStyle
                .Add("@BorderSize", SqlDbType.Int).Value = WebPartAreaSideDesign.BorderSize
                ' ADO.NET does not send a parameter whose Value is Nothing, which would make the
                ' procedure fail for a missing argument, so a null colour becomes an empty string;
                ' values longer than 50 characters do not fit the declared NVarChar size.
                .Add("@BorderColor", SqlDbType.NVarChar, 50).Value = If(WebPartAreaSideDesign.BorderColor, String.Empty)
                .Add("@Padding", SqlDbType.Int).Value = WebPartAreaSideDesign.Padding
                .Add("@HorizontalCorner", SqlDbType.Int).Value = WebPartAreaSideDesign.HorizontalCorner
                .Add("@VerticalCorner", SqlDbType.Int).Value = WebPartAreaSideDesign.VerticalCorner
                .Add("@BorderColorTypeId", SqlDbType.Int).Value = WebPartAreaSideDesign.BorderColorTypeId
                .Add("@BorderColorVariant", SqlDbType.Int).Value = WebPartAreaSideDesign.BorderColorVariant
                ' ReturnValue direction captures the procedure's RETURN value rather than a result
                ' set or output parameter.
                .Add("@ReturnId", SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            End With

            sqlCommand.CommandType = Data.CommandType.StoredProcedure

            sqlConnection.Open()
            Try
                ' ExecuteNonQuery is used because only the return value matters; it is filled in
                ' once execution completes.
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

            ' Reading the parameter after the connection is closed works because the value is
            ' already stored on the command; for example, if the procedure returns 17, the
            ' object's id becomes 17 and 17 is returned, while a procedure ending without RETURN
            ' yields 0, which would be written here.
            WebPartAreaSideDesign.WebPartAreaSideDesignId = CInt(sqlCommand.Parameters("@ReturnId").Value)


            ' Releases the connection object after it was closed in the Finally block above; it is
            ' not reached if execution threw.
            sqlConnection.Dispose()

            Return WebPartAreaSideDesign.WebPartAreaSideDesignId
        End Function

        ''' <summary>
        ''' Returns every record as a new list; with no rows the list is empty, never Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
            Dim data As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
            Dim dr As WebPartAreaSideDesignLoadAll = Nothing

            Try
                ' WebPartAreaSideDesignLoadAll_DR takes no arguments, so it is called here without
                ' parentheses.
                dr = New WebPartAreaSideDesignLoadAll(WebPartAreaSideDesignLoadAll_DR)

                ' Each pass creates a fresh model object, so no two list entries share state.
                While dr.Read

                    Dim dataLoad As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign = GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign.Create(DatabaseProvider)
                    FillProperties(dataLoad, dr)
                    data.Add(dataLoad)

                End While
            Finally
                ' Closing the wrapper closes the reader and, through CloseConnection, the
                ' connection, also when filling an object throws part way through the loop.
                If dr IsNot Nothing Then
                    dr.Close()
                End If

            End Try

            Return data
        End Function

        ''' <summary>
        ''' Same mapping as the LoadById overload, chosen at compile time because dr is typed as
        ''' WebPartAreaSideDesignLoadAll.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign, ByVal dr As WebPartAreaSideDesignLoadAll)
            With ObjectData
                .WebPartAreaSideDesignId = dr.WebPartAreaSideDesignId
                .WebPartAreaDesignId = dr.WebPartAreaDesignId
                .SideType = dr.SideType
                .Margin = dr.Margin
                .BorderStyle = dr.BorderStyle
                .BorderSize = dr.BorderSize
                .BorderColor = dr.BorderColor
                .Padding = dr.Padding
                .HorizontalCorner = dr.HorizontalCorner
                .VerticalCorner = dr.VerticalCorner
                .BorderColorTypeId = dr.BorderColorTypeId
                .BorderColorVariant = dr.BorderColorVariant
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and starts the LoadAll procedure, which takes no parameters; the
        ''' returned reader closes the connection when it is closed.
        ''' </summary>
        Private Function WebPartAreaSideDesignLoadAll_DR() As SqlDataReader
            Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)

            Dim sqlCommand As New SqlCommand("WebPartAreaSideDesign_LoadAll", sqlConnection)
            sqlCommand.CommandType = System.Data.CommandType.StoredProcedure


            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Returns all records belonging to one parent area design, in the order the procedure
        ''' yields them; an id with no children gives an empty list.
        ''' </summary>
        Public Overrides Function LoadByWebPartAreaDesignId(webPartAreaDesignId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
            Dim data As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign)
            Dim dr As WebPartAreaSideDesignLoadByWebPartAreaDesignId = Nothing

            Try
                ' The parent id goes to the helper, which passes it as the procedure's only
                ' parameter.
                dr = New WebPartAreaSideDesignLoadByWebPartAreaDesignId(WebPartAreaSideDesignLoadByWebPartAreaDesignId_DR(webPartAreaDesignId))

                While dr.Read

                    Dim dataLoad As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign = GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign.Create(DatabaseProvider)
                    FillProperties(dataLoad, dr)
                    data.Add(dataLoad)

                End While
            Finally
                ' Same cleanup as LoadAll: the check covers a failure while opening, and Close
                ' releases the connection.
                If dr IsNot Nothing Then
                    dr.Close()
                End If

            End Try

            ' The list is returned after the reader is closed, so the caller never holds an open
            ' connection.
            Return data
        End Function

        ''' <summary>
        ''' Third copy of the row mapping, selected because dr is typed as
        ''' WebPartAreaSideDesignLoadByWebPartAreaDesignId.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebPartAreaSideDesign, ByVal dr As WebPartAreaSideDesignLoadByWebPartAreaDesignId)
            With ObjectData
                .WebPartAreaSideDesignId = dr.WebPartAreaSideDesignId
                .WebPartAreaDesignId = dr.WebPartAreaDesignId
                .SideType = dr.SideType
                .Margin = dr.Margin
                .BorderStyle = dr.BorderStyle
                .BorderSize = dr.BorderSize
                .BorderColor = dr.BorderColor
                .Padding = dr.Padding
                .HorizontalCorner = dr.HorizontalCorner
                .VerticalCorner = dr.VerticalCorner
                .BorderColorTypeId = dr.BorderColorTypeId
                .BorderColorVariant = dr.BorderColorVariant
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and starts the filtered procedure; the caller must close the reader
        ''' to close the connection.
        ''' </summary>
        Private Function WebPartAreaSideDesignLoadByWebPartAreaDesignId_DR(webPartAreaDesignId As Integer) As SqlDataReader
            Dim sqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)

            Dim sqlCommand As New SqlCommand("WebPartAreaSideDesign_LoadByWebPartAreaDesignId", sqlConnection)
            sqlCommand.CommandType = System.Data.CommandType.StoredProcedure

            With sqlCommand.Parameters
                ' The parameter name is @WebPartAreaDesignId, the parent key, not the side
                ' design's own id.
                .Add("@WebPartAreaDesignId", SqlDbType.Int).Value = webPartAreaDesignId
            End With

            sqlConnection.Open()

            Return sqlCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        End Function

#End Region

#Region "Nested classes: Stored procedure wrapper classes"

        ''' <summary>
        ''' Typed view over the LoadById reader: it resolves each column's position once and then
        ''' exposes the current row's values as properties.
        ''' </summary>
        Private Class WebPartAreaSideDesignLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column ordinals, the positions of the columns in the result set,
            ''' not the values themselves.
            ''' </summary>
            Private _WebPartAreaSideDesignId As Integer
            Private _WebPartAreaDesignId As Integer
            Private _SideType As Integer
            Private _Margin As Integer
            Private _BorderStyle As Integer
            Private _BorderSize As Integer
            Private _BorderColor As Integer
            Private _Padding As Integer
            Private _HorizontalCorner As Integer
            Private _VerticalCorner As Integer
            Private _BorderColorTypeId As Integer
            Private _BorderColorVariant As Integer


            ''' <summary>
            ''' The reader is handed to the base class, which is where GartaNiaDB and its reader
            ''' come from.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up every column position by name; SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the procedure's result set lacks one of these column
            ''' names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaSideDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaSideDesignId")
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _SideType = GartaNiaDB.SQLDataReader.GetOrdinal("SideType")
                _Margin = GartaNiaDB.SQLDataReader.GetOrdinal("Margin")
                _BorderStyle = GartaNiaDB.SQLDataReader.GetOrdinal("BorderStyle")
                _BorderSize = GartaNiaDB.SQLDataReader.GetOrdinal("BorderSize")
                ' Stored as an Integer like the others because it is a position; the value itself
                ' is read as a string by the BorderColor property.
                _BorderColor = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColor")
                _Padding = GartaNiaDB.SQLDataReader.GetOrdinal("Padding")
                _HorizontalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("HorizontalCorner")
                _VerticalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("VerticalCorner")
                _BorderColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorTypeId")
                _BorderColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorVariant")

            End Sub


            ''' <summary>
            ''' Each getter reads from whatever row the reader is currently on, so it is only
            ''' meaningful after Read has returned True.
            ''' </summary>
            Public ReadOnly Property WebPartAreaSideDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaSideDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Public ReadOnly Property SideType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SideType)
                End Get
            End Property

            Public ReadOnly Property Margin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Margin)
                End Get
            End Property

            Public ReadOnly Property BorderStyle() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderStyle)
                End Get
            End Property

            Public ReadOnly Property BorderSize() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderSize)
                End Get
            End Property

            ''' <summary>
            ''' The only string column; FillProperties assigns it straight to the model's
            ''' BorderColor.
            ''' </summary>
            Public ReadOnly Property BorderColor() As String
                Get
                    Return GartaNiaDB.GetString(_BorderColor)
                End Get
            End Property

            Public ReadOnly Property Padding() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Padding)
                End Get
            End Property

            Public ReadOnly Property HorizontalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HorizontalCorner)
                End Get
            End Property

            Public ReadOnly Property VerticalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_VerticalCorner)
                End Get
            End Property

            Public ReadOnly Property BorderColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderColorTypeId)
                End Get
            End Property

            Public ReadOnly Property BorderColorVariant() As Integer
                Get
                    ' Read last in FillProperties, but the order of reads does not matter because
                    ' each getter uses its own ordinal.
                    Return GartaNiaDB.GetInteger(_BorderColorVariant)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same column layout and getters as the LoadById wrapper, used for the rows of the LoadAll
        ''' procedure so that FillProperties can pick its overload by type.
        ''' </summary>
        Private Class WebPartAreaSideDesignLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebPartAreaSideDesignId As Integer
            Private _WebPartAreaDesignId As Integer
            Private _SideType As Integer
            Private _Margin As Integer
            Private _BorderStyle As Integer
            Private _BorderSize As Integer
            Private _BorderColor As Integer
            Private _Padding As Integer
            Private _HorizontalCorner As Integer
            Private _VerticalCorner As Integer
            Private _BorderColorTypeId As Integer
            Private _BorderColorVariant As Integer


            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names looked up here must match the columns the LoadAll procedure returns, the
            ''' same twelve as in the LoadById wrapper.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaSideDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaSideDesignId")
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _SideType = GartaNiaDB.SQLDataReader.GetOrdinal("SideType")
                _Margin = GartaNiaDB.SQLDataReader.GetOrdinal("Margin")
                _BorderStyle = GartaNiaDB.SQLDataReader.GetOrdinal("BorderStyle")
                _BorderSize = GartaNiaDB.SQLDataReader.GetOrdinal("BorderSize")
                _BorderColor = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColor")
                _Padding = GartaNiaDB.SQLDataReader.GetOrdinal("Padding")
                _HorizontalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("HorizontalCorner")
                _VerticalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("VerticalCorner")
                _BorderColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorTypeId")
                _BorderColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorVariant")

            End Sub


            Public ReadOnly Property WebPartAreaSideDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaSideDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Public ReadOnly Property SideType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SideType)
                End Get
            End Property

            Public ReadOnly Property Margin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Margin)
                End Get
            End Property

            Public ReadOnly Property BorderStyle() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderStyle)
                End Get
            End Property

            Public ReadOnly Property BorderSize() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderSize)
                End Get
            End Property

            Public ReadOnly Property BorderColor() As String
                Get
                    ' Returns the colour text of the current row, read through
                    ' GartaNiaDB.GetString at the stored position.
                    Return GartaNiaDB.GetString(_BorderColor)
                End Get
            End Property

            Public ReadOnly Property Padding() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Padding)
                End Get
            End Property

            Public ReadOnly Property HorizontalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HorizontalCorner)
                End Get
            End Property

            Public ReadOnly Property VerticalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_VerticalCorner)
                End Get
            End Property

            Public ReadOnly Property BorderColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderColorTypeId)
                End Get
            End Property

            Public ReadOnly Property BorderColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderColorVariant)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Wrapper for the rows of the procedure filtered by parent area design, with the same
        ''' columns as the other two wrappers.
        ''' </summary>
        Private Class WebPartAreaSideDesignLoadByWebPartAreaDesignId
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebPartAreaSideDesignId As Integer
            Private _WebPartAreaDesignId As Integer
            Private _SideType As Integer
            Private _Margin As Integer
            Private _BorderStyle As Integer
            Private _BorderSize As Integer
            Private _BorderColor As Integer
            Private _Padding As Integer
            Private _HorizontalCorner As Integer
            Private _VerticalCorner As Integer
            Private _BorderColorTypeId As Integer
            Private _BorderColorVariant As Integer


            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the same twelve column names, so the filtered procedure must return them
            ''' all.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaSideDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaSideDesignId")
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _SideType = GartaNiaDB.SQLDataReader.GetOrdinal("SideType")
                _Margin = GartaNiaDB.SQLDataReader.GetOrdinal("Margin")
                _BorderStyle = GartaNiaDB.SQLDataReader.GetOrdinal("BorderStyle")
                _BorderSize = GartaNiaDB.SQLDataReader.GetOrdinal("BorderSize")
                _BorderColor = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColor")
                _Padding = GartaNiaDB.SQLDataReader.GetOrdinal("Padding")
                _HorizontalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("HorizontalCorner")
                _VerticalCorner = GartaNiaDB.SQLDataReader.GetOrdinal("VerticalCorner")
                _BorderColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorTypeId")
                _BorderColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BorderColorVariant")

            End Sub


            Public ReadOnly Property WebPartAreaSideDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaSideDesignId)
                End Get
            End Property

            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Public ReadOnly Property SideType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SideType)
                End Get
            End Property

            Public ReadOnly Property Margin() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Margin)
                End Get
            End Property

            Public ReadOnly Property BorderStyle() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderStyle)
                End Get
            End Property

            Public ReadOnly Property BorderSize() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderSize)
                End Get
            End Property

            Public ReadOnly Property BorderColor() As String
                Get
                    ' Like its counterparts in the other wrappers, this getter returns a String,
                    ' while every other getter returns an Integer.
                    Return GartaNiaDB.GetString(_BorderColor)
                End Get
            End Property

            Public ReadOnly Property Padding() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Padding)
                End Get
            End Property

            Public ReadOnly Property HorizontalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_HorizontalCorner)
                End Get
            End Property

            Public ReadOnly Property VerticalCorner() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_VerticalCorner)
                End Get
            End Property

            Public ReadOnly Property BorderColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BorderColorTypeId)
                End Get
            End Property

            Public ReadOnly Property BorderColorVariant() As Integer
                Get
                    ' Last column copied by the matching FillProperties overload.
                    Return GartaNiaDB.GetInteger(_BorderColorVariant)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
