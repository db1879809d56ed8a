Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.Studio
Imports GartaNia.Workflow.Studio.DesignerControl
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.SharedControls.UITypeEditors.ActivityDesigner

' The Workflow Studio's (007) jobs past its licence check: the workflow list of its main window, opening a
' workflow in its designer and saving a new version, and the edit dialogs of activities (040), through the
' studio's own code and 009's WebService provider, against the application-server stand-in
' (stubs/GartaNiaServer) started on a free port of 127.0.0.1 with a copy of its data file (workflows 1 and 2
' on documents, 3 on files).
Partial Public Class StudioTests
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _url As String
    Private ReadOnly _provider As Providers.WebService.Provider
    Private ReadOnly _previousDialogsProvider As Providers.WebService.Provider = Global.GartaNia.SharedControls.My.Application.Provider

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _server = ServerStandIn.Start(port, ServerStandIn.CopyData())
        _url = "http://127.0.0.1:" & port
        ' The studio's connection as its start (CreateProvider) makes it; what follows the licence check
        ' calls My.MyApplication.Provider, the activity dialogs (040) their My.Application.Provider.
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(_url, String.Empty)
        _provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), "", "", False, False, False)
        Global.GartaNia.Workflow.Studio.My.MyApplication.Provider = _provider
        Global.GartaNia.SharedControls.My.Application.Provider = _provider
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.GartaNia.SharedControls.My.Application.Provider = _previousDialogsProvider
        If Not _server.HasExited Then _server.Kill()
    End Sub

    ' ---- the main window, behind the licence checks ----

    ''' <summary>The main window behind the checks: its grid lists the stand-in's workflows of documents.</summary>
    <Fact>
    Public Sub MainWindowBehindTheLicenceChecksListsTheWorkflows()
        InStudio(Sub(studio)
                     ' Each row paints the workflow item it is bound to.
                     Dim grid = Find(Of DataGridView)(studio, "CustomDataGridViewX")
                     Assert.Equal({"Contract approval (1)", "Invoice review (1)"},
                                  grid.Rows.Cast(Of DataGridViewRow)().Select(Function(row) DirectCast(row.DataBoundItem, WorkflowSearchResultItem).Name).ToArray())
                 End Sub)
    End Sub

    ''' <summary>
    ''' Begins behind the studio's licence checks as ../shared/try does: the licence object the checks would
    ''' hand on is put where they leave it; then the start's own security log-on (it finds that licence and
    ''' counts the concurrent users against it) and the main window, opened with the studio's /studio key; work
    ''' runs on it, the windows it opens answered as asked (WhenShown).
    ''' </summary>
    Private Sub InStudio(work As Action(Of ManagementStudio))
        Dim app = Global.GartaNia.Workflow.Studio.My.Application
        Dim licenceFields = PutLicenceBehindTheChecks(app)
        ' Mono's file dialogs open in the folder they last used, at first the Desktop, which must exist.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Dim previousSettingsProvider = Settings.SharedProvider
        ' demo's connection, as the start's log-on (RecreateProvidersForUser) makes it once its login form has found
        ' the user: to the custom server (the stand-in), the studio's login mode.
        Dim user = Users.User.LoadByAccountAndDomain(_provider, "demo", "")
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(String.Empty, _url)
        Dim demo = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), user, "demo", "demo")
        Global.GartaNia.Workflow.Studio.My.MyApplication.Provider = demo
        Global.GartaNia.SharedControls.My.Application.Provider = demo
        Settings.SharedProvider = demo
        Try
            app.GetType().GetMethod("SecurityLogin", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(app, Nothing)
            Assert.True(app.SecurityLoginPerformed)
            app.GetType().GetProperty("InternalCommandLine", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(app, Array.AsReadOnly({"/studio"}))
            Using studio As New ManagementStudio()
                studio.Show() : Application.DoEvents()
                AnswerWindows(studio, Sub() work(studio))
            End Using
        Finally
            Settings.SharedProvider = previousSettingsProvider
            For Each field In licenceFields
                field.SetValue(If(field.IsStatic, Nothing, app), Nothing)
            Next
            License.License.ClearGetLicense()
        End Try
    End Sub

    ''' <summary>
    ''' The licence object made as ../shared/try/client-behind-licence.cs makes it, from the licence's XML form
    ''' (every module, five concurrent and five created users, no key) through the License class's own
    ''' constructor, put in each License field of the MyApplication classes; returns those fields.
    ''' </summary>
    Private Shared Function PutLicenceBehindTheChecks(app As Object) As Reflection.FieldInfo()
        Dim modules = [Enum].GetValues(GetType(License.LicenseType)).Cast(Of Integer)().Distinct().Where(Function(id) id > 0).
            Select(Function(id) $"<module id=""{id}"" count=""{If(id <= 2, 5, 0)}"" isCountModule=""{If(id <= 2, "true", "false")}"" />")
        Dim xml = "<installation><license name=""Test"" dataBase=""data.xml"" dataBaseServerName=""127.0.0.1"" licenseExpire=""2030-12-31""><modules>" &
            String.Concat(modules) & "</modules></license></installation>"
        Dim licence = GetType(License.License).GetConstructors(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
            Single(Function(c) c.GetParameters().Length = 3).Invoke({xml, Nothing, Nothing})
        Dim any = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim fields = {GetType(Global.GartaNia.Client.Common.MyApplication), app.GetType()}.SelectMany(Function(t) t.GetFields(any)).
            Where(Function(f) f.FieldType Is GetType(License.License)).ToArray()
        For Each field In fields
            field.SetValue(If(field.IsStatic, Nothing, app), licence)
        Next
        Return fields
    End Function

    ' ---- the three jobs ----

    <Fact>
    Public Sub WorkflowListShowsTheWorkflowsOfTheChosenRecordType()
        Dim area As New StudioAreaManager(Nothing)
        area.GartaNiaObjectItemPanel.TableId = TableId.Document
        Assert.Equal({1, 2}, area.WorkflowToDisplay.Select(Function(item) item.WorkflowId).ToArray())
        Assert.Equal("Contract approval (1)", area.WorkflowToDisplay(0).Name)
        area.GartaNiaObjectItemPanel.TableId = TableId.File
        Assert.Equal(3, Assert.Single(area.WorkflowToDisplay).WorkflowId)
    End Sub

    <Fact>
    Public Sub OpeningAPublishedWorkflowStartsTheNextDraftVersion()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Assert.True(workflow.LatestVersion.Published)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        Assert.Equal(2, draft.Version)
        Assert.False(draft.Published)
        Assert.Equal(0, draft.WorkflowVersionId)
        Assert.Equal(workflow.LatestVersion.XomlFile, draft.XomlFile)
        Assert.Equal("approverId", Assert.Single(draft.WorkflowVersionProperties).Name)
        Assert.Equal("Step1_ExecuteCode", Assert.Single(draft.WorkflowVersionMethods).MethodName)
    End Sub

    ''' <summary>
    ''' A double-click on a version 1 workflow's row opens it in the studio's designer window (after its
    ''' warning); an activity typed into the xoml and Save store the next version as the latest, Exit closes it.
    ''' </summary>
    <Fact>
    Public Sub DoubleClickOnAWorkflowOpensItInTheDesignerWhereSaveStoresTheNextVersion()
        Const addedStep = "<CodeActivity x:Name=""Step2"" />"
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         ' Before the closing tag of the workflow.
                                                         UserInput.Press(FindControl(Of TextBox)(form))
                                                         UserInput.Keys("ctrl+End")
                                                         UserInput.Keys(Enumerable.Repeat("Left", "</SequentialWorkflowActivity>".Length).ToArray())
                                                         UserInput.Type(addedStep)
                                                         Settle()
                                                         UserInput.Press(FindItem(form, "SaveButtonItem"))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     OpenInDesigner(studio, 1)
                 End Sub)

        Dim latest = WorkflowVersion.LoadLatestVersion(_provider, 1)
        Assert.Equal(2, latest.Version)
        Assert.False(latest.Published)
        Assert.Contains("<CodeActivity x:Name=""Step1"" />" & addedStep & "</SequentialWorkflowActivity>", Text.Encoding.UTF8.GetString(latest.XomlFile))
        Assert.Equal(2, Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False).WorkflowVersions.Count)
    End Sub

    ''' <summary>
    ''' In the designer window of workflow 1 Edit property opens its property approverId in its dialog; a new name
    ''' and type there, OK and Save store them with the new version.
    ''' </summary>
    <Fact>
    Public Sub EditPropertyInTheDesignerChangesTheSelectedPropertyWhichSaveStoresWithTheVersion()
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         WhenShown("AddPropertyForm", Sub(dialog)
                                                                                          UserInput.TypeInto(Find(Of TextBox)(dialog, "PropertyNameTextBox"), "reviewerId")
                                                                                          UserInput.Press(Find(Of ComboBox)(dialog, "PropertyTypeComboBox"))
                                                                                          UserInput.Keys("Down", "Return")
                                                                                          UserInput.Press(Find(Of Button)(dialog, "OkButton"))
                                                                                      End Sub)
                                                         UserInput.Press(FindItem(form, "EditPropertyButtonItem"))
                                                         Settle()
                                                         UserInput.Press(FindItem(form, "SaveButtonItem"))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     OpenInDesigner(studio, 1)
                 End Sub)
        Dim saved = Assert.Single(WorkflowVersion.LoadLatestVersion(_provider, 1).WorkflowVersionProperties)
        Assert.Equal({"reviewerId", "Relationship"}, {saved.Name, saved.DataType.ToString()})
    End Sub

    ''' <summary>
    ''' In the designer window of workflow 1 Edit property opens approverId in its dialog; a new name typed there and
    ''' Cancel leave the property's name as it was.
    ''' </summary>
    <Fact>
    Public Sub EditPropertyCancelledInTheDesignerLeavesThePropertysName()
        Dim name As String = Nothing
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         WhenShown("AddPropertyForm", Sub(dialog)
                                                                                          UserInput.TypeInto(Find(Of TextBox)(dialog, "PropertyNameTextBox"), "reviewerId")
                                                                                          UserInput.Press(Find(Of Button)(dialog, "CloseButton"))
                                                                                      End Sub)
                                                         UserInput.Press(FindItem(form, "EditPropertyButtonItem"))
                                                         Settle()
                                                         name = DirectCast(Member(form, "CurrentProperty"), WorkflowVersionProperty).Name
                                                         WhenShown("MessageBoxForm", Sub(box) ClickButton(box, "No"))
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     OpenInDesigner(studio, 1)
                 End Sub)
        Assert.Equal("approverId", name)
    End Sub

    ''' <summary>
    ''' In the designer window of workflow 1 Add property lists the new property by its name, selected; Delete property
    ''' on approverId's row selects the property that takes its place, and Save stores the one left with the new version.
    ''' </summary>
    <Fact>
    Public Sub AddPropertyInTheDesignerListsAndSelectsTheNewPropertyAndDeleteSelectsTheNext()
        Dim selected As New List(Of String)
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         Dim grid = Find(Of DataGridView)(form, "PropertyDataGridView")
                                                         Dim selectedName = Function() String.Join(",", grid.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("DataGridViewTextBoxColumn1").FormattedValue)))
                                                         WhenShown("AddPropertyForm", Sub(dialog)
                                                                                          UserInput.TypeInto(Find(Of TextBox)(dialog, "PropertyNameTextBox"), "contractOwner")
                                                                                          UserInput.Press(Find(Of ComboBox)(dialog, "PropertyTypeComboBox"))
                                                                                          UserInput.Keys("Down", "Return")
                                                                                          UserInput.Press(Find(Of Button)(dialog, "OkButton"))
                                                                                      End Sub)
                                                         UserInput.Press(FindItem(form, "AddPropertyButtonItem"))
                                                         Settle()
                                                         selected.Add(selectedName())
                                                         Dim cell = grid.GetCellDisplayRectangle(grid.Columns("DataGridViewTextBoxColumn1").Index, 0, True)
                                                         UserInput.ClickAt(grid, New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2))
                                                         Settle()
                                                         WhenShown("MessageBoxForm", Sub(box) ClickButton(box, "Yes"))
                                                         UserInput.Press(FindItem(form, "DeletePropertyButtonItem"))
                                                         Settle()
                                                         selected.Add(selectedName())
                                                         UserInput.Press(FindItem(form, "SaveButtonItem"))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     OpenInDesigner(studio, 1)
                 End Sub)
        Assert.Equal({"contractOwner", "contractOwner"}, selected)
        Assert.Equal("contractOwner", Assert.Single(WorkflowVersion.LoadLatestVersion(_provider, 1).WorkflowVersionProperties).Name)
    End Sub

    ''' <summary>A property of a one-letter name, added in the designer window of workflow 1, is taken and stored by Save.</summary>
    <Fact>
    Public Sub AddPropertyInTheDesignerTakesAOneLetterName()
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         WhenShown("AddPropertyForm", Sub(dialog)
                                                                                          UserInput.TypeInto(Find(Of TextBox)(dialog, "PropertyNameTextBox"), "x")
                                                                                          UserInput.Press(Find(Of ComboBox)(dialog, "PropertyTypeComboBox"))
                                                                                          UserInput.Keys("Down", "Return")
                                                                                          UserInput.Press(Find(Of Button)(dialog, "OkButton"))
                                                                                      End Sub)
                                                         UserInput.Press(FindItem(form, "AddPropertyButtonItem"))
                                                         Settle()
                                                         UserInput.Press(FindItem(form, "SaveButtonItem"))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     OpenInDesigner(studio, 1)
                 End Sub)
        Assert.Contains("x", WorkflowVersion.LoadLatestVersion(_provider, 1).WorkflowVersionProperties.Select(Function(p) p.Name))
    End Sub

    ''' <summary>A double-click on the workflow's row of the main window's grid (the designer window opens after its warning).</summary>
    Private Shared Sub OpenInDesigner(studio As ManagementStudio, workflowId As Integer)
        Dim grid = Find(Of DataGridView)(studio, "CustomDataGridViewX")
        Dim row = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) DirectCast(r.DataBoundItem, WorkflowSearchResultItem).WorkflowId = workflowId)
        Dim cell = grid.GetCellDisplayRectangle(row.Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible AndAlso c.ColumnIndex > 0).ColumnIndex, row.Index, True)
        UserInput.ClickAt(grid, New Drawing.Point(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2), twice:=True)
        Settle()
    End Sub

    ''' <summary>
    ''' Each tab of the main window opened with the mouse, then a workflow's designer window: each button shown
    ''' on their ribbons lies where a user can press it (RibbonTry, as for the client's ribbon).
    ''' </summary>
    <Fact>
    Public Sub EachTabsAndTheDesignerWindowsShownButtons_LieUncoveredOnTheScreen()
        Global.GartaNia.Workflow.ActivitiesV1.WebService.Shared.GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim problems As New List(Of String)
        Dim walked As New List(Of String)
        InStudio(Sub(studio)
                     WhenShown("Form", Sub(box) UserInput.Press(Find(Of Button)(box, "save")))
                     WhenShown("DesignWorkflowForm", Sub(form)
                                                         Settle()
                                                         problems.AddRange(RibbonTry.Problems(DirectCast(Member(form, "WorkflowRibbonPanel"), Control)))
                                                         walked.Add(form.Name)
                                                         UserInput.Press(DirectCast(Member(form, "Office2007StartButton"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                         UserInput.Press(DirectCast(Member(form, "ExitButtonItem"), DevComponents.DotNetBar.BaseItem))
                                                         Settle()
                                                     End Sub)
                     For Each ribbonTab In {studio.MonitorRibbonTabItem, studio.StudioRibbonTabItem, studio.EventManagerRibbonTabItem}
                         Click(ribbonTab)
                         problems.AddRange(RibbonTry.Problems(ribbonTab.Panel))
                         walked.Add(ribbonTab.Text)
                     Next
                     Click(studio.StudioRibbonTabItem)
                     OpenInDesigner(studio, 1)
                 End Sub)
        Assert.Equal({"@General_Monitor", "@General_Studio", "@Workflow_EventManager", "DesignWorkflowForm"}, walked)
        Assert.Empty(problems)
    End Sub

    ' ---- what those jobs rest on ----

    <Fact>
    Public Sub NewVersionKeepsItsOwnCopiesOfThePropertiesAndMethods()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        ' A line break before the activity: Save is enabled once the xoml has changed.
        SaveInDesigner(workflow, draft, Text.Encoding.UTF8.GetString(draft.XomlFile).Replace("><CodeActivity", ">" & vbLf & "<CodeActivity"))

        Dim saved = Assert.Single(WorkflowVersionProperty.LoadByWorkflowVersionId(_provider, draft.WorkflowVersionId))
        Assert.Equal("approverId", saved.Name)
        Assert.Equal("Step1_ExecuteCode", Assert.Single(WorkflowVersionMethod.LoadByWorkflowVersionId(_provider, draft.WorkflowVersionId)).MethodName)
        ' Version 1 (id 1) still holds its own property.
        Assert.Equal(1, Assert.Single(WorkflowVersionProperty.LoadByWorkflowVersionId(_provider, 1)).WorkflowVersionPropertyId)
        Assert.NotEqual(1, saved.WorkflowVersionPropertyId)
    End Sub

    <Fact>
    Public Sub SavingADraftUpdatesItInPlace()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 2, False)
        ' The latest version of workflow 2 is a draft (version 2): the designer edits it in place.
        Dim draft = workflow.LatestVersion
        Assert.False(draft.Published)
        Dim id = draft.WorkflowVersionId
        SaveInDesigner(workflow, draft, Text.Encoding.UTF8.GetString(draft.XomlFile).Replace("Step2", "Checked"))
        Assert.Equal(id, draft.WorkflowVersionId)
        Assert.Equal(2, WorkflowVersion.LoadByWorkflowId(_provider, 2).Count)
        Assert.Contains("Checked", Text.Encoding.UTF8.GetString(WorkflowVersion.LoadLatestVersion(_provider, 2).XomlFile))
    End Sub

    <Fact>
    Public Sub WorkflowWithoutVersionsStartsAtVersionOne()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 3, False)
        Assert.Null(workflow.LatestVersion)
        Dim first = Factory.CreateNewVersion(_provider, workflow)
        Assert.Equal(1, first.Version)
        Assert.Contains("x:Class=""Workflow_" & workflow.GUID & "_build1""", Text.Encoding.UTF8.GetString(first.XomlFile))
    End Sub

    <Fact>
    Public Sub OpeningAnUnknownWorkflowIdIsRefused()
        Assert.Null(Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 999, False))
        Dim ex = Assert.Throws(Of ArgumentOutOfRangeException)(Sub()
                                                                   Dim form As New DesignWorkflowForm(999, False)
                                                               End Sub)
        Assert.Equal("workflowId", ex.ParamName)
    End Sub

    ' ---- the activity edit dialogs, opened on an activity's data as the designer opens them (the WPF
    ' designer of 013 does not run under Mono: the tests hand the data to the dialog and back as its
    ' designers do), the values saved with the version from the studio's designer window ----

    <Fact>
    Public Sub SqlActivityEditorTakesAConnectionOfTheServerAndTheQuery()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        Dim data As New ExecuteSqlActivityData With {.ConnectionString = "Server=127.0.0.1;Database=Old", .UseConnectionId = False}
        Dim query As String
        ' Its window does not open under Mono (its Load fills the query editor's menus through 040's
        ' WorkflowSurface, made of WF3 types); the dialog made lists the server's saved connections.
        Using dialog As New ExecuteSql(draft)
            dialog.ConnectionString = data.ConnectionString
            dialog.ConnectionId = data.ConnectionId
            dialog.UseConnectionId = data.UseConnectionId
            Find(Of CheckBox)(dialog, "NewConnectionCheckBoxX").Checked = True
            Dim connections = Find(Of ComboBox)(dialog, "ConnectionsComboBoxEx")
            connections.SelectedIndex = connections.FindStringExact("Customers")
            Find(Of Global.GartaNia.SharedControls.SqlEditControl)(dialog, "SqlEditControl").SqlQueryText = "SELECT Name FROM Customer"
            data.ConnectionString = dialog.ConnectionString
            data.ConnectionId = dialog.ConnectionId
            data.UseConnectionId = dialog.UseConnectionId
            query = dialog.Query
        End Using
        SaveActivity(workflow, draft, "ReadCustomers", data, New XAttribute("Query", query))

        Dim saved = LoadActivity(1, "ReadCustomers")
        Dim savedData = DirectCast(ActivityData.Deserialize(CStr(saved.Attribute("DataSerialized"))), ExecuteSqlActivityData)
        Assert.True(savedData.UseConnectionId)
        Assert.Equal(2, savedData.ConnectionId)
        Assert.Equal("SELECT Name FROM Customer", CStr(saved.Attribute("Query")))
    End Sub

    <Fact>
    Public Sub SigningEditorKeepsTheStoredTypeAndSavesTheMessage()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        Dim data As New SignDocumentActivityData With {.SigningType = SigningEnums.SigningType.MitID, .MessageToSigner = "Please sign", .SignOneByOne = True}
        Dim listed As Integer
        Using dialog As New SignDocument(draft) With {.CheckNameDelegate = AddressOf NoOtherActivityHasName, .ActivityName = "SignLease"}
            dialog.SignOneByOne = data.SignOneByOne
            dialog.Message = data.MessageToSigner
            dialog.SigningType = CType(data.SigningType, SigningEnums.SigningType)
            Assert.Equal(DialogResult.OK, RunDialog(dialog, Sub()
                                                                 listed = Find(Of ComboBox)(dialog, "SigningTypeComboBoxEx").Items.Count
                                                                 Find(Of TextBox)(dialog, "MessageTextBoxX").Text = "Please sign the lease"
                                                             End Sub))
            data.SignOneByOne = dialog.SignOneByOne
            data.MessageToSigner = dialog.Message
            data.SigningType = CInt(dialog.SigningType)
        End Using
        ' No licence allows a signing type here; the stored type is still listed, and kept.
        Assert.Equal(1, listed)
        SaveActivity(workflow, draft, "SignLease", data)

        Dim savedData = DirectCast(ActivityData.Deserialize(CStr(LoadActivity(1, "SignLease").Attribute("DataSerialized"))), SignDocumentActivityData)
        Assert.Equal("Please sign the lease", savedData.MessageToSigner)
        Assert.Equal(CInt(SigningEnums.SigningType.MitID), savedData.SigningType)
        Assert.True(savedData.SignOneByOne)
    End Sub

    <Fact>
    Public Sub AttachmentActivityDataIsSavedWithTheVersion()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        ' Its dialog cannot be made under Mono (its text editors hold WF3 types): the subtypes it lists and
        ' the data as its OK fills it in, saved with the version.
        Dim subtypes = Global.GartaNia.Fundamentals.Model.Workflow.AttachmentType.LoadAll(_provider).Select(Function(type) type.MimeSubType).ToArray()
        Assert.Equal({"plain", "html", "xml"}, subtypes)
        Dim data As New CreateAttachmentWithContentActivityData With {
            .AttachmentName = "Minutes", .AttachmentContent = "Agreed", .FileName = "minutes.html", .AttachmentDescription = "Meeting minutes", .AttachmentMimeType = subtypes(1),
            .AttachmentLocation = New WorkflowItemLocation With {.LocationType = WorkflowItemLocationType.Hardcoded, .HardcodedId = 1001, .HardcodedNodeType = NodeType.Document},
            .AttachmentPublisher = New UITypeEditors.Common.PublisherInformation(Global.GartaNia.Fundamentals.Enums.Workflow.PublisherType.Initiator, Nothing, Nothing, Nothing)}
        SaveActivity(workflow, draft, "AddMinutes", data)

        Dim savedData = DirectCast(ActivityData.Deserialize(CStr(LoadActivity(1, "AddMinutes").Attribute("DataSerialized"))), CreateAttachmentWithContentActivityData)
        Assert.Equal({"Minutes", "Agreed", "minutes.html", "Meeting minutes", "html"},
                     {savedData.AttachmentName, savedData.AttachmentContent, savedData.FileName, savedData.AttachmentDescription, savedData.AttachmentMimeType})
        Assert.Equal(1001, savedData.AttachmentLocation.HardcodedId)
        Assert.Equal(Global.GartaNia.Fundamentals.Enums.Workflow.PublisherType.Initiator, savedData.AttachmentPublisher.PublisherType)
    End Sub

    ''' <summary>Content pasted from Word keeps its manual line break (U+000B) and is read back from the saved version.</summary>
    <Fact>
    Public Sub ActivityDataWithALineBreakFromWordIsReadBack()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        SaveActivity(workflow, draft, "AddNote", New CreateAttachmentWithContentActivityData With {.AttachmentName = "Note", .AttachmentContent = "Agreed" & ChrW(11) & "Signed"})

        Dim savedData = DirectCast(ActivityData.Deserialize(CStr(LoadActivity(1, "AddNote").Attribute("DataSerialized"))), CreateAttachmentWithContentActivityData)
        Assert.Equal("Agreed" & ChrW(11) & "Signed", savedData.AttachmentContent)
    End Sub

    ''' <summary>The only activity of the workflow: no other one has its name.</summary>
    Private Shared Function NoOtherActivityHasName(name As String, ByRef usedName As String) As Boolean
        Return False
    End Function

    ''' <summary>Shows the dialog; once it is shown, the user makes the changes of user and clicks OK.</summary>
    Private Shared Function RunDialog(dialog As Form, user As Action) As DialogResult
        AddHandler dialog.Shown, Sub()
                                     user()
                                     UserInput.Press(Find(Of Button)(dialog, "OkButtonX"))
                                     Settle()
                                     ' A dialog that refuses its values is closed, so that the test ends.
                                     If dialog.DialogResult <> DialogResult.OK Then dialog.DialogResult = DialogResult.Cancel
                                 End Sub
        Return dialog.ShowDialog()
    End Function

    ''' <summary>Lets the windows take the clicks and keys the user gave.</summary>
    Private Shared Sub Settle()
        Dim until = DateTime.Now.AddMilliseconds(500)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop While DateTime.Now < until
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared ReadOnly XamlNamespace As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"

    ''' <summary>
    ''' The activity added to the version's workflow as the designer keeps it (its name, and its data
    ''' as 010's AtomicActivity holds it in DataSerialized), saved in the designer window.
    ''' </summary>
    Private Sub SaveActivity(workflow As Global.GartaNia.Fundamentals.Model.Workflow.Workflow, version As WorkflowVersion, name As String, data As IActivityData, ParamArray more As XAttribute())
        Dim xoml = XElement.Parse(Text.Encoding.UTF8.GetString(version.XomlFile))
        xoml.Add(New XElement(XName.Get(data.GetType().Name.Replace("Data", ""), "clr-namespace:GartaNia.Workflow.ActivitiesV1;Assembly=GartaNia.Workflow.ActivitiesV1"),
                              New XAttribute(XamlNamespace + "Name", name), New XAttribute("DataSerialized", ActivityData.Serialize(data)), more))
        SaveInDesigner(workflow, version, xoml.ToString())
    End Sub

    ''' <summary>The activity called name in the latest version of the workflow, as the server gives it back.</summary>
    Private Function LoadActivity(workflowId As Integer, name As String) As XElement
        Dim xoml = XElement.Parse(Text.Encoding.UTF8.GetString(WorkflowVersion.LoadLatestVersion(_provider, workflowId).XomlFile))
        Return xoml.Elements().Single(Function(e) CStr(e.Attribute(XamlNamespace + "Name")) = name)
    End Function

    ''' <summary>
    ''' The designer window on the version, the xoml typed into its editor, its Save button clicked.
    ''' </summary>
    Private Sub SaveInDesigner(workflow As Global.GartaNia.Fundamentals.Model.Workflow.Workflow, version As WorkflowVersion, xoml As String)
        workflow.WorkflowVersions = New GartaNiaObjectList(Of WorkflowVersion) From {version}
        Using form As New DesignWorkflowForm(workflow, False)
            form.Show() : Application.DoEvents()
            Dim editor = FindControl(Of TextBox)(form)
            editor.Text = xoml
            UserInput.Press(FindItem(form, "SaveButtonItem"))
            Settle()
            form.SilentClose = True
            form.Close()
        End Using
    End Sub

    Private Shared Function FindControl(Of T As Control)(parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso TypeOf parent Is WorkflowDesignerControl Then Return DirectCast(child, T)
            Dim found = FindControl(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>The ribbon button of that name, as the user finds it on the window.</summary>
    Private Shared Function FindItem(parent As Control, name As String) As DevComponents.DotNetBar.BaseItem
        For Each child As Control In parent.Controls
            Dim host = TryCast(child, DevComponents.DotNetBar.ItemControl)
            If host IsNot Nothing Then
                For Each item As DevComponents.DotNetBar.BaseItem In host.Items
                    If item.Name = name Then Return item
                Next
            End If
            Dim found = FindItem(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

End Class
