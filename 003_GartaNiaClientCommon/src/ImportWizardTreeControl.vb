''' <summary>
''' Hosts a location tree for choosing where imported items go. Around it sit two ribbon search
''' boxes, buttons to create and edit folders and files, and a second list that mirrors each checked
''' location with its path and a shortcut toggle. Checking a node runs FormsTree_AfterCheck, which
''' keeps CheckedNodes de-duplicated by Id and NodeType, keeps daily mail exclusive and adds or
''' removes the matching SelectionsTree row. That row shares its model object with the tree node, so
''' toggling the shortcut icon writes NodeKind straight into the CheckedNodes entry. Create and edit
''' handlers open an editor, and on OK they reload or insert the affected tree level and reselect
''' the item.
''' </summary>
Public Class ImportWizardTreeControl
	Inherits UserControl
    Implements Client.UserInterface.Forms.IHotKeysDefinable

#Region "Properties"

    ''' <summary>
    ''' Raised at the end of every check change in FormsTree_AfterCheck and after each shortcut
    ''' toggle in SelectionsTree_NodeMouseDown, so listeners can reread CheckedNodes and the
    ''' NodeKind of its entries.
    ''' </summary>
    Public Event SelectionChanged()

    ''' <summary>
    ''' Both search boxes are created here but only become ribbon items in the Load handler, which
    ''' assigns them to FileControlContainerItem and ContactControlContainerItem; WithEvents is what
    ''' binds the six search handlers below to them.
    ''' </summary>
    Friend WithEvents TitleNumberSearchUserControl As SearchUserControl = New SearchUserControl()
    Friend WithEvents ContactSearchUserControl As SearchUserControl = New SearchUserControl()
    ''' <summary>
    ''' Set to True as the last step of the Load handler, after the search boxes are placed and
    ''' measured.
    ''' </summary>
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' Natural widths of the two search boxes, captured in Load before any resizing;
    ''' SetDummySearchItemContainerWidth restores them when the ribbon has room and otherwise
    ''' shrinks the boxes below them.
    ''' </summary>
    Private TitleNumberSearchUserControlWidth As Integer = 0
    Private ContactSearchUserControlWidth As Integer = 0
    ''' <summary>
    ''' Stays False until GetTotalContainersWidth has measured the button containers, so Resize
    ''' events raised before Load leave the ribbon layout alone.
    ''' </summary>
    Private ReadyToSetSearchControlContainerWidth As Boolean = False
    ''' <summary>
    ''' Width of ButtonItemContainer after a ribbon layout pass; the room left for the search boxes
    ''' is computed from it.
    ''' </summary>
    Private TotalContainersWidth As Integer

    ''' <summary>
    ''' Cache behind the Form property: the meta form last loaded for a file type. GetDesign reads
    ''' this field directly, so Form(...) must be evaluated before GetDesign runs.
    ''' </summary>
    Private _Form As GartaNia.Fundamentals.Model.MetaForms.Form

    Public Structure PanelRowState
        Public Type As SizeType
        Public Height As Single
    End Structure

    ''' <summary>
    ''' Comes from the tree's SelectedNodeBase, so it follows the highlighted node, not the checked
    ''' set; the create and edit handlers use it as the parent of new items.
    ''' </summary>
    Public ReadOnly Property SelectedNode() As Fundamentals.Model.Nodes.NodeBase
        Get
            Return FileLocationTreeView.SelectedNodeBase
        End Get
    End Property

    Private _ShowCheckBoxes As Boolean = True
    ''' <summary>
    ''' Setting it also shows or hides the selections list and its label;
    ''' FileLocationTreeView_AfterNodeClick later overrides that visibility through
    ''' ShowSelectionsTreePanel after each click.
    ''' </summary>
    Public Property ShowCheckBoxes() As Boolean
        Get
            Return _ShowCheckBoxes
        End Get
        Set(ByVal value As Boolean)
            _ShowCheckBoxes = value
            FileLocationTreeView.ShowCheckBoxes = _ShowCheckBoxes
            If _ShowCheckBoxes Then
                SelectionInfoLabel.Visible = True
                SelectionsTree.Visible = True
            Else
                SelectionInfoLabel.Visible = False
                SelectionsTree.Visible = False
            End If
        End Set
    End Property

    Private _ShowSelectionsTreePanel As Boolean = False

    ''' <summary>
    ''' Set after every tree click: True only when more than one location is checked.
    ''' </summary>
    Public Property ShowSelectionsTreePanel() As Boolean
        Get
            Return _ShowSelectionsTreePanel
        End Get
        Set(ByVal value As Boolean)
            _ShowSelectionsTreePanel = value
            SelectionsTree.Visible = value
            SelectionInfoLabel.Visible = value
        End Set
    End Property

    Private _CheckedNodes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
    ''' <summary>
    ''' The getter creates an empty list on first use, so reads never return Nothing. The setter
    ''' swaps the list without touching SelectionsTree, whose rows stay bound to the models they
    ''' were built from.
    ''' </summary>
    Public Property CheckedNodes() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
        Get
            If _CheckedNodes Is Nothing Then
                _CheckedNodes = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)()
            End If
            Return _CheckedNodes
        End Get
        Set(ByVal value As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase))
            _CheckedNodes = value
        End Set
    End Property

    Private _CanSelectMediaFolder As Boolean
    ''' <summary>
    ''' A plain stored flag read by FileLocationTreeView_BeforeCheck and CanSelectNode; when False,
    ''' media folders can be neither checked nor auto-selected.
    ''' </summary>
    Public Property CanSelectMediaFolder As Boolean
        Get
            Return _CanSelectMediaFolder
        End Get
        Set(ByVal value As Boolean)
            _CanSelectMediaFolder = value
        End Set
    End Property

    ''' <summary>
    ''' True when any checked entry is the daily mail node; FormsTree_AfterCheck uses it to uncheck
    ''' that node when a normal location is checked.
    ''' </summary>
    Private ReadOnly Property IsDailyMailChecked() As Boolean
        Get
            Return CheckedNodes.Where(Function(o) o.IsDailyMailNode).Count() > 0
        End Get
    End Property

    ''' <summary>
    ''' Counts only checked entries that are file folders with FolderType Media; other node types
    ''' never match.
    ''' </summary>
    Private Function IsMediaFolderAmongCheckedNodes() As Boolean
        Return CheckedNodes.Where(Function(o) TypeOf o Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(o, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media).Count() > 0
    End Function

    Private _CreateShortcutsWhenMultipleImport As Boolean? = Nothing
    ''' <summary>
    ''' Reads the setting on every access, so a change to it applies to the next row added to
    ''' SelectionsTree without reloading the control.
    ''' </summary>
    Public ReadOnly Property CreateShortcutsWhenMultipleImport() As Boolean
        Get
            Return Gartania.Fundamentals.Model.Setting.Values.GetSettingOutlook_AllowShortcutsWhenMultipleImport
        End Get
    End Property

    ''' <summary>
    ''' Lets FileLocationTreeView_AfterNodeClick flip a node's check on Ctrl+click.
    ''' FormsTree_AfterCheck clears it when the check box itself was clicked, so the click event
    ''' that follows does not flip the check back, and the click handler then sets it to True again.
    ''' </summary>
    Private ImplementCheckInvertion As Boolean = True

#End Region

    Public Sub New()
        InitializeComponent()
        ' The setup below is skipped in the designer and when no shared settings provider exists,
        ' since the label and setting reads it does depend on them.
        If Not Me.DesignMode Then
            If Gartania.Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then
                ' With big fonts the shortcut icon column widens from 25 to 40 pixels, and its
                ' minimum width matches so it cannot be dragged narrower.
                If Gartania.StringHelperFunctionsFW.Text.IsBigFontUsed Then
                    ShortcutColumn.Width.Absolute = 40
                    ShortcutColumn.MinimumWidth = 40
                Else
                    ShortcutColumn.Width.Absolute = 25
                    ShortcutColumn.MinimumWidth = 25
                End If
                SetLabels()
                FileLocationTreeView.ShowFileShortCuts = True
                FileLocationTreeView.CallFromWizard = True
                ' Runs while CheckedNodes is still empty, so the warning label starts hidden.
                ShowHideWarningMessage()
            End If
        End If
    End Sub

    Private Sub ImportWizardTreeControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Load does the setup that needs the ribbon and its children in place: hot keys, button
        ' states, putting the search boxes into their containers, reading two settings into the
        ' tree and the first width pass.
        If Not Me.DesignMode Then
            If Gartania.Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then
                UpdateBuildInfoLabel()
                SetHotKeys()
                CheckButtons()
                FileControlContainerItem.Control = TitleNumberSearchUserControl
                ContactControlContainerItem.Control = ContactSearchUserControl
                TitleNumberSearchUserControl.Focus()

                ' Ctrl+click multi-select and automatic selection of the last used folder are on
                ' only when their setting equals Yes; any other value turns them off.
                FileLocationTreeView.AllowMultySelectByCTRLClick = Gartania.Fundamentals.Model.Setting.Values.GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL() = Fundamentals.Model.Setting.SettingDropDownItemNew.Yes
                FileLocationTreeView.AutoSelectLastUsedFolder = (Fundamentals.Model.Setting.Values.OfficeIntegration_OutlookArchiveSelectLastUsedFolder() = Fundamentals.Model.Setting.SettingDropDownItemNew.Yes)

                TitleNumberSearchUserControl.SetSearchButtonSubitemsType(SearchUserControl.SearchSubItemsType.CaseTitleNumber)
                ContactSearchUserControl.SetSearchButtonSubitemsType(SearchUserControl.SearchSubItemsType.Account)

                ' The tree drives the explorer's crumb bar, and the explorer's AfterNodeSelect is
                ' added as a second handler next to FileLocationTreeView_AfterNodeSelect; the
                ' search handlers detach only the latter.
                FileLocationTreeView.CrumbBar = MainDocumentExplorer.CrumbBar

                AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf MainDocumentExplorer.AfterNodeSelect

                ' The widths must be read before SetDummySearchItemContainerWidth runs, because
                ' that method may shrink the boxes and these fields are the widths it restores.
                TitleNumberSearchUserControlWidth = TitleNumberSearchUserControl.Width
                ContactSearchUserControlWidth = ContactSearchUserControl.Width
                GetTotalContainersWidth()
                SetDummySearchItemContainerWidth()
                IsLoaded = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Forces a layout pass so ButtonItemContainer.Bounds reflects the current items before its
    ''' width is stored, then marks the ribbon as measured.
    ''' </summary>
    Private Sub GetTotalContainersWidth()
        IWTCRibbonBar.RecalcLayout()
        TotalContainersWidth = ButtonItemContainer.Bounds.Width
        ReadyToSetSearchControlContainerWidth = True
    End Sub

    ''' <summary>
    ''' Splits the ribbon's spare width between the search boxes and a filler container. Example:
    ''' ribbon 900 wide, buttons 400, boxes 200 and 200: free space is 900 - 400 - 20 = 480, more
    ''' than 400, so the boxes keep their widths and the filler takes 900 - 400 - the search
    ''' container width - 16. With a ribbon 700 wide, free space is 280, so the filler gets width 0
    ''' and each box 140.
    ''' </summary>
    Private Sub SetDummySearchItemContainerWidth()
        ' A ribbon width of exactly 1 is skipped, as is any call before GetTotalContainersWidth
        ' has run.
        If ReadyToSetSearchControlContainerWidth AndAlso IWTCRibbonBar.Width <> 1 Then
            Me.SuspendLayout()
            ' The search container is hidden and layout suspended while sizes change, so the
            ' ribbon is not drawn with in-between widths.
            SearchItemContainer.Visible = False
            Dim freeSpace As Integer = IWTCRibbonBar.Width - TotalContainersWidth - 20
            If freeSpace > (TitleNumberSearchUserControlWidth + ContactSearchUserControlWidth) Then
                TitleNumberSearchUserControl.Width = TitleNumberSearchUserControlWidth
                ContactSearchUserControl.Width = ContactSearchUserControlWidth
                SearchItemContainer.Visible = True
                ' This layout pass gives SearchItemContainer.Bounds the width of the restored
                ' boxes before the filler size is computed from it.
                IWTCRibbonBar.RecalcLayout()
                DummyItemContainer.FixedSize = New Size(IWTCRibbonBar.Width - TotalContainersWidth - SearchItemContainer.Bounds.Width - 16, 0)

            Else
                DummyItemContainer.FixedSize = New Size(0, 0)
                ' freeSpace / 2 is a Double; assigning it to the Integer width rounds halves to
                ' the even neighbour, so a free space of 281 gives 140 to each box.
                TitleNumberSearchUserControl.Width = freeSpace / 2
                ContactSearchUserControl.Width = freeSpace / 2
                SearchItemContainer.Visible = True
            End If
            Me.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Re-runs the width split whenever the ribbon is resized.
    ''' </summary>
    Private Sub SDIRibbonBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles IWTCRibbonBar.Resize
        SetDummySearchItemContainerWidth()
    End Sub


    ''' <summary>
    ''' Searches case numbers only. All six search handlers share one frame:
    ''' FileLocationTreeView_AfterNodeSelect is detached so selection changes during the search do
    ''' not rerun CheckButtons, progress is shown, and in Finally layout resumes, progress hides,
    ''' any text left in searchMessage is shown and the handler is reattached, even when the search
    ''' throws.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_FirstSubButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.FirstSubButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()
            FileLocationTreeView.SearchByNumber(TitleNumberSearchUserControl.Text.Trim(), searchMessage)
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            ' On failure the search-results node is emptied so no partial results stay in the
            ' tree, the error is logged and its full text shown.
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Runs only the free-text search on the trimmed box text, with the same frame and error
    ''' handling as the number search.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_QuickSearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.QuickSearchClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()
            FileLocationTreeView.SearchByFreeText(TitleNumberSearchUserControl.Text.Trim(), searchMessage)
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try

    End Sub

    ''' <summary>
    ''' Tries the number search first and falls back to free text only when it returns 0, with the
    ''' same trimmed text and the same searchMessage. Example: " ABC 12 " is searched as "ABC 12";
    ''' no number match sends "ABC 12" to SearchByFreeText.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_SearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.SearchButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()
            Dim result As Integer = FileLocationTreeView.SearchByNumber(TitleNumberSearchUserControl.Text.Trim(), searchMessage)
            If result = 0 Then
                FileLocationTreeView.SearchByFreeText(TitleNumberSearchUserControl.Text.Trim(), searchMessage)
            End If
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Runs SearchByAccountForAB only. Unlike the case-number handlers, errors are logged but not
    ''' shown in full: a message appears only when the exception text contains "severe" in any
    ''' letter case, and then it is the server-busy label.
    ''' </summary>
    Private Sub ContactSearchUserControl_FirstSubButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.FirstSubButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()

            FileLocationTreeView.SearchByAccountForAB(ContactSearchUserControl.Text.Trim(), searchMessage)

        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            End If
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try

    End Sub

    ''' <summary>
    ''' Runs SearchByContact only, with the contact handlers' error handling.
    ''' </summary>
    Private Sub ContractSearchUserControl_QuickSearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.QuickSearchClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()
            FileLocationTreeView.SearchByContact(ContactSearchUserControl.Text.Trim(), searchMessage)
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            End If
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try

    End Sub


    ''' <summary>
    ''' Falls back from SearchByAccountForAB to SearchByContact when the first returns 0, in the
    ''' same way as the case-number search button.
    ''' </summary>
    Private Sub ContractSearchUserControl_SearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.SearchButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        App.RunningProcess.ShowProgress(Label.GetLabel("@Search_Searching"), False, Nothing)
        Dim searchMessage As String = ""
        Try
            FileLocationTreeView.SuspendLayout()

            Dim result As Integer = FileLocationTreeView.SearchByAccountForAB(ContactSearchUserControl.Text.Trim(), searchMessage)
            If result = 0 Then
                FileLocationTreeView.SearchByContact(ContactSearchUserControl.Text.Trim, searchMessage)
            End If
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString, True)
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(Label.GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, Label.GetLabel("@general_gartania"))
            End If
        Finally
            FileLocationTreeView.ResumeLayout()
            App.RunningProcess.HideProgress()
            If Not String.IsNullOrEmpty(searchMessage) Then
                MsgBox(searchMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Creates an OU folder under the selected node; nothing happens unless both the tree selection
    ''' and its NodeBase model exist. ParentId is the selected Id. OUId is that Id under an OU, the
    ''' parent's OUID under an OU folder, and is left unset for other parents.
    ''' </summary>
    Private Sub OuFolderButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OuFolderCreateButtonItem.Click
        Dim selectedTreeNode As DevComponents.AdvTree.Node = FileLocationTreeView.SelectedNode
        If selectedTreeNode IsNot Nothing Then
            If SelectedNode IsNot Nothing Then
                Dim fileFolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.Create(MyApplication.Provider)
                fileFolder.ParentId = SelectedNode.Id
                If TypeOf SelectedNode Is Fundamentals.Model.Nodes.OU Then
                    fileFolder.OUId = SelectedNode.Id
                ElseIf TypeOf SelectedNode Is Fundamentals.Model.Nodes.OUFolder Then
                    fileFolder.OUId = CType(SelectedNode, Fundamentals.Model.Nodes.OUFolder).OUID
                End If

                fileFolder.ParentType = SelectedNode.NodeType
                Dim fileFolderDesign As New Client.UserInterface.OUFolder.OUFolderEditField(fileFolder)
                Dim key As String = "OUFolder_" & System.Guid.NewGuid.ToString()
                If CommonFunctions.OpenGartaniaObjectDocument(key, fileFolderDesign, Label.GetLabel("@OUFolder"), Nothing) = System.Windows.Forms.DialogResult.OK Then
                    ' RemoveDummyNode returning more than 0 means the level held only a
                    ' placeholder, so the level is loaded and each child inserted with the
                    ' parent's NodeKind; otherwise the model is flagged IsNeedLoadTreeLevel and
                    ' UpdateChildNodes reloads the level already shown.
                    If FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes) > 0 Then
                        Dim nodeCollection As Fundamentals.Model.GartaNiaObjectList(Of Gartania.Fundamentals.Model.Nodes.NodeBase) = Gartania.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, SelectedNode.Id, SelectedNode.NodeType, SelectedNode.NodeType, Fundamentals.Enums.TreeType.ArchiveSelect, 0, 0, Fundamentals.Enums.NodeType.TreeNull, False, "", -2, 0, Fundamentals.Enums.NodeType.TreeNull, 0, False, False, False, False, False, False, False, "")
                        FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes)
                        For Each node As Fundamentals.Model.Nodes.NodeBase In nodeCollection
                            node.NodeKind = SelectedNode.NodeKind
                            FileLocationTreeView.InsertChildNode(selectedTreeNode, node, True, False, False)
                        Next
                    Else
                        If selectedTreeNode.Tag IsNot Nothing AndAlso TypeOf selectedTreeNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
                            CType(selectedTreeNode.Tag, Fundamentals.Model.Nodes.NodeBase).IsNeedLoadTreeLevel = True
                            FileLocationTreeView.UpdateChildNodes(selectedTreeNode, True, True, Nothing, False, Nothing)
                        End If
                    End If
                    ' The refreshed children are searched for the OU folder whose Id matches the
                    ' saved OUFolderId; that node is selected and the tree repainted.
                    For Each node As DevComponents.AdvTree.Node In selectedTreeNode.Nodes
                        If TypeOf node.Tag Is Fundamentals.Model.Nodes.OUFolder AndAlso CType(node.Tag, Fundamentals.Model.Nodes.OUFolder).Id = fileFolderDesign.OUFolder.OUFolderId Then
                            FileLocationTreeView.SelectedNode = Nothing
                            FileLocationTreeView.SelectedNode = node
                            FileLocationTreeView.Update()
                            Exit For
                        End If
                    Next

                End If

            End If
        End If

    End Sub

    Friend Sub FileCreateToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCreateToolStripButton.Click
        ' SelectedFileTypeId 0 from the dialog means no type was chosen, and nothing is created.
        If FileLocationTreeView.SelectedNode IsNot Nothing Then
            Dim newFileDialog As New UI.Forms.File.NewFileDialog(SelectedNode.Id, SelectedNode.NodeType)
            If newFileDialog.ShowDialog(Me) = DialogResult.OK Then

                Dim type As Integer = newFileDialog.SelectedFileTypeId

                If type <> 0 Then
                    Dim fileModel As Fundamentals.Model.File = Fundamentals.Model.File.Create(MyApplication.Provider)

                    fileModel.NodeType = SelectedNode.NodeType

                    ' A ScanFile parent node type is stored as Doc on the new file; any other type
                    ' is copied unchanged.
                    If fileModel.NodeType = Fundamentals.Enums.NodeType.ScanFile Then
                        fileModel.NodeType = Fundamentals.Enums.NodeType.Doc
                    End If

                    fileModel.RefNodeId = SelectedNode.Id

                    fileModel.TypeId = type

                    ' Form(type) loads the file type and its meta form into _Form, and GetDesign
                    ' then builds from _Form, not from its designId argument, so this order ties
                    ' the design to the chosen type. RefreshTreeNode_FileCreated is passed along
                    ' with the current tree node.
                    Dim newDocumentDesign As Client.UserInterface.Designer.FileFormDesign = GetDesign(Form(type).FormId, fileModel, Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.NewModelWithPrefixInTitleAndLocalNum)
                    With newDocumentDesign
                        MyApplication.OpenGartaniaObjectDocument(.Key, newDocumentDesign, "", Nothing, CType(1, ActionModel.Action.OpenerType), Nothing, Nothing, False, Nothing, FileLocationTreeView.SelectedNode, AddressOf RefreshTreeNode_FileCreated)
                    End With
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows a newly created file in the tree under parentTreeNode, or under the selected node when
    ''' that is Nothing. The level is loaded fresh when it held only a placeholder and otherwise
    ''' reloaded through IsNeedLoadTreeLevel, as in OuFolderButtonItem_Click.
    ''' </summary>
    Public Sub RefreshTreeNode_FileCreated(ByVal file As Fundamentals.Model.File, ByVal parentTreeNode As DevComponents.AdvTree.Node)
        Dim selectedTreeNode As DevComponents.AdvTree.Node

        If parentTreeNode Is Nothing Then
            selectedTreeNode = FileLocationTreeView.SelectedNode
        Else
            selectedTreeNode = parentTreeNode
        End If

        If FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes) > 0 Then
            ' The level is read by the new file's RefNodeId, which was set from the parent when
            ' the file was created, and by the parent tree node's own NodeType.
            Dim nodeCollection As Fundamentals.Model.GartaNiaObjectList(Of Gartania.Fundamentals.Model.Nodes.NodeBase) = Gartania.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, file.RefNodeId, CType(selectedTreeNode.Tag, Fundamentals.Model.Nodes.NodeBase).NodeType, SelectedNode.NodeType, Fundamentals.Enums.TreeType.ArchiveSelect, 0, 0, Fundamentals.Enums.NodeType.TreeNull, False, "", -2, 0, Fundamentals.Enums.NodeType.TreeNull, 0, False, False, False, False, False, False, False, "")
            FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes)
            For Each node As Fundamentals.Model.Nodes.NodeBase In nodeCollection
                node.NodeKind = SelectedNode.NodeKind
                FileLocationTreeView.InsertChildNode(selectedTreeNode, node, True, False, False)
            Next
        Else
            If selectedTreeNode.Tag IsNot Nothing AndAlso TypeOf selectedTreeNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
                CType(selectedTreeNode.Tag, Fundamentals.Model.Nodes.NodeBase).IsNeedLoadTreeLevel = True
                FileLocationTreeView.UpdateChildNodes(selectedTreeNode, True, True, Nothing, False, Nothing)
            End If
        End If
        ' The new file is found by Id among the refreshed children, then selected, checked and
        ' given a visible check box.
        For Each node As DevComponents.AdvTree.Node In selectedTreeNode.Nodes
            If TypeOf node.Tag Is Fundamentals.Model.Nodes.File AndAlso CType(node.Tag, Fundamentals.Model.Nodes.File).Id = file.Id Then
                FileLocationTreeView.SelectedNode = Nothing
                FileLocationTreeView.SelectedNode = node
                FileLocationTreeView.SelectedNode.Checked = True
                FileLocationTreeView.SelectedNode.CheckBoxVisible = True
                FileLocationTreeView.Update()
                Exit For
            End If
        Next
        ' Called directly with Nothing arguments to refresh button state through CheckButtons
        ' after the tree changed.
        FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Shared by three buttons, and sender decides the folder type: Media, EMail, or Undefined for
    ''' the plain folder button.
    ''' </summary>
    Friend Sub FileFolderCreateToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileFolderCreateToolStripButton.Click, EmailFolderCreateToolStripButton.Click, MediaFolderCreateToolStripButton.Click
        If FileLocationTreeView.SelectedNode IsNot Nothing AndAlso FileLocationTreeView.SelectedNode.Tag IsNot Nothing AndAlso SelectedNode IsNot Nothing AndAlso TypeOf FileLocationTreeView.SelectedNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
            Dim selectedNodeBase As Fundamentals.Model.Nodes.NodeBase = TryCast(FileLocationTreeView.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            If selectedNodeBase IsNot Nothing Then
                ' Below an email folder only EmailFolderCreateToolStripButton may add a folder,
                ' and below a media folder only MediaFolderCreateToolStripButton; other folder
                ' types accept any of the three, and non-folder parents are not tested here.
                If TypeOf selectedNodeBase Is Fundamentals.Model.Nodes.FileFolder Then
                    Dim selectedNodeFolderType As Fundamentals.Model.Nodes.FileFolder = TryCast(selectedNodeBase, Fundamentals.Model.Nodes.FileFolder)
                    If selectedNodeFolderType Is Nothing Then
                        Exit Sub
                    End If

                    Select Case selectedNodeFolderType.FolderType
                        Case Fundamentals.Model.FileFolder.FolderTypes.EMail
                            If sender IsNot EmailFolderCreateToolStripButton Then
                                Exit Sub
                            End If

                        Case Fundamentals.Model.FileFolder.FolderTypes.Media
                            If sender IsNot MediaFolderCreateToolStripButton Then
                                Exit Sub
                            End If

                    End Select
                End If

                Dim fileFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.Create(MyApplication.Provider)
                Fundamentals.Model.FileFolder.FileFolderAssigneResponsible(MyApplication.Provider, fileFolder)
                Dim selectedTreeNode As DevComponents.AdvTree.Node = FileLocationTreeView.SelectedNode
                fileFolder.ParentId = SelectedNode.Id

                ' The new folder takes FileID and FileStatusId from a parent folder, or the Id and
                ' Status of a parent file; for other parent types both keep what Create gave them.
                If TypeOf SelectedNode Is Fundamentals.Model.Nodes.FileFolder Then
                    fileFolder.FileID = CType(SelectedNode, Fundamentals.Model.Nodes.FileFolder).FileID
                    fileFolder.FileStatusId = CType(SelectedNode, Fundamentals.Model.Nodes.FileFolder).FileStatusId
                ElseIf TypeOf SelectedNode Is Fundamentals.Model.Nodes.File Then
                    fileFolder.FileID = CType(SelectedNode, Fundamentals.Model.Nodes.File).Id
                    fileFolder.FileStatusId = CType(SelectedNode, Fundamentals.Model.Nodes.File).Status
                End If
                fileFolder.ParentType = SelectedNode.NodeType
                If sender Is MediaFolderCreateToolStripButton Then
                    fileFolder.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Media
                ElseIf sender Is EmailFolderCreateToolStripButton Then
                    fileFolder.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.EMail
                Else
                    fileFolder.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Undefined
                End If

                Dim DialogResult As DialogResult = Windows.Forms.DialogResult.Cancel
                ' The dialog result goes into a local so it can be tested after the editor is
                ' disposed, and fileFolder is read back from the editor inside Using, since its
                ' FileFolder property may hold a different object after editing.
                Using fileFolderDesign As New Client.UserInterface.FileFolder.FileFolderEditField(fileFolder, FileLocationTreeView)
                    fileFolderDesign.FileFolder = fileFolder

                    Dim key As String = "FileFolder_" & System.Guid.NewGuid.ToString()
                    DialogResult = CommonFunctions.OpenGartaniaObjectDocument(key, fileFolderDesign, Label.GetLabel("@FileFolder"), Nothing)
                    fileFolder = fileFolderDesign.FileFolder
                End Using
                If DialogResult = System.Windows.Forms.DialogResult.OK Then
                    If FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes) > 0 Then
                        Dim nodeCollection As Fundamentals.Model.GartaNiaObjectList(Of Gartania.Fundamentals.Model.Nodes.NodeBase) = Gartania.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, SelectedNode.Id, SelectedNode.NodeType, SelectedNode.NodeType, Fundamentals.Enums.TreeType.ArchiveSelect, 0, 0, Fundamentals.Enums.NodeType.TreeNull, False, "", -2, 0, Fundamentals.Enums.NodeType.TreeNull, 0, False, False, False, False, False, False, False, "")
                        FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes)
                        For Each node As Fundamentals.Model.Nodes.NodeBase In nodeCollection
                            node.NodeKind = SelectedNode.NodeKind
                            FileLocationTreeView.InsertChildNode(selectedTreeNode, node, True, False, False)
                        Next
                    Else
                        ' When the level was already loaded, only a node built from the saved
                        ' folder is inserted, without reloading its siblings;
                        ' IsParentFileGeneralArchive is set when the parent is a folder with that
                        ' flag or a file with IsGeneralArchive.
                        Dim fileFolderModel As Fundamentals.Model.Nodes.FileFolder = Fundamentals.Model.Nodes.FileFolder.Create(fileFolder)

                        If TypeOf SelectedNode Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(SelectedNode, Fundamentals.Model.Nodes.FileFolder).IsParentFileGeneralArchive Then
                            fileFolderModel.IsParentFileGeneralArchive = True
                        ElseIf TypeOf SelectedNode Is Fundamentals.Model.Nodes.File AndAlso CType(SelectedNode, Fundamentals.Model.Nodes.File).IsGeneralArchive Then
                            fileFolderModel.IsParentFileGeneralArchive = True
                        End If

                        FileLocationTreeView.InsertChildNode(selectedTreeNode, fileFolderModel, True, False, False)

                    End If
                    ' The new folder is found by Id, selected, checked and given a visible check
                    ' box, as for new files.
                    For Each node As DevComponents.AdvTree.Node In selectedTreeNode.Nodes
                        If TypeOf node.Tag Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(node.Tag, Fundamentals.Model.Nodes.FileFolder).Id = fileFolder.Id Then
                            FileLocationTreeView.SelectedNode = Nothing
                            FileLocationTreeView.SelectedNode = node
                            FileLocationTreeView.SelectedNode.Checked = True
                            FileLocationTreeView.SelectedNode.CheckBoxVisible = True
                            FileLocationTreeView.Update()
                            Exit For
                        End If
                    Next

                End If
            End If
        End If

    End Sub

    Friend Sub PropertiesButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertiesButtonItem.Click
        ' Opens the editor matching a file, file folder or OU folder; other node types do nothing.
        ' CType needs the Tag to be a NodeBase and throws otherwise.
        If FileLocationTreeView.SelectedNode IsNot Nothing AndAlso FileLocationTreeView.SelectedNode.Tag IsNot Nothing Then
            Dim selectedNode As Fundamentals.Model.Nodes.NodeBase = CType(FileLocationTreeView.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            If TypeOf selectedNode Is Fundamentals.Model.Nodes.File Then
                EditFile()
            ElseIf TypeOf selectedNode Is Fundamentals.Model.Nodes.FileFolder Then
                EditFolder()
            ElseIf TypeOf selectedNode Is Fundamentals.Model.Nodes.OUFolder Then
                EditOUFolder()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The folder is reloaded by the node's Id, and the editor is read-only without
    ''' File_EditFolderProperties on it. On OK a node model built from the edited folder replaces
    ''' the old one in both the selections list and the main tree.
    ''' </summary>
    Private Sub EditFolder()
        Dim selectedFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(MyApplication.Provider, CType(FileLocationTreeView.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase).Id, False)
        If selectedFolder IsNot Nothing Then
            Using fileFolderDesign As New Client.UserInterface.FileFolder.FileFolderEditField(selectedFolder, FileLocationTreeView)
                fileFolderDesign.FileFolder = selectedFolder
                fileFolderDesign.IsReadOnly = Not CommonFunctions.FileFolderPermission(selectedFolder.Id).HasPermission(Fundamentals.Enums.Function.File_EditFolderProperties)
                Dim key As String = "FileFolder_" & System.Guid.NewGuid.ToString()
                If CommonFunctions.OpenGartaniaObjectDocument(key, fileFolderDesign, Label.GetLabel("@FileFolder"), Me.ParentForm) = Windows.Forms.DialogResult.OK Then
                    Dim newFolder As Fundamentals.Model.Nodes.FileFolder = Fundamentals.Model.Nodes.FileFolder.Create(fileFolderDesign.FileFolder)
                    UpdateNodeInSelectionsTree(FileLocationTreeView.SelectedNode, newFolder)
                    FileLocationTreeView.UpdateNode(FileLocationTreeView.SelectedNode, newFolder)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Loads the full file, refreshes its ImportWizardCache entry and opens its form under
    ''' "Project_" plus the file Id, a key that is the same for every opening of that file.
    ''' RefreshTreeNode_FileUpdated is passed with the selected tree node.
    ''' </summary>
    Private Sub EditFile()
        Dim currentNode As Fundamentals.Model.Nodes.File = TryCast(FileLocationTreeView.SelectedNode.Tag, Fundamentals.Model.Nodes.File)
        If currentNode IsNot Nothing Then
            Dim currentFile As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(MyApplication.Provider, currentNode.Id, False, False, True, True, False, False)
            If currentFile IsNot Nothing Then
                ImportWizardCache.UpdateCacheLoadedFilesDict(currentFile)
                Dim documentDesign As Client.UserInterface.Designer.FileFormDesign = GetDesign(Form(currentFile.FileType.FileTypeId).FormId, currentFile, Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.NewModelWithPrefixInTitleAndLocalNum)
                Dim key As String = "Project_" & currentFile.Id.ToString
                MyApplication.OpenGartaniaObjectDocument(key, documentDesign, "", Nothing, CType(1, ActionModel.Action.OpenerType), Nothing, Nothing, False, Nothing, FileLocationTreeView.SelectedNode, AddressOf RefreshTreeNode_FileUpdated)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the node of an edited file. Its cache entry is dropped first, and the reloaded node
    ''' takes the old node's kind, parent, parent type and tooltip so it stays in the same place in
    ''' the tree.
    ''' </summary>
    Public Sub RefreshTreeNode_FileUpdated(ByVal file As Fundamentals.Model.File, ByVal parentTreeNode As DevComponents.AdvTree.Node)
        If parentTreeNode IsNot Nothing Then
            Dim currentNode As Fundamentals.Model.Nodes.File = TryCast(parentTreeNode.Tag, Fundamentals.Model.Nodes.File)
            If currentNode IsNot Nothing Then

                ImportWizardCache.ClearFileFromCacheLoadedFilesDict(currentNode.Id)

                Dim newCurrentNode As Fundamentals.Model.Nodes.File = Fundamentals.Model.File.LoadNodeById(MyApplication.Provider, currentNode.Id)
                If newCurrentNode IsNot Nothing Then
                    newCurrentNode.NodeKind = currentNode.NodeKind
                    newCurrentNode.Parent = currentNode.Parent
                    newCurrentNode.ParentNodeType = currentNode.ParentNodeType
                    newCurrentNode.ToolTip = currentNode.ToolTip
                    ' Keep color (was changed by DragDrop with DescendantsHaveColor) if the file is not locked
                    If currentNode.HasSpecialOutlookColor AndAlso Not newCurrentNode.Locked Then
                        newCurrentNode.Color = currentNode.Color
                        newCurrentNode.IsOverrideColor = True
                    End If
                    ' The node comes back collapsed with IsNeedLoadTreeLevel set and its children
                    ' cleared, so the level loads again on the next expand. The collapse and clear
                    ' act on the selected tree node, not parentTreeNode, so the edited file must
                    ' still be selected.
                    newCurrentNode.Expanded = False
                    newCurrentNode.IsNeedLoadTreeLevel = True
                    UpdateNodeInSelectionsTree(parentTreeNode, newCurrentNode)

                    FileLocationTreeView.SelectedNode.Expanded = False
                    FileLocationTreeView.SelectedNode.Nodes.Clear()
                    FileLocationTreeView.UpdateNode(parentTreeNode, newCurrentNode)
                End If
                FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The editor is read-only without OUFolder_Edit on the folder. On OK only the main tree node
    ''' is replaced; SelectionsTree rows stay as they are.
    ''' </summary>
    Private Sub EditOUFolder()
        Dim selectedFolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.LoadById(MyApplication.Provider, CType(FileLocationTreeView.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase).Id, False)
        If selectedFolder IsNot Nothing Then
            Dim fileFolderDesign As New Client.UserInterface.OUFolder.OUFolderEditField(selectedFolder)
            fileFolderDesign.IsReadOnly = Not CommonFunctions.OuFolderPermission(selectedFolder.OUFolderId).HasPermission(Fundamentals.Enums.Function.OUFolder_Edit)
            Dim key As String = "FileFolder_" & System.Guid.NewGuid.ToString()
            If CommonFunctions.OpenGartaniaObjectDocument(key, fileFolderDesign, Label.GetLabel("@OUFolder"), Nothing) = Windows.Forms.DialogResult.OK Then
                FileLocationTreeView.UpdateNode(FileLocationTreeView.SelectedNode, Fundamentals.Model.Nodes.OUFolder.Create(fileFolderDesign.OUFolder))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears only the highlighted node and refreshes button state; checked locations and
    ''' SelectionsTree are left as they are.
    ''' </summary>
    Public Sub ClearFileTreeViewSelection()
        FileLocationTreeView.SelectedNode = Nothing
        FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)
        CheckButtons()
    End Sub

    ''' <summary>
    ''' Loads the whole tree for an incoming mail: recipients becomes the tree's search text and
    ''' parentId with parentType its parent, then the tree is rebuilt, the destination root
    ''' relabeled, the destination folder selected and scrolled into view.
    ''' </summary>
    Public Sub FillOutlookAddinTree(ByVal recipients As String, ByVal parentId As Integer, ByVal parentType As Fundamentals.Enums.NodeType, ByVal dailyMailAllowed As Boolean)
        FileLocationTreeView.SearchText = recipients
        FileLocationTreeView.ParentId = parentId
        FileLocationTreeView.ParentType = parentType
        FileLocationTreeView.IsDailyMailAllowed = True
        FileLocationTreeView.RefreshWholeTree()
        If (FileLocationTreeView.DestinationRootNode IsNot Nothing) Then
            FileLocationTreeView.DestinationRootNode.Text = Label.GetLabel("@General_DestrinationFolderFromEmail")
        End If
        FileLocationTreeView.SelectDestinationFolder()

        FileLocationTreeView.Focus()
        If FileLocationTreeView.SelectedNode IsNot Nothing Then
            FileLocationTreeView.SelectedNode.EnsureVisible()
        End If
    End Sub
#Region "Files and File Folder tree"

    ''' <summary>
    ''' Vetoes a check on a folder whose parent file is locked, on a media folder while
    ''' CanSelectMediaFolder is False (with a message), and on a locked file. Cells without a
    ''' NodeBase model, and other node types, are never vetoed.
    ''' </summary>
    Private Sub FileLocationTreeView_BeforeCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellBeforeCheckEventArgs) Handles FileLocationTreeView.BeforeCheck
        If e.Cell.Parent IsNot Nothing AndAlso e.Cell.Parent.Tag IsNot Nothing AndAlso TypeOf (e.Cell.Parent.Tag) Is Fundamentals.Model.Nodes.NodeBase Then
            Dim currentNode As Fundamentals.Model.Nodes.NodeBase = TryCast(e.Cell.Parent.Tag, Fundamentals.Model.Nodes.NodeBase)
            If currentNode Is Nothing Then
                e.Cancel = True
            Else
                If TypeOf currentNode Is Fundamentals.Model.Nodes.FileFolder Then
                    Dim selectedNodeFileFolder As Fundamentals.Model.Nodes.FileFolder = TryCast(currentNode, Fundamentals.Model.Nodes.FileFolder)
                    If selectedNodeFileFolder Is Nothing OrElse selectedNodeFileFolder.ParentFileIsLocked Then
                        e.Cancel = True
                    ElseIf CType(currentNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media AndAlso Not CanSelectMediaFolder Then
                        MsgBox(Label.GetLabel("@General_NoMediaInTheAttachment"), MsgBoxStyle.Information, Label.GetLabel("@General_GartaNia"))
                        e.Cancel = True
                    End If
                ElseIf TypeOf currentNode Is Fundamentals.Model.Nodes.File Then
                    Dim selectedNodeFile As Fundamentals.Model.Nodes.File = TryCast(currentNode, Fundamentals.Model.Nodes.File)
                    If selectedNodeFile Is Nothing OrElse selectedNodeFile.Locked Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps CheckedNodes, the tree's verify list and SelectionsTree in step with a check change.
    ''' With a real sender the verify list is updated: under Ctrl+click multi-select without Ctrl
    ''' held, all checks and the verify list are cleared first, and the node is then added or
    ''' removed by its new state. A Nothing sender skips the verify list.
    ''' </summary>
    Private Sub FormsTree_AfterCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles FileLocationTreeView.AfterCheck
        Dim selectedNode As DevComponents.AdvTree.Node

        If sender IsNot Nothing Then
            selectedNode = e.Cell.Parent
            If FileLocationTreeView.AllowMultySelectByCTRLClick Then
                If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                    FileLocationTreeView.UncheckAllCheckedNodes(Nothing)
                    FileLocationTreeView.ClearVerifyNodesList()
                End If
            End If
            If e.Cell.Checked Then
                FileLocationTreeView.AddNodeToVerify(selectedNode)
            Else
                FileLocationTreeView.RemoveNodeToVerify(selectedNode)
            End If
        End If
        ' Tells the NodeClick that follows this check not to flip the check again.
        If FileLocationTreeView.AllowMultySelectByCTRLClick Then
            ImplementCheckInvertion = False
        End If
        If e.Cell.Parent IsNot Nothing AndAlso e.Cell.Parent.Tag IsNot Nothing AndAlso TypeOf (e.Cell.Parent.Tag) Is Fundamentals.Model.Nodes.NodeBase Then
            'Handle check collection if selected node is checkedBox tree
            Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = CType(e.Cell.Parent.Tag, Fundamentals.Model.Nodes.NodeBase)
            Dim nodeId As Integer = nodeModel.Id
            Dim nodeType As Fundamentals.Enums.NodeType = nodeModel.NodeType

            If e.Cell.Checked Then
                ' Nodes of the ten listed types are never recorded as locations; checking one
                ' changes nothing here except that SelectionChanged is still raised.
                If nodeModel.NodeType <> Fundamentals.Enums.NodeType.BusinessCard AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.ABSEntry AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.TreeRoot AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.CaseRoot AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.FilLocPDir AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.NodeFILE AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.ABSEntryRoot AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.MultipleInstanceRoot AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.OutlookAccount AndAlso _
                   nodeModel.NodeType <> Fundamentals.Enums.NodeType.WorktimeCategoryRoot Then

                    ' The same item can appear at several places in the tree, so entries are
                    ' de-duplicated by Id and NodeType rather than by object. An entry for another
                    ' copy of the item is replaced by nodeModel, together with its row in the
                    ' selections list.
                    For i As Integer = CheckedNodes.Count - 1 To 0 Step -1
                        Dim oldModel As Fundamentals.Model.Nodes.NodeBase = CheckedNodes(i)
                        If oldModel IsNot nodeModel AndAlso oldModel.Id = nodeId AndAlso oldModel.NodeType = nodeType Then
                            For j As Integer = SelectionsTree.Nodes.Count - 1 To 0 Step -1
                                If SelectionsTree.Nodes(j).Tag Is oldModel Then
                                    SelectionsTree.Nodes.Remove(SelectionsTree.Nodes(j))
                                End If
                            Next
                            CheckedNodes.RemoveAt(i)
                        End If
                    Next
                    ' After the loop only nodeModel itself can still match, so this count just
                    ' stops the same object being added twice. Example: Id 42 of type Doc checked
                    ' in one place adds that model; checking its copy elsewhere removes the first
                    ' entry and its row, then adds the copy.
                    Dim count As Integer = CheckedNodes.Where(Function(o) o.Id = nodeId AndAlso o.NodeType = nodeType).Count()

                    If count = 0 Then
                        CheckedNodes.Add(nodeModel)
                    End If

                    ' Daily mail excludes all else: checking a normal location while daily mail is
                    ' checked unchecks daily mail, and checking daily mail unchecks all others.
                    If Not nodeModel.IsDailyMailNode AndAlso IsDailyMailChecked Then
                        FileLocationTreeView.UncheckDailyMailNode()
                    ElseIf nodeModel.IsDailyMailNode Then
                        FileLocationTreeView.UncheckAllNotDailyMailNodes()
                    End If
                    Try
                        ' Events are off while other tree copies of the same Id and type are
                        ' unchecked, so those unchecks do not re-enter this handler. The selection
                        ' is saved and restored around the call, and events come back on in
                        ' Finally even if it throws.
                        FileLocationTreeView.AreEventsAllowed = False
                        Dim tempSelectedNode = FileLocationTreeView.SelectedNode
                        FileLocationTreeView.UncheckAllNodesByIdAndType(nodeModel.Id, nodeModel.NodeType, e.Cell.Parent)
                        FileLocationTreeView.SelectedNode = tempSelectedNode
                    Finally
                        FileLocationTreeView.AreEventsAllowed = True
                    End Try

                    ' The row is added after nodeModel is in CheckedNodes, which
                    ' AddNodeToSelectionsTree relies on when choosing the shortcut default.
                    AddNodeToSelectionsTree(e.Cell.Parent)
                End If
            Else
                ' On uncheck every entry with the same Id and NodeType is removed, whichever tree
                ' copy added it, and the first row bound to this node's model leaves
                ' SelectionsTree.
                For i As Integer = CheckedNodes.Count - 1 To 0 Step -1
                    If CheckedNodes(i).Id = nodeId AndAlso CheckedNodes(i).NodeType = nodeType Then
                        CheckedNodes.RemoveAt(i)
                    End If
                Next

                RemoveNodeFromSelectionsTree(e.Cell.Parent)
            End If
        End If
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub FileLocationTreeView_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles FileLocationTreeView.AfterNodeSelect
        ' Only refreshes button state; the search handlers detach this handler while they run, and
        ' other methods call it directly with Nothing arguments.
        CheckButtons()
    End Sub


    ''' <summary>
    ''' Under Ctrl+click multi-select, a plain click calls UncheckAllCheckedNodes with the clicked
    ''' node and resets the verify list to that node alone. A Ctrl+click flips its check unless
    ''' FormsTree_AfterCheck already handled the same click, then adds or removes it from the verify
    ''' list by its new state; the flag is reset for the next click.
    ''' </summary>
    Private Sub FileLocationTreeView_AfterNodeClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles FileLocationTreeView.NodeClick
        If FileLocationTreeView.AllowMultySelectByCTRLClick Then
            If (Control.ModifierKeys And Keys.Control) <> Keys.Control Then
                FileLocationTreeView.UncheckAllCheckedNodes(e.Node)
                FileLocationTreeView.ClearVerifyNodesList()
                FileLocationTreeView.AddNodeToVerify(e.Node)
            Else
                If ImplementCheckInvertion Then
                    e.Node.Checked = Not e.Node.Checked
                End If
                If e.Node.Checked Then
                    FileLocationTreeView.AddNodeToVerify(e.Node)
                Else
                    FileLocationTreeView.RemoveNodeToVerify(e.Node)
                End If
            End If
            ImplementCheckInvertion = True
        End If
        ' The selections list is shown only with two or more checked locations and hidden with
        ' zero or one.
        If CheckedNodes.Count > 1 Then
            ShowSelectionsTreePanel = True
        Else
            ShowSelectionsTreePanel = False
        End If
    End Sub

    Private Sub FileLocationTreeView_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FileLocationTreeView.SelectionChanged
        CheckButtons()
    End Sub

    Private Sub FileLocationTreeView_AfterExpand(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles FileLocationTreeView.AfterExpand
        ' Auto-expansion runs only when the expanded node's ParentNodeType is NodeFILE, CaseRoot
        ' or ABSEntryRoot. CType requires the Tag to be a NodeBase.
        Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = CType(e.Node.Tag, Fundamentals.Model.Nodes.NodeBase)
        If nodeModel.ParentNodeType = Fundamentals.Enums.NodeType.NodeFILE OrElse nodeModel.ParentNodeType = GartaNia.Fundamentals.Enums.NodeType.CaseRoot OrElse nodeModel.ParentNodeType = GartaNia.Fundamentals.Enums.NodeType.ABSEntryRoot Then
            ExpandRedNode(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Picks one node with HasSpecialOutlookColor below the expanded node and selects it only when
    ''' CanSelectNode allows it and the last-used-folder setting is Yes; otherwise the nodes stay
    ''' expanded with no change of selection.
    ''' </summary>
    Private Sub ExpandRedNode(ByVal node As DevComponents.AdvTree.Node)
        Dim nodeToBeSelected As DevComponents.AdvTree.Node = Nothing
        ExpandRedNodeRecurcive(node, nodeToBeSelected)
        If nodeToBeSelected IsNot Nothing Then
            If CanSelectNode(nodeToBeSelected) Then
                If Fundamentals.Model.Setting.Values.OfficeIntegration_OutlookArchiveSelectLastUsedFolder = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes Then
                    FileLocationTreeView.SelectedNode = nodeToBeSelected
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each child with HasSpecialOutlookColor is expanded and searched in turn, depth first.
    ''' nodeToBeSelected is ByRef and keeps the colored node with the highest LastUsed so far; the
    ''' test is &lt;=, so a later node with an equal value wins. Example: colored children with
    ''' LastUsed a then b, b greater, keep the second, and an equal colored grandchild under it then
    ''' replaces it.
    ''' </summary>
    Private Sub ExpandRedNodeRecurcive(ByVal node As DevComponents.AdvTree.Node, ByRef nodeToBeSelected As DevComponents.AdvTree.Node)
        For Each child As DevComponents.AdvTree.Node In node.Nodes
            Dim childNodeModel As Fundamentals.Model.Nodes.NodeBase = CType(child.Tag, Fundamentals.Model.Nodes.NodeBase)
            If Not childNodeModel Is Nothing AndAlso childNodeModel.HasSpecialOutlookColor Then
                Fundamentals.Model.Setting.Values.OfficeIntegration_OutlookArchiveSelectLastUsedFolder()
                If nodeToBeSelected IsNot Nothing Then
                    Dim selectedNodeBase = CType(nodeToBeSelected.Tag, Fundamentals.Model.Nodes.NodeBase)
                    If selectedNodeBase IsNot Nothing AndAlso selectedNodeBase.LastUsed <= childNodeModel.LastUsed Then
                        nodeToBeSelected = child
                    End If
                Else
                    nodeToBeSelected = child
                End If
                Dim descendantHasRed As Boolean = False
                If Not node.Nodes Is Nothing Then
                    For Each descendant As DevComponents.AdvTree.Node In node.Nodes
                        Dim descendantNodeModel As Fundamentals.Model.Nodes.NodeBase = CType(descendant.Tag, Fundamentals.Model.Nodes.NodeBase)
                        If descendantNodeModel.HasSpecialOutlookColor Then
                            descendantHasRed = True
                            Exit For
                        End If
                    Next
                End If
                If descendantHasRed Then
                    child.Expand()
                    ExpandRedNodeRecurcive(child, nodeToBeSelected)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads and expands the selected node's children, then selects the first child with the
    ''' given Id and NodeType; nothing is selected when none matches.
    ''' </summary>
    Private Sub ExpandCurrentAndSelectChild(ByVal node As Fundamentals.Model.Nodes.NodeBase)
        FileLocationTreeView.UpdateChildNodes(FileLocationTreeView.SelectedNode, True, True, Nothing, False, Nothing)
        FileLocationTreeView.SelectedNode.Expand()
        For Each child As DevComponents.AdvTree.Node In FileLocationTreeView.SelectedNode.Nodes
            If TypeOf child.Tag Is Fundamentals.Model.Nodes.NodeBase AndAlso CType(child.Tag, Fundamentals.Model.Nodes.NodeBase).Id = node.Id AndAlso CType(child.Tag, Fundamentals.Model.Nodes.NodeBase).NodeType = node.NodeType Then
                FileLocationTreeView.SelectedNode = child
                Exit Sub
            End If
        Next
    End Sub

#End Region

#Region "Search"

    ''' <summary>
    ''' Fills every caption and button description from labels, under the same guards as the
    ''' constructor, and clears the control's own Text.
    ''' </summary>
    Private Sub SetLabels()
        If Not Me.DesignMode Then
            If Gartania.Fundamentals.Model.Settings.SharedProvider IsNot Nothing Then
                Me.Text = String.Empty
                TitleNumberSearchUserControl.Label = Label.GetLabel("@SearchCase")
                ContactSearchUserControl.Label = Label.GetLabel("@ImportOfficeDoc_SearchContact")
                FileCreateToolStripButton.Text = Label.GetLabel("@File_New")
                FileCreateToolStripButton.ButtonDescription = Label.GetLabel("@Help_NewFile")
                NewFolderButtonItem.Text = Label.GetLabel("@general_newfolder")
                FileFolderCreateToolStripButton.Text = Label.GetLabel("@File_NewFolder")
                FileFolderCreateToolStripButton.ButtonDescription = Label.GetLabel("@Help_NewDocumentFolder")
                MediaFolderCreateToolStripButton.Text = Label.GetLabel("@General_NewMediaFolder")
                MediaFolderCreateToolStripButton.ButtonDescription = Label.GetLabel("@General_CreateMediaFolderInSelectedLocation")
                EmailFolderCreateToolStripButton.Text = Label.GetLabel("@EmailFolder_New")
                EmailFolderCreateToolStripButton.ButtonDescription = Label.GetLabel("@General_NewEmailFolderHelp")
                PropertiesButtonItem.Text = Label.GetLabel("@General_Properties")
                PropertiesButtonItem.ButtonDescription = Label.GetLabel("@Help_Edit")
                OuFolderCreateButtonItem.Text = Label.GetLabel("@OUFolder_New")
                OuFolderCreateButtonItem.ButtonDescription = Label.GetLabel("@Help_NewArchiveCabinet")
                SelectionInfoLabel.Text = Label.GetLabel("@SKI_SelectedLocations")
                WarningLabel.Text = Label.GetLabel("@General_SelectAtLeastOneLocation")
            End If
        End If
    End Sub

#End Region

#Region "Version info"

    Private Sub UpdateBuildInfoLabel()
    End Sub
#End Region

    ''' <summary>
    ''' False for a node without a NodeBase model and for a media folder while CanSelectMediaFolder
    ''' is False; the media rule matches FileLocationTreeView_BeforeCheck, without the message.
    ''' </summary>
    Private Function CanSelectNode(ByVal node As DevComponents.AdvTree.Node) As Boolean
        If node Is Nothing OrElse node.Tag Is Nothing OrElse Not TypeOf (node.Tag) Is Fundamentals.Model.Nodes.NodeBase Then
            Return False
        End If
        Dim currentNode As Fundamentals.Model.Nodes.NodeBase = CType(node.Tag, Fundamentals.Model.Nodes.NodeBase)
        If TypeOf currentNode Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(currentNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media AndAlso Not CanSelectMediaFolder Then
            Return False
        End If
        Return True
    End Function

#Region "AddIn specifics"
    Private _FileType As GartaNia.Fundamentals.Model.FileType

    ''' <summary>
    ''' Default property caching one FileType, reloaded only when the requested id differs from the
    ''' cached one. Example: FileType(5), FileType(5), FileType(7) loads twice, and a following
    ''' FileType(5) loads again.
    ''' </summary>
    Default Friend Overloads Property FileType(ByVal fileTypeId As Integer) As Fundamentals.Model.FileType
        Get
            If _FileType Is Nothing OrElse _FileType.FileTypeId <> fileTypeId Then
                _FileType = Fundamentals.Model.FileType.LoadById(MyApplication.Provider, fileTypeId)
            End If
            Return _FileType
        End Get
        Set(ByVal value As Fundamentals.Model.FileType)
            _FileType = value
        End Set
    End Property
    ''' <summary>
    ''' Cached the same way, keyed by the file type's DesignId: the meta form is refetched when the
    ''' cached FormId differs. Reading it also refreshes the cached FileType for fileTypeId.
    ''' </summary>
    Private Overloads Property Form(ByVal fileTypeId As Integer) As Fundamentals.Model.MetaForms.Form
        Get
            If _Form Is Nothing OrElse _Form.FormId <> FileType(fileTypeId).DesignId Then
                _Form = Functions.MetaFormCache.MetaForm(MyApplication.Provider, Me.FileType(fileTypeId).DesignId)
            End If
            Return _Form
        End Get
        Set(ByVal value As Fundamentals.Model.MetaForms.Form)
            _Form = value
        End Set
    End Property


#End Region

#Region "Files and File Folder tree"
    ''' <summary>
    ''' Builds the file form from the cached _Form, so designId is not read, and callers must
    ''' evaluate Form(...) for the right type first, as both callers do in their argument. Every
    ''' returned design has ReloadFileNumberAfterSave turned off.
    ''' </summary>
    Private Function GetDesign(ByVal designId As Integer, ByVal file As Fundamentals.Model.File, ByVal typeOpenForm As Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode) As Client.UserInterface.Designer.FileFormDesign

        Dim documentDesign As Client.UserInterface.Designer.FileFormDesign = ActionModel.FileAction.GetDesign(_Form, file, typeOpenForm, "")
        documentDesign.ReloadFileNumberAfterSave = False

        Return documentDesign
    End Function
#End Region

#Region "Selected locations"

    ''' <summary>
    ''' Finds the row whose Tag equals the old model and rebinds it to updatedNode, carrying the old
    ''' row's shortcut state over by writing it into updatedNode's NodeKind; '#' in the name shows
    ''' as '_'. The warning and first-row icon are refreshed whether or not a row matched.
    ''' </summary>
    Private Sub UpdateNodeInSelectionsTree(ByVal node As DevComponents.AdvTree.Node, ByVal updatedNode As Fundamentals.Model.Nodes.NodeBase)
        Dim delNode As DevComponents.AdvTree.Node = Nothing
        For i As Integer = SelectionsTree.Nodes.Count - 1 To 0 Step -1
            Dim currNode As DevComponents.AdvTree.Node = SelectionsTree.Nodes(i)
            If currNode.Tag.Equals(node.Tag) Then
                delNode = currNode
                Exit For
            End If
        Next
        If delNode IsNot Nothing Then
            Dim isShortcut As Boolean = False
            Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(delNode.Tag, Fundamentals.Model.Nodes.NodeBase)
            If nodeModel IsNot Nothing Then
                isShortcut = nodeModel.NodeKind = Fundamentals.Enums.NodeKind.Shortcut
            End If
            delNode.Tag = updatedNode
            delNode.Text = updatedNode.Name.Replace("#", "_")
            UpdateSelectedNodeIsShortcutState(delNode, isShortcut)
        End If
        ShowHideWarningMessage()
        UpdateShortcutColumnVisiblity()
    End Sub

    ''' <summary>
    ''' Each row has three cells: a new cell inserted at index 0 for the shortcut icon, the row's
    ''' own first cell shifted to index 1 for name and image, and an added path cell. The Tag is the
    ''' same model object as the tree node's, so later shortcut toggles change the NodeKind of the
    ''' CheckedNodes entry.
    ''' </summary>
    Private Sub AddNodeToSelectionsTree(ByVal node As DevComponents.AdvTree.Node)
        Dim newNode As New DevComponents.AdvTree.Node
        Dim elementStyle As New DevComponents.DotNetBar.ElementStyle
        elementStyle.PaddingLeft = 1
        newNode.Style = elementStyle
        newNode.StyleExpanded = elementStyle
        newNode.StyleMouseOver = elementStyle
        newNode.StyleSelected = elementStyle
        Dim cell1 As New DevComponents.AdvTree.Cell
        cell1.Tooltip = Label.GetLabel("@Outlook_ClickIconToSwitch")
        newNode.Cells.Insert(0, cell1)
        newNode.Tag = node.Tag
        ' A new row defaults to a shortcut only when the list already has a row, some checked
        ' entry is not a shortcut and the setting is on. Example: the first checked location gets
        ' a square icon; the second becomes a shortcut if the setting allows, because the first is
        ' still a real location. Daily mail never defaults to a shortcut.
        Dim createShortCut As Boolean = CheckedNodes.Count > 0 AndAlso CheckedNodes.Where(Function(o) Not o.NodeKind = Fundamentals.Enums.NodeKind.Shortcut).Count() > 0 AndAlso SelectionsTree.Nodes.Count <> 0 AndAlso CreateShortcutsWhenMultipleImport
        Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
        If nodeModel IsNot Nothing AndAlso nodeModel.IsDailyMailNode Then
            createShortCut = False
        End If
        UpdateSelectedNodeIsShortcutState(newNode, createShortCut)
        newNode.Cells(1).Text = node.Text
        newNode.Cells(1).Images.Image = node.Image
        ' A trailing backslash is trimmed, so a path such as a\b\ shows as a\b.
        Dim newNodePath As String = GetPathToNode(node)
        If newNodePath.EndsWith("\") Then
            newNodePath = newNodePath.TrimEnd("\"c)
        End If
        Dim newPathCell As New DevComponents.AdvTree.Cell(newNodePath)
        newPathCell.Tooltip = newNodePath
        newNode.Cells.Add(newPathCell)
        newNode.Editable = False
        SelectionsTree.Nodes.Add(newNode)

        UpdateShortcutColumnVisiblity()
        ShowHideWarningMessage()
    End Sub

    ''' <summary>
    ''' Removes only the first row bound to the node's model. When one row remains it is set back to
    ''' a real location, so a lone remaining row is never a shortcut.
    ''' </summary>
    Private Sub RemoveNodeFromSelectionsTree(ByVal node As DevComponents.AdvTree.Node)
        For i As Integer = SelectionsTree.Nodes.Count - 1 To 0 Step -1
            Dim nodeModel As DevComponents.AdvTree.Node = SelectionsTree.Nodes(i)
            If nodeModel.Tag IsNot Nothing AndAlso nodeModel.Tag.Equals(node.Tag) Then
                SelectionsTree.Nodes.Remove(nodeModel)
                Exit For
            End If
        Next
        If SelectionsTree.Nodes.Count = 1 Then
            UpdateSelectedNodeIsShortcutState(SelectionsTree.Nodes(0), False)
        End If

        UpdateShortcutColumnVisiblity()
        ShowHideWarningMessage()
    End Sub

    ''' <summary>
    ''' Daily mail nodes and general-archive files show their tree text; all others use the path
    ''' cache, and any exception there yields an empty path so the row is still added.
    ''' </summary>
    Private Function GetPathToNode(ByVal node As DevComponents.AdvTree.Node) As String
        Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
        If nodeModel Is Nothing Then
            Return String.Empty
        Else
            If nodeModel.IsDailyMailNode Then
                Return node.Text
            ElseIf TypeOf nodeModel Is Fundamentals.Model.Nodes.File AndAlso CType(nodeModel, Fundamentals.Model.Nodes.File).IsGeneralArchive Then
                Return node.Text
            Else
                Dim result As String
                Try
                    result = Functions.GetPathCache.GetStringPathToNode(MyApplication.Provider, nodeModel.Id, nodeModel.NodeType, False)
                Catch
                    result = String.Empty
                End Try
                Return result
            End If
        End If
    End Function

    ''' <summary>
    ''' A left click toggles the shortcut only inside the icon area, from one pixel left of the
    ''' row's X to 17 pixels right of it. Example: a row at X = 10 toggles for clicks at 9 to 27.
    ''' Daily mail counts as already a shortcut, so a click always sets it to a real location.
    ''' </summary>
    Private Sub SelectionsTree_NodeMouseDown(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles SelectionsTree.NodeMouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.X >= e.Node.Bounds.X - 1 Then
                If e.X < (e.Node.Bounds.X + 18) Then
                    Dim isSHortcutState As Boolean = False
                    Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(e.Node.Tag, Fundamentals.Model.Nodes.NodeBase)
                    If nodeModel IsNot Nothing Then
                        If nodeModel.IsDailyMailNode Then
                            isSHortcutState = True
                        Else
                            isSHortcutState = nodeModel.NodeKind = Fundamentals.Enums.NodeKind.Shortcut
                        End If
                    End If
                    UpdateShortcutColumnVisiblity()
                    UpdateSelectedNodeIsShortcutState(e.Node, Not isSHortcutState)
                    RaiseEvent SelectionChanged()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the icon (square or shortcut) and the model's NodeKind (None or Shortcut) together. The
    ''' model is shared with the tree node and CheckedNodes, so this is where the choice reaches the
    ''' checked set; any earlier NodeKind other than Shortcut becomes None.
    ''' </summary>
    Private Sub UpdateSelectedNodeIsShortcutState(ByRef node As DevComponents.AdvTree.Node, ByVal newIsShortcutState As Boolean)
        Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
        If Not newIsShortcutState Then
            node.Cells(0).Images.Image = My.Resources.Square_16x16
            If nodeModel IsNot Nothing Then
                nodeModel.NodeKind = Fundamentals.Enums.NodeKind.None
            End If
        Else
            node.Cells(0).Images.Image = My.Resources.ShortCut_16x16
            If nodeModel IsNot Nothing Then
                nodeModel.NodeKind = Fundamentals.Enums.NodeKind.Shortcut
            End If
        End If
        ShowHideWarningMessage()
    End Sub

    ''' <summary>
    ''' Looks only at the first row: with one row it shows the square icon without changing
    ''' NodeKind, and with several rows it reapplies that row's own state so icon and NodeKind
    ''' agree.
    ''' </summary>
    Private Sub UpdateShortcutColumnVisiblity()
        If SelectionsTree.Nodes.Count <> 0 Then
            Dim node As DevComponents.AdvTree.Node = SelectionsTree.Nodes(0)
            If SelectionsTree.Nodes.Count = 1 Then
                node.Cells(0).Images.Image = My.Resources.Square_16x16
            Else
                Dim isShortcutState As Boolean = False
                Dim nodeModel As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
                If nodeModel IsNot Nothing Then
                    isShortcutState = nodeModel.NodeKind = Fundamentals.Enums.NodeKind.Shortcut
                End If
                UpdateSelectedNodeIsShortcutState(node, isShortcutState)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the warning when at least one location is checked and every one is a shortcut.
    ''' Example: two entries both Shortcut show it; one Shortcut and one None hide it; an empty list
    ''' hides it.
    ''' </summary>
    Private Sub ShowHideWarningMessage()
        If CheckedNodes.Count > 0 AndAlso CheckedNodes.Where(Function(o) o.NodeKind <> Fundamentals.Enums.NodeKind.Shortcut).Count() = 0 Then
            WarningLabel.Visible = True
        Else
            WarningLabel.Visible = False
        End If
    End Sub

#End Region

#Region "HotKeys"

    ''' <summary>
    ''' Binds the file, folder, email folder and properties buttons to their hot-key actions and
    ''' rewrites their tooltips; PropertiesButtonItem also gets SetShortCut after the rewrite call.
    ''' </summary>
    Private Sub SetHotKeys() Implements Client.UserInterface.Forms.IHotKeysDefinable.SetHotKeys

        Client.UserInterface.Forms.HotKeysManager.SetShortCutAndRewriteToolTip(FileCreateToolStripButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CreateFile)
        Client.UserInterface.Forms.HotKeysManager.SetShortCutAndRewriteToolTip(FileFolderCreateToolStripButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CreateFolder)
        Client.UserInterface.Forms.HotKeysManager.SetShortCutAndRewriteToolTip(EmailFolderCreateToolStripButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CreateEmailFolder)
        Client.UserInterface.Forms.HotKeysManager.SetShortCutAndRewriteToolTip(PropertiesButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.ShowProperties)
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(PropertiesButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.ShowProperties)

    End Sub

#End Region


    ''' <summary>
    ''' Passes the mail on to EmailInfoControl; the tree and the checked set are not touched.
    ''' </summary>
    Public Sub AddEmail(ByVal mail As ImportOutlookMessages.Mail)
        EmailInfoControl.AddEmail(mail)
    End Sub


    ''' <summary>
    ''' Shadows the Visual Basic MsgBox inside this class, so every MsgBox call here goes through
    ''' MyApplication.MsgBox with this control's parent form as owner.
    ''' </summary>
    Protected Function MsgBox(ByVal prompt As Object, Optional ByVal buttons As Microsoft.VisualBasic.MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As Object = Nothing) As Microsoft.VisualBasic.MsgBoxResult
        Return MyApplication.MsgBox(prompt, buttons, title, Client.ControlsHelper.GetParentForm(Me), "")
    End Function

End Class
