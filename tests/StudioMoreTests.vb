Imports System.IO
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Studio
Imports GartaNia.Workflow.ActivitiesV1.WebService

' More Monitor and Event Manager jobs of the studio's main window behind its licence checks
' (StudioTests.InStudio): Locate, the tracking database's connection through the studio's own custom-server
' endpoint, and the event manager's links for each kind of record.
Partial Public Class StudioTests

    ''' <summary>
    ''' Locate writes the instance's item as a .dno link in GartaNia's temp folder and hands it to the program
    ''' the desktop has for it (Process.Start); Mono's shell execute opens no file that is no program
    ''' ("Access denied"), so the job ends there.
    ''' </summary>
    <Fact>
    Public Sub MonitorLocatesTheItemOfAnInstanceThroughALinkFile()
        [Shared].GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
        Dim link = Path.Combine(Global.GartaNia.GartaNiaEnvironments.GetInstance.GetGartaNiaInstanceDataPath(Global.GartaNia.GartaNiaDataFolder.Temp), "locate.dno")
        If File.Exists(link) Then File.Delete(link)
        InStudio(Sub(studio)
                     Click(studio.MonitorRibbonTabItem)
                     Click(studio.RefreshButtonItem)
                     SelectInstance(studio.MonitorArea, 1)
                     Assert.True(studio.MonitorLocateButtonItem.Enabled)
                     ' The click's job ends in Process.Start's exception, which the window's thread hands on.
                     Dim failure As Exception = Nothing
                     Dim caught As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
                     AddHandler Application.ThreadException, caught
                     Try
                         Click(studio.MonitorLocateButtonItem)
                     Finally
                         RemoveHandler Application.ThreadException, caught
                     End Try
                     Assert.IsType(Of System.ComponentModel.Win32Exception)(failure)
                 End Sub)
        Dim item = XElement.Load(link).Element("item")
        Assert.Equal({"2026-0001-1", "1000", "Document"}, {CStr(item.Attribute("number")), CStr(item.Attribute("recordId")), CStr(item.Attribute("type"))})
    End Sub

    ''' <summary>
    ''' With a custom server (the studio's login mode) its start sets 010's custom web service from its
    ''' GartaNia.exe.config (its setting, binding and endpoint pointed at the stand-in): the Monitor's first
    ''' read, the tracking database's connection, goes through that WCF client (it blocks until answered).
    ''' </summary>
    <Fact>
    Public Sub MonitorReadsTheTrackingDatabaseThroughTheStudiosCustomServerEndpoint()
        Dim app = Global.GartaNia.Workflow.Studio.My.Application
        Dim config = Path.Combine(Path.GetTempPath(), "studio-config-" & Guid.NewGuid().ToString("N") & ".config")
        Dim studioConfig = Path.Combine(ServerStandIn.Folder, "..", "..", "007_GartaNiaWorkflowStudio", "src", "GartaNia.exe.config")
        File.WriteAllText(config, File.ReadAllText(studioConfig).Replace("http://127.0.0.1:8790", _url))
        Dim configPath = app.GetType().GetField("_GartaniaConfigPath", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Dim fromConfig = Function(name As String) app.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(app, Nothing)
        Dim listed As String = Nothing
        Try
            configPath.SetValue(app, config)
            ' The start's lines once its login form has logged on to the custom server.
            [Shared].CustomWebServerUrl = CStr(fromConfig("GetCurrentCustomWebServer"))
            GetType([Shared]).GetField("CustomServiceBinding").SetValue(Nothing, fromConfig("CreateCustomBindingFromXml"))
            GetType([Shared]).GetField("CustomServiceEndpointAddress").SetValue(Nothing, fromConfig("CreateCustomEndpointAddressFromXml"))
            ' Unanswered, the read would retry without end: after a minute the studio is turned back to the
            ' web service's own address, and the test fails.
            [Shared].GartaNiaWebServerUrl = _url & "/GartaNia/GartaNiaWebServer/Service.asmx"
            Using watchdog As New Threading.Timer(Sub(state) [Shared].CustomWebServerUrl = String.Empty, Nothing, 60000, Threading.Timeout.Infinite)
                InStudio(Sub(studio)
                             Click(studio.MonitorRibbonTabItem)
                             Click(studio.RefreshButtonItem)
                             listed = Instances(studio.MonitorArea)
                         End Sub)
            End Using
            ' The WCF client (late bound: the tests name no System.ServiceModel) was opened by its call.
            Dim client As Object = [Shared].CustomWebService("GetPersistanceDBConnectionString")
            Assert.Equal("Opened", client.State.ToString())
            Assert.Equal(_url & "/GartaNia/GartaNiaWebServer/Service.asmx?GetPersistanceDBConnectionString", client.Endpoint.Address.Uri.ToString())
            Assert.Equal("", Global.GartaNia.SharedControls.ChangeableSettings.GetInstance.TrackingDBConnectionString)
            Assert.StartsWith("Floor plan Contract approval NotStarted", listed)
        Finally
            [Shared].CustomWebServerUrl = String.Empty
            [Shared].CustomWebService("") = Nothing
            configPath.SetValue(app, String.Empty)
            File.Delete(config)
        End Try
    End Sub

    ''' <summary>
    ''' The event manager for each other kind of record of its panel: the kind's event linked to its workflow
    ''' for the last type of that kind (form data: no workflow forms here, so for all), all saved at once;
    ''' Refresh shows each link again, and each condition names the kind's type field.
    ''' </summary>
    <Fact>
    Public Sub EventManagerLinksAWorkflowForEachKindOfRecord()
        Dim kinds = {TableId.File, TableId.Company, TableId.Person, TableId.FormData, TableId.Notification}
        Dim shown As New List(Of String)
        InStudio(Sub(studio)
                     Click(studio.EventManagerRibbonTabItem)
                     Dim area = studio.EventManagerAreaManager
                     Dim events = DirectCast(Member(area.EventWorkflowReferences, "SystemEventsListView"), ListView)
                     Dim workflows = DirectCast(Member(area.EventWorkflowReferences, "WorkflowsListView"), ListView)
                     Dim types = DirectCast(Member(area.EventWorkflowReferences, "ObjectTypesListView"), ListView)
                     For Each pass In {"link", "show"}
                         For Each kind In kinds
                             area.GartaNiaObjectItemPanel.TableId = kind
                             events.Items(0).Selected = True
                             workflows.Items(0).Selected = True
                             If pass = "show" Then
                                 shown.Add(events.Items(0).Text & ": " & Checked(workflows) & " / " & Checked(types))
                             Else
                                 workflows.Items(0).Checked = True
                                 If types.Items.Count > 1 Then
                                     types.Items(0).Checked = False
                                     types.Items(types.Items.Count - 1).Checked = True
                                 End If
                             End If
                         Next
                         If pass = "link" Then
                             Click(studio.EventManagerSaveButtonItem)
                             Click(studio.EventManagerUndoButtonItem)
                         End If
                     Next
                 End Sub)
        Assert.Equal({"File created: File closing / Case", "Company created: Customer welcome / Suppliers", "Person created: Contact check / Suppliers",
                      "Form data created: Form handling / @General_All", "Notification created: Notification follow-up / Review"}, shown)
        Dim conditions = Global.GartaNia.Fundamentals.Model.Workflow.WorkflowSystemEvent.LoadAll(_provider).Where(Function(link) link.SystemEventId >= 4).
            OrderBy(Function(link) link.SystemEventId).Select(Function(link) link.Condition).ToArray()
        Assert.Equal(5, conditions.Length)
        Assert.Equal({"Project_FileType", "Company_ContactList", "Person_ContactList", "", "Task_Type"},
                     conditions.Select(Function(condition) Text.RegularExpressions.Regex.Match(condition, "nameMember='(\w+)'").Groups(1).Value))
    End Sub

End Class
