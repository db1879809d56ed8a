' Maps theme background image records between SQL Server stored procedures and the model's
' WebSiteThemeBackgroundImage objects, overriding the web provider's load, save and delete
' operations. Each load follows the same path: a private _DR function opens a connection and
' returns a reader tied to it, a nested wrapper class resolves column ordinals by name and exposes
' typed integer getters, and a FillProperties overload copies the ten columns onto a new model
' object. Save and Delete open their own connection, run one procedure and close it in a Finally
' block. No connection or reader is kept between calls; each one builds its connection from the
' provider's connection string.
Imports GartaNia.Fundamentals.Model.Web
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' Database-backed provider for background images; each public operation runs one named stored
    ''' procedure, and every column it sends or reads travels as a SqlDbType.Int value.
    ''' </summary>
    Public Class WebSiteThemeBackgroundImage
        Inherits Providers.Web.WebSiteThemeBackgroundImage

#Region "Constructors"

        ''' <summary>
        ''' Hands the provider to the base class, which exposes it as Provider; DatabaseProvider
        ''' reads it back later for the connection string.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' Exposes the inherited Provider as this namespace's Provider type so ConnectionString can
        ''' be reached; every operation in this class builds its SqlConnection from it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Me.Provider
            End Get
        End Property

#End Region

#Region "Load"

        ''' <summary>
        ''' Returns the matching image, or Nothing when the procedure yields no row; if it yields
        ''' several rows, only the first is read and the rest are discarded when the reader closes.
        ''' </summary>
        Public Overrides Function LoadById(webSiteThemeBackgroundImageId As Integer) As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage
            Dim result As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage = Nothing

            Dim dr As WebSiteThemeBackgroundImageLoadById = Nothing
            Try
                ' If the _DR call throws, dr stays Nothing and the Finally skips Close; in that
                ' case the _DR function has already closed its own connection before rethrowing.
                dr = New WebSiteThemeBackgroundImageLoadById(WebSiteThemeBackgroundImageLoadById_DR(webSiteThemeBackgroundImageId))
                If dr.Read Then
                    ' Built with the constructor, whereas LoadAll and LoadByParentId obtain their
                    ' objects through the Create factory.
                    result = New GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return result
        End Function

        ''' <summary>
        ''' One of three FillProperties overloads; the compiler picks this one because dr is typed
        ''' as the LoadById wrapper. Every model field is overwritten from the current row, so it
        ''' must run only after Read has returned True.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage, dr As WebSiteThemeBackgroundImageLoadById)
            ObjectData.WebSiteThemeBackgroundImageId = dr.WebSiteThemeBackgroundImageId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.BackgroundType = dr.BackgroundType
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Position = dr.Position
            ObjectData.PositionX = dr.PositionX
            ObjectData.PositionY = dr.PositionY
            ObjectData.Repeat = dr.Repeat
            ObjectData.Index = dr.Index
        End Sub

        ''' <summary>
        ''' Opens the connection before returning, so the caller receives a reader positioned before
        ''' the first row, ready for Read.
        ''' </summary>
        Private Function WebSiteThemeBackgroundImageLoadById_DR(webSiteThemeBackgroundImageId As Integer) As SqlDataReader
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("WebSiteThemeBackgroundImage_LoadById", mySqlConnection) With {
                .CommandType = CommandType.StoredProcedure
            }
            ' Typed as Int so the value goes to the procedure as a 32-bit integer parameter rather
            ' than having its type inferred from the object.
            mySqlCommand.Parameters.Add("@WebSiteThemeBackgroundImageId", SqlDbType.Int).Value = webSiteThemeBackgroundImageId

            mySqlConnection.Open()
            ' CommandBehavior.CloseConnection ties the connection's life to the returned reader:
            ' closing the reader also closes the connection. This method closes it only when the
            ' procedure fails to run, so the caller must always close the reader, as LoadById does
            ' in its Finally block.
            Try
                Return mySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                mySqlConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Row adapter over the LoadById result set; its fields cache column positions so each
        ''' getter reads by ordinal instead of looking up a column name on every row.
        ''' </summary>
        Private Class WebSiteThemeBackgroundImageLoadById
            Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#End Region

