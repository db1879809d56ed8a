' Reads, writes, deletes and checks web project space template records in SQL Server through one
' stored procedure per operation, mapping rows onto Model.Web.WebProjectSpaceTemplate objects.
' Every load method gets a reader from a private _DR function that opens its own connection, wraps
' it in a nested class that finds sixteen columns by name, and copies each row through the
' FillProperties overload matching that wrapper's type. The load's Finally closes the wrapper, or
' the bare reader if wrapping failed, releasing the connection. Save, Delete and CheckUrl use
' ExecuteNonQuery on a connection they close themselves; Save and CheckUrl take their answer from
' the RETURN value.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNiaDB

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' SQL Server implementation of the WebProjectSpaceTemplate provider. Each load calls one
    ''' stored procedure and maps its rows through a private reader wrapper and a matching
    ''' FillProperties overload. The five wrappers read the same sixteen columns, so a column added
    ''' to the model must be added to every wrapper and every overload.
    ''' </summary>
    Public Class WebProjectSpaceTemplate
        Inherits GartaNia.Fundamentals.Model.Providers.Web.WebProjectSpaceTemplate

        ''' <summary>
        ''' The constructor only accepts a database Provider, so this narrowing cast depends on the
        ''' base class handing back that same object.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Model.Providers.Database.Provider
            Get
                ' CType here is a checked cast, so a base Provider of any other type throws
                ' InvalidCastException on each access rather than at construction; every database
                ' call in this class goes through this property.
                Return CType(MyBase.Provider, Model.Providers.Database.Provider)
            End Get
        End Property

#Region " Stored Procedure Wrappers "
        ''' <summary>
        ''' Accepting only the database Provider type is what lets DatabaseProvider cast
        ''' MyBase.Provider back without a type test.
        ''' </summary>
        Public Sub New(provider As Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the template mapped from the first row, or Nothing; the reader, and through it
        ''' the connection, is released in the Finally whether mapping succeeds or throws.
        ''' </summary>
        Public Overrides Function LoadById(webProjectSpaceTemplateId As Integer) As Model.Web.WebProjectSpaceTemplate
            Dim ObjectData As Model.Web.WebProjectSpaceTemplate
            ' dr and reader both start as Nothing so the Finally can tell how far the Try got:
            ' both Nothing means the _DR call threw before any reader existed, and only reader set
            ' means the wrapper constructor threw.
            Dim dr As WebProjectSpaceTemplateLoadById = Nothing
            Dim reader As SqlClient.SqlDataReader = Nothing

            Try
                ' Each call opens its own connection inside the _DR function; from here until the
                ' Finally that connection is held by reader.
                reader = WebProjectSpaceTemplateLoadById_DR(webProjectSpaceTemplateId)
                dr = New WebProjectSpaceTemplateLoadById(reader)
                ' Only the first row is read; any further rows from the procedure are ignored.
                If dr.Read() Then
                    ' The single-row loads build the object with New, while the list loads call
                    ' the shared Create factory; both hand over the same DatabaseProvider.
                    ObjectData = New Model.Web.WebProjectSpaceTemplate(DatabaseProvider)
                    ' Resolves to the LoadById overload because dr is declared as
                    ' WebProjectSpaceTemplateLoadById; the mapping has to run while the reader
                    ' still sits on this row.
                    FillProperties(ObjectData, dr)
                End If
            Finally
                ' The wrapper is closed when it exists, since it was built around the reader; the
                ' ElseIf covers a wrapper constructor that threw after the reader was opened, so
                ' the bare reader is closed and, through CommandBehavior.CloseConnection, its
                ' connection with it.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try

            ' This is Nothing when the procedure returns no row, so callers must check for it
            ' before use.
            Return ObjectData
        End Function

        ''' <summary>
        ''' The FillProperties overloads differ only in the wrapper type. Overload resolution picks
        ''' the one that matches the type of dr, so each new wrapper needs its own overload.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Web.WebProjectSpaceTemplate, dr As WebProjectSpaceTemplateLoadById)
            ' Each right-hand property reads the wrapper's current row at call time, so this must
            ' run after a Read that returned True and before the next Read, or the values come
            ' from another row.
            ObjectData.WebProjectSpaceTemplateId = dr.WebProjectSpaceTemplateId
            ObjectData.Name = dr.Name
            ObjectData.Url = dr.URL
            ObjectData.ParentId = dr.ParentId
            ObjectData.PageTemplateId = dr.PageTemplateId
            ' The four Date stamps are taken as GetDateTime delivers them; Save later passes them
            ' back through GetSqlDateOrDBNull, except where it overwrites Created or LastEdited
            ' with Date.UtcNow.
            ObjectData.Created = dr.Created
            ' CreatedBy has to survive this copy, because Save resends it unchanged for any
            ' template whose id is not 0.
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastDraftCreated = dr.LastDraftCreated
            ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
            ObjectData.LastPublished = dr.LastPublished
            ObjectData.LastPublishedBy = dr.LastPublishedBy
            ' MenuItems is carried as plain text; Save sends the same string back as an Xml
            ' parameter, so whatever the reader returns here is what a later save submits.
            ObjectData.MenuItems = dr.MenuItems
            ObjectData.SpaceMenuItems = dr.SpaceMenuItems
            ObjectData.CompoundUrl = dr.CompoundUrl
        End Sub

        ''' <summary>
        ''' Wraps the reader returned by WebProjectSpaceTemplate_LoadById. Columns are looked up by
        ''' name, so the procedure's result set must contain every name listed below.
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing one.
        ''' </summary>
        Private NotInheritable Class WebProjectSpaceTemplateLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader goes to StoredProcedureWrapperBase, and the properties below reach it
            ''' through SQLDataReader and the typed getters.
            ''' </summary>
            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column by name once per wrapper, so per-row reads index by position.
            ''' The order of these lookups does not matter, and the procedure may return its columns
            ''' in any order as long as the names stay the same.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebProjectSpaceTemplateId = SQLDataReader.GetOrdinal("WebProjectSpaceTemplateId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _URL = SQLDataReader.GetOrdinal("URL")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _PageTemplateId = SQLDataReader.GetOrdinal("PageTemplateId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
                _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' The underscore fields hold column positions, not values. Each property reads the
            ''' current row at that position, so its value changes every time Read advances.
            ''' </summary>
            Private _WebProjectSpaceTemplateId As Integer
            Public ReadOnly Property WebProjectSpaceTemplateId() As Integer
                Get
                    ' The position passed here must have been set by GetOrdinal; an Integer field
                    ' still holding its default 0 would read the first column of the row instead.
                    Return GetInteger(_WebProjectSpaceTemplateId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Private _URL As Integer
            Public ReadOnly Property URL() As String
                Get
                    Return GetString(_URL)
                End Get
            End Property

            Private _ParentId As Integer
            ''' <summary>
            ''' ParentId is read as a plain Integer, and Save sends it back without any DBNull
            ''' mapping.
            ''' </summary>
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GetInteger(_ParentId)
                End Get
            End Property

            Private _PageTemplateId As Integer
            Public ReadOnly Property PageTemplateId() As Integer
                Get
                    Return GetInteger(_PageTemplateId)
                End Get
            End Property

            Private _Created As Integer
            ''' <summary>
            ''' Whatever GetDateTime yields for a database NULL is what the model's Created
            ''' receives; this class adds no handling of its own.
            ''' </summary>
            Public ReadOnly Property Created() As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            ''' <summary>
            ''' User ids are read with the same integer getter as the template ids; Save fills
            ''' CreatedBy from DatabaseProvider.UserId only for a template with id 0.
            ''' </summary>
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As Date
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

            Private _LastDraftCreated As Integer
            Public ReadOnly Property LastDraftCreated() As Date
                Get
                    Return GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Private _LastDraftCreatedBy As Integer
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Private _LastPublished As Integer
            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GetDateTime(_LastPublished)
                End Get
            End Property

            Private _LastPublishedBy As Integer
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GetInteger(_LastPublishedBy)
                End Get
            End Property

            Private _MenuItems As Integer
            ''' <summary>
            ''' Read as a String even though Save declares the matching parameter as Xml.
            ''' </summary>
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GetString(_MenuItems)
                End Get
            End Property

            Private _SpaceMenuItems As Integer
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GetString(_SpaceMenuItems)
                End Get
            End Property

            Private _CompoundUrl As Integer
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GetString(_CompoundUrl)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Opens a fresh connection on every call. Only a failed ExecuteReader closes it here;
        ''' otherwise closing the returned reader does.
        ''' </summary>
        Private Function WebProjectSpaceTemplateLoadById_DR(webProjectSpaceTemplateId As Integer) As SqlClient.SqlDataReader
            ' Not wrapped in Using, because the connection has to outlive this function inside the
            ' returned reader.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_LoadById", cn)
            ' With CommandType.StoredProcedure the command text is taken as a procedure name and
            ' the parameters are passed as its arguments; as plain text the parameters would not
            ' reach the procedure's arguments.
            cmd.CommandType = CommandType.StoredProcedure

            ' Int matches the Integer id, and the parameter name has to match the one
            ' WebProjectSpaceTemplate_LoadById declares.
            cmd.Parameters.Add("@WebProjectSpaceTemplateId", SqlDbType.Int).Value = webProjectSpaceTemplateId

            ' ExecuteReader needs an open connection. Open sits before the Try, so a failed Open
            ' leaves with the connection never opened and nothing for the Catch to close.
            cn.Open()
            ' Once ExecuteReader succeeds, the connection opened above belongs to the returned
            ' reader and closes only when that reader is closed. Every caller must close it, as the
            ' Finally blocks in this class do.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Closed here only because no reader took ownership; after a successful
                ' ExecuteReader this line is never reached.
                cn.Close()
                ' Throw without an operand rethrows the original exception with its stack trace,
                ' so callers see the error from ExecuteReader itself.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same flow as LoadById, keyed on the compound address string instead of the integer id.
        ''' </summary>
        Public Overrides Function LoadByCompoundUrl(compoundUrl As String) As Model.Web.WebProjectSpaceTemplate
            ' Left without an initializer; VB gives it Nothing, which becomes the not-found result
            ' when Read returns False.
            Dim ObjectData As Model.Web.WebProjectSpaceTemplate
            Dim dr As WebProjectSpaceTemplateLoadByCompoundUrl = Nothing
            Dim reader As SqlClient.SqlDataReader = Nothing

            Try
                ' The string is bound to an NVarChar(255) parameter inside the _DR function, so it
                ' is sent as Unicode text.
                reader = WebProjectSpaceTemplateLoadByCompoundUrl_DR(compoundUrl)
                dr = New WebProjectSpaceTemplateLoadByCompoundUrl(reader)
                ' As in LoadById, only the first row is used. Nothing is returned when no row
                ' matches the compound address.
                If dr.Read() Then
                    ObjectData = New Model.Web.WebProjectSpaceTemplate(DatabaseProvider)
                    ' dr's declared type selects the LoadByCompoundUrl overload of FillProperties.
                    FillProperties(ObjectData, dr)
                End If
            Finally
                ' Same release order as LoadById: wrapper first, bare reader only when the wrapper
                ' was never built.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try

            Return ObjectData
        End Function

        ''' <summary>
        ''' The body matches the other four overloads line for line, so every load path gives the
        ''' same object for the same row.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Web.WebProjectSpaceTemplate, dr As WebProjectSpaceTemplateLoadByCompoundUrl)
            ObjectData.WebProjectSpaceTemplateId = dr.WebProjectSpaceTemplateId
            ObjectData.Name = dr.Name
            ObjectData.Url = dr.URL
            ObjectData.ParentId = dr.ParentId
            ObjectData.PageTemplateId = dr.PageTemplateId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastDraftCreated = dr.LastDraftCreated
            ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
            ObjectData.LastPublished = dr.LastPublished
            ObjectData.LastPublishedBy = dr.LastPublishedBy
            ObjectData.MenuItems = dr.MenuItems
            ObjectData.SpaceMenuItems = dr.SpaceMenuItems
            ObjectData.CompoundUrl = dr.CompoundUrl
        End Sub

        ''' <summary>
        ''' Same column set and lookup rule as WebProjectSpaceTemplateLoadById, for the reader of
        ''' WebProjectSpaceTemplate_LoadByCompoundUrl.
        ''' </summary>
        Private NotInheritable Class WebProjectSpaceTemplateLoadByCompoundUrl
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' A separate copy of the ordinal lookup; the wrappers share nothing beyond
            ''' StoredProcedureWrapperBase, so each copy has to be edited on its own.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebProjectSpaceTemplateId = SQLDataReader.GetOrdinal("WebProjectSpaceTemplateId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _URL = SQLDataReader.GetOrdinal("URL")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _PageTemplateId = SQLDataReader.GetOrdinal("PageTemplateId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
                _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' These positions belong to this wrapper instance and its reader only; they are not
            ''' shared with the other wrappers even though the column names match.
            ''' </summary>
            Private _WebProjectSpaceTemplateId As Integer
            Public ReadOnly Property WebProjectSpaceTemplateId() As Integer
                Get
                    Return GetInteger(_WebProjectSpaceTemplateId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Private _URL As Integer
            Public ReadOnly Property URL() As String
                Get
                    Return GetString(_URL)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GetInteger(_ParentId)
                End Get
            End Property

            Private _PageTemplateId As Integer
            Public ReadOnly Property PageTemplateId() As Integer
                Get
                    Return GetInteger(_PageTemplateId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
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
            Public ReadOnly Property LastEdited() As Date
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

            Private _LastDraftCreated As Integer
            Public ReadOnly Property LastDraftCreated() As Date
                Get
                    Return GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Private _LastDraftCreatedBy As Integer
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Private _LastPublished As Integer
            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GetDateTime(_LastPublished)
                End Get
            End Property

            Private _LastPublishedBy As Integer
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GetInteger(_LastPublishedBy)
                End Get
            End Property

            Private _MenuItems As Integer
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GetString(_MenuItems)
                End Get
            End Property

            Private _SpaceMenuItems As Integer
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GetString(_SpaceMenuItems)
                End Get
            End Property

            Private _CompoundUrl As Integer
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GetString(_CompoundUrl)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Differs from the LoadById _DR only in the procedure name and the string parameter.
        ''' </summary>
        Private Function WebProjectSpaceTemplateLoadByCompoundUrl_DR(compoundUrl As String) As SqlClient.SqlDataReader
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_LoadByCompoundUrl", cn)
            cmd.CommandType = CommandType.StoredProcedure

            ' Declared as 255 characters, wider than the 200 used for URL in Save and CheckUrl.
            cmd.Parameters.Add("@CompoundUrl", SqlDbType.NVarChar, 255).Value = compoundUrl

            ' Opened outside the Try, so only a failing ExecuteReader reaches the Catch.
            cn.Open()
            ' Same ownership rule as LoadById: the connection closes when the returned reader is
            ' closed.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' No reader exists on this path, so the connection is closed here before the
                ' exception is rethrown.
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Returns an empty list, never Nothing, when the procedure yields no rows.
        ''' </summary>
        Public Overrides Function LoadByPageTemplateId(pageTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            ' If a row fails to map partway through, the exception leaves the method and the
            ' partly filled list is dropped; a caller gets either the full list or an exception.
            Dim ObjectDataList = New GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            Dim dr As WebProjectSpaceTemplateLoadByPageTemplateId = Nothing
            Dim reader As SqlClient.SqlDataReader = Nothing
            Try
                reader = WebProjectSpaceTemplateLoadByPageTemplateId_DR(pageTemplateId)
                dr = New WebProjectSpaceTemplateLoadByPageTemplateId(reader)
                ' One model object per row, added in the order the procedure returns them.
                While dr.Read
                    ' A new object per row, since FillProperties overwrites every field; reusing
                    ' one object would fill the list with the same instance.
                    Dim ObjectData As Model.Web.WebProjectSpaceTemplate = Model.Web.WebProjectSpaceTemplate.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectDataList.Add(ObjectData)
                End While
            Finally
                ' Same release order as LoadById; it runs after the last row or after an exception
                ' from inside the loop.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try
            Return ObjectDataList
        End Function

        ''' <summary>
        ''' Chosen inside the loop by dr's declared type; its body matches the other overloads.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Web.WebProjectSpaceTemplate, dr As WebProjectSpaceTemplateLoadByPageTemplateId)
            ObjectData.WebProjectSpaceTemplateId = dr.WebProjectSpaceTemplateId
            ObjectData.Name = dr.Name
            ObjectData.Url = dr.URL
            ObjectData.ParentId = dr.ParentId
            ObjectData.PageTemplateId = dr.PageTemplateId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastDraftCreated = dr.LastDraftCreated
            ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
            ObjectData.LastPublished = dr.LastPublished
            ObjectData.LastPublishedBy = dr.LastPublishedBy
            ObjectData.MenuItems = dr.MenuItems
            ObjectData.SpaceMenuItems = dr.SpaceMenuItems
            ObjectData.CompoundUrl = dr.CompoundUrl
        End Sub

        ''' <summary>
        ''' Same column set and lookup rule as WebProjectSpaceTemplateLoadById, for the reader of
        ''' WebProjectSpaceTemplate_LoadByPageTemplateId.
        ''' </summary>
        Private NotInheritable Class WebProjectSpaceTemplateLoadByPageTemplateId
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Third copy of the same sixteen lookups, run against the reader of the page template
            ''' query.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebProjectSpaceTemplateId = SQLDataReader.GetOrdinal("WebProjectSpaceTemplateId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _URL = SQLDataReader.GetOrdinal("URL")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _PageTemplateId = SQLDataReader.GetOrdinal("PageTemplateId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
                _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Each underscore field here is a column position for this wrapper's reader only.
            ''' </summary>
            Private _WebProjectSpaceTemplateId As Integer
            Public ReadOnly Property WebProjectSpaceTemplateId() As Integer
                Get
                    Return GetInteger(_WebProjectSpaceTemplateId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Private _URL As Integer
            Public ReadOnly Property URL() As String
                Get
                    Return GetString(_URL)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GetInteger(_ParentId)
                End Get
            End Property

            Private _PageTemplateId As Integer
            Public ReadOnly Property PageTemplateId() As Integer
                Get
                    Return GetInteger(_PageTemplateId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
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
            Public ReadOnly Property LastEdited() As Date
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

            Private _LastDraftCreated As Integer
            Public ReadOnly Property LastDraftCreated() As Date
                Get
                    Return GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Private _LastDraftCreatedBy As Integer
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Private _LastPublished As Integer
            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GetDateTime(_LastPublished)
                End Get
            End Property

            Private _LastPublishedBy As Integer
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GetInteger(_LastPublishedBy)
                End Get
            End Property

            Private _MenuItems As Integer
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GetString(_MenuItems)
                End Get
            End Property

            Private _SpaceMenuItems As Integer
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GetString(_SpaceMenuItems)
                End Get
            End Property

            Private _CompoundUrl As Integer
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GetString(_CompoundUrl)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' PageTemplate holds the page template id passed in by LoadByPageTemplateId.
        ''' </summary>
        Private Function WebProjectSpaceTemplateLoadByPageTemplateId_DR(PageTemplate As Integer) As SqlClient.SqlDataReader
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_LoadByPageTemplateId", cn)
            cmd.CommandType = CommandType.StoredProcedure

            ' The page template id is sent as Int; any value, 0 included, goes to the procedure
            ' unchecked.
            cmd.Parameters.Add("@PageTemplateId", SqlDbType.Int).Value = PageTemplate

            cn.Open()
            ' Same ownership rule as LoadById: the connection closes when the returned reader is
            ' closed.
            Try
                ' From here the reader owns the connection, and LoadByPageTemplateId's Finally
                ' releases it.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The procedure's outcome is not inspected. An id with no row completes without error
        ''' unless the procedure raises one itself.
        ''' </summary>
        Public Overrides Sub Delete(webProjectSpaceTemplateId As Integer)
            ' Unlike the loads, this connection never leaves the method; it is closed in the
            ' Finally below.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_Delete", cn)

            ' Any integer, including 0 or a negative id, is sent to the procedure without a check.
            cmd.Parameters.Add("@webProjectSpaceTemplateId", SqlDbType.Int).Value = webProjectSpaceTemplateId

            ' Set after the parameter is added; the order does not matter as long as it comes
            ' before ExecuteNonQuery.
            cmd.CommandType = CommandType.StoredProcedure
            Try
                ' Open sits inside the Try, so the Finally closes the connection even when Open
                ' fails; closing a SqlConnection that never opened does not throw.
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Id 0 drives the stamp rules below. The id returned by the procedure is both stored on
        ''' the passed object and returned to the caller.
        ''' </summary>
        Public Overrides Function Save(webProjectSpaceTemplate As Model.Web.WebProjectSpaceTemplate) As Integer
            ' For a new template with id 0, saved while DatabaseProvider.UserId is 5: Created gets
            ' Date.UtcNow, CreatedBy gets 5, LastEdited and LastEditedBy are derived from the
            ' object's own values, and if the procedure returns 17, the object's id becomes 17 and
            ' Save returns 17.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_Save", cn)

            ' Names, types and sizes here must match the declaration of
            ' WebProjectSpaceTemplate_Save, since the procedure binds by name.
            With cmd.Parameters
                ' The procedure receives this same id, so it sees the new-or-existing value that
                ' the If expressions below branch on.
                .Add("@WebProjectSpaceTemplateId", SqlDbType.Int).Value = webProjectSpaceTemplate.WebProjectSpaceTemplateId
                ' Name and URL are declared as 200 characters. SqlClient cuts longer input values
                ' to the declared size instead of raising an error.
                .Add("@Name", SqlDbType.NVarChar, 200).Value = webProjectSpaceTemplate.Name
                .Add("@URL", SqlDbType.NVarChar, 200).Value = webProjectSpaceTemplate.Url
                ' Parent and page template ids are sent as plain integers with no DBNull mapping,
                ' so 0 reaches the procedure as 0.
                .Add("@ParentId", SqlDbType.Int).Value = webProjectSpaceTemplate.ParentId
                .Add("@PageTemplateId", SqlDbType.Int).Value = webProjectSpaceTemplate.PageTemplateId
                ' For a new template (id 0) the creation stamp is set here to the current UTC
                ' time, and the edit stamp is passed through from the object. For an existing
                ' template the stored creation stamp is sent back unchanged and the edit stamp is
                ' replaced. For example, saving id 42 keeps its Created value and sets LastEdited
                ' to Date.UtcNow.
                .Add("@Created", SqlDbType.DateTime).Value = If(webProjectSpaceTemplate.WebProjectSpaceTemplateId = 0, Date.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(webProjectSpaceTemplate.Created))
                ' Follows the same split as Created. Id 0 takes DatabaseProvider.UserId, and any
                ' other id resends the object's own CreatedBy. An existing template must therefore
                ' carry its loaded creator, or whatever the object holds is written over it.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(webProjectSpaceTemplate.WebProjectSpaceTemplateId = 0, DatabaseProvider.UserId, webProjectSpaceTemplate.CreatedBy)
                ' The condition is reversed from Created. Only an existing template gets a fresh
                ' LastEdited; for id 0 the object's value goes through GetSqlDateOrDBNull.
                .Add("@LastEdited", SqlDbType.DateTime).Value = If(webProjectSpaceTemplate.WebProjectSpaceTemplateId = 0, Functions.DateTime.GetSqlDateOrDBNull(webProjectSpaceTemplate.LastEdited), Date.UtcNow)
                ' As with LastEdited, the current user is recorded as editor only when the id is
                ' not 0.
                .Add("@LastEditedBy", SqlDbType.Int).Value = If(webProjectSpaceTemplate.WebProjectSpaceTemplateId = 0, Functions.Integer.GetIntegerOrDBNull(webProjectSpaceTemplate.LastEditedBy), DatabaseProvider.UserId)
                ' Save does not stamp draft or publish times itself; they go to the database
                ' exactly as the object holds them.
                .Add("@LastDraftCreated", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webProjectSpaceTemplate.LastDraftCreated)
                ' A zero id takes the GetIntegerOrDBNull path, and any other id is sent unchanged.
                ' The same rule applies to LastPublishedBy below.
                .Add("@LastDraftCreatedBy", SqlDbType.Int).Value = If(webProjectSpaceTemplate.LastDraftCreatedBy = 0, Functions.Integer.GetIntegerOrDBNull(webProjectSpaceTemplate.LastDraftCreatedBy), webProjectSpaceTemplate.LastDraftCreatedBy)
                ' Handled like LastDraftCreated: there is no If on the template id, so neither a
                ' new nor an existing template gets a publish time stamped here.
                .Add("@LastPublished", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(webProjectSpaceTemplate.LastPublished)
                ' For example, LastPublishedBy 7 is sent as 7, while LastPublishedBy 0 goes
                ' through GetIntegerOrDBNull(0).
                .Add("@LastPublishedBy", SqlDbType.Int).Value = If(webProjectSpaceTemplate.LastPublishedBy = 0, Functions.Integer.GetIntegerOrDBNull(webProjectSpaceTemplate.LastPublishedBy), webProjectSpaceTemplate.LastPublishedBy)
                ' Sent as SQL Server xml, so the string must be well-formed XML or the server
                ' rejects the call. SpaceMenuItems and CompoundUrl are loaded by every reader but
                ' never sent here, so changes to them on the object are not stored by Save.
                .Add("@MenuItems", SqlDbType.Xml).Value = webProjectSpaceTemplate.MenuItems
                ' A ReturnValue parameter is only filled once ExecuteNonQuery has finished. Read
                ' it after execution, as done below, never before.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            ' Set after all parameters are added; it is only required before ExecuteNonQuery.
            cmd.CommandType = CommandType.StoredProcedure
            Try
                ' Open inside the Try, so the Finally covers a failed Open as well as a failed
                ' execution.
                cn.Open()
                ' The rows-affected count is ignored; Save relies only on the ReturnValue
                ' parameter.
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' The procedure's RETURN value is taken as the template id and written back onto the
            ' passed object. A template that came in with id 0 therefore carries its new id
            ' afterwards. If the procedure ends without an explicit RETURN value, SQL Server
            ' reports 0, and the object's id becomes 0.
            webProjectSpaceTemplate.WebProjectSpaceTemplateId = CInt(cmd.Parameters("@ReturnId").Value)
            ' Runs only after a successful execution, since an exception leaves through the
            ' Finally before reaching this line; disposing the closed connection releases it.
            cn.Dispose()

            ' Returns the value just written back, so the caller's result and the object's id
            ' agree.
            Return webProjectSpaceTemplate.WebProjectSpaceTemplateId
        End Function

        ''' <summary>
        ''' loadChildItems is only forwarded; which rows come back for either value is decided by
        ''' the procedure.
        ''' </summary>
        Public Overrides Function LoadAll(Optional loadChildItems As Boolean = False) As GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            ' Same row loop as LoadByPageTemplateId; the list is returned empty when the procedure
            ' yields no rows.
            Dim ObjectDataList = New GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            Dim dr As WebProjectSpaceTemplateLoadAll = Nothing
            Dim reader As SqlClient.SqlDataReader = Nothing
            Try
                ' The flag is passed straight to the _DR function without any local filtering.
                reader = WebProjectSpaceTemplateLoadAll_DR(loadChildItems)
                dr = New WebProjectSpaceTemplateLoadAll(reader)
                While dr.Read
                    Dim ObjectData As Model.Web.WebProjectSpaceTemplate = Model.Web.WebProjectSpaceTemplate.Create(DatabaseProvider)
                    ' Selects the LoadAll overload by dr's declared type.
                    FillProperties(ObjectData, dr)
                    ObjectDataList.Add(ObjectData)
                End While
            Finally
                ' Releases the reader, and with it the connection, after the loop or after a
                ' failure inside it.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try
            Return ObjectDataList
        End Function

        ''' <summary>
        ''' Fourth identical mapping, for rows of the LoadAll result.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Web.WebProjectSpaceTemplate, dr As WebProjectSpaceTemplateLoadAll)
            ObjectData.WebProjectSpaceTemplateId = dr.WebProjectSpaceTemplateId
            ObjectData.Name = dr.Name
            ObjectData.Url = dr.URL
            ObjectData.ParentId = dr.ParentId
            ObjectData.PageTemplateId = dr.PageTemplateId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastDraftCreated = dr.LastDraftCreated
            ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
            ObjectData.LastPublished = dr.LastPublished
            ObjectData.LastPublishedBy = dr.LastPublishedBy
            ObjectData.MenuItems = dr.MenuItems
            ObjectData.SpaceMenuItems = dr.SpaceMenuItems
            ObjectData.CompoundUrl = dr.CompoundUrl
        End Sub

        ''' <summary>
        ''' Same column set and lookup rule as WebProjectSpaceTemplateLoadById, for the reader of
        ''' WebProjectSpaceTemplate_LoadAll.
        ''' </summary>
        Private NotInheritable Class WebProjectSpaceTemplateLoadAll
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Same lookups as the other wrappers; a LoadAll result that leaves out any of these
            ''' columns fails here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebProjectSpaceTemplateId = SQLDataReader.GetOrdinal("WebProjectSpaceTemplateId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _URL = SQLDataReader.GetOrdinal("URL")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _PageTemplateId = SQLDataReader.GetOrdinal("PageTemplateId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
                _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Column positions for the LoadAll reader; they stay valid for every row of that
            ''' result.
            ''' </summary>
            Private _WebProjectSpaceTemplateId As Integer
            Public ReadOnly Property WebProjectSpaceTemplateId() As Integer
                Get
                    Return GetInteger(_WebProjectSpaceTemplateId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Private _URL As Integer
            Public ReadOnly Property URL() As String
                Get
                    Return GetString(_URL)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GetInteger(_ParentId)
                End Get
            End Property

            Private _PageTemplateId As Integer
            Public ReadOnly Property PageTemplateId() As Integer
                Get
                    Return GetInteger(_PageTemplateId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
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
            Public ReadOnly Property LastEdited() As Date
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

            Private _LastDraftCreated As Integer
            Public ReadOnly Property LastDraftCreated() As Date
                Get
                    Return GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Private _LastDraftCreatedBy As Integer
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Private _LastPublished As Integer
            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GetDateTime(_LastPublished)
                End Get
            End Property

            Private _LastPublishedBy As Integer
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GetInteger(_LastPublishedBy)
                End Get
            End Property

            Private _MenuItems As Integer
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GetString(_MenuItems)
                End Get
            End Property

            Private _SpaceMenuItems As Integer
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GetString(_SpaceMenuItems)
                End Get
            End Property

            Private _CompoundUrl As Integer
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GetString(_CompoundUrl)
                End Get
            End Property
        End Class

        Private Function WebProjectSpaceTemplateLoadAll_DR(loadChildItems As Boolean) As SqlClient.SqlDataReader
            ' A fresh connection per call, as in every _DR function in this class.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_LoadAll", cn)
            cmd.CommandType = CommandType.StoredProcedure
            ' The Boolean goes into an Int parameter, so the procedure receives a number rather
            ' than a bit.
            cmd.Parameters.Add("@LoadChildItems", SqlDbType.Int).Value = loadChildItems

            ' When the command runs, SqlClient converts the Boolean for the Int parameter by .NET
            ' rules, so True arrives as 1 and False as 0, not the -1 that CInt(True) gives in VB.
            cn.Open()
            ' Same ownership rule as LoadById: the connection closes when the returned reader is
            ' closed.
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Closes the connection only on a failed ExecuteReader, then rethrows the original
                ' exception.
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Unlike LoadById, this returns a list and keeps every row the procedure yields. An id
        ''' with no match gives an empty list.
        ''' </summary>
        Public Overrides Function LoadWebProjectSpaceTemplateById(webProjectSpaceTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            ' Calls a different procedure from LoadById,
            ' WebProjectSpaceTemplate_LoadWebProjectSpaceTemplateById, through its own _DR
            ' function and wrapper.
            Dim ObjectDataList = New GartaNiaObjectList(Of Model.Web.WebProjectSpaceTemplate)
            Dim dr As WebProjectSpaceTemplateLoadWebProjectSpaceTemplate = Nothing
            Dim reader As SqlClient.SqlDataReader = Nothing
            Try
                ' Opens the connection that the reader owns until the Finally.
                reader = WebProjectSpaceTemplateLoadWebProjectSpaceTemplateById_DR(webProjectSpaceTemplateId)
                dr = New WebProjectSpaceTemplateLoadWebProjectSpaceTemplate(reader)
                While dr.Read
                    ' Built with Create like the other list loads, rather than New as in LoadById.
                    Dim ObjectData As Model.Web.WebProjectSpaceTemplate = Model.Web.WebProjectSpaceTemplate.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    ObjectDataList.Add(ObjectData)
                End While
            Finally
                ' Same release order as the other loads.
                If dr IsNot Nothing Then
                    dr.Close()
                ElseIf reader IsNot Nothing Then
                    reader.Close()
                End If
            End Try
            Return ObjectDataList
        End Function

        ''' <summary>
        ''' Fifth copy of the mapping; its wrapper type is
        ''' WebProjectSpaceTemplateLoadWebProjectSpaceTemplate, without the ById suffix its _DR
        ''' function carries.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Web.WebProjectSpaceTemplate, dr As WebProjectSpaceTemplateLoadWebProjectSpaceTemplate)
            ObjectData.WebProjectSpaceTemplateId = dr.WebProjectSpaceTemplateId
            ObjectData.Name = dr.Name
            ObjectData.Url = dr.URL
            ObjectData.ParentId = dr.ParentId
            ObjectData.PageTemplateId = dr.PageTemplateId
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastDraftCreated = dr.LastDraftCreated
            ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
            ObjectData.LastPublished = dr.LastPublished
            ObjectData.LastPublishedBy = dr.LastPublishedBy
            ObjectData.MenuItems = dr.MenuItems
            ObjectData.SpaceMenuItems = dr.SpaceMenuItems
            ObjectData.CompoundUrl = dr.CompoundUrl
        End Sub

        ''' <summary>
        ''' Same column set and lookup rule as WebProjectSpaceTemplateLoadById, for the reader of
        ''' WebProjectSpaceTemplate_LoadWebProjectSpaceTemplateById.
        ''' </summary>
        Private NotInheritable Class WebProjectSpaceTemplateLoadWebProjectSpaceTemplate
            Inherits Database.Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Same sixteen names; the result of this procedure has to carry every one of them.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebProjectSpaceTemplateId = SQLDataReader.GetOrdinal("WebProjectSpaceTemplateId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _URL = SQLDataReader.GetOrdinal("URL")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _PageTemplateId = SQLDataReader.GetOrdinal("PageTemplateId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = SQLDataReader.GetOrdinal("LastPublishedBy")
                _MenuItems = SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = SQLDataReader.GetOrdinal("CompoundUrl")
            End Sub

            ''' <summary>
            ''' Positions for this wrapper's reader alone, set by the GetOrdinal override above.
            ''' </summary>
            Private _WebProjectSpaceTemplateId As Integer
            Public ReadOnly Property WebProjectSpaceTemplateId() As Integer
                Get
                    Return GetInteger(_WebProjectSpaceTemplateId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Private _URL As Integer
            Public ReadOnly Property URL() As String
                Get
                    Return GetString(_URL)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GetInteger(_ParentId)
                End Get
            End Property

            Private _PageTemplateId As Integer
            Public ReadOnly Property PageTemplateId() As Integer
                Get
                    Return GetInteger(_PageTemplateId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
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
            Public ReadOnly Property LastEdited() As Date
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

            Private _LastDraftCreated As Integer
            Public ReadOnly Property LastDraftCreated() As Date
                Get
                    Return GetDateTime(_LastDraftCreated)
                End Get
            End Property

            Private _LastDraftCreatedBy As Integer
            Public ReadOnly Property LastDraftCreatedBy() As Integer
                Get
                    Return GetInteger(_LastDraftCreatedBy)
                End Get
            End Property

            Private _LastPublished As Integer
            Public ReadOnly Property LastPublished() As Date
                Get
                    Return GetDateTime(_LastPublished)
                End Get
            End Property

            Private _LastPublishedBy As Integer
            Public ReadOnly Property LastPublishedBy() As Integer
                Get
                    Return GetInteger(_LastPublishedBy)
                End Get
            End Property

            Private _MenuItems As Integer
            Public ReadOnly Property MenuItems() As String
                Get
                    Return GetString(_MenuItems)
                End Get
            End Property

            Private _SpaceMenuItems As Integer
            Public ReadOnly Property SpaceMenuItems() As String
                Get
                    Return GetString(_SpaceMenuItems)
                End Get
            End Property

            Private _CompoundUrl As Integer
            Public ReadOnly Property CompoundUrl() As String
                Get
                    Return GetString(_CompoundUrl)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Same shape as the LoadById _DR except for the procedure name; CommandType is set after
        ''' the parameter here, which works as long as it precedes execution.
        ''' </summary>
        Private Function WebProjectSpaceTemplateLoadWebProjectSpaceTemplateById_DR(webProjectSpaceTemplateId As Integer) As SqlClient.SqlDataReader
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_LoadWebProjectSpaceTemplateById", cn)
            cmd.Parameters.Add("@WebProjectSpaceTemplateId", SqlDbType.Int).Value = webProjectSpaceTemplateId
            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            ' Same ownership rule as LoadById: the connection closes when the returned reader is
            ' closed.
            Try
                ' The connection is handed to the reader here and closed when
                ' LoadWebProjectSpaceTemplateById closes that reader.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Asks WebProjectSpaceTemplate_CheckUrl about url under parentId, passing the template's
        ''' own id as well. The answer comes from the procedure's RETURN value, not from a result
        ''' set.
        ''' </summary>
        Public Overrides Function CheckUrl(WebProjectSpaceTemplateId As Integer, url As String, parentId As Integer) As Boolean
            ' Opened and closed within this call; nothing is held between calls.
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("WebProjectSpaceTemplate_CheckUrl", cn)

            ' The Try starts before the parameters are added, so even a failure while building the
            ' command passes through the Finally.
            Try
                cmd.Parameters.Add("@WebProjectSpaceTemplateId", SqlDbType.Int).Value = WebProjectSpaceTemplateId
                ' parentId goes to the procedure as a plain integer; 0 is sent as 0.
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                ' Declared as 200 characters like @URL in Save, so a longer url is cut to the same
                ' 200 characters that Save would send.
                cmd.Parameters.Add("@Url", SqlDbType.NVarChar, 200).Value = url
                ' A procedure's return status is an integer in SQL Server whatever type is
                ' declared here. It is only filled after ExecuteNonQuery has finished.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

                ' Set after the parameters, which works since it precedes execution.
                cmd.CommandType = CommandType.StoredProcedure

                ' Inside the Try, so the Finally closes the connection if Open fails.
                cn.Open()

                ' Any result set from the procedure is discarded. For example, RETURN 1 makes the
                ' method return True and RETURN 0 makes it return False.
                cmd.ExecuteNonQuery()
                ' CBool maps zero to False and any other value to True.
                Return CBool(cmd.Parameters("@ReturnResult").Value)
            Finally
                ' Runs even when opening or executing throws, so the connection is closed on every
                ' path out of CheckUrl.
                cn.Close()
            End Try
        End Function

#End Region
    End Class
End Namespace
