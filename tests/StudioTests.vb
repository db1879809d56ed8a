Imports System.IO
Imports System.Net
Imports System.Windows.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Workflow.Studio
Imports GartaNia.Workflow.Studio.DesignerControl

' The Workflow Studio's (007) jobs past its licence check: the workflow list of its main window, opening a
' workflow in its designer and saving a new version, through the studio's own code and 009's WebService
' provider, against the application-server stand-in (stubs/GartaNiaServer) started on a free port of
' 127.0.0.1 with a copy of its data file (workflows 1 and 2 on documents, 3 on files).
Public Class StudioTests
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _provider As Providers.WebService.Provider

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _server = ServerStandIn.Start(port, ServerStandIn.CopyData())
        Dim url = "http://127.0.0.1:" & port
        ' The studio's connection as its start (CreateProvider) makes it; what follows the licence check
        ' calls My.MyApplication.Provider.
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, String.Empty)
        _provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), "", "", False, False, False)
        Global.GartaNia.Workflow.Studio.My.MyApplication.Provider = _provider
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
    End Sub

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

    <Fact>
    Public Sub SavingInTheDesignerStoresTheNewVersionAsTheLatest()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        Dim edited = Text.Encoding.UTF8.GetString(draft.XomlFile).Replace("Step1", "Step2")
        SaveInDesigner(workflow, draft, edited)

        Dim latest = WorkflowVersion.LoadLatestVersion(_provider, 1)
        Assert.Equal(draft.WorkflowVersionId, latest.WorkflowVersionId)
        Assert.Equal(2, latest.Version)
        Assert.False(latest.Published)
        Assert.Equal(edited, Text.Encoding.UTF8.GetString(latest.XomlFile))
        Assert.Equal(2, Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False).WorkflowVersions.Count)
    End Sub

    ' ---- what those jobs rest on ----

    <Fact>
    Public Sub NewVersionKeepsItsOwnCopiesOfThePropertiesAndMethods()
        Dim workflow = Global.GartaNia.Fundamentals.Model.Workflow.Workflow.LoadById(_provider, 1, False)
        Dim draft = Factory.CreateNewVersion(_provider, workflow)
        SaveInDesigner(workflow, draft, Text.Encoding.UTF8.GetString(draft.XomlFile))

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

    ''' <summary>
    ''' The designer window on the version, the xoml typed into its editor, its Save button clicked.
    ''' </summary>
    Private Sub SaveInDesigner(workflow As Global.GartaNia.Fundamentals.Model.Workflow.Workflow, version As WorkflowVersion, xoml As String)
        workflow.WorkflowVersions = New GartaNiaObjectList(Of WorkflowVersion) From {version}
        Using form As New DesignWorkflowForm(workflow, False)
            form.Show() : Application.DoEvents()
            Dim editor = FindControl(Of TextBox)(form)
            editor.Text = xoml
            FindItem(form, "SaveButtonItem").RaiseClick()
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
