' Loads, saves and deletes WebPartAreaDesign records through SQL Server stored procedures, turning
' each result row into a Fundamentals.Model.Web.WebPartAreaDesign object. Each load path calls a
' private _DR function, which opens a connection and returns a SqlDataReader opened with
' CommandBehavior.CloseConnection. The load path wraps that reader in a private wrapper class that
' looks up column positions by name, then copies thirty columns onto a model object through the
' FillProperties overload that matches the wrapper's type. Save and Delete instead open and close
' their own connection inside Try/Finally. Save sends every field, but first blanks or zeroes the
' values that the object's flags switch off, and it takes the record id from the procedure's
' return value. All database access uses the connection string of the provider passed to the
' constructor.
Imports System.ComponentModel
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' Database implementation of the load, save and delete members overridden from
    ''' Providers.Web.WebPartAreaDesign. The model type it fills has the same simple name, so that
    ''' type is always written fully qualified as Fundamentals.Model.Web.WebPartAreaDesign to avoid
    ''' resolving to this class.
    ''' </summary>
    Public Class WebPartAreaDesign
        Inherits Providers.Web.WebPartAreaDesign

        ''' <summary>
        ''' The provider is passed only to the base constructor. This class reads it back through
        ''' the inherited Provider member in DatabaseProvider, so it has to be a provider that
        ''' exposes ConnectionString.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Every database call in this class reaches its connection string through this property.
        ''' CType on a reference type throws InvalidCastException when the stored provider is not of
        ''' the Provider type named here, so a mismatched provider fails at the first database call
        ''' rather than at construction.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#Region "LoadById"

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, so callers must test the result before
        ''' using it. When several rows come back, only the first is copied, because Read is called
        ''' once and not in a loop.
        ''' </summary>
        Public Overrides Function LoadById(WebPartAreaDesignId As Integer) As Fundamentals.Model.Web.WebPartAreaDesign

            Dim Obj As Fundamentals.Model.Web.WebPartAreaDesign = Nothing

            ' Declared outside the Try and set to Nothing so that Finally can tell whether a
            ' reader was ever created. If the _DR call throws, dr stays Nothing and the guarded
            ' Close below is skipped instead of causing a NullReferenceException.
            Dim dr As WebPartAreaDesignLoadById = Nothing
            Try
                dr = New WebPartAreaDesignLoadById(
                    WebPartAreaDesignLoadById_DR(WebPartAreaDesignId))
                ' This single Read decides the outcome: True yields a filled object, False leaves
                ' Obj as Nothing.
                If dr.Read Then
                    ' Built with New here, while LoadAll and LoadByParentId use the Create
                    ' factory; all three paths hand the object the same DatabaseProvider.
                    Obj = New Fundamentals.Model.Web.WebPartAreaDesign(DatabaseProvider)
                    ' Resolves at compile time to the overload taking WebPartAreaDesignLoadById,
                    ' because dr is declared with that type.
                    FillProperties(Obj, dr)
                End If

            Finally
                ' Runs on success, on an empty result and when FillProperties throws. This method
                ' never holds the connection itself; because the reader was opened with
                ' CommandBehavior.CloseConnection, ending it is what gives the connection back.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Obj

        End Function

        ''' <summary>
        ''' Copies all thirty columns of the current row onto the model object, one property per
        ''' column, with matching names on both sides. Call it only after Read has returned True.
        ''' The three FillProperties overloads are identical apart from the wrapper type they
        ''' accept, so adding a column means changing all three, each wrapper's GetOrdinal and
        ''' properties, and the parameter list in Save.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebPartAreaDesign, ByVal dr As WebPartAreaDesignLoadById)
            ObjectData.WebPartAreaDesignId = dr.WebPartAreaDesignId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.WebPartAreaType = dr.WebPartAreaType
            ' UseVariableHeight and Height are copied independently of each other. A record last
            ' written by Save with UseVariableHeight True comes back with Height 0, because Save
            ' stores 0 in that case.
            ObjectData.UseVariableHeight = dr.UseVariableHeight
            ObjectData.Height = dr.Height
            ObjectData.MinHeight = dr.MinHeight
            ObjectData.MaxHeight = dr.MaxHeight
            ' After a Save through this class, at most one colour group is non-empty. With
            ' UseGradientBackground True, BackgroundColor was stored empty. With it False,
            ' BackgroundStartColor and BackgroundEndColor were stored empty.
            ObjectData.UseGradientBackground = dr.UseGradientBackground
            ObjectData.BackgroundColor = dr.BackgroundColor
            ObjectData.BackgroundStartColor = dr.BackgroundStartColor
            ObjectData.BackgroundEndColor = dr.BackgroundEndColor
            ObjectData.BackgroungImagePath = dr.BackgroungImagePath
            ObjectData.BackgroundColorTypeId = dr.BackgroundColorTypeId
            ObjectData.BackgroundColorVariant = dr.BackgroundColorVariant
            ObjectData.BackgroundEndColorTypeId = dr.BackgroundEndColorTypeId
            ObjectData.BackgroundEndColorVariant = dr.BackgroundEndColorVariant
            ' A row saved with DropShadow False comes back with an empty ShadowColor and zero
            ' Horizontal, Vertical, Blur, Spread, ShadowColorTypeId and ShadowColorVariant.
            ' ShadowInset comes back False.
            ObjectData.DropShadow = dr.DropShadow
            ObjectData.ShadowColor = dr.ShadowColor
            ObjectData.Horizontal = dr.Horizontal
            ObjectData.Vertical = dr.Vertical
            ObjectData.Blur = dr.Blur
            ObjectData.Spread = dr.Spread
            ObjectData.ShadowColorTypeId = dr.ShadowColorTypeId
            ObjectData.ShadowColorVariant = dr.ShadowColorVariant
            ObjectData.ShadowInset = dr.ShadowInset
            ' Width follows the same rule as Height: it reads back as 0 when the row was saved
            ' with UseVariableWidth True, while MinWidth and MaxWidth keep their saved values.
            ObjectData.UseVariableWidth = dr.UseVariableWidth
            ObjectData.Width = dr.Width
            ObjectData.MinWidth = dr.MinWidth
            ObjectData.MaxWidth = dr.MaxWidth
        End Sub

        ''' <summary>
        ''' Returns an open reader whose connection belongs to it through
        ''' CommandBehavior.CloseConnection. The caller is responsible for closing that reader; this
        ''' function never closes the connection on the success path.
        ''' </summary>
        Private Function WebPartAreaDesignLoadById_DR(WebPartAreaDesignId As Integer) As SqlClient.SqlDataReader
            Dim oConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand("WebPartAreaDesign_LoadById", oConnection)
            oCommand.CommandType = CommandType.StoredProcedure

            ' The id is sent as a typed Int parameter of the stored procedure, never spliced into
            ' command text.
            oCommand.Parameters.Add("@WebPartAreaDesignId", SqlDbType.Int).Value = WebPartAreaDesignId
            ' Open comes before the Try on purpose: if Open itself fails, no connection is open
            ' and there is nothing to close.
            oConnection.Open()
            Try
                ' On success, ownership of the open connection passes to the returned reader, so
                ' it must not be closed here.
                Return oCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConnection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "Delete"

        ''' <summary>
        ''' Runs the delete procedure for one id. The affected-row count returned by ExecuteNonQuery
        ''' is discarded, so an id with no matching row raises no error from this code. What else
        ''' the procedure removes is decided in the database.
        ''' </summary>
        Public Overrides Sub Delete(WebPartAreaDesignId As Integer)
            Dim oConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand("WebPartAreaDesign_Delete", oConnection)
            ' Parameters and CommandType can be set in either order, because neither is used until
            ' ExecuteNonQuery runs.
            oCommand.Parameters.Add("@WebPartAreaDesignId", SqlDbType.Int).Value = WebPartAreaDesignId
            oCommand.CommandType = CommandType.StoredProcedure

            Try
                ' Open sits inside the Try, so the Close in Finally also runs when Open fails.
                ' SqlConnection.Close on a connection that never opened does nothing, so it cannot
                ' hide the original exception.
                oConnection.Open()
                oCommand.ExecuteNonQuery()
            Finally
                oConnection.Close()
            End Try
        End Sub