#Region "Indexes"

            ''' <summary>
            ''' Zero-based column positions filled by GetOrdinal; they hold 0 until it runs, which
            ''' would point every getter at the first column.
            ''' </summary>
            Private _WebSiteThemeBackgroundImageId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _BackgroundType As Integer
            Private _WebFileId As Integer
            Private _Position As Integer
            Private _PositionX As Integer
            Private _PositionY As Integer
            Private _Repeat As Integer
            Private _Index As Integer
#End Region

            ''' <summary>
            ''' Resolves each column by name, so the procedure may return its columns in any order;
            ''' a column missing from the result set makes SqlDataReader.GetOrdinal throw
            ''' IndexOutOfRangeException. The getters below rely on these values having been set
            ''' first.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeBackgroundImageId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeBackgroundImageId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _BackgroundType = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundType")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PositionX = GartaNiaDB.SQLDataReader.GetOrdinal("PositionX")
                _PositionY = GartaNiaDB.SQLDataReader.GetOrdinal("PositionY")
                _Repeat = GartaNiaDB.SQLDataReader.GetOrdinal("Repeat")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
            End Sub

            Public ReadOnly Property WebSiteThemeBackgroundImageId As Integer
                Get
                    ' Each getter reads the row the reader is currently on at its cached ordinal
                    ' through GartaNiaDB.GetInteger, so the value changes after every Read.
                    Return GartaNiaDB.GetInteger(_WebSiteThemeBackgroundImageId)
                End Get
            End Property
            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property BackgroundType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundType)
                End Get
            End Property
            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property
            Public ReadOnly Property Position As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property
            Public ReadOnly Property PositionX As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionX)
                End Get
            End Property
            Public ReadOnly Property PositionY As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionY)
                End Get
            End Property
            Public ReadOnly Property Repeat As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Repeat)
                End Get
            End Property
            Public ReadOnly Property [Index] As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property
        End Class

#End Region

#Region "Delete"

        ''' <summary>
        ''' Runs the delete procedure for one id; the row count from ExecuteNonQuery is discarded,
        ''' so deleting an id that no longer exists is not reported by this method.
        ''' </summary>
        Public Overrides Sub Delete(webSiteThemeBackgroundImageId As Integer)
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("WebSiteThemeBackgroundImage_Delete", mySqlConnection)
            mySqlCommand.Parameters.Add("@webSiteThemeBackgroundImageId", SqlDbType.Int).Value = webSiteThemeBackgroundImageId
            ' Only has to be set before ExecuteNonQuery, so setting it after the parameter is
            ' added is fine.
            mySqlCommand.CommandType = CommandType.StoredProcedure

            ' Opened outside the Try: if Open fails there is no open connection for the Finally to
            ' close.
            mySqlConnection.Open()
            Try
                mySqlCommand.ExecuteNonQuery()
            Finally
                mySqlConnection.Close()
            End Try
        End Sub

#End Region

#Region "Save"

        ''' <summary>
        ''' Sends every field to one save procedure and takes the procedure's RETURN value as the
        ''' record id, writing it back onto the passed object and returning it. For example, if the
        ''' procedure returns 57, the object leaves with WebSiteThemeBackgroundImageId = 57 and the
        ''' function returns 57.
        ''' </summary>
        Public Overrides Function Save(WebSiteThemeBackgroundImage As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage) As Integer
            Dim mySqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("WebSiteThemeBackgroundImage_Save", mySqlConnection)
            With mySqlCommand.Parameters
                .Add("@WebSiteThemeBackgroundImageId", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.WebSiteThemeBackgroundImageId
                .Add("@ParentId", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.ParentId
                .Add("@ParentType", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.ParentType
                .Add("@BackgroundType", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.BackgroundType
                .Add("@WebFileId", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.WebFileId
                .Add("@Position", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.Position
                .Add("@PositionX", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.PositionX
                .Add("@PositionY", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.PositionY
                .Add("@Repeat", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.Repeat
                .Add("@Index", SqlDbType.Int).Value = WebSiteThemeBackgroundImage.Index

                ' ReturnValue direction binds this parameter to the procedure's integer RETURN
                ' status whatever its name; it must be in the collection for the read after
                ' execution to find it.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            mySqlCommand.CommandType = CommandType.StoredProcedure

            mySqlConnection.Open()
            Try
                mySqlCommand.ExecuteNonQuery()
            Finally
                mySqlConnection.Close()
            End Try

            ' Return parameters are filled once ExecuteNonQuery completes, so reading them after
            ' the connection has closed is valid. A SQL Server procedure with no RETURN statement
            ' returns 0, and the object's id would then become 0.
            WebSiteThemeBackgroundImage.WebSiteThemeBackgroundImageId = CInt(mySqlCommand.Parameters("@ReturnId").Value)
            ' Releases the connection object; the connection itself was already closed in the
            ' Finally above.
            CType(mySqlConnection, IDisposable).Dispose()

            Return WebSiteThemeBackgroundImage.WebSiteThemeBackgroundImageId
        End Function

#End Region

#Region "LoadAll"

        ''' <summary>
        ''' Returns every row the procedure yields as a new list; when there are no rows the list is
        ''' empty, never Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
            Dim dr As WebSiteThemeBackgroundImageLoadAll = Nothing

            Try
                ' The parameterless _DR function is called without parentheses, which VB allows;
                ' its reader is passed straight into the wrapper, which is closed in the Finally.
                dr = New WebSiteThemeBackgroundImageLoadAll(WebSiteThemeBackgroundImageLoadAll_DR)

                While dr.Read
                    ' A new object per row, created through the factory with the database
                    ' provider, then filled and appended in reader order.
                    Dim tmp As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage = GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage.Create(DatabaseProvider)
                    FillProperties(tmp, dr)
                    result.Add(tmp)
                End While

            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same column-to-field copy as the LoadById overload, selected by the LoadAll wrapper
        ''' type; a new column has to be added to all three overloads and all three wrappers to be
        ''' loaded everywhere.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage, dr As WebSiteThemeBackgroundImageLoadAll)
            ObjectData.WebSiteThemeBackgroundImageId = dr.WebSiteThemeBackgroundImageId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.BackgroundType = dr.BackgroundType
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Position = dr.Position
            ObjectData.PositionX = dr.PositionX
            ObjectData.PositionY = dr.PositionY
            ObjectData.Repeat = dr.Repeat
            ObjectData.Index = dr.Index
        End Sub

        ''' <summary>
        ''' Takes no parameters, so which rows come back and in what order is decided entirely by
        ''' the procedure.
        ''' </summary>
        Private Function WebSiteThemeBackgroundImageLoadAll_DR() As SqlDataReader
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("WebSiteThemeBackgroundImage_LoadAll", mySqlConnection)
            mySqlCommand.CommandType = CommandType.StoredProcedure

            mySqlConnection.Open()
            Try
                Return mySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                mySqlConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same column set as the LoadById wrapper; as a separate type it holds its own ordinal
        ''' cache and selects its own FillProperties overload.
        ''' </summary>
        Private Class WebSiteThemeBackgroundImageLoadAll
            Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#End Region

