' Loads WebSite records from SQL Server through stored procedures and turns each result row into a
' Model.Web.WebSite object. Each public Load method follows the same path. A private _DR function
' opens a connection, runs one procedure and returns a reader. The Load method wraps that reader
' in a typed row class, copies each row into a new object through the FillProperties overload
' matched to that row class, and closes the reader in a Finally block. The overloads copy
' different sets of properties, so objects from different loaders are not equally populated, and
' DatabaseProvider supplies both the connection string and the provider given to each new object.
Imports GartaNia.Fundamentals.Enums
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Web
Imports GartaNia.Fundamentals.Model.Web
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web

  Partial Public Class WebSite
    Inherits Providers.Web.WebSite


#Region "Load"

    ''' <summary>
    ''' Returns every row WebSite_LoadAll yields, in reader order. A procedure that returns no rows
    ''' gives an empty list, never Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Web.WebSite)
      ' The list is created before the Try, so a failure while reading propagates without
      ' returning a partial list.
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      ' Declared as Nothing outside the Try so the Finally block can tell whether a reader was
      ' obtained. If the _DR call throws, for example when cn.Open fails, dr stays Nothing and
      ' there is nothing to close.
      Dim dr As WebSiteLoadAll = Nothing
      Try
        dr = New WebSiteLoadAll(WebSiteLoadAll_DR())
        ' Each Read advances one row, and the typed wrapper then exposes that row's columns as
        ' properties. The loop ends when the result set is exhausted.
        While dr.Read()
          ' Create receives the same DatabaseProvider that supplied the connection string, so each
          ' loaded object carries the provider it came from.
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        ' This check and Close also run when FillProperties throws part way through the rows. The
        ' partly built list is then discarded, but the reader is still closed.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' Copies one WebSite_LoadAll row into the object. Like the master-page and web-site-type
    ''' overloads, it sets the fullest column set used by the list loaders: zone template and master
    ''' page ids with their draft variants, InUse, StyleSheetId and HiddenFromListWebParts.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadAll)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.ZoneTemplateId = dr.ZoneTemplateId
      ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
      ObjectData.MasterPageId = dr.MasterPageId
      ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
      ObjectData.InUse = dr.InUse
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
    ''' Runs the parameterless WebSite_LoadAll procedure. The connection is opened here, before the
    ''' reader is created, and this function does not close it.
    ''' </summary>
    Private Function WebSiteLoadAll_DR() As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadAll", cn)
      ' StoredProcedure makes the command text a procedure name, so parameters added to other
      ' commands are bound by name instead of being embedded in SQL text.
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' CloseConnection ties the connection's lifetime to the reader. The caller's dr.Close() in
      ' its Finally block is what releases cn once the reader is returned; if execution throws,
      ' ExecuteClosingReader closes cn before the exception propagates.
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns the sites WebSite_LoadByThemeId yields for the given theme id. If nothing matches,
    ''' the result is an empty list.
    ''' </summary>
    Public Overrides Function LoadByThemeId(webSiteThemeId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadByThemeId = Nothing
      Try
        ' The overload of FillProperties is chosen at compile time by the wrapper's type, so each
        ' loader gets the column set matching its procedure.
        dr = New WebSiteLoadByThemeId(WebSiteLoadByThemeId_DR(webSiteThemeId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' This overload does not copy ZoneTemplateId, ZoneTemplateIdDraft, MasterPageId,
    ''' MasterPageIdDraft, StyleSheetId or HiddenFromListWebParts. Those properties keep whatever
    ''' value a new object from Create starts with, so code reading them on sites from this loader
    ''' sees those starting values.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByThemeId)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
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
      ObjectData.Type = dr.Type
      ObjectData.MenuItems = dr.MenuItems
      ObjectData.SpaceMenuItems = dr.SpaceMenuItems
      ObjectData.CompoundUrl = dr.CompoundUrl
      ObjectData.InUse = dr.InUse
    End Sub

    Private Function WebSiteLoadByThemeId_DR(webSiteThemeId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadByThemeId", cn)
      cm.Parameters.Add("@webSiteThemeId", SqlDbType.Int).Value = webSiteThemeId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns the sites WebSite_LoadByLayoutId yields for a layout id, with the same empty-list
    ''' behaviour as the other list loaders.
    ''' </summary>
    Public Overrides Function LoadByLayoutId(webSiteLayoutId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadByLayoutId = Nothing
      Try
        dr = New WebSiteLoadByLayoutId(WebSiteLoadByLayoutId_DR(webSiteLayoutId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' Copies the zone template and master page ids, their drafts and InUse, but not StyleSheetId
    ''' or HiddenFromListWebParts. Those two stay at the new object's starting values.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByLayoutId)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.ZoneTemplateId = dr.ZoneTemplateId
      ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
      ObjectData.MasterPageId = dr.MasterPageId
      ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
      ObjectData.InUse = dr.InUse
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
    End Sub

    Private Function WebSiteLoadByLayoutId_DR(webSiteLayoutId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadByLayoutId", cn)
      cm.Parameters.Add("@webSiteLayoutId", SqlDbType.Int).Value = webSiteLayoutId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns the sites WebSite_LoadByMasterPageId yields for a master page id, in reader order.
    ''' </summary>
    Public Overrides Function LoadByMasterPageId(masterPageId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadByMasterPageId = Nothing
      Try
        dr = New WebSiteLoadByMasterPageId(WebSiteLoadByMasterPageId_DR(masterPageId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' Copies the same set of columns as the LoadAll overload. Here InUse is assigned after
    ''' CompoundUrl rather than before Created.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByMasterPageId)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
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
      ObjectData.InUse = dr.InUse
      ObjectData.StyleSheetId = dr.StyleSheetId
      ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
    End Sub

    Private Function WebSiteLoadByMasterPageId_DR(masterPageId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadByMasterPageId", cn)
      cm.Parameters.Add("@MasterPageId", SqlDbType.Int).Value = masterPageId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function


    ''' <summary>
    ''' Returns the sites WebSite_LoadWithUserPermission yields for a user id. Any permission
    ''' filtering happens inside the procedure, and the list is not re-sorted here.
    ''' </summary>
    Public Overrides Function LoadWithUserPermission(userId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadWithUserPermission = Nothing
      Try
        dr = New WebSiteLoadWithUserPermission(WebSiteLoadWithUserPermission_DR(userId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function


    ''' <summary>
    ''' Copies everything the LoadAll overload does except InUse, which keeps the new object's
    ''' starting value.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadWithUserPermission)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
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

    Private Function WebSiteLoadWithUserPermission_DR(userId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadWithUserPermission", cn)
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Loads a user's project spaces and, unlike every other list loader here, re-orders the result
    ''' after reading. The list's SortingType comes from a global setting, and the sort is by Title
    ''' ascending. Callers therefore get Title order rather than the order the procedure returned.
    ''' </summary>
    Public Overrides Function LoadProjectSpacesWithUserPermission(userId As Integer, skipHiddenPortals As Boolean, groupId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadProjectSpacesWithUserPermission = Nothing
      Try
        ' skipHiddenPortals and groupId are passed straight through to the procedure. Any
        ' filtering they cause happens there, not in this class.
        dr = New WebSiteLoadProjectSpacesWithUserPermission(WebSiteLoadProjectSpacesWithUserPermission_DR(userId, skipHiddenPortals, groupId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' Runs after the Finally block, so the settings lookup happens only once the reader has been
      ' closed. The loaded setting must be a DropDownValueNew, because CType throws
      ' InvalidCastException for any other type.
      Dim sortingType = CType(Model.Setting.Setting.LoadBySettingId(DatabaseProvider, Model.Setting.SettingEnum.GlobalSeragingSortingType), Model.Setting.DropDownValueNew)

      ' Takes the setting's UserSetting entry and stores it on the list before Sort is called.
      objects.SortingType = sortingType(Model.Setting.TypeSetting.UserSetting)

      ' NameOf ties the sort key to the Title property, so renaming that property keeps this call
      ' in step. The ascending direction is fixed here and not taken from the setting.
      objects.Sort(NameOf(Model.Web.WebSite.Title), ListSortDirection.Ascending)

      Return objects
    End Function

    ''' <summary>
    ''' Copies the same columns as the LoadWithUserPermission overload: everything the LoadAll
    ''' overload sets except InUse.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadProjectSpacesWithUserPermission)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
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
    ''' Sends three parameters to WebSite_LoadProjectSpacesWithUserPermission. The Boolean goes as
    ''' Bit, so True arrives as 1 and False as 0.
    ''' </summary>
    Private Function WebSiteLoadProjectSpacesWithUserPermission_DR(userId As Integer, skipHiddenPortals As Boolean, groupId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadProjectSpacesWithUserPermission", cn)
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      cm.Parameters.Add("@SkipHiddenPortals", SqlDbType.Bit).Value = skipHiddenPortals
      cm.Parameters.Add("@GroupId", SqlDbType.Int).Value = groupId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns the sites WebSite_LoadByWebSiteThemeFontFamilyId yields for a font family id, in
    ''' reader order.
    ''' </summary>
    Public Overrides Function LoadByWebSiteThemeFontFamilyId(webSiteThemeFontFamilyId As Integer) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadByWebSiteThemeFontFamilyId = Nothing
      Try
        dr = New WebSiteLoadByWebSiteThemeFontFamilyId(WebSiteLoadByWebSiteThemeFontFamilyId_DR(webSiteThemeFontFamilyId))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' Copies the zone template and master page ids with their drafts, but not InUse, StyleSheetId
    ''' or HiddenFromListWebParts. Those three keep the new object's starting values.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByWebSiteThemeFontFamilyId)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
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
    End Sub

    Private Function WebSiteLoadByWebSiteThemeFontFamilyId_DR(webSiteThemeFontFamilyId As Integer) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadByWebSiteThemeFontFamilyId", cn)
      cm.Parameters.Add("@WebSiteThemeFontFamilyId", SqlDbType.Int).Value = webSiteThemeFontFamilyId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns the sites WebSite_LoadByWebSiteType yields for one WebSiteType value, with an empty
    ''' list when none match.
    ''' </summary>
    Public Overrides Function LoadByWebSiteType(webSiteType As WebSiteType) As GartaNiaObjectList(Of Model.Web.WebSite)
      Dim objects As GartaNiaObjectList(Of Model.Web.WebSite) = New GartaNiaObjectList(Of Model.Web.WebSite)()

      Dim dr As WebSiteLoadByWebSiteType = Nothing
      Try
        dr = New WebSiteLoadByWebSiteType(WebSiteLoadByWebSiteType_DR(webSiteType))
        While dr.Read()
          Dim ObjectData = Model.Web.WebSite.Create(DatabaseProvider)
          FillProperties(ObjectData, dr)
          objects.Add(ObjectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objects
    End Function

    ''' <summary>
    ''' Copies the same columns as the LoadAll overload, in the same order.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByWebSiteType)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
      ObjectData.ParentId = dr.ParentId
      ObjectData.Title = dr.Title
      ObjectData.Url = dr.URL
      ObjectData.ThemeId = dr.ThemeId
      ObjectData.CssPath = dr.CssPath
      ObjectData.PopularId = dr.PopularId
      ObjectData.LayoutId = dr.LayoutId
      ObjectData.ZoneTemplateId = dr.ZoneTemplateId
      ObjectData.ZoneTemplateIdDraft = dr.ZoneTemplateIdDraft
      ObjectData.MasterPageId = dr.MasterPageId
      ObjectData.MasterPageIdDraft = dr.MasterPageIdDraft
      ObjectData.InUse = dr.InUse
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

    Private Function WebSiteLoadByWebSiteType_DR(webSiteType As WebSiteType) As SqlDataReader
      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As New SqlCommand("WebSite_LoadByWebSiteType", cn)
      ' The enum is placed in an Int parameter, so the procedure receives the enum's numeric value
      ' rather than its name.
      cm.Parameters.Add("@WebSiteType", SqlDbType.Int).Value = webSiteType
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Return MetaForms.Field.ExecuteClosingReader(cn, cm)
    End Function

    ''' <summary>
    ''' Returns a single site, or Nothing when the procedure yields no row. Unlike the list loaders,
    ''' which go through Create, it constructs the object directly with New.
    ''' </summary>
    Public Overrides Function LoadByObjectNubmerAndNodeType(objectNumber As String, nodeType As NodeType) As Model.Web.WebSite
      Dim ObjectData As Model.Web.WebSite = Nothing

      Dim dr As WebSiteLoadByObjectNubmerAndNodeType = Nothing
      Try
        dr = New WebSiteLoadByObjectNubmerAndNodeType(WebSiteLoadByObjectNubmerAndNodeType_DR(objectNumber, nodeType))
        ' If rather than While means only the first row is read. Any further rows are ignored when
        ' the reader is closed.
        If dr.Read() Then
          ObjectData = New Model.Web.WebSite(DatabaseProvider)
          FillProperties(ObjectData, dr)
        End If
      Finally
        ' dr is still Nothing here when the _DR call itself threw, so no Close is attempted.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' ObjectData is still Nothing when Read returned False, so callers must check for Nothing
      ' rather than for an empty result.
      Return ObjectData
    End Function

    ''' <summary>
    ''' Only this overload copies CssPathDraft, DraftIsCreated and DraftIsModified. It omits
    ''' SpaceMenuItems, CompoundUrl and InUse, so a site from this lookup carries draft state that
    ''' the list loaders leave at its starting value.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Web.WebSite, dr As WebSiteLoadByObjectNubmerAndNodeType)
      ObjectData.WebSiteId = dr.WebSiteId
      ObjectData.FileId = dr.FileId
      ObjectData.ParentType = dr.ParentType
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
      ObjectData.StyleSheetId = dr.StyleSheetId
      ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
    End Sub

#End Region

  End Class

End Namespace