#End Region

#Region "Save"

        ''' <summary>
        ''' Sends every field of the object in one procedure call and returns the id the procedure
        ''' reports, writing that same id back into the object. Whatever id the object carries on
        ''' entry is passed as is; how the procedure treats it is decided in the database.
        ''' </summary>
        Public Overrides Function Save(WebPartAreaDesign As Fundamentals.Model.Web.WebPartAreaDesign) As Integer
            Dim oConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand("WebPartAreaDesign_Save", oConnection)
            With oCommand.Parameters
                ' Sent unchanged. The id the caller sees afterwards comes from @ReturnId, not from
                ' this input.
                .Add("@WebPartAreaDesignId", SqlDbType.Int).Value = WebPartAreaDesign.WebPartAreaDesignId
                .Add("@ParentId", SqlDbType.Int).Value = WebPartAreaDesign.ParentId
                .Add("@ParentType", SqlDbType.Int).Value = WebPartAreaDesign.ParentType
                .Add("@WebPartAreaType", SqlDbType.Int).Value = WebPartAreaDesign.WebPartAreaType
                .Add("@UseVariableHeight", SqlDbType.Bit).Value = WebPartAreaDesign.UseVariableHeight
                ' A fixed height is stored only when variable height is off. UseVariableHeight
                ' True with Height 300 sends 0; UseVariableHeight False with Height 300 sends 300.
                ' MinHeight and MaxHeight on the next lines are sent in both cases.
                .Add("@Height", SqlDbType.Int).Value = If(WebPartAreaDesign.UseVariableHeight, 0, WebPartAreaDesign.Height)
                .Add("@MinHeight", SqlDbType.Int).Value = WebPartAreaDesign.MinHeight
                .Add("@MaxHeight", SqlDbType.Int).Value = WebPartAreaDesign.MaxHeight
                .Add("@UseGradientBackground", SqlDbType.Bit).Value = WebPartAreaDesign.UseGradientBackground
                ' In Visual Basic, comparing a String to Nothing with = is also True for an empty
                ' string. So a Nothing colour, an empty colour, and any colour while a gradient is
                ' on all become an empty string. For example, UseGradientBackground False with
                ' BackgroundColor Nothing sends an empty string, while UseGradientBackground False
                ' with a non-empty BackgroundColor sends that colour.
                .Add("@BackgroundColor", SqlDbType.NVarChar, 50).Value = If(WebPartAreaDesign.UseGradientBackground OrElse WebPartAreaDesign.BackgroundColor = Nothing, "", WebPartAreaDesign.BackgroundColor)
                ' The inner If is the two-argument null-coalescing form. With the gradient on,
                ' BackgroundStartColor Nothing sends an empty string, and any other value,
                ' including an empty one, is sent as is. With the gradient off, both start and end
                ' colours are blanked whatever they hold.
                .Add("@BackgroundStartColor", SqlDbType.NVarChar, 50).Value = If(Not WebPartAreaDesign.UseGradientBackground, "", If(WebPartAreaDesign.BackgroundStartColor, ""))
                .Add("@BackgroundEndColor", SqlDbType.NVarChar, 50).Value = If(Not WebPartAreaDesign.UseGradientBackground, "", If(WebPartAreaDesign.BackgroundEndColor, ""))
                ' The image path is sent whatever the gradient setting, with Nothing replaced by
                ' an empty string. It is declared with size 1000, against 50 for the colour
                ' strings.
                .Add("@BackgroungImagePath", SqlDbType.NVarChar, 1000).Value = If(WebPartAreaDesign.BackgroungImagePath, "")
                ' The colour type ids and variants, here and on the next three lines, are sent
                ' unchanged in every case. Unlike the colour strings above, they keep their values
                ' even when the colour string beside them is blanked.
                .Add("@BackgroundColorTypeId", SqlDbType.Int).Value = WebPartAreaDesign.BackgroundColorTypeId
                .Add("@BackgroundColorVariant", SqlDbType.Int).Value = WebPartAreaDesign.BackgroundColorVariant
                .Add("@BackgroundEndColorTypeId", SqlDbType.Int).Value = WebPartAreaDesign.BackgroundEndColorTypeId
                .Add("@BackgroundEndColorVariant", SqlDbType.Int).Value = WebPartAreaDesign.BackgroundEndColorVariant
                .Add("@DropShadow", SqlDbType.Bit).Value = WebPartAreaDesign.DropShadow
                ' DropShadow gates this whole group. With DropShadow False, every shadow parameter
                ' is reset: an empty colour, zero for the offsets, blur, spread, type id and
                ' variant, and False for inset. For example, DropShadow False with Blur 8 sends 0,
                ' and DropShadow True with Blur 8 sends 8.
                .Add("@ShadowColor", SqlDbType.NVarChar, 50).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.ShadowColor, "")
                .Add("@Horizontal", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.Horizontal, 0)
                .Add("@Vertical", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.Vertical, 0)
                .Add("@Blur", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.Blur, 0)
                .Add("@Spread", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.Spread, 0)
                .Add("@ShadowColorTypeId", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.ShadowColorTypeId, 0)
                .Add("@ShadowColorVariant", SqlDbType.Int).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.ShadowColorVariant, 0)
                ' Both branches of this If are Boolean, so the Bit parameter receives False, not
                ' an integer, when shadows are off.
                .Add("@ShadowInset", SqlDbType.Bit).Value = If(WebPartAreaDesign.DropShadow, WebPartAreaDesign.ShadowInset, False)

                .Add("@UseVariableWidth", SqlDbType.Bit).Value = WebPartAreaDesign.UseVariableWidth
                ' Same rule as Height: UseVariableWidth True sends 0 for Width, while MinWidth and
                ' MaxWidth are sent in every case.
                .Add("@Width", SqlDbType.Int).Value = If(WebPartAreaDesign.UseVariableWidth, 0, WebPartAreaDesign.Width)
                .Add("@MinWidth", SqlDbType.Int).Value = WebPartAreaDesign.MinWidth
                .Add("@MaxWidth", SqlDbType.Int).Value = WebPartAreaDesign.MaxWidth

                ' A ReturnValue-direction parameter receives the procedure's RETURN value whatever
                ' it is named. It is the only value this method reads back from the call.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            ' Setting CommandType after the parameters is fine, because nothing is sent to the
            ' server until ExecuteNonQuery.
            oCommand.CommandType = CommandType.StoredProcedure

            Try
                oConnection.Open()
                ' If this call throws, Finally closes the connection and the exception leaves Save
                ' before the id line below runs, so the object keeps its previous
                ' WebPartAreaDesignId.
                oCommand.ExecuteNonQuery()
            Finally
                oConnection.Close()
            End Try

            ' Return and output values are filled in once ExecuteNonQuery completes, so they can
            ' still be read after the connection is closed. Whatever integer the procedure returns
            ' replaces the object's id; for example, an object sent with id 0 and a procedure
            ' returning 42 leaves the object with id 42 and Save returning 42.
            WebPartAreaDesign.WebPartAreaDesignId = CType(oCommand.Parameters("@ReturnId").Value, Integer)
            oConnection.Dispose()
            Return WebPartAreaDesign.WebPartAreaDesignId
        End Function

#End Region

#Region "Load"

        ''' <summary>
        ''' Returns every row from the load-all procedure as a new list, in the order the procedure
        ''' produces them. With no rows, the list is empty but never Nothing, so callers can iterate
        ''' it without a null check.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.WebPartAreaDesign)
            Dim oList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebPartAreaDesign)
            ' Declared before the Try and set to Nothing for the same reason as in LoadById:
            ' Finally must skip Close when the reader was never created.
            Dim dr As WebPartAreaDesignLoadAll = Nothing
            Try
                dr = New WebPartAreaDesignLoadAll(WebPartAreaDesignLoadAll_DR)
                ' Each pass creates a fresh object, so no instance is shared between rows. If
                ' FillProperties throws partway, the partly built list is never returned; the
                ' exception propagates after the reader is closed.
                While dr.Read
                    Dim Obj As Fundamentals.Model.Web.WebPartAreaDesign = Fundamentals.Model.Web.WebPartAreaDesign.Create(DatabaseProvider)
                    ' Picks the FillProperties overload for WebPartAreaDesignLoadAll from dr's
                    ' declared type.
                    FillProperties(Obj, dr)
                    oList.Add(Obj)
                End While
            Finally
                ' Ends the reader, and through CommandBehavior.CloseConnection its connection,
                ' whether the loop completed or threw.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return oList
        End Function

        ''' <summary>
        ''' Same column-by-column copy as the LoadById overload, taking the LoadAll wrapper. It
        ''' exists as a separate method only because its parameter type differs, so any change to
        ''' the copied columns must be repeated in the other two overloads.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebPartAreaDesign, ByVal dr As WebPartAreaDesignLoadAll)
            ObjectData.WebPartAreaDesignId = dr.WebPartAreaDesignId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.WebPartAreaType = dr.WebPartAreaType
            ObjectData.UseVariableHeight = dr.UseVariableHeight
            ObjectData.Height = dr.Height
            ObjectData.MinHeight = dr.MinHeight
            ObjectData.MaxHeight = dr.MaxHeight
            ObjectData.UseGradientBackground = dr.UseGradientBackground
            ObjectData.BackgroundColor = dr.BackgroundColor
            ObjectData.BackgroundStartColor = dr.BackgroundStartColor
            ObjectData.BackgroundEndColor = dr.BackgroundEndColor
            ObjectData.BackgroungImagePath = dr.BackgroungImagePath
            ObjectData.BackgroundColorTypeId = dr.BackgroundColorTypeId
            ObjectData.BackgroundColorVariant = dr.BackgroundColorVariant
            ObjectData.BackgroundEndColorTypeId = dr.BackgroundEndColorTypeId
            ObjectData.BackgroundEndColorVariant = dr.BackgroundEndColorVariant
            ObjectData.DropShadow = dr.DropShadow
            ObjectData.ShadowColor = dr.ShadowColor
            ObjectData.Horizontal = dr.Horizontal
            ObjectData.Vertical = dr.Vertical
            ObjectData.Blur = dr.Blur
            ObjectData.Spread = dr.Spread
            ObjectData.ShadowColorTypeId = dr.ShadowColorTypeId
            ObjectData.ShadowColorVariant = dr.ShadowColorVariant
            ObjectData.ShadowInset = dr.ShadowInset
            ObjectData.UseVariableWidth = dr.UseVariableWidth
            ObjectData.Width = dr.Width
            ObjectData.MinWidth = dr.MinWidth
            ObjectData.MaxWidth = dr.MaxWidth
        End Sub

        ''' <summary>
        ''' Calls the load-all procedure with no parameters. It follows the same open-then-try
        ''' pattern as the LoadById reader: the connection is closed here only when ExecuteReader
        ''' throws; otherwise the returned reader owns it.
        ''' </summary>
        Private Function WebPartAreaDesignLoadAll_DR() As SqlClient.SqlDataReader
            Dim oConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand("WebPartAreaDesign_LoadAll", oConnection)
            oCommand.CommandType = CommandType.StoredProcedure
            oConnection.Open()
            Try
                Return oCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConnection.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sends both parentId and parentType to the procedure; how the two values select rows is
        ''' decided there. Like LoadAll, it returns an empty list rather than Nothing when no row
        ''' matches.
        ''' </summary>
        Public Overrides Function LoadByParentId(parentId As Integer, parentType As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebPartAreaDesign)
            Dim oList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebPartAreaDesign)
            Dim dr As WebPartAreaDesignLoadByParentId = Nothing
            Try
                ' The reader is created inside the Try, so a failure while opening leaves dr as
                ' Nothing and the Finally guard skips Close.
                dr = New WebPartAreaDesignLoadByParentId(
                    WebPartAreaDesignLoadByParentId_DR(parentId, parentType))
                While dr.Read
                    Dim Obj As Fundamentals.Model.Web.WebPartAreaDesign = Fundamentals.Model.Web.WebPartAreaDesign.Create(DatabaseProvider)
                    ' Uses the FillProperties overload for WebPartAreaDesignLoadByParentId, chosen
                    ' by dr's declared type.
                    FillProperties(Obj, dr)
                    oList.Add(Obj)
                End While
            Finally
                ' Closing the reader here also releases its connection, through the
                ' CloseConnection behaviour set in the _DR function.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return oList
        End Function

        ''' <summary>
        ''' Copies the same thirty columns from the LoadByParentId wrapper, matching the other two
        ''' overloads one for one.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebPartAreaDesign, ByVal dr As WebPartAreaDesignLoadByParentId)
            ObjectData.WebPartAreaDesignId = dr.WebPartAreaDesignId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.WebPartAreaType = dr.WebPartAreaType
            ObjectData.UseVariableHeight = dr.UseVariableHeight
            ObjectData.Height = dr.Height
            ObjectData.MinHeight = dr.MinHeight
            ObjectData.MaxHeight = dr.MaxHeight
            ObjectData.UseGradientBackground = dr.UseGradientBackground
            ObjectData.BackgroundColor = dr.BackgroundColor
            ObjectData.BackgroundStartColor = dr.BackgroundStartColor
            ObjectData.BackgroundEndColor = dr.BackgroundEndColor
            ObjectData.BackgroungImagePath = dr.BackgroungImagePath
            ObjectData.BackgroundColorTypeId = dr.BackgroundColorTypeId
            ObjectData.BackgroundColorVariant = dr.BackgroundColorVariant
            ObjectData.BackgroundEndColorTypeId = dr.BackgroundEndColorTypeId
            ObjectData.BackgroundEndColorVariant = dr.BackgroundEndColorVariant
            ObjectData.DropShadow = dr.DropShadow
            ObjectData.ShadowColor = dr.ShadowColor
            ObjectData.Horizontal = dr.Horizontal
            ObjectData.Vertical = dr.Vertical
            ObjectData.Blur = dr.Blur
            ObjectData.Spread = dr.Spread
            ObjectData.ShadowColorTypeId = dr.ShadowColorTypeId
            ObjectData.ShadowColorVariant = dr.ShadowColorVariant
            ObjectData.ShadowInset = dr.ShadowInset
            ObjectData.UseVariableWidth = dr.UseVariableWidth
            ObjectData.Width = dr.Width
            ObjectData.MinWidth = dr.MinWidth
            ObjectData.MaxWidth = dr.MaxWidth
        End Sub

        ''' <summary>
        ''' Builds the parent-filtered reader. Both values are bound as Int parameters before the
        ''' connection opens, and the same ownership rule applies: the reader owns the connection
        ''' unless ExecuteReader throws.
        ''' </summary>
        Private Function WebPartAreaDesignLoadByParentId_DR(parentId As Integer, parentType As Integer) As SqlClient.SqlDataReader
            Dim oConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCommand As New SqlClient.SqlCommand("WebPartAreaDesign_LoadByParentId", oConnection)
            oCommand.CommandType = CommandType.StoredProcedure
            ' @ParentId and @ParentType must both be supplied, since the procedure is called with
            ' exactly these two parameters.
            oCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            oCommand.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            oConnection.Open()
            Try
                Return oCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConnection.Close()
                Throw
            End Try
        End Function

#Region "Database wrapper classes"

        ''' <summary>
        ''' Adapts the reader from WebPartAreaDesign_LoadById into named, typed properties for the
        ''' current row. Each private Integer field holds a column position, not a row value. The
        ''' matching property passes that position to GartaNiaDB's typed getter on every access, so
        ''' the wrapper keeps no copy of row data.
        ''' </summary>
        Private Class WebPartAreaDesignLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader is handed to StoredProcedureWrapperBase. The Read and Close calls that
            ''' the load methods make on this wrapper are not declared in this class.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up every column position by name through GartaNiaDB.SQLDataReader. The names
            ''' must match the procedure's result columns exactly, including BackgroungImagePath as
            ''' spelled. After this runs, the properties below can be read for any row without
            ''' further lookups.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _WebPartAreaType = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaType")
                _UseVariableHeight = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableHeight")
                _Height = GartaNiaDB.SQLDataReader.GetOrdinal("Height")
                _MinHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MinHeight")
                _MaxHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MaxHeight")
                _UseGradientBackground = GartaNiaDB.SQLDataReader.GetOrdinal("UseGradientBackground")
                _BackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColor")
                _BackgroundStartColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundStartColor")
                _BackgroundEndColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColor")
                _BackgroungImagePath = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroungImagePath")
                _BackgroundColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorTypeId")
                _BackgroundColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorVariant")
                _BackgroundEndColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorTypeId")
                _BackgroundEndColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorVariant")
                _DropShadow = GartaNiaDB.SQLDataReader.GetOrdinal("DropShadow")
                _ShadowColor = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColor")
                _Horizontal = GartaNiaDB.SQLDataReader.GetOrdinal("Horizontal")
                _Vertical = GartaNiaDB.SQLDataReader.GetOrdinal("Vertical")
                _Blur = GartaNiaDB.SQLDataReader.GetOrdinal("Blur")
                _Spread = GartaNiaDB.SQLDataReader.GetOrdinal("Spread")
                _ShadowColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorTypeId")
                _ShadowColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorVariant")
                _ShadowInset = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowInset")
                _UseVariableWidth = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableWidth")
                _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
                _MinWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MinWidth")
                _MaxWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MaxWidth")
            End Sub

            ''' <summary>
            ''' Holds the column position of WebPartAreaDesignId, as set in GetOrdinal. Every other
            ''' underscore field in this class follows the same pattern.
            ''' </summary>
            Private _WebPartAreaDesignId As Integer
            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Private _ParentType As Integer
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Private _WebPartAreaType As Integer
            Public ReadOnly Property WebPartAreaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaType)
                End Get
            End Property

            ''' <summary>
            ''' Declared Integer although the property returns Boolean, because the field stores a
            ''' column position. GetBoolean turns the column value into the Boolean.
            ''' </summary>
            Private _UseVariableHeight As Integer
            Public ReadOnly Property UseVariableHeight() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableHeight)
                End Get
            End Property

            Private _Height As Integer
            Public ReadOnly Property Height() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Height)
                End Get
            End Property

            Private _MinHeight As Integer
            Public ReadOnly Property MinHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinHeight)
                End Get
            End Property

            Private _MaxHeight As Integer
            Public ReadOnly Property MaxHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxHeight)
                End Get
            End Property

            Private _UseGradientBackground As Integer
            Public ReadOnly Property UseGradientBackground() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseGradientBackground)
                End Get
            End Property

            ''' <summary>
            ''' The string properties read through GetString. What they yield for a database NULL is
            ''' decided by that method, not here.
            ''' </summary>
            Private _BackgroundColor As Integer
            Public ReadOnly Property BackgroundColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundColor)
                End Get
            End Property

            Private _BackgroundStartColor As Integer
            Public ReadOnly Property BackgroundStartColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundStartColor)
                End Get
            End Property

            Private _BackgroundEndColor As Integer
            Public ReadOnly Property BackgroundEndColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundEndColor)
                End Get
            End Property

            Private _BackgroungImagePath As Integer
            Public ReadOnly Property BackgroungImagePath() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroungImagePath)
                End Get
            End Property

            Private _BackgroundColorTypeId As Integer
            Public ReadOnly Property BackgroundColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorTypeId)
                End Get
            End Property

            Private _BackgroundColorVariant As Integer
            Public ReadOnly Property BackgroundColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorVariant)
                End Get
            End Property

            Private _BackgroundEndColorTypeId As Integer
            Public ReadOnly Property BackgroundEndColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorTypeId)
                End Get
            End Property

            Private _BackgroundEndColorVariant As Integer
            Public ReadOnly Property BackgroundEndColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorVariant)
                End Get
            End Property

            Private _DropShadow As Integer
            Public ReadOnly Property DropShadow() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DropShadow)
                End Get
            End Property

            Private _ShadowColor As Integer
            Public ReadOnly Property ShadowColor() As String
                Get
                    Return GartaNiaDB.GetString(_ShadowColor)
                End Get
            End Property

            Private _Horizontal As Integer
            Public ReadOnly Property Horizontal() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Horizontal)
                End Get
            End Property

            Private _Vertical As Integer
            Public ReadOnly Property Vertical() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Vertical)
                End Get
            End Property

            Private _Blur As Integer
            Public ReadOnly Property Blur() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Blur)
                End Get
            End Property

            Private _Spread As Integer
            Public ReadOnly Property Spread() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Spread)
                End Get
            End Property

            Private _ShadowColorTypeId As Integer
            Public ReadOnly Property ShadowColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorTypeId)
                End Get
            End Property

            Private _ShadowColorVariant As Integer
            Public ReadOnly Property ShadowColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorVariant)
                End Get
            End Property

            Private _ShadowInset As Integer
            Public ReadOnly Property ShadowInset() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShadowInset)
                End Get
            End Property

            Private _UseVariableWidth As Integer
            Public ReadOnly Property UseVariableWidth() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableWidth)
                End Get
            End Property

            Private _Width As Integer
            Public ReadOnly Property Width() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Width)
                End Get
            End Property

            Private _MinWidth As Integer
            Public ReadOnly Property MinWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinWidth)
                End Get
            End Property

            Private _MaxWidth As Integer
            Public ReadOnly Property MaxWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxWidth)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same thirty columns as the LoadById wrapper, but bound to the result of
        ''' WebPartAreaDesign_LoadAll. Its column list has to stay in step with that procedure and
        ''' with the FillProperties overload that accepts this type.
        ''' </summary>
        Private Class WebPartAreaDesignLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the load-all reader to the shared base, which supplies the Read and Close
            ''' that LoadAll calls.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves positions by column name rather than by index, so a change in column order
            ''' inside the procedure does not break the mapping, but a renamed column does.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _WebPartAreaType = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaType")
                _UseVariableHeight = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableHeight")
                _Height = GartaNiaDB.SQLDataReader.GetOrdinal("Height")
                _MinHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MinHeight")
                _MaxHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MaxHeight")
                _UseGradientBackground = GartaNiaDB.SQLDataReader.GetOrdinal("UseGradientBackground")
                _BackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColor")
                _BackgroundStartColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundStartColor")
                _BackgroundEndColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColor")
                _BackgroungImagePath = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroungImagePath")
                _BackgroundColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorTypeId")
                _BackgroundColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorVariant")
                _BackgroundEndColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorTypeId")
                _BackgroundEndColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorVariant")
                _DropShadow = GartaNiaDB.SQLDataReader.GetOrdinal("DropShadow")
                _ShadowColor = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColor")
                _Horizontal = GartaNiaDB.SQLDataReader.GetOrdinal("Horizontal")
                _Vertical = GartaNiaDB.SQLDataReader.GetOrdinal("Vertical")
                _Blur = GartaNiaDB.SQLDataReader.GetOrdinal("Blur")
                _Spread = GartaNiaDB.SQLDataReader.GetOrdinal("Spread")
                _ShadowColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorTypeId")
                _ShadowColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorVariant")
                _ShadowInset = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowInset")
                _UseVariableWidth = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableWidth")
                _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
                _MinWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MinWidth")
                _MaxWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MaxWidth")
            End Sub

            ''' <summary>
            ''' Position of the id column. Its getter is read once per row by the LoadAll
            ''' FillProperties overload.
            ''' </summary>
            Private _WebPartAreaDesignId As Integer
            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Private _ParentType As Integer
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Private _WebPartAreaType As Integer
            Public ReadOnly Property WebPartAreaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaType)
                End Get
            End Property

            ''' <summary>
            ''' An Integer field for a Boolean property, because it holds the column position;
            ''' GetBoolean does the conversion when the property is read.
            ''' </summary>
            Private _UseVariableHeight As Integer
            Public ReadOnly Property UseVariableHeight() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableHeight)
                End Get
            End Property

            Private _Height As Integer
            Public ReadOnly Property Height() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Height)
                End Get
            End Property

            Private _MinHeight As Integer
            Public ReadOnly Property MinHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinHeight)
                End Get
            End Property

            Private _MaxHeight As Integer
            Public ReadOnly Property MaxHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxHeight)
                End Get
            End Property

            Private _UseGradientBackground As Integer
            Public ReadOnly Property UseGradientBackground() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseGradientBackground)
                End Get
            End Property

            ''' <summary>
            ''' The colour and path properties return whatever GetString gives for the current row,
            ''' so after a Save through this class they can be empty strings, as Save blanks
            ''' switched-off colours.
            ''' </summary>
            Private _BackgroundColor As Integer
            Public ReadOnly Property BackgroundColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundColor)
                End Get
            End Property

            Private _BackgroundStartColor As Integer
            Public ReadOnly Property BackgroundStartColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundStartColor)
                End Get
            End Property

            Private _BackgroundEndColor As Integer
            Public ReadOnly Property BackgroundEndColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundEndColor)
                End Get
            End Property

            Private _BackgroungImagePath As Integer
            Public ReadOnly Property BackgroungImagePath() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroungImagePath)
                End Get
            End Property

            Private _BackgroundColorTypeId As Integer
            Public ReadOnly Property BackgroundColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorTypeId)
                End Get
            End Property

            Private _BackgroundColorVariant As Integer
            Public ReadOnly Property BackgroundColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorVariant)
                End Get
            End Property

            Private _BackgroundEndColorTypeId As Integer
            Public ReadOnly Property BackgroundEndColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorTypeId)
                End Get
            End Property

            Private _BackgroundEndColorVariant As Integer
            Public ReadOnly Property BackgroundEndColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorVariant)
                End Get
            End Property

            Private _DropShadow As Integer
            Public ReadOnly Property DropShadow() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DropShadow)
                End Get
            End Property

            Private _ShadowColor As Integer
            Public ReadOnly Property ShadowColor() As String
                Get
                    Return GartaNiaDB.GetString(_ShadowColor)
                End Get
            End Property

            Private _Horizontal As Integer
            Public ReadOnly Property Horizontal() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Horizontal)
                End Get
            End Property

            Private _Vertical As Integer
            Public ReadOnly Property Vertical() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Vertical)
                End Get
            End Property

            Private _Blur As Integer
            Public ReadOnly Property Blur() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Blur)
                End Get
            End Property

            Private _Spread As Integer
            Public ReadOnly Property Spread() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Spread)
                End Get
            End Property

            Private _ShadowColorTypeId As Integer
            Public ReadOnly Property ShadowColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorTypeId)
                End Get
            End Property

            Private _ShadowColorVariant As Integer
            Public ReadOnly Property ShadowColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorVariant)
                End Get
            End Property

            Private _ShadowInset As Integer
            Public ReadOnly Property ShadowInset() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShadowInset)
                End Get
            End Property

            Private _UseVariableWidth As Integer
            Public ReadOnly Property UseVariableWidth() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableWidth)
                End Get
            End Property

            Private _Width As Integer
            Public ReadOnly Property Width() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Width)
                End Get
            End Property

            Private _MinWidth As Integer
            Public ReadOnly Property MinWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinWidth)
                End Get
            End Property

            Private _MaxWidth As Integer
            Public ReadOnly Property MaxWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxWidth)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for the result of WebPartAreaDesign_LoadByParentId, with the same columns and
        ''' the same position-then-read design as the other two wrappers. Adding a column means
        ''' changing GetOrdinal, the properties here, and the matching FillProperties overload.
        ''' </summary>
        Private Class WebPartAreaDesignLoadByParentId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Passes the parent-filtered reader to StoredProcedureWrapperBase, whose Read advances
            ''' through the rows that LoadByParentId collects.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every name listed here must exist in the procedure's result, because each position
            ''' is taken by column name and used later without checking.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebPartAreaDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaDesignId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _WebPartAreaType = GartaNiaDB.SQLDataReader.GetOrdinal("WebPartAreaType")
                _UseVariableHeight = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableHeight")
                _Height = GartaNiaDB.SQLDataReader.GetOrdinal("Height")
                _MinHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MinHeight")
                _MaxHeight = GartaNiaDB.SQLDataReader.GetOrdinal("MaxHeight")
                _UseGradientBackground = GartaNiaDB.SQLDataReader.GetOrdinal("UseGradientBackground")
                _BackgroundColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColor")
                _BackgroundStartColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundStartColor")
                _BackgroundEndColor = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColor")
                _BackgroungImagePath = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroungImagePath")
                _BackgroundColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorTypeId")
                _BackgroundColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundColorVariant")
                _BackgroundEndColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorTypeId")
                _BackgroundEndColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("BackgroundEndColorVariant")
                _DropShadow = GartaNiaDB.SQLDataReader.GetOrdinal("DropShadow")
                _ShadowColor = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColor")
                _Horizontal = GartaNiaDB.SQLDataReader.GetOrdinal("Horizontal")
                _Vertical = GartaNiaDB.SQLDataReader.GetOrdinal("Vertical")
                _Blur = GartaNiaDB.SQLDataReader.GetOrdinal("Blur")
                _Spread = GartaNiaDB.SQLDataReader.GetOrdinal("Spread")
                _ShadowColorTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorTypeId")
                _ShadowColorVariant = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowColorVariant")
                _ShadowInset = GartaNiaDB.SQLDataReader.GetOrdinal("ShadowInset")
                _UseVariableWidth = GartaNiaDB.SQLDataReader.GetOrdinal("UseVariableWidth")
                _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
                _MinWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MinWidth")
                _MaxWidth = GartaNiaDB.SQLDataReader.GetOrdinal("MaxWidth")
            End Sub

            ''' <summary>
            ''' Position of the id column in the parent-filtered result. LoadByParentId copies it
            ''' onto each object it adds to the list.
            ''' </summary>
            Private _WebPartAreaDesignId As Integer
            Public ReadOnly Property WebPartAreaDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaDesignId)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Private _ParentType As Integer
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Private _WebPartAreaType As Integer
            Public ReadOnly Property WebPartAreaType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebPartAreaType)
                End Get
            End Property

            ''' <summary>
            ''' Holds a column position, so it stays an Integer even though UseVariableHeight reads
            ''' as Boolean through GetBoolean.
            ''' </summary>
            Private _UseVariableHeight As Integer
            Public ReadOnly Property UseVariableHeight() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableHeight)
                End Get
            End Property

            Private _Height As Integer
            Public ReadOnly Property Height() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Height)
                End Get
            End Property

            Private _MinHeight As Integer
            Public ReadOnly Property MinHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinHeight)
                End Get
            End Property

            Private _MaxHeight As Integer
            Public ReadOnly Property MaxHeight() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxHeight)
                End Get
            End Property

            Private _UseGradientBackground As Integer
            Public ReadOnly Property UseGradientBackground() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseGradientBackground)
                End Get
            End Property

            Private _BackgroundColor As Integer
            Public ReadOnly Property BackgroundColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundColor)
                End Get
            End Property

            Private _BackgroundStartColor As Integer
            Public ReadOnly Property BackgroundStartColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundStartColor)
                End Get
            End Property

            Private _BackgroundEndColor As Integer
            Public ReadOnly Property BackgroundEndColor() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroundEndColor)
                End Get
            End Property

            Private _BackgroungImagePath As Integer
            Public ReadOnly Property BackgroungImagePath() As String
                Get
                    Return GartaNiaDB.GetString(_BackgroungImagePath)
                End Get
            End Property

            Private _BackgroundColorTypeId As Integer
            Public ReadOnly Property BackgroundColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorTypeId)
                End Get
            End Property

            Private _BackgroundColorVariant As Integer
            Public ReadOnly Property BackgroundColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundColorVariant)
                End Get
            End Property

            Private _BackgroundEndColorTypeId As Integer
            Public ReadOnly Property BackgroundEndColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorTypeId)
                End Get
            End Property

            Private _BackgroundEndColorVariant As Integer
            Public ReadOnly Property BackgroundEndColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_BackgroundEndColorVariant)
                End Get
            End Property

            ''' <summary>
            ''' DropShadow is read through GetBoolean like the other flags. When it reads False, the
            ''' shadow values that follow hold what Save stored for that case: empty and zero.
            ''' </summary>
            Private _DropShadow As Integer
            Public ReadOnly Property DropShadow() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DropShadow)
                End Get
            End Property

            Private _ShadowColor As Integer
            Public ReadOnly Property ShadowColor() As String
                Get
                    Return GartaNiaDB.GetString(_ShadowColor)
                End Get
            End Property

            Private _Horizontal As Integer
            Public ReadOnly Property Horizontal() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Horizontal)
                End Get
            End Property

            Private _Vertical As Integer
            Public ReadOnly Property Vertical() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Vertical)
                End Get
            End Property

            Private _Blur As Integer
            Public ReadOnly Property Blur() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Blur)
                End Get
            End Property

            Private _Spread As Integer
            Public ReadOnly Property Spread() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Spread)
                End Get
            End Property

            Private _ShadowColorTypeId As Integer
            Public ReadOnly Property ShadowColorTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorTypeId)
                End Get
            End Property

            Private _ShadowColorVariant As Integer
            Public ReadOnly Property ShadowColorVariant() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ShadowColorVariant)
                End Get
            End Property

            Private _ShadowInset As Integer
            Public ReadOnly Property ShadowInset() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShadowInset)
                End Get
            End Property

            Private _UseVariableWidth As Integer
            Public ReadOnly Property UseVariableWidth() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_UseVariableWidth)
                End Get
            End Property

            Private _Width As Integer
            Public ReadOnly Property Width() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Width)
                End Get
            End Property

            Private _MinWidth As Integer
            Public ReadOnly Property MinWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinWidth)
                End Get
            End Property

            ''' <summary>
            ''' Last column position in this wrapper; it must stay in step with the MaxWidth lookup
            ''' in GetOrdinal and with the MaxWidth copy in the LoadByParentId FillProperties
            ''' overload.
            ''' </summary>
            Private _MaxWidth As Integer
            Public ReadOnly Property MaxWidth() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MaxWidth)
                End Get
            End Property
        End Class
#End Region

#End Region

    End Class
End Namespace
