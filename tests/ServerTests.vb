Imports System.IO
Imports System.Net
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

' The client's log-in, explorer tree and settings, through 009's own WebService provider, against the
' application-server stand-in (stubs/GartaNiaServer) started on a free port of 127.0.0.1.
Public Class ServerTests
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _url As String

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _server = ServerStandIn.Start(port, ServerStandIn.CopyData())
        _url = "http://127.0.0.1:" & port
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(_url, _url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
    End Sub

    <Fact>
    Public Sub LogInChecksThePasswordAndTheTreeLoads()
        Dim anonymous = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Assert.Null(Users.User.LoadByPassword(anonymous, "demo", "wrong", ""))
        Dim user = Users.User.LoadByPassword(anonymous, "demo", "demo", "")
        Assert.Equal(1, user.UserId)
        Dim roots = Nodes.NodeBase.LoadTreeLevel(anonymous, 0, NodeType.Non_Specified, NodeType.Non_Specified)
        Assert.Equal({"Example Ltd", "Recycle bin", "Favourites"}, roots.Select(Function(n) n.Name))
        Dim documents = Nodes.NodeBase.LoadTreeLevel(anonymous, 100, NodeType.File, NodeType.File, showDocuments:=True)
        Assert.Equal(3, documents.Count)
        Assert.Equal(2, DocumentVersion.LoadLatest(anonymous, 1000).MajorVersion)
    End Sub

    ''' <summary>
    ''' The daily mail root, as the server's OU_LoadVirtualLevel gives it: none from the stand-in started
    ''' without a licence (its plain start); from one started behind the licence (its XML form handed on),
    ''' ahead of the organisation roots, named with the count of its two documents, the node that
    ''' NodeBase.IsDailyMailNode knows.
    ''' </summary>
    <Fact>
    Public Sub DailyMailRootIsServedOnlyBehindTheLicence()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Users.User.LoadByPassword(provider, "demo", "demo", "")
        Assert.DoesNotContain(Nodes.NodeBase.LoadTreeLevel(provider, 0, NodeType.Non_Specified, NodeType.Non_Specified), Function(n) n.Name.StartsWith("Daily mail"))
        Dim port = ServerStandIn.FreePort()
        Dim licensed = ServerStandIn.Start(port, ServerStandIn.CopyData(), licenceXml:=ExplorerTry.LicenceXml())
        Try
            Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext("http://127.0.0.1:" & port, "http://127.0.0.1:" & port)
            provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
            Users.User.LoadByPassword(provider, "demo", "demo", "")
            Dim roots = Nodes.NodeBase.LoadTreeLevel(provider, 0, NodeType.Non_Specified, NodeType.Non_Specified)
            Assert.Equal({"Daily mail (2)", "Example Ltd", "Recycle bin", "Favourites"}, roots.Select(Function(n) n.Name))
            Assert.True(roots(0).IsDailyMailNode)
        Finally
            If Not licensed.HasExited Then licensed.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' A new search preference saved without its field values keeps the id the store gave it, so
    ''' its next save replaces that record instead of adding another.
    ''' </summary>
    <Fact>
    Public Sub SearchPreferencesKeepTheirRecordOnTheNextSave()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Users.User.LoadByPassword(provider, "demo", "demo", "")
        Dim search = Preferences.SearchUserPreferences.Create(provider)
        Dim id = search.SaveWithoutValuesAndSettings()
        Assert.True(id > 0)
        Assert.Equal(id, search.SaveWithoutValuesAndSettings())
    End Sub

    ''' <summary>
    ''' Search preferences saved without values leave a bar code field's values out of the stored
    ''' record, and the search in hand keeps them.
    ''' </summary>
    <Fact>
    Public Sub SearchPreferencesSavedWithoutValuesLeaveOutABarCodeFieldsValues()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Users.User.LoadByPassword(provider, "demo", "demo", "")
        Dim search = Preferences.SearchUserPreferences.Create(provider)
        Dim barCode As New MetaForms.Field(provider, Designer.BaseFieldType.BarCode)
        barCode.Values.Add(New MetaForms.Value(provider, 1, "5701234567890"))
        Dim filter = SearchFilter.SearchFilterMetaForms.Create(provider)
        filter.FieldDictionary.Add(barCode, Nothing)
        search.SearchFilters.Add(filter, True)
        Dim id = search.SaveWithoutValuesAndSettings()
        Dim saved = Preferences.UserPreferences.LoadAllByUserId(provider, provider.UserId)(Preferences.UserPreferencesEnum.SearchPreferences).First(Function(p) p.Id = id)
        Assert.Contains("<Field ", saved.Xml)
        Assert.DoesNotContain("5701234567890", saved.Xml)
        Assert.Single(barCode.Values)
    End Sub

    ''' <summary>
    ''' The grouped view of the workflow activity log, once chosen, is still on when the saved
    ''' application preferences are loaded again.
    ''' </summary>
    <Fact>
    Public Sub GroupedActivityLogViewSurvivesTheSavedPreferences()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Users.User.LoadByPassword(provider, "demo", "demo", "")
        Dim application = Preferences.ApplicationUserPreferences.Create(provider, 1280, 900)
        application.WorkflowActivityLogGroupedViewEnabled = True
        Dim id = application.Save()
        Dim saved = Preferences.UserPreferences.LoadAllByUserId(provider, provider.UserId)(Preferences.UserPreferencesEnum.ApplicationPreferences).First(Function(p) p.Id = id)
        Assert.True(CType(saved, Preferences.ApplicationUserPreferences).WorkflowActivityLogGroupedViewEnabled)
    End Sub

    ''' <summary>
    ''' The CVR register's address, account and password (703-705), stored nowhere yet: each loads
    ''' as its default of the class the register's reader casts it to, is saved and reads back.
    ''' </summary>
    <Fact>
    Public Sub CvrRegisterSettingsLoadSaveAndReadBack()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Assert.Null(Setting.Setting.LoadBySettingId(provider, Setting.SettingEnum.CVR_REST_API_URL))
        Assert.Equal("", Assert.IsType(Of Setting.StringValue)(Setting.Value.GetDefaultValue(provider, Setting.SettingEnum.CVR_User_Name))(Setting.TypeSetting.AdminSetting))
        Setting.Setting.SaveAdminSettingValue(provider, Setting.SettingEnum.CVR_REST_API_URL, "http://127.0.0.1:9/cvr")
        Setting.Setting.SaveAdminSettingValue(provider, Setting.SettingEnum.CVR_User_Name, "register")
        Setting.Setting.SaveAdminSettingValue(provider, Setting.SettingEnum.CVR_Password, "secret")
        Dim url = Assert.IsType(Of Setting.StringValue)(Setting.Setting.LoadBySettingId(provider, Setting.SettingEnum.CVR_REST_API_URL))
        Assert.Equal("http://127.0.0.1:9/cvr", url(Setting.TypeSetting.AdminSetting))
        Assert.Equal("register", Assert.IsType(Of Setting.StringValue)(Setting.Setting.LoadBySettingId(provider, Setting.SettingEnum.CVR_User_Name))(Setting.TypeSetting.AdminSetting))
        Assert.Equal("secret", Assert.IsType(Of Setting.PasswordValue)(Setting.Setting.LoadBySettingId(provider, Setting.SettingEnum.CVR_Password))(Setting.TypeSetting.AdminSetting))
    End Sub

    ''' <summary>
    ''' The administrative mode's first call, without a password, only asks whether one is set: the
    ''' provider it makes gets that answer and no administrator's rights.
    ''' </summary>
    <Fact>
    Public Sub AdminModeWithoutAPasswordGrantsNoRights()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), "", "", False, True, False)
        Assert.Equal(AdministratorLogonResult.PasswordNotSet, provider.AdministratorLogonResult)
        Assert.False(provider.IsAdmin)
    End Sub

    ''' <summary>
    ''' The link to an organisational unit folder names the folder's table, so it opens that folder.
    ''' </summary>
    <Fact>
    Public Sub OUFolderLinkNamesTheFolderTable()
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
        Users.User.LoadByPassword(provider, "demo", "demo", "")
        Assert.EndsWith("/dnolink.aspx?tableId=" & CInt(TableId.OUFolder) & "&itemNumber=10&action=Locate", OUFolder.CreateLinkToDNO(provider, 10, TypeDNOShortcutAction.Locate))
    End Sub

End Class
