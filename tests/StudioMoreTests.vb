Imports System.IO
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
                     studio.MainRibbonControl.SelectedRibbonTabItem = studio.MonitorRibbonTabItem
                     studio.RefreshButtonItem.RaiseClick()
                     SelectInstance(studio.MonitorArea, 1)
                     Assert.True(studio.MonitorLocateButtonItem.Enabled)
                     Assert.Throws(Of ComponentModel.Win32Exception)(Sub() studio.MonitorLocateButtonItem.RaiseClick())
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
                             studio.MainRibbonControl.SelectedRibbonTabItem = studio.MonitorRibbonTabItem
                             studio.RefreshButtonItem.RaiseClick()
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

End Class