#Region "Indexes"
            Private _WebSiteThemeBackgroundImageId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _BackgroundType As Integer
            Private _WebFileId As Integer
            Private _Position As Integer
            Private _PositionX As Integer
            Private _PositionY As Integer
            Private _Repeat As Integer
            Private _Index As Integer
#End Region

            ''' <summary>
            ''' Same name-based lookup as the LoadById wrapper, applied to the LoadAll result set; a
            ''' missing column fails here before any row is copied.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeBackgroundImageId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeBackgroundImageId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _BackgroundType = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundType")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PositionX = GartaNiaDB.SQLDataReader.GetOrdinal("PositionX")
                _PositionY = GartaNiaDB.SQLDataReader.GetOrdinal("PositionY")
                _Repeat = GartaNiaDB.SQLDataReader.GetOrdinal("Repeat")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
            End Sub

            Public ReadOnly Property WebSiteThemeBackgroundImageId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeBackgroundImageId)
                End Get
            End Property
            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property BackgroundType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundType)
                End Get
            End Property
            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property
            Public ReadOnly Property Position As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property
            Public ReadOnly Property PositionX As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionX)
                End Get
            End Property
            Public ReadOnly Property PositionY As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionY)
                End Get
            End Property
            Public ReadOnly Property Repeat As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Repeat)
                End Get
            End Property
            Public ReadOnly Property [Index] As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

        End Class

#End Region

#Region "LoadByParentId"

        ''' <summary>
        ''' Passes the parent type and id to the procedure, which does the filtering; the result is
        ''' an empty list when it returns no rows.
        ''' </summary>
        Public Overrides Function LoadByParentId(parentType As Integer, parentId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage)
            Dim dr As WebSiteThemeBackgroundImageLoadByParentId = Nothing

            Try
                ' Arguments go in the order parentType, parentId to match the _DR signature; both
                ' are Integer, so swapping them would still compile and would query the wrong
                ' parent.
                dr = New WebSiteThemeBackgroundImageLoadByParentId(WebSiteThemeBackgroundImageLoadByParentId_DR(parentType, parentId))
                While dr.Read
                    Dim tmp As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage = GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage.Create(DatabaseProvider)
                    FillProperties(tmp, dr)
                    result.Add(tmp)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Overload for the LoadByParentId wrapper; copies the same ten columns as the other two.
        ''' </summary>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebSiteThemeBackgroundImage, dr As WebSiteThemeBackgroundImageLoadByParentId)
            ObjectData.WebSiteThemeBackgroundImageId = dr.WebSiteThemeBackgroundImageId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.BackgroundType = dr.BackgroundType
            ObjectData.WebFileId = dr.WebFileId
            ObjectData.Position = dr.Position
            ObjectData.PositionX = dr.PositionX
            ObjectData.PositionY = dr.PositionY
            ObjectData.Repeat = dr.Repeat
            ObjectData.Index = dr.Index
        End Sub

        ''' <summary>
        ''' Both parameters are bound by name, so their order in the collection does not affect
        ''' which procedure parameter each value reaches.
        ''' </summary>
        Private Function WebSiteThemeBackgroundImageLoadByParentId_DR(parentType As Integer, parentId As Integer) As SqlDataReader
            Dim mySqlConnection As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim mySqlCommand As New SqlCommand("WebSiteThemeBackgroundImage_LoadByParentId", mySqlConnection) With {
                .CommandType = CommandType.StoredProcedure
            }
            mySqlCommand.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            mySqlCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId

            mySqlConnection.Open()
            Try
                Return mySqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                mySqlConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Declares ParentType before ParentId, unlike the other two wrappers; because ordinals are
        ''' found by name, this ordering has no effect on what is read.
        ''' </summary>
        Private Class WebSiteThemeBackgroundImageLoadByParentId
            Inherits Provider.StoredProcedureWrapperBase

