' The windows and small explorers the main window opens (administration, settings, templates,
' OneDrive, synonyms), written from their callers in this part; data goes through the provider.
Namespace UserInterface.Forms

    ''' <summary>
    ''' The administration window: each administration view is a tab of AdministrationTabControl
    ''' (the main window adds and finds the tabs by name). It opens on the lists of the users, the
    ''' organisational units and the document types.
    ''' </summary>
    Public Class AdministrationExplorer
        Inherits BaseClasses.GartaNiaBaseForm

        Public ReadOnly AdministrationTabControl As New AdministrationTabs() With {.Dock = DockStyle.Fill}

        ''' <summary>The tabs of the administration window; CreateTab adds one (with its panel) at the end.</summary>
        Public Class AdministrationTabs
            Inherits DevComponents.DotNetBar.TabControl

            Public Function CreateTab(text As String) As DevComponents.DotNetBar.TabItem
                Dim panel As New DevComponents.DotNetBar.TabControlPanel() With {.Dock = DockStyle.Fill}
                Dim tab As New DevComponents.DotNetBar.TabItem() With {.Text = text, .AttachedControl = panel}
                panel.TabItem = tab
                Controls.Add(panel)
                Tabs.Add(tab)
                Return tab
            End Function
        End Class

        Public Sub New()
            Size = New Size(900, 640)
            Text = Client.Label.GetLabel("@General_Administration")
            Controls.Add(AdministrationTabControl)
            AddListTab("Users", New User.UsersForm())
            AddListTab("OrganizationalUnits", New OU.OrganizationalUnitsForm())
            AddListTab("DocumentTypes", New DocumentTypesForm())
            AdministrationTabControl.SelectedTab = AdministrationTabControl.Tabs(0)
        End Sub

        ''' <summary>A tab named name that holds the list window.</summary>
        Private Sub AddListTab(name As String, list As ModelListForm)
            list.TopLevel = False
            list.FormBorderStyle = FormBorderStyle.None
            list.Dock = DockStyle.Fill
            Dim tab As DevComponents.DotNetBar.TabItem = AdministrationTabControl.CreateTab(list.Text)
            tab.Name = name
            tab.AttachedControl.Controls.Add(list)
            list.Show()
        End Sub
    End Class

    ''' <summary>
    ''' The settings window: lists the settings with their values; a changed value is saved and
    ''' SettingsChanged tells the main window which settings changed.
    ''' </summary>
    Public Class SettingExplorer
        Inherits BaseClasses.GartaNiaBaseForm

        Public Event SettingsChanged(sender As Object, e As SettingsChangedArgs)

        Private ReadOnly _Grid As New DataGridView() With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                          .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}

        Public Sub New()
            Size = New Size(720, 560)
            Text = Client.Label.GetLabel("@General_Settings")
            _Grid.Columns.Add(New DataGridViewTextBoxColumn() With {.Name = "Setting", .HeaderText = Client.Label.GetLabel("@General_Name"), .ReadOnly = True, .Width = 260})
            _Grid.Columns.Add(New DataGridViewTextBoxColumn() With {.Name = "Value", .HeaderText = Client.Label.GetLabel("@General_Value"), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            Controls.Add(_Grid)
            AddHandler _Grid.CellValueChanged, AddressOf SaveEditedValue
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            LoadSettings()
        End Sub

        ''' <summary>
        ''' Lists the settings and their current values: the stored values are loaded once, a setting
        ''' with none shows the default value of its type (saved like any other once changed).
        ''' </summary>
        Private Sub LoadSettings()
            _Grid.Rows.Clear()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Fundamentals.Model.Setting.Value.LoadNew(provider, Common.MyApplication.ApplicationUserPreferences)
            For Each setting As Fundamentals.Model.Setting.SettingEnum In [Enum].GetValues(GetType(Fundamentals.Model.Setting.SettingEnum)).Cast(Of Fundamentals.Model.Setting.SettingEnum).Distinct()
                Dim value As Fundamentals.Model.Setting.Value = Nothing
                If Not Fundamentals.Model.Setting.Value.AllValueStringsNew.TryGetValue(setting, value) Then value = Fundamentals.Model.Setting.Value.GetDefaultValue(provider, setting)
                If value Is Nothing Then Continue For
                Dim index As Integer = _Grid.Rows.Add(setting.ToString(), value.ValueString(Fundamentals.Model.Setting.TypeSetting.StringValue))
                _Grid.Rows(index).Tag = value
            Next
        End Sub

        Private Sub SaveEditedValue(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            Dim row As DataGridViewRow = _Grid.Rows(e.RowIndex)
            Dim value As Fundamentals.Model.Setting.Value = TryCast(row.Tag, Fundamentals.Model.Setting.Value)
            If value Is Nothing Then Return
            Dim text As String = If(CStr(row.Cells("Value").Value), String.Empty)
            If text = value.ValueString(Fundamentals.Model.Setting.TypeSetting.StringValue) Then Return
            value.SetValueString(Fundamentals.Model.Setting.TypeSetting.StringValue) = text
            value.Save()
            Dim changed As New ChangedSettingsDictionary()
            changed(value.Setting) = text
            RaiseEvent SettingsChanged(Me, New SettingsChangedArgs(changed, Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.Edit))
        End Sub

        ''' <summary>Selects the row of the setting.</summary>
        Public Sub LocateSetting(setting As Fundamentals.Model.Setting.SettingEnum)
            If _Grid.Rows.Count = 0 Then LoadSettings()
            For Each row As DataGridViewRow In _Grid.Rows
                Dim value As Fundamentals.Model.Setting.Value = TryCast(row.Tag, Fundamentals.Model.Setting.Value)
                If value IsNot Nothing AndAlso value.Setting = setting Then
                    _Grid.ClearSelection()
                    row.Selected = True
                    _Grid.CurrentCell = row.Cells("Value")
                    Return
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The template window: the template tree and the templates of its selected node.
    ''' </summary>
    Public Class TemplateExplorerForm
        Inherits BaseClasses.GartaNiaBaseForm

        Public ReadOnly TemplateTree As UI.GartaniaTreeView.Template
        Public ReadOnly TemplateTreeExplorer As New OU.OUTreeExplorer() With {.Dock = DockStyle.Fill}
        Private ReadOnly _ToolStrip As New ToolStrip() With {.Dock = DockStyle.Top}
        Private ReadOnly _RefreshButton As New ToolStripButton()
        Private ReadOnly _LocateButton As New ToolStripButton()

        Public Sub New()
            Size = New Size(900, 600)
            Text = Client.Label.GetLabel("@General_Templates")
            TemplateTree = New UI.GartaniaTreeView.Template(Nothing) With {.Dock = DockStyle.Left, .Width = 260}
            _RefreshButton.Text = Client.Label.GetLabel("@General_Refresh")
            _LocateButton.Text = Client.Label.GetLabel("@General_Locate")
            _ToolStrip.Items.Add(_RefreshButton)
            _ToolStrip.Items.Add(_LocateButton)
            AddHandler _RefreshButton.Click, Sub(sender As Object, e As EventArgs) RefreshTemplateGrid(TemplateTree.SelectedNode)
            AddHandler _LocateButton.Click, Sub(sender As Object, e As EventArgs)
                                                Dim item As OU.OUItem = TemplateTreeExplorer.SelectedItem
                                                If item IsNot Nothing Then Common.MyApplication.ExplorerManager.LocateItem(item.Type, item.Id)
                                            End Sub
            AddHandler TemplateTreeExplorer.GridSelectionChanged, Sub(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node) CheckRibbonButtons(item, node)
            Controls.Add(TemplateTreeExplorer)
            Controls.Add(New Splitter() With {.Dock = DockStyle.Left})
            Controls.Add(TemplateTree)
            Controls.Add(_ToolStrip)
            AddHandler TemplateTree.AfterNodeSelect, Sub(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs) RefreshTemplateGrid(TemplateTree.SelectedNode)
            AddHandler FormClosed, Sub(sender As Object, e As FormClosedEventArgs)
                                       If My.Application.TemplateExplorer Is Me Then My.Application.TemplateExplorer = Nothing
                                   End Sub
            My.Application.TemplateExplorer = Me
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If TemplateTree.Nodes.Count = 0 AndAlso Common.MyApplication.Provider IsNot Nothing Then
                TemplateTree.Nodes.Add(TemplateTree.CreateTreeNode(Fundamentals.Model.Nodes.TemplateBase.LoadTreeRoot(Common.MyApplication.Provider)))
            End If
            CheckRibbonButtons(Nothing, Nothing)
        End Sub

        ''' <summary>Enables the buttons that act on a selected template.</summary>
        Public Sub CheckRibbonButtons(item As OU.OUItem, node As DevComponents.AdvTree.Node)
            _LocateButton.Enabled = TemplateTreeExplorer.SelectedItem IsNot Nothing
            _RefreshButton.Enabled = TemplateTree.SelectedNode IsNot Nothing
        End Sub

        ''' <summary>True when the window was opened from a template shortcut.</summary>
        Public Property CalledFromShortcut As Boolean

        ''' <summary>Lists the templates under node.</summary>
        Public Sub RefreshTemplateGrid(node As DevComponents.AdvTree.Node)
            Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Fundamentals.Model.Nodes.NodeBase)
            TemplateTreeExplorer.OUItemList.Clear()
            If model IsNot Nothing AndAlso Common.MyApplication.Provider IsNot Nothing Then
                For Each template As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.TemplateBase.LoadTreeLevel(Common.MyApplication.Provider, model.Id, model.NodeType)
                    If TypeOf template Is Fundamentals.Model.Nodes.Document Then
                        TemplateTreeExplorer.OUItemList.Add(OU.OUItem.ConvertDocumentToOUItem(Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, template.Id), 0))
                    End If
                Next
            End If
            TemplateTreeExplorer.Node = model
            TemplateTreeExplorer.RefreshGrid()
        End Sub

        ''' <summary>Selects the template row of the document.</summary>
        Public Sub SetSelectedItem(id As Integer, nodeType As Fundamentals.Enums.NodeType)
            TemplateTreeExplorer.SelectItem(id, nodeType)
        End Sub

        ''' <summary>Shows the tree node of nodeBase with its new name.</summary>
        Public Sub UpdateTemplateTreeNode(nodeBase As Fundamentals.Model.Nodes.NodeBase)
            If nodeBase Is Nothing Then Return
            Dim node As DevComponents.AdvTree.Node = TemplateTree.FindNode(TemplateTree.Nodes, Function(m) m.Id = nodeBase.Id AndAlso m.NodeType = nodeBase.NodeType)
            If node Is Nothing Then Return
            node.Tag = nodeBase
            node.Text = nodeBase.Name
        End Sub

        ''' <summary>A tree node (at the root) that holds the templates found by the search.</summary>
        Public Function TemplateGetSearchResultNode(arguments As TemplateSearchArguments) As DevComponents.AdvTree.Node
            Dim resultNode As New DevComponents.AdvTree.Node(Client.Label.GetLabel("@Search_SearchResults")) With {.Tag = arguments}
            If arguments Is Nothing OrElse String.IsNullOrWhiteSpace(arguments.SearchText) Then Return resultNode
            Dim found As DevComponents.AdvTree.Node = Nothing
            Do
                found = TemplateTree.FindNode(TemplateTree.Nodes, Function(m) m.Name IsNot Nothing AndAlso
                    m.Name.IndexOf(arguments.SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0 AndAlso
                    Not resultNode.Nodes.Cast(Of DevComponents.AdvTree.Node).Any(Function(n) n.Tag Is m))
                If found IsNot Nothing Then resultNode.Nodes.Add(TemplateTree.CreateTreeNode(DirectCast(found.Tag, Fundamentals.Model.Nodes.NodeBase)))
            Loop While found IsNot Nothing
            Return resultNode
        End Function
    End Class

End Namespace

Namespace UserInterface.OneDrive

    ''' <summary>
    ''' The explorer of the user's OneDrive documents (the main window holds none yet).
    ''' </summary>
    Public Class OneDriveExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface.Synonym

    ''' <summary>
    ''' Lists the synonyms (searchable by word); SelectedObjectChanged follows the selection.
    ''' </summary>
    Public Class SynonymsViewer
        Inherits UserControl

        Public Event SelectedObjectChanged(selectedObject As Fundamentals.Model.Synonym)

        Public ReadOnly SearchTextBox As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _List As New ListBox() With {.Dock = DockStyle.Fill, .DisplayMember = "Word", .IntegralHeight = False}

        Public Sub New()
            Controls.Add(_List)
            Controls.Add(SearchTextBox)
            AddHandler _List.SelectedIndexChanged, Sub(sender As Object, e As EventArgs) RaiseEvent SelectedObjectChanged(SelectedSynonym)
            AddHandler SearchTextBox.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                                  If e.KeyCode = Keys.Enter Then SearchAndSelectSynonum()
                                              End Sub
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            LoadSynonyms()
        End Sub

        Public ReadOnly Property SearchText As String
            Get
                Return SearchTextBox.Text.Trim()
            End Get
        End Property

        Public ReadOnly Property SelectedSynonym As Fundamentals.Model.Synonym
            Get
                Return TryCast(_List.SelectedItem, Fundamentals.Model.Synonym)
            End Get
        End Property

        Private Sub LoadSynonyms()
            If Common.MyApplication.Provider Is Nothing Then Return
            Dim synonyms As IEnumerable(Of Fundamentals.Model.Synonym) = If(SearchText.Length = 0,
                Fundamentals.Model.Synonym.LoadAll(Common.MyApplication.Provider),
                Fundamentals.Model.Synonym.LoadByWord(Common.MyApplication.Provider, SearchText))
            _List.DataSource = synonyms.ToList()
        End Sub

        ''' <summary>Loads the synonyms again.</summary>
        Public Overrides Sub Refresh()
            LoadSynonyms()
            MyBase.Refresh()
        End Sub

        ''' <summary>Lists the synonyms of the search text and selects the first.</summary>
        Public Sub SearchAndSelectSynonum()
            LoadSynonyms()
            If _List.Items.Count > 0 Then _List.SelectedIndex = 0
        End Sub

        ''' <summary>The row of the synonym; -1 when it is not listed.</summary>
        Public Function FindRowIndexBySynonymId(synonymId As Integer) As Integer
            For i As Integer = 0 To _List.Items.Count - 1
                If DirectCast(_List.Items(i), Fundamentals.Model.Synonym).SynonymId = synonymId Then Return i
            Next
            Return -1
        End Function

        Public Sub SelectRow(index As Integer)
            If index >= 0 AndAlso index < _List.Items.Count Then _List.SelectedIndex = index
        End Sub

        Public Sub SelectSynonym(synonym As Fundamentals.Model.Synonym)
            If synonym Is Nothing Then Return
            SelectRow(FindRowIndexBySynonymId(synonym.SynonymId))
        End Sub
    End Class

End Namespace
