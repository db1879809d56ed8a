' Reads and writes web-site pages through SQL Server stored procedures, and builds a complete
' project space from a space template. The load methods pair a private _DR helper with a public
' method: the helper opens a connection and returns a reader bound to it with
' CommandBehavior.CloseConnection, and the public method wraps that reader in a typed column
' wrapper, copies each row into a new model object through a FillProperties overload, and closes
' the wrapper in Finally. The draft operations and CheckUrl each open their own connection for one
' non-query call. CreateProjectSpaceFromTemplate copies, initializes and publishes each template
' page, then rewrites the home page's menu XML so template references point at the new pages.
Imports GartaNia.Enums
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
    Partial Class WebSite
        Inherits Providers.Web.WebSite

        ''' <summary>
        ''' Opens a connection, runs the lookup procedure and returns the live reader without
        ''' reading it. The caller owns the reader, and because of CommandBehavior.CloseConnection,
        ''' closing the reader is what closes the connection this method opened.
        ''' </summary>
        Private Function WebSiteLoadByObjectNubmerAndNodeType_DR(objectNumber As String, nodeType As Fundamentals.Enums.NodeType) As SqlDataReader
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_LoadByObjectNubmerAndNodeType", sqlConn) With {
                .CommandType = CommandType.StoredProcedure
            }
            ' The enum nodeType is sent as its integer value. The current user's id from
            ' DatabaseProvider goes with every call, so the procedure receives the caller's
            ' identity alongside the number and node type.
            cmd.Parameters.Add("@Number", SqlDbType.NVarChar, 30).Value = objectNumber
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeType
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId

            ' The connection has to be open before ExecuteReader. It is deliberately not closed
            ' here, because the returned reader still needs it.
            sqlConn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Builds one model object per row returned for the id. No rows gives an empty list rather
        ''' than Nothing, so callers can iterate the result without a null check.
        ''' </summary>
        Public Overrides Function LoadSpaceOrSpaceTemplateById(webSiteId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebSite)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebSite)
            Dim dr As WebSiteLoadSpaceOrSpaceTemplateById = Nothing
            Try
                ' The _DR helper opens the connection; the wrapper takes over the reader, and its
                ' typed properties read the current row.
                dr = New WebSiteLoadSpaceOrSpaceTemplateById(WebSiteLoadSpaceOrSpaceTemplateById_DR(webSiteId))
                ' Each Read advances to the next row. A new object is created per row through
                ' WebSite.Create so every list entry is independent, with DatabaseProvider passed
                ' in.
                Do While dr.Read
                    Dim ObjectData As Fundamentals.Model.Web.WebSite = Fundamentals.Model.Web.WebSite.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                Loop
            Finally
                ' If the _DR helper or the wrapper constructor throws, dr is still Nothing, and
                ' this check keeps the Finally from raising a NullReferenceException that would
                ' hide the original error.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Copies one row of the space or space-template result onto the model. This overload sets
        ''' LayoutId, MenuItems, SpaceMenuItems and CompoundUrl, which the style-sheet overload
        ''' leaves untouched. The reader type alone decides which overload is chosen, so adding a
        ''' column means changing the wrapper and this method together.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Fundamentals.Model.Web.WebSite, dr As WebSiteLoadSpaceOrSpaceTemplateById)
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
        ''' <summary>
        ''' Returns an open reader for the given id, and the connection closes when the reader is
        ''' closed. Setting CommandType after adding the parameters has no effect on the result; it
        ''' only has to happen before ExecuteReader.
        ''' </summary>
        Private Function WebSiteLoadSpaceOrSpaceTemplateById_DR(webSiteId As Integer) As SqlDataReader
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_LoadSpaceOrSpaceTemplateById", sqlConn)
            cmd.Parameters.Add("@WebSiteId", SqlDbType.Int).Value = webSiteId
            cmd.CommandType = CommandType.StoredProcedure
            sqlConn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Lists the pages that refer to the given style sheet, one model object per row, and
        ''' returns an empty list when none match. It follows the same open, read, fill and
        ''' close-in-Finally pattern as LoadSpaceOrSpaceTemplateById.
        ''' </summary>
        Public Overrides Function LoadByStyleSheetId(webSiteStyleSheetId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebSite)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebSite)
            Dim dr As WebSiteLoadByStyleSheetId = Nothing
            Try
                ' Wraps the reader from the style-sheet helper; the wrapper type chooses the
                ' second FillProperties overload below.
                dr = New WebSiteLoadByStyleSheetId(WebSiteLoadByStyleSheetId_DR(webSiteStyleSheetId))
                Do While dr.Read
                    Dim ObjectData As Fundamentals.Model.Web.WebSite = Fundamentals.Model.Web.WebSite.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function
        ''' <summary>
        ''' Copies one style-sheet result row onto the model. Unlike the other overload it sets
        ''' StyleSheetId, HiddenFromListWebParts and InUse. It does not set LayoutId, MenuItems,
        ''' SpaceMenuItems or CompoundUrl, so objects loaded here keep whatever defaults
        ''' WebSite.Create gave those members.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Fundamentals.Model.Web.WebSite, dr As WebSiteLoadByStyleSheetId)
            ObjectData.WebSiteId = dr.WebSiteId
            ObjectData.FileId = dr.FileId
            ObjectData.ParentType = dr.ParentType
            ObjectData.ParentId = dr.ParentId
            ObjectData.Title = dr.Title
            ObjectData.Url = dr.URL
            ObjectData.ThemeId = dr.ThemeId
            ObjectData.CssPath = dr.CssPath
            ObjectData.PopularId = dr.PopularId
            ObjectData.StyleSheetId = dr.StyleSheetId
            ObjectData.HiddenFromListWebParts = dr.HiddenFromListWebParts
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
        End Sub
        Private Function WebSiteLoadByStyleSheetId_DR(webSiteStyleSheetId As Integer) As SqlDataReader
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_LoadByStyleSheetId", sqlConn)
            ' The procedure parameter is named @WebStyleSheetId while the method argument is
            ' webSiteStyleSheetId; the name in the string must match the procedure's declaration,
            ' not the VB argument.
            cmd.Parameters.Add("@WebStyleSheetId", SqlDbType.Int).Value = webSiteStyleSheetId
            cmd.CommandType = CommandType.StoredProcedure
            sqlConn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Runs the URL check for a page, its parent and a candidate URL, and returns the
        ''' procedure's RETURN value as a Boolean. The connection is closed in Finally whether or
        ''' not the call succeeds.
        ''' </summary>
        Public Overrides Function CheckUrl(webSiteId As Integer, url As String, parentId As Integer) As Boolean
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_CheckUrl", sqlConn)
            Try
                cmd.Parameters.Add("@WebSiteId", SqlDbType.Int).Value = webSiteId
                cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                cmd.Parameters.Add("@Url", SqlDbType.NVarChar, 200).Value = url
                ' A ReturnValue-direction parameter receives the integer from the procedure's
                ' RETURN statement whatever the parameter is named. Declaring it as Bit makes the
                ' value arrive so it converts to Boolean on return.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                sqlConn.Open()
                cmd.ExecuteNonQuery()

                ' The Return expression is evaluated before the Finally block runs, so the output
                ' value is read while the command's results are still available. The Object value
                ' is converted implicitly to the Boolean return type.
                Return cmd.Parameters("@ReturnResult").Value
            Finally
                sqlConn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Asks the database to create a draft for the page, recording the current user id. The
        ''' connection is opened only inside Try so that Finally closes it even when the procedure
        ''' fails.
        ''' </summary>
        Public Overrides Sub CreateDraft(webSiteId As Integer)
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_CreateDraft", sqlConn)
            cmd.Parameters.Add("@webSiteId", SqlDbType.Int).Value = webSiteId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                sqlConn.Open()
                cmd.ExecuteNonQuery()
            Finally
                sqlConn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Removes the page's draft by id. Unlike CreateDraft and PublishDraft, no user id is
        ''' passed to this procedure.
        ''' </summary>
        Public Overrides Sub DeleteDraft(webSiteId As Integer)
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_DeleteDraft", sqlConn)
            cmd.Parameters.Add("@webSiteId", SqlDbType.Int).Value = webSiteId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                sqlConn.Open()
                cmd.ExecuteNonQuery()
            Finally
                sqlConn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Publishes the page's draft, recording the current user id, and closes the connection in
        ''' Finally. CreateProjectSpaceFromTemplate depends on this step once each copied page has
        ''' its web parts and background images.
        ''' </summary>
        Public Overrides Sub PublishDraft(webSiteId As Integer)
            Dim sqlConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("WebSite_PublishDraft", sqlConn)
            cmd.Parameters.Add("@webSiteId", SqlDbType.Int).Value = webSiteId
            cmd.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure

            Try
                sqlConn.Open()
                cmd.ExecuteNonQuery()
            Finally
                sqlConn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Builds a space under the project fileId from the template and returns the new home
        ''' page's WebSiteId. Pages are created first, and each is published before the menu is
        ''' written, because menu items can point only at WebSiteIds that already exist. Each step
        ''' runs through separate model calls, so a failure part-way leaves the pages created so far
        ''' in place.
        ''' </summary>
        Public Overrides Function CreateProjectSpaceFromTemplate(fileId As Integer, templateId As Integer, title As String, url As String) As Integer
            ' Ids below 1 are rejected before anything is created. For example, fileId 0 raises
            ' "Invalid project ID: 0" and no template is loaded.
            If fileId < 1 Then Throw New Exception("Invalid project ID: " & fileId)
            Dim template = Fundamentals.Model.Web.WebProjectSpaceTemplate.LoadWebProjectSpaceTemplateById(Provider, templateId)
            ' 1. Create pages and save their webSiteIds corresponding to their webProjectSpaceTemplateIds in the templates table. Will be used later to add web parts.
            Dim templateToPageWebSiteIdPairs As New List(Of KeyValuePair(Of Integer, Integer))
            ' 1.1 Home page of the space
            Dim homePage = Fundamentals.Model.Web.WebSite.CreateDraftViaCopy(Provider, template.PageTemplate.WebSiteId, fileId, url, title, Fundamentals.Model.Web.WebSiteType.Space, 0)
            ' The pair maps a template id to the new page's WebSiteId. For example, if template 10
            ' produced home page 501, the pair (10, 501) lets CreateSpaceMenuItems turn a menu
            ' item that references template 10 into a link to page 501.
            templateToPageWebSiteIdPairs.Add(New KeyValuePair(Of Integer, Integer)(template.WebProjectSpaceTemplateId, homePage.WebSiteId))

            ' 1.1.1 Add default web parts and copy default background images because the CreateDraftViaCopy method is for regular pages
            Fundamentals.Model.Web.WebPart.InitializeTemplateWebPartsOnNewPage(Provider, homePage)
            ' Background images are read from the template page's WebSiteId, not from the space
            ' template record, and attached to the new home page.
            CopyBackgroundImagesFromPageToPage(template.PageTemplate.WebSiteId, homePage.WebSiteId)
            ' Publishing happens only after web parts and images are in place, so the published
            ' version includes them.
            Fundamentals.Model.Web.WebSite.PublishDraft(Provider, homePage.WebSiteId)

            ' 1.2 The rest of the pages of the space
            For Each pageTemp In template.SpaceTemplatePages
                ' Subpages get homePage.WebSiteId as the last argument, while the home page got 0,
                ' so every other page is created under the new home page. Each page keeps its
                ' template title and takes the URL defined on the space template page entry.
                Dim page = Fundamentals.Model.Web.WebSite.CreateDraftViaCopy(Provider, pageTemp.PageTemplate.WebSiteId, fileId, pageTemp.Url, pageTemp.PageTemplate.Title, Fundamentals.Model.Web.WebSiteType.Space, homePage.WebSiteId)
                templateToPageWebSiteIdPairs.Add(New KeyValuePair(Of Integer, Integer)(pageTemp.WebProjectSpaceTemplateId, page.WebSiteId))
                ' 1.2.1 Add default web parts and copy default background images because the CreateDraftViaCopy method is for regular pages
                Fundamentals.Model.Web.WebPart.InitializeTemplateWebPartsOnNewPage(Provider, page)
                CopyBackgroundImagesFromPageToPage(pageTemp.PageTemplate.WebSiteId, page.WebSiteId)
                Fundamentals.Model.Web.WebSite.PublishDraft(Provider, page.WebSiteId)
            Next

            ' 2. Copy menu.
            Dim homePageReloaded As Fundamentals.Model.Web.WebSite = Fundamentals.Model.Web.WebSite.LoadById(Provider, homePage.WebSiteId)
            ' Reloading picks up the home page row as it stands after initialization and
            ' publishing, instead of the object captured at creation. Only MenuItems is then
            ' replaced, using the template's menu XML remapped through the collected pairs.
            homePageReloaded.MenuItems = CreateSpaceMenuItems(template.MenuItems, templateToPageWebSiteIdPairs)
            homePageReloaded.Save()

            ' The id comes from the reloaded object, which is the same home page created in step
            ' 1.1.
            Return homePageReloaded.WebSiteId
        End Function

        ''' <summary>
        ''' Copies every background image attached to the template page onto the space page. The
        ''' loaded objects are changed in place and saved one by one. When the template page has no
        ''' images, nothing is saved.
        ''' </summary>
        Private Sub CopyBackgroundImagesFromPageToPage(pageTemplateId As Integer, spacePageId As Integer)
            Dim webSiteThemeBackgroundImagesFromPageTemplate As GartaNiaObjectList(Of Fundamentals.Model.Web.WebSiteThemeBackgroundImage) = Fundamentals.Model.Web.WebSiteThemeBackgroundImage.LoadByParentId(Provider, Fundamentals.Enums.NodeType.WebSite, pageTemplateId)
            ' The Nothing check lets the method finish quietly if the load returns no list at all.
            If webSiteThemeBackgroundImagesFromPageTemplate IsNot Nothing Then
                For Each webSiteThemeBackgroundImage In webSiteThemeBackgroundImagesFromPageTemplate
                    ' The id is cleared to 0 so the saved object no longer carries the template
                    ' image's id. Parent type and parent id then point it at the new space page.
                    webSiteThemeBackgroundImage.WebSiteThemeBackgroundImageId = 0
                    webSiteThemeBackgroundImage.ParentType = Fundamentals.Enums.NodeType.WebSite
                    webSiteThemeBackgroundImage.ParentId = spacePageId
                    webSiteThemeBackgroundImage.Save()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Parses the template menu XML, rewrites references to template pages so they point at the
        ''' created pages, and serializes the tree again. Items whose template id has no pair keep
        ''' their original WebSiteId and type.
        ''' </summary>
        Private Function CreateSpaceMenuItems(menuItems As String, templateToPageWebSiteIdPairs As List(Of KeyValuePair(Of Integer, Integer))) As String
            Dim i = Fundamentals.Model.Web.WebMenuItem.FromXmlString(Provider, menuItems)

            ' The top-level items are remapped whatever their menu item type. Below this level,
            ' MakeSpaceMenuSubItems remaps only items of the space page types.
            For Each menuItem In i.SubItems
                If menuItem.SubItems.Count > 0 Then
                    ' Children are handled before the item itself. MakeSpaceMenuSubItems returns
                    ' the same object it was given, so this assignment leaves the item being
                    ' processed unchanged.
                    menuItem = MakeSpaceMenuSubItems(menuItem, templateToPageWebSiteIdPairs)
                End If

                ' Linear search with Exit For, so the first pair whose key matches wins. For
                ' example, pairs (10,501), (11,502), (12,503) and an item with template id 12 give
                ' WebSiteId 503 and type SpacePage.
                For Each pair In templateToPageWebSiteIdPairs
                    If pair.Key = menuItem.WebProjectSpaceTemplateId Then
                        menuItem.WebSiteId = pair.Value
                        menuItem.WebMenuItemType = Fundamentals.Model.Web.WebMenuItemType.SpacePage
                        Exit For
                    End If
                Next
            Next

            ' The changed item objects are part of the tree i, so serializing i writes the
            ' remapped ids into the returned XML.
            Return i.ToXmlCorrect()
        End Function

        ''' <summary>
        ''' Recursively remaps the children of menuItem at every depth using the same first-match
        ''' pair search as the top level. It modifies the child objects in place and returns the
        ''' item it received.
        ''' </summary>
        Private Function MakeSpaceMenuSubItems(ByRef menuItem As Fundamentals.Model.Web.WebMenuItem, templateToPageWebSiteIdPairs As List(Of KeyValuePair(Of Integer, Integer))) As Fundamentals.Model.Web.WebMenuItem
            For Each mi In menuItem.SubItems
                ' Only children of type SpaceTemplatePage or SpacePage are remapped or descended
                ' into. A child of any other type is skipped along with its entire subtree, even
                ' if deeper items reference templates.
                If New Fundamentals.Model.Web.WebMenuItemType() {Fundamentals.Model.Web.WebMenuItemType.SpaceTemplatePage, Fundamentals.Model.Web.WebMenuItemType.SpacePage}.Contains(mi.WebMenuItemType) Then
                    If mi.SubItems.Count > 0 Then
                        ' Recursion goes depth-first, finishing grandchildren before their parent.
                        ' Depth is bounded only by the nesting in the template XML.
                        mi = MakeSpaceMenuSubItems(mi, templateToPageWebSiteIdPairs)
                    End If
                    For Each pair In templateToPageWebSiteIdPairs
                        If pair.Key = mi.WebProjectSpaceTemplateId Then
                            mi.WebSiteId = pair.Value
                            mi.WebMenuItemType = Fundamentals.Model.Web.WebMenuItemType.SpacePage
                            Exit For
                        End If
                    Next
                End If
            Next
            ' Returns the argument itself; the changes have already been made on the shared item
            ' objects.
            Return menuItem
        End Function

        ''' <summary>
        ''' Typed wrapper over a reader for a full page row. GetOrdinal resolves every column name
        ''' to its position, and each property reads the current row at that cached position. Every
        ''' listed column must be present in the result set, otherwise resolving the names fails.
        ''' </summary>
        Private Class WebSiteLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Column positions are looked up by name once, so the properties below need no string
            ''' lookups per row. The names must match the procedure's column aliases exactly.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _CssPathDraft = GartaNiaDB.SQLDataReader.GetOrdinal("CssPathDraft")
                _DraftIsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsCreated")
                _DraftIsModified = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsModified")
                _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
                _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
                _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
                _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
                _StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
                _HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
            End Sub
            ''' <summary>
            ''' Each private field stores a column ordinal, not a value. The matching property
            ''' converts the current row's value at that position through the GartaNiaDB helper for
            ''' its type.
            ''' </summary>
            Private _WebSiteId As Integer
            ReadOnly Property WebSiteId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Private _FileId As Integer
            ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Private _ParentType As Integer
            ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Private _ParentId As Integer
            ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Private _Title As Integer
            ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Private _URL As Integer
            ReadOnly Property URL As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            Private _ThemeId As Integer
            ReadOnly Property ThemeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ThemeId)
                End Get
            End Property
            Private _CssPath As Integer
            ReadOnly Property CssPath As String
                Get
                    Return GartaNiaDB.GetString(_CssPath)
                End Get
            End Property
            Private _PopularId As Integer
            ReadOnly Property PopularId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PopularId)
                End Get
            End Property
            Private _LayoutId As Integer
            ReadOnly Property LayoutId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LayoutId)
                End Get
            End Property
            Private _CssPathDraft As Integer
            ReadOnly Property CssPathDraft As String
                Get
                    Return GartaNiaDB.GetString(_CssPathDraft)
                End Get
            End Property
            Private _DraftIsCreated As Integer
            ''' <summary>
            ''' Draft state is read as Boolean through GetBoolean, separately from the page's
            ''' published values such as CssPath and CssPathDraft.
            ''' </summary>
            ReadOnly Property DraftIsCreated As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DraftIsCreated)
                End Get
            End Property
            Private _DraftIsModified As Integer
            ReadOnly Property DraftIsModified As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DraftIsModified)
                End Get
            End Property
            Private _ZoneTemplateId As Integer
            ReadOnly Property ZoneTemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ZoneTemplateId)
                End Get
            End Property
            Private _ZoneTemplateIdDraft As Integer
            ReadOnly Property ZoneTemplateIdDraft As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ZoneTemplateIdDraft)
                End Get
            End Property
            Private _MasterPageId As Integer
            ReadOnly Property MasterPageId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MasterPageId)
                End Get
            End Property
            Private _MasterPageIdDraft As Integer
            ReadOnly Property MasterPageIdDraft As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MasterPageIdDraft)
                End Get
            End Property
            Private _Created As Integer
            ''' <summary>
            ''' Audit timestamps are read with GetDateTime; each one is paired with a "By" property
            ''' that holds an integer user id.
            ''' </summary>
            ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Private _CreatedBy As Integer
            ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Private _LastEdited As Integer
            ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Private _LastEditedBy As Integer
            ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Private _LastDraftCreated As Integer
            ReadOnly Property LastDraftCreated As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastDraftCreated)
                End Get
            End Property
            Private _LastDraftCreatedBy As Integer
            ReadOnly Property LastDraftCreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastDraftCreatedBy)
                End Get
            End Property
            Private _LastPublished As Integer
            ReadOnly Property LastPublished As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublished)
                End Get
            End Property
            Private _LastPublishedBy As Integer
            ReadOnly Property LastPublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastPublishedBy)
                End Get
            End Property
            Private _Type As Integer
            ''' <summary>
            ''' GetInteger returns an Integer, which is converted implicitly to the WebSiteType enum
            ''' by its numeric value.
            ''' </summary>
            ReadOnly Property Type As Fundamentals.Model.Web.WebSiteType
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Private _MenuItems As Integer
            ReadOnly Property MenuItems As String
                Get
                    Return GartaNiaDB.GetString(_MenuItems)
                End Get
            End Property
            Private _SpaceMenuItems As Integer
            ReadOnly Property SpaceMenuItems As String
                Get
                    Return GartaNiaDB.GetString(_SpaceMenuItems)
                End Get
            End Property
            Private _CompoundUrl As Integer
            ReadOnly Property CompoundUrl As String
                Get
                    Return GartaNiaDB.GetString(_CompoundUrl)
                End Get
            End Property
            Private _StyleSheetId As Integer
            ReadOnly Property StyleSheetId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_StyleSheetId)
                End Get
            End Property
            Private _HiddenFromListWebParts As Integer
            ReadOnly Property HiddenFromListWebParts As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HiddenFromListWebParts)
                End Get
            End Property
        End Class
        Partial Private Class WebSiteCreateDraftViaCopy
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Wrapper for the row returned when a draft is copied. The constructor hands the
            ''' reader to the base class, which takes care of the reader from then on.
            ''' </summary>
            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves the same full set of column names as WebSiteLoadById, so the copy
            ''' procedure's result must contain every one of these columns even though only some
            ''' have properties here.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _URL = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
                _ThemeId = GartaNiaDB.SQLDataReader.GetOrdinal("ThemeId")
                _CssPath = GartaNiaDB.SQLDataReader.GetOrdinal("CssPath")
                _PopularId = GartaNiaDB.SQLDataReader.GetOrdinal("PopularId")
                _LayoutId = GartaNiaDB.SQLDataReader.GetOrdinal("LayoutId")
                _CssPathDraft = GartaNiaDB.SQLDataReader.GetOrdinal("CssPathDraft")
                _DraftIsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsCreated")
                _DraftIsModified = GartaNiaDB.SQLDataReader.GetOrdinal("DraftIsModified")
                _ZoneTemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateId")
                _ZoneTemplateIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("ZoneTemplateIdDraft")
                _MasterPageId = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageId")
                _MasterPageIdDraft = GartaNiaDB.SQLDataReader.GetOrdinal("MasterPageIdDraft")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastDraftCreated = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreated")
                _LastDraftCreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastDraftCreatedBy")
                _LastPublished = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublished")
                _LastPublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedBy")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _MenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("MenuItems")
                _SpaceMenuItems = GartaNiaDB.SQLDataReader.GetOrdinal("SpaceMenuItems")
                _CompoundUrl = GartaNiaDB.SQLDataReader.GetOrdinal("CompoundUrl")
                _StyleSheetId = GartaNiaDB.SQLDataReader.GetOrdinal("StyleSheetId")
                _HiddenFromListWebParts = GartaNiaDB.SQLDataReader.GetOrdinal("HiddenFromListWebParts")
            End Sub
            Private _WebSiteId As Integer
            ReadOnly Property WebSiteId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebSiteId)
                End Get
            End Property
            Private _FileId As Integer
            ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Private _ParentType As Integer
            ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Private _ParentId As Integer
            ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Private _Title As Integer
            ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
            Private _URL As Integer
            ReadOnly Property URL As String
                Get
                    Return GartaNiaDB.GetString(_URL)
                End Get
            End Property
            ''' <summary>
            ''' These fields receive ordinals in GetOrdinal, but no properties in this part of the
            ''' class read them; only the id, file, parent, title and URL columns are exposed.
            ''' </summary>
            Private _ThemeId As Integer
            Private _CssPath As Integer
            Private _PopularId As Integer
            Private _LayoutId As Integer
            Private _CssPathDraft As Integer
            Private _DraftIsCreated As Integer
            Private _DraftIsModified As Integer
            Private _ZoneTemplateId As Integer
            Private _ZoneTemplateIdDraft As Integer
            Private _MasterPageId As Integer
            Private _MasterPageIdDraft As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastDraftCreated As Integer
            Private _LastDraftCreatedBy As Integer
            Private _LastPublished As Integer
            Private _LastPublishedBy As Integer
            Private _Type As Integer
            Private _MenuItems As Integer
            Private _SpaceMenuItems As Integer
            Private _CompoundUrl As Integer
            Private _StyleSheetId As Integer
            Private _HiddenFromListWebParts As Integer
        End Class
    End Class
End Namespace
