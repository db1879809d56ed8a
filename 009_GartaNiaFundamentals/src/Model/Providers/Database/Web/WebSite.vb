' Reads and writes web site records in SQL Server through stored procedures, for the
' `Model.Web.WebSite` provider API. Each query method calls a private `_DR` helper, which opens a
' connection and returns a `SqlDataReader` opened with `CommandBehavior.CloseConnection`. The
' method wraps that reader in a typed row class named after the procedure and passes it to the
' `FillProperties` overload that matches the row class. Single-record loads return `Nothing` when
' no row comes back, and list loads return an empty list. `Save` and `Delete` run
' `ExecuteNonQuery` on their own connection instead. Every call gets its connection string and
' current user id from the `Provider` given to the constructor, through the `DatabaseProvider`
' cast.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database.Web
Partial Public Class WebSite
    Inherits Providers.Web.WebSite

#Region " Constructors "

    ''' <summary>
    ''' The provider is handed to the base class, which keeps it; `DatabaseProvider` later reads it
    ''' back through `Me.Provider`, so every database call here depends on this same instance.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Casts the base class's provider to this namespace's `Provider` so that `ConnectionString`
    ''' and `UserId` can be reached; `CType` throws `InvalidCastException` on each access if the
    ''' stored provider is of another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

#End Region


#Region " Methods "

    ''' <summary>
    ''' Reads at most one row: a second row from `WebSite_LoadById` would be ignored, and an empty
    ''' result gives `Nothing` rather than an exception, so callers must check for `Nothing`.
    ''' </summary>
    Public Overrides Function LoadById(ByVal webSiteId As Integer) As Model.Web.WebSite

        Dim returnValue As Model.Web.WebSite = Nothing

        Dim dr As WebSiteLoadById = Nothing

        ' If the `_DR` helper throws, `dr` is still `Nothing` and the guard in `Finally` skips
        ' `Close`; the helper has already closed its own connection in that case.
        Try
            dr = New WebSiteLoadById(WebSiteLoadById_DR(webSiteId))
            If dr.Read Then
                ' Single-record loads build the object with `New` and the provider, while the list
                ' loads use `Model.Web.WebSite.Create`; keep whichever form each method already
                ' uses when editing.
                returnValue = New Model.Web.WebSite(DatabaseProvider)
                FillProperties(returnValue, dr)
            End If
        Finally
            ' Closing the reader also closes the connection, because the reader was opened with
            ' `CloseConnection`; leaving this out would keep a pooled connection busy until
            ' garbage collection.
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Chosen by overload resolution on the static type of `dr`, so each row class needs its own
    ''' overload. This one copies the full column set, including the draft fields, `StyleSheetId`
    ''' and `HiddenFromListWebParts`. `ParentType` comes out of the row as a raw value and is
    ''' converted to the `NodeType` enum.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadById)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.CssPathDraft = dr.CssPathDraft
        ObjectData.DraftIsCreated = dr.DraftIsCreated
        ObjectData.DraftIsModified = dr.DraftIsModified
        ObjectData.ZoneTemplateId = dr.ZoneTemplateId
        ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
        ObjectData.MasterPageId = dr.MasterPageId
        ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
        ObjectData.StyleSheetId = dr.StyleSheetId
        ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
    End Sub

    ''' <summary>
    ''' Connection ownership passes to the returned reader: the connection is opened here and closed
    ''' only when the caller closes the reader. If `ExecuteReader` throws, the `Catch` closes the
    ''' connection and rethrows the original exception with its stack intact.
    ''' </summary>
    Private Function WebSiteLoadById_DR(ByVal webSiteId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        ' With `CommandType.StoredProcedure` the command text is taken as a procedure name, so the
        ' parameter names added below must match that procedure's declared parameters.
        Dim CM As New SqlCommand("WebSite_LoadById", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@WebSiteId", SqlDbType.Int).Value = webSiteId

        CN.Open()
        Try
            ' The `Return` inside `Try` hands the open reader to the caller; no `Finally` is used
            ' here, because closing the connection on success would invalidate the reader.
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs `WebSite_CreateDraftViaCopy` with the source site id and the new file id, url, title,
    ''' type and parent, then maps the single returned row. It gives `Nothing` if the procedure
    ''' returns no row, with the same reader cleanup as `LoadById`.
    ''' </summary>
    Public Overrides Function CreateDraftViaCopy(ByVal sourceWebSiteId As Integer, ByVal fileId As Integer,
                                                 ByVal url As String, ByVal title As String, ByVal webSiteType As Model.Web.WebSiteType,
                                                 ByVal parentId As Integer) As Model.Web.WebSite
        Dim returnValue As Model.Web.WebSite = Nothing

        Dim dr As WebSiteCreateDraftViaCopy = Nothing

        Try
            ' The helper's reader is wrapped in the procedure-specific row class, so the
            ' `FillProperties` overload for `WebSiteCreateDraftViaCopy` is the one selected below.
            dr = New WebSiteCreateDraftViaCopy(WebSiteCreateDraftViaCopy_DR(sourceWebSiteId, fileId, url, title, webSiteType, parentId))
            If dr.Read Then
                returnValue = New Model.Web.WebSite(DatabaseProvider)
                FillProperties(returnValue, dr)
            End If
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Matches the `LoadById` mapping column for column but takes the `WebSiteCreateDraftViaCopy`
    ''' row class. A column added to the web site must be added to each overload separately, since
    ''' they share no code.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteCreateDraftViaCopy)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.CssPathDraft = dr.CssPathDraft
        ObjectData.DraftIsCreated = dr.DraftIsCreated
        ObjectData.DraftIsModified = dr.DraftIsModified
        ObjectData.ZoneTemplateId = dr.ZoneTemplateId
        ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
        ObjectData.MasterPageId = dr.MasterPageId
        ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
        ObjectData.StyleSheetId = dr.StyleSheetId
        ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
    End Sub

    Private Function WebSiteCreateDraftViaCopy_DR(ByVal sourceWebSiteId As Integer, ByVal fileId As Integer,
                                                  ByVal url As String, ByVal title As String, ByVal webSiteType As Model.Web.WebSiteType,
                                                  ByVal parentId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_CreateDraftViaCopy", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@SourceWebSiteId", SqlDbType.Int).Value = sourceWebSiteId
        CM.Parameters.Add("@FileId", SqlDbType.Int).Value = fileId
        ' `@Url` and `@Title` are declared as `NVarChar` with size 200, the same sizes `Save` uses
        ' for title and URL.
        CM.Parameters.Add("@Url", SqlDbType.NVarChar, 200).Value = url
        CM.Parameters.Add("@Title", SqlDbType.NVarChar, 200).Value = title
        ' The `WebSiteType` enum value is assigned straight to an `Int` parameter, so its
        ' underlying number is what the procedure receives.
        CM.Parameters.Add("@WebSiteType", SqlDbType.Int).Value = webSiteType
        CM.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
        CM.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns every row from `WebSite_LoadByWebPartDesignId` as a list; the list is created before
    ''' the query, so no matching rows gives an empty list, while a database error propagates after
    ''' the reader is closed.
    ''' </summary>
    Public Overrides Function LoadByWebPartDesignId(ByVal webPartDesignId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)

        Dim returnValue As New GartaNiaObjectList(Of Model.Web.WebSite)

        Dim dr As WebSiteLoadByWebPartDesignId = Nothing

        Try
            dr = New WebSiteLoadByWebPartDesignId(WebSiteLoadByWebPartDesignId_DR(webPartDesignId))
            Do While dr.Read
                ' Each row gets a fresh object from `Model.Web.WebSite.Create`; reusing one
                ' instance across iterations would fill the list with references to the last row.
                Dim ObjectData As Model.Web.WebSite = Model.Web.WebSite.Create(DatabaseProvider)
                FillProperties(ObjectData, dr)
                returnValue.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Copies a shorter column set than the single-record overloads: it sets `InUse` but leaves the
    ''' draft fields, `ZoneTemplateId`, `MasterPageId`, `StyleSheetId` and `HiddenFromListWebParts`
    ''' at whatever `Create` gives them. Objects from the list loads should not be passed to `Save`
    ''' on the assumption that those fields were read.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadByWebPartDesignId)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.InUse = dr.InUse
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
    End Sub

    ''' <summary>
    ''' Same open, hand-off and close-on-failure pattern as `WebSiteLoadById_DR`, with the design id
    ''' as the only parameter.
    ''' </summary>
    Private Function WebSiteLoadByWebPartDesignId_DR(ByVal webPartDesignId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_LoadByWebPartDesignId", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@webPartDesignId", SqlDbType.Int).Value = webPartDesignId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same flow as `LoadByWebPartDesignId`, but filtered by web menu design id through
    ''' `WebSite_LoadByWebMenuDesignId`; an empty result gives an empty list.
    ''' </summary>
    Public Overrides Function LoadByWebMenuDesignId(ByVal webMenuDesignId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)

        Dim returnValue As New GartaNiaObjectList(Of Model.Web.WebSite)

        Dim dr As WebSiteLoadByWebMenuDesignId = Nothing

        Try
            dr = New WebSiteLoadByWebMenuDesignId(WebSiteLoadByWebMenuDesignId_DR(webMenuDesignId))
            Do While dr.Read
                Dim ObjectData As Model.Web.WebSite = Model.Web.WebSite.Create(DatabaseProvider)
                FillProperties(ObjectData, dr)
                returnValue.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Same column subset as the web part design overload, `InUse` included, for the
    ''' `WebSiteLoadByWebMenuDesignId` row class.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadByWebMenuDesignId)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.InUse = dr.InUse
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
    End Sub

    ''' <summary>
    ''' Opens the connection and transfers it to the returned reader; a failing `ExecuteReader`
    ''' closes it and rethrows.
    ''' </summary>
    Private Function WebSiteLoadByWebMenuDesignId_DR(ByVal webMenuDesignId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_LoadByWebMenuDesignId", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@webMenuDesignId", SqlDbType.Int).Value = webMenuDesignId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Lists the sites returned by `WebSite_LoadByWebSiteZoneTemplateId` for one zone template id,
    ''' one object per row, in the order the procedure returns them.
    ''' </summary>
    Public Overrides Function LoadByWebSiteZoneTemplateId(ByVal webSiteZoneTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)

        Dim returnValue As New GartaNiaObjectList(Of Model.Web.WebSite)

        Dim dr As WebSiteLoadByWebSiteZoneTemplateId = Nothing

        Try
            dr = New WebSiteLoadByWebSiteZoneTemplateId(WebSiteLoadByWebSiteZoneTemplateId_DR(webSiteZoneTemplateId))
            Do While dr.Read
                Dim ObjectData As Model.Web.WebSite = Model.Web.WebSite.Create(DatabaseProvider)
                FillProperties(ObjectData, dr)
                returnValue.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Same reduced mapping as the other list overloads: no draft fields, no `StyleSheetId` or
    ''' `HiddenFromListWebParts`, and `InUse` set from the row.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadByWebSiteZoneTemplateId)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.InUse = dr.InUse
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
    End Sub

    ''' <summary>
    ''' Reader-returning helper for the zone template query; the caller's `Finally` is what
    ''' eventually closes the connection.
    ''' </summary>
    Private Function WebSiteLoadByWebSiteZoneTemplateId_DR(ByVal webSiteZoneTemplateId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_LoadByWebSiteZoneTemplateId", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@webSiteZoneTemplateId", SqlDbType.Int).Value = webSiteZoneTemplateId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Lists the sites returned by `WebSite_LoadByWebPartContentTemplateId`; as with the other list
    ''' loads, the list is never `Nothing`.
    ''' </summary>
    Public Overrides Function LoadByWebPartContentTemplateId(ByVal webPartContentTemplateId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)

        Dim returnValue As New GartaNiaObjectList(Of Model.Web.WebSite)

        Dim dr As WebSiteLoadByWebPartContentTemplateId = Nothing

        Try
            dr = New WebSiteLoadByWebPartContentTemplateId(WebSiteLoadByWebPartContentTemplateId_DR(webPartContentTemplateId))
            Do While dr.Read
                Dim ObjectData As Model.Web.WebSite = Model.Web.WebSite.Create(DatabaseProvider)
                FillProperties(ObjectData, dr)
                returnValue.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Reduced mapping with `InUse`, for the `WebSiteLoadByWebPartContentTemplateId` row class.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadByWebPartContentTemplateId)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.InUse = dr.InUse
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
    End Sub

    ''' <summary>
    ''' Opens the connection for the content template query and leaves closing to the reader, except
    ''' when `ExecuteReader` fails.
    ''' </summary>
    Private Function WebSiteLoadByWebPartContentTemplateId_DR(ByVal webPartContentTemplateId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_LoadByWebPartContentTemplateId", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@webPartContentTemplateId", SqlDbType.Int).Value = webPartContentTemplateId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs `WebSite_Delete` for one id and returns nothing, so the caller cannot tell from this
    ''' method whether a row was actually removed.
    ''' </summary>
    Public Overrides Sub Delete(ByVal webSiteId As Integer)

        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_Delete", CN)

        CM.Parameters.Add("@webSiteId", SqlDbType.Int).Value = webSiteId

        CM.CommandType = CommandType.StoredProcedure

        ' No reader is involved here, so the connection is closed directly in `Finally`, whether
        ' or not `ExecuteNonQuery` throws.
        CN.Open()
        Try
            CM.ExecuteNonQuery()
        Finally
            CN.Close()
        End Try

    End Sub

    ''' <summary>
    ''' One stored procedure serves both insert and update, and `WebSiteId = 0` marks a new record.
    ''' It returns the id from the procedure's return value and also writes it back onto the passed
    ''' object. `SpaceMenuItems`, `CompoundUrl`, `DraftIsCreated`, `DraftIsModified` and `InUse` are
    ''' not sent.
    ''' </summary>
    Public Overrides Function Save(ByVal WebSite As Model.Web.WebSite) As Integer
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_Save", CN)

        With CM.Parameters
            .Add("@WebSiteId", SqlDbType.Int).Value = WebSite.WebSiteId
            .Add("@FileId", SqlDbType.Int).Value = WebSite.FileId
            .Add("@ParentType", SqlDbType.Int).Value = WebSite.ParentType
            .Add("@ParentId", SqlDbType.Int).Value = WebSite.ParentId
            .Add("@Title", SqlDbType.NVarChar, 200).Value = WebSite.Title
            .Add("@URL", SqlDbType.NVarChar, 200).Value = WebSite.Url
            .Add("@ThemeId", SqlDbType.Int).Value = WebSite.ThemeId
            .Add("@CssPath", SqlDbType.NVarChar, 255).Value = WebSite.CssPath
            .Add("@PopularId", SqlDbType.Int).Value = WebSite.PopularId
            .Add("@LayoutId", SqlDbType.Int).Value = WebSite.LayoutId
            .Add("@CssPathDraft", SqlDbType.NVarChar, 200).Value = WebSite.CssPathDraft
            .Add("@ZoneTemplateId", SqlDbType.Int).Value = WebSite.ZoneTemplateId
            .Add("@ZoneTemplateIdDraft", SqlDbType.Int).Value = WebSite.ZoneTemplateIdDraft
            .Add("@MasterPageId", SqlDbType.Int).Value = WebSite.MasterPageId
            .Add("@MasterPageIdDraft", SqlDbType.Int).Value = WebSite.MasterPageIdDraft
            ' The audit fields depend on whether the record is new. For `WebSiteId` 0: `Created`
            ' is now in UTC and `CreatedBy` is the provider's user, while `LastEdited` and
            ' `LastEditedBy` come from the object through the DBNull helpers. For `WebSiteId` 42:
            ' `Created` and `CreatedBy` keep the object's values, and `LastEdited` becomes now in
            ' UTC with `LastEditedBy` set to the provider's user.
            .Add("@Created", SqlDbType.DateTime).Value = If(WebSite.WebSiteId = 0, CObj(DateTime.UtcNow), Functions.DateTime.GetSqlDateOrDBNull(WebSite.Created))
            ' Both branches yield an `Integer`, so no `CObj` is needed here, unlike the
            ' neighbouring lines, where one branch returns the helper's `Object` result.
            .Add("@CreatedBy", SqlDbType.Int).Value = If(WebSite.WebSiteId = 0, DatabaseProvider.UserId, WebSite.CreatedBy)
            .Add("@LastEdited", SqlDbType.DateTime).Value = If(WebSite.WebSiteId = 0, Functions.DateTime.GetSqlDateOrDBNull(WebSite.LastEdited), CObj(DateTime.UtcNow))
            .Add("@LastEditedBy", SqlDbType.Int).Value = If(WebSite.WebSiteId = 0, Functions.[Integer].GetIntegerOrDBNull(WebSite.LastEditedBy), CObj(DatabaseProvider.UserId))
            .Add("@LastDraftCreated", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(WebSite.LastDraftCreated)
            ' A zero `LastDraftCreatedBy` goes through `GetIntegerOrDBNull`, and any other value
            ' is sent unchanged as an `Int`; `LastPublishedBy` below follows the same rule.
            .Add("@LastDraftCreatedBy", SqlDbType.Int).Value = If(WebSite.LastDraftCreatedBy = 0, Functions.[Integer].GetIntegerOrDBNull(WebSite.LastDraftCreatedBy), CObj(WebSite.LastDraftCreatedBy))
            .Add("@LastPublished", SqlDbType.DateTime).Value = Functions.DateTime.GetSqlDateOrDBNull(WebSite.LastPublished)
            .Add("@LastPublishedBy", SqlDbType.Int).Value = If(WebSite.LastPublishedBy = 0, Functions.[Integer].GetIntegerOrDBNull(WebSite.LastPublishedBy), CObj(WebSite.LastPublishedBy))
            .Add("@Type", SqlDbType.Int).Value = WebSite.Type
            ' `MenuItems` is sent as an `Xml` parameter, so its value has to be content SQL Server
            ' accepts as XML or the call fails.
            .Add("@MenuItems", SqlDbType.Xml).Value = WebSite.MenuItems
            .Add("@StyleSheetId", SqlDbType.Int).Value = WebSite.StyleSheetId
            .Add("@HiddenFromListWebParts", SqlDbType.Bit).Value = WebSite.HiddenFromListWebParts

            ' Declared with `ReturnValue` direction, this parameter picks up the procedure's
            ' integer `RETURN` value, which this method treats as the saved record's id.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        CM.CommandType = CommandType.StoredProcedure

        CN.Open()
        Try
            ' A failure here skips the id write-back below, so the object keeps its old
            ' `WebSiteId`, 0 for a new record, when the exception reaches the caller.
            CM.ExecuteNonQuery()
        Finally
            CN.Close()
        End Try

        ' Return values can be read after `ExecuteNonQuery` has finished and the connection is
        ' closed. For an update the object's id is still replaced by whatever the procedure
        ' returns, so that procedure must return the id it updated.
        WebSite.WebSiteId = CInt(CM.Parameters("@ReturnId").Value)

        ' Reached only on the success path; when `ExecuteNonQuery` throws, the `Finally` has
        ' already closed the connection and `Dispose` is never called.
        CN.Dispose()

        Return WebSite.WebSiteId
    End Function

    ''' <summary>
    ''' Returns only the `LayoutCss` value of the first row from `WebSite_SelectCssById`, without
    ''' building a `WebSite` object, and gives `Nothing` when there is no row.
    ''' </summary>
    Public Overrides Function SelectCssById(ByVal webSiteId As Integer) As String

        Dim returnValue As String = Nothing

        Dim dr As WebSiteSelectCssById = Nothing

        Try
            ' The row class `WebSiteSelectCssById` exposes `LayoutCss`, which is read directly
            ' here, so no `FillProperties` overload exists for it.
            dr = New WebSiteSelectCssById(WebSiteSelectCssById_DR(webSiteId))
            If dr.Read Then
                returnValue = dr.LayoutCss
            End If
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Same connection hand-off as the other `_DR` helpers, keyed by the web site id.
    ''' </summary>
    Private Function WebSiteSelectCssById_DR(ByVal webSiteId As Integer) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_SelectCssById", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@WebSiteId", SqlDbType.Int).Value = webSiteId

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds one site by URL through `WebSite_LoadByUrl`, maps it with the full column set, and
    ''' returns `Nothing` when no site matches.
    ''' </summary>
    Public Overrides Function LoadByUrl(ByVal url As String) As Model.Web.WebSite

        Dim returnValue As Model.Web.WebSite = Nothing

        Dim dr As WebSiteLoadByUrl = Nothing

        Try
            dr = New WebSiteLoadByUrl(WebSiteLoadByUrl_DR(url))
            If dr.Read Then
                returnValue = New Model.Web.WebSite(DatabaseProvider)
                FillProperties(returnValue, dr)
            End If
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try

        Return returnValue

    End Function

    ''' <summary>
    ''' Full mapping for the URL lookup: draft fields, `StyleSheetId` and `HiddenFromListWebParts`
    ''' included, `InUse` left out, as in the `LoadById` overload.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.Web.WebSite, ByVal dr As WebSiteLoadByUrl)
        ObjectData.WebSiteId = dr.WebSiteId
        ObjectData.FileId = dr.FileId
        ObjectData.ParentType = CType(dr.ParentType, NodeType)
        ObjectData.ParentId = dr.ParentId
        ObjectData.Title = dr.Title
        ObjectData.Url = dr.URL
        ObjectData.ThemeId = dr.ThemeId
        ObjectData.CssPath = dr.CssPath
        ObjectData.PopularId = dr.PopularId
        ObjectData.LayoutId = dr.LayoutId
        ObjectData.CssPathDraft = dr.CssPathDraft
        ObjectData.DraftIsCreated = dr.DraftIsCreated
        ObjectData.DraftIsModified = dr.DraftIsModified
        ObjectData.ZoneTemplateId = dr.ZoneTemplateId
        ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
        ObjectData.MasterPageId = dr.MasterPageId
        ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        ObjectData.LastEdited = dr.LastEdited
        ObjectData.LastEditedBy = dr.LastEditedBy
        ObjectData.LastDraftCreated = dr.LastDraftCreated
        ObjectData.LastDraftCreatedBy = dr.LastDraftCreatedBy
        ObjectData.LastPublished = dr.LastPublished
        ObjectData.LastPublishedBy = dr.LastPublishedBy
        ObjectData.Type = dr.Type
        ObjectData.MenuItems = dr.MenuItems
        ObjectData.SpaceMenuItems = dr.SpaceMenuItems
        ObjectData.CompoundUrl = dr.CompoundUrl
        ObjectData.StyleSheetId = dr.StyleSheetId
        ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
    End Sub

    ''' <summary>
    ''' The URL is passed as a typed `NVarChar` parameter with size 255, rather than being placed in
    ''' the command text.
    ''' </summary>
    Private Function WebSiteLoadByUrl_DR(ByVal url As String) As SqlDataReader
        Dim CN As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim CM As New SqlCommand("WebSite_LoadByUrl", CN) With {.CommandType = CommandType.StoredProcedure}
        CM.Parameters.Add("@Url", SqlDbType.NVarChar, 255).Value = url

        CN.Open()
        Try
            Return CM.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            CN.Close()
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