#Region "Constructors"
            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#End Region

#Region "Indexes"
            Private _WebSiteThemeBackgroundImageId As Integer
            Private _ParentType As Integer
            Private _ParentId As Integer
            Private _BackgroundType As Integer
            Private _WebFileId As Integer
            Private _Position As Integer
            Private _PositionX As Integer
            Private _PositionY As Integer
            Private _Repeat As Integer
            Private _Index As Integer

#End Region


            ''' <summary>
            ''' Lookups are by name, so the different field order here does not change which column
            ''' each getter reads.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteThemeBackgroundImageId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteThemeBackgroundImageId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _BackgroundType = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundType")
                _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PositionX = GartaNiaDB.SQLDataReader.GetOrdinal("PositionX")
                _PositionY = GartaNiaDB.SQLDataReader.GetOrdinal("PositionY")
                _Repeat = GartaNiaDB.SQLDataReader.GetOrdinal("Repeat")
                _Index = GartaNiaDB.SQLDataReader.GetOrdinal("Index")
            End Sub

            Public ReadOnly Property WebSiteThemeBackgroundImageId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteThemeBackgroundImageId)
                End Get
            End Property
            Public ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property BackgroundType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundType)
                End Get
            End Property
            Public ReadOnly Property WebFileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebFileId)
                End Get
            End Property
            Public ReadOnly Property Position As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property
            Public ReadOnly Property PositionX As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionX)
                End Get
            End Property
            Public ReadOnly Property PositionY As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PositionY)
                End Get
            End Property
            Public ReadOnly Property Repeat As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Repeat)
                End Get
            End Property
            Public ReadOnly Property [Index] As Integer
                Get
                    ' Like every getter above, reads the current row at its cached ordinal, so it
                    ' is only valid while Read has a row.
                    Return GartaNiaDB.GetInteger(_Index)
                End Get
            End Property

        End Class
#End Region
    End Class
End Namespace
