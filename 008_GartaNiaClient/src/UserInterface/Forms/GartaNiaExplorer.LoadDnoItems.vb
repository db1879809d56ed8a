' Each routine takes an object that a shortcut points to, loads it from the database through
' My.MyApplication.Provider and checks that the user may view it. It then selects that object in
' the explorer's OU tree, template explorer or agenda view. The tree routines share one pattern: a
' LoadFromDbAndCheck* helper shows its own error and returns Nothing on failure. GetTreePath then
' builds the node chain and LocateNode selects along it, after which the selection is compared
' with the expected id and type. If they differ, the object is attached under the root node for
' parentless objects and the OUTreeExplorer grid is refreshed. Form state such as OUTree,
' OUTreeExplorer, the focus flags, CalledFromLoggingForm, DoNotCreateNewTemplateExploreForm and
' ActionType ties these calls together.
Imports CommonClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region "methods"
    ''' <summary>
    ''' Returns False when the folder is missing or not viewable, or when there is no tree. Once
    ''' past those checks it returns True, whether the folder was found in the tree or had to be
    ''' added under the parentless root.
    ''' </summary>
    Private Function LoadOUFolderDNO(ByVal OUFolderId As Integer, ByVal shortcutFileName As String) As Boolean
        ' On Nothing the helper has already shown the error, so the caller only returns False.
        Dim ouFolder As GartaNia.Fundamentals.Model.OUFolder = LoadFromDbAndCheckOuFolderFromDno(OUFolderId, shortcutFileName)
        If ouFolder Is Nothing Then
            Return False
        End If

        If Me.OUTree Is Nothing Then
            Return False
        End If

        'get path
        Dim path As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of NodeBase) = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of NodeBase)

        ' The path is whatever GetTreePath returns and may be Nothing or empty; both cases count
        ' as not loaded and lead to the fallback below.
        path = NodeBase.GetTreePath(My.MyApplication.Provider, ouFolder.OUFolderId, NodeType.OUFolder, NodeType.OUFolder)

        'check if ou folder is loaded
        Dim OUFolderIsLoaded As Boolean = False

        ' The folder counts as present only if the path holds a node matching both its id and the
        ' OUFolder type. A node with the same id but another type does not count.
        If Not path Is Nothing AndAlso path.Count > 0 Then
            OUFolderIsLoaded = (path.Where(Function(node) node.Id = ouFolder.OUFolderId AndAlso node.NodeType = NodeType.OUFolder)).Count > 0
        End If

        If OUFolderIsLoaded Then
            ' LocateNode does not guarantee that the folder itself ends up selected, so the
            ' selection is checked again below.
            Me.OUTree.LocateNode(path, NodeType.OUFolder, ouFolder.OUFolderId)
            ' Tree focus is requested even if the check below then fails and the fallback runs.
            Me.FocusOuTree = True
            'check if ou folder was located correctly
            If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                ' If LocateNode stopped at an ancestor, the id or type differs, this becomes False
                ' and the folder is added under the parentless root instead.
                OUFolderIsLoaded = (Me.OUTree.SelectedNodeBase.Id = ouFolder.OUFolderId AndAlso Me.OUTree.SelectedNodeBase.NodeType = NodeType.OUFolder)
            Else
                OUFolderIsLoaded = False
            End If
        End If

        If Not OUFolderIsLoaded Then
            'ou folder was not loaded properly. try add ou folder node to no group root node and locate it.
            Dim ouFolderNode As GartaNia.Fundamentals.Model.Nodes.OUFolder = GartaNia.Fundamentals.Model.Nodes.OUFolder.Create(ouFolder)
            ' The node built from the loaded folder becomes the tree selection, and the same node
            ' object is handed to the explorer grid.
            Me.OUTree.SelectedNode = Me.OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(ouFolderNode)
            If Not Me.OUTreeExplorer Is Nothing Then
                Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(ouFolderNode)
                Me.OUTreeExplorer.RefreshGrid(False, False, FavouritesListFilter.All, False)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Two failure cases, each showing an error with its own conflict title and returning Nothing:
    ''' a missing folder (message names the shortcut file) or missing view permission (message names
    ''' the folder id).
    ''' </summary>
    Private Function LoadFromDbAndCheckOuFolderFromDno(ByVal ouFolderId As Integer, ByVal shortcutFileName As String) As GartaNia.Fundamentals.Model.OUFolder
        Dim ouFolder As GartaNia.Fundamentals.Model.OUFolder = GartaNia.Fundamentals.Model.OUFolder.LoadById(My.MyApplication.Provider, ouFolderId, False)
        If ouFolder Is Nothing Then
            Dim Msg As String = Client.Label.GetLabel("@GartaNiaExplorer_ArchiveCabinetDeleted", New String() {shortcutFileName})
            ShowErrorMessage(Msg, Client.Label.GetLabel("@General_ConflictWithArchiveCabinet"))
            Return Nothing
        End If

        'check permission
        If Not CanViewOUFolder(ouFolder.OUFolderId) Then
            Dim Msg As String = Client.Label.GetLabel("@OUFolder_NoAccessPermissions", New String() {ouFolder.OUFolderId.ToString})
            ShowErrorMessage(Msg, Client.Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
            Return Nothing
        End If
        Return ouFolder
    End Function


    ''' <summary>
    ''' Unlike LoadOUFolderDNO, the tree check runs before the database load, so a missing tree
    ''' returns False without any error message. Every path after a successful load returns True.
    ''' </summary>
    Private Function LocateShortcut(ByVal shortcutId As Integer, ByVal document As GartaNia.Fundamentals.Model.Document, ByVal shortcutFileName As String) As Boolean
        If Me.OUTree Is Nothing Then
            Return False
        End If
        'load from DB  and check
        Dim shortcut As GartaNia.Fundamentals.Model.Shortcut.Shortcut = LoadFromDbAndCheckDocumentShortcut(shortcutId, document, shortcutFileName)
        If shortcut Is Nothing Then
            Return False
        End If
        'get path
        Dim path As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase) = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
        ' The path leads to the shortcut's attachment node (NodeId/NodeType) rather than to the
        ' shortcut itself.
        path = NodeBase.GetTreePath(My.MyApplication.Provider, shortcut.NodeId, shortcut.NodeType, NodeType.Shortcut)

        'check if shortcut-node in Tree is loaded
        Dim shortcutAttachmentNodeIsLoaded As Boolean = False
        If Not path Is Nothing AndAlso path.Count > 0 Then
            ' The attachment counts as present only when both id and type match a path node.
            shortcutAttachmentNodeIsLoaded = (path.Where(Function(node) node.Id = shortcut.NodeId AndAlso node.NodeType = shortcut.NodeType)).Count > 0
        End If
        If shortcutAttachmentNodeIsLoaded Then
            'shortcut attachment(file/filefolder/project) is loaded. locate
            Me.OUTree.LocateNode(path, shortcut.NodeType, shortcut.NodeId)

            'check if node was located correctly
            If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                ' For Document or Shortcut attachments, the check targets the document's parent
                ' instead. The document's node is found in the path, and the selection must equal
                ' its Parent id and ParentNodeType. For example, a document whose path node has
                ' Parent 7 passes only if node 7 of that parent type is selected.
                If shortcut.NodeType = NodeType.Document OrElse shortcut.NodeType = NodeType.Shortcut Then
                    Dim fileNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = Nothing
                    If Not path Is Nothing AndAlso path.Count > 0 Then
                        fileNode = (path.Where(Function(node) node.Id = document.Id AndAlso node.NodeType = NodeType.Document)).FirstOrDefault
                    End If
                    If Not fileNode Is Nothing Then
                        shortcutAttachmentNodeIsLoaded = (Me.OUTree.SelectedNodeBase.Id = fileNode.Parent AndAlso Me.OUTree.SelectedNodeBase.NodeType = fileNode.ParentNodeType)
                    Else
                        ' The path has no node for the document, so its parent cannot be checked.
                        shortcutAttachmentNodeIsLoaded = False
                    End If
                Else
                    ' Any other attachment type must itself be the selected node.
                    shortcutAttachmentNodeIsLoaded = (Me.OUTree.SelectedNodeBase.Id = shortcut.NodeId AndAlso Me.OUTree.SelectedNodeBase.NodeType = shortcut.NodeType)
                End If

            Else
                shortcutAttachmentNodeIsLoaded = False
            End If
        End If
        If Not shortcutAttachmentNodeIsLoaded Then
            'shortcut node could not be located.
            'add a node to no group root node and locate it.
            Me.OUTree.SelectedNode = Me.OUTree.CheckCreateDnoObjectWithoutParentRootNode()
            If Not Me.OUTreeExplorer Is Nothing Then
                ' The OUItem is built from the document together with the shortcut id, so the grid
                ' row represents this shortcut.
                Dim shortcutItem As GartaNia.Client.UserInterface.OU.OUItem = GartaNia.Client.UserInterface.OU.OUItem.ConvertDocumentToOUItem(document, shortcutId)
                Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(shortcutItem)

                Me.OUTreeExplorer.RefreshGrid(False, False, FavouritesListFilter.All, False)
                ' The row is then selected in the grid by shortcut id, and focus goes to the
                ' explorer rather than to the tree.
                Me.LocateGridItem(shortcutId, NodeType.Shortcut, path, False, -1)
                Me.FocusOUTreeExplorer = True
            End If
        Else
            'shortcut attachment is loaded correctly. locate attachment in main window (OuTreeExplorer)
            If shortcut.NodeType = NodeType.Document OrElse shortcut.NodeType = NodeType.Shortcut Then
                If Not Me.OUTreeExplorer Is Nothing Then
                    ' This branch is reached only when the earlier lookup found the document's
                    ' node in the path, so attachment is that same node.
                    Dim attachment = (path.Where(Function(node) node.Id = document.Id AndAlso node.NodeType = NodeType.Document)).FirstOrDefault
                    LocateAttachment(shortcutId, NodeType.Shortcut, attachment)
                End If
            Else
                ' For non-document attachments, the shortcut row is selected in the grid and focus
                ' stays on the tree.
                LocateGridItem(shortcutId, NodeType.Shortcut, path, False, -1)
                Me.FocusOuTree = True
            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Only existence is checked here, not permission. A missing shortcut shows an error naming the
    ''' file and returns Nothing.
    ''' </summary>
    Private Function LoadFromDbAndCheckDocumentShortcut(ByVal shortcutId As Integer, ByVal document As GartaNia.Fundamentals.Model.Document, ByVal shortcutFileName As String) As GartaNia.Fundamentals.Model.Shortcut.Shortcut
        Dim shortcut As GartaNia.Fundamentals.Model.Shortcut.Shortcut = GartaNia.Fundamentals.Model.Shortcut.Shortcut.LoadById(My.MyApplication.Provider, shortcutId)
        If shortcut Is Nothing Then
            Dim Msg As String = Client.Label.GetLabel("@General_ShrtcutNotFound", New String() {shortcutFileName})
            ShowErrorMessage(Msg, Client.Label.GetLabel("@General_DocumentShortcutConflict"))
            Return Nothing
        End If
        Return shortcut
    End Function


    ''' <summary>
    ''' Follows the same load, locate, verify and fall back sequence as LoadOUFolderDNO, applied to
    ''' an organizational unit.
    ''' </summary>
    Private Function LoadOUDNO(ByVal OUId As Integer, ByVal shortcutFileName As String) As Boolean
        Dim ou As OrganizationalUnit = LoadFromDbAndCheckOuFromDno(OUId, shortcutFileName)
        If ou Is Nothing Then
            Return False
        End If

        If Me.OUTree Is Nothing Then
            Return False
        End If
        Dim path As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase) = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
        ' The path is built from the OUId parameter, and the selection check below also compares
        ' against OUId.
        path = NodeBase.GetTreePath(My.MyApplication.Provider, OUId, NodeType.OrganizationalUnit, NodeType.OrganizationalUnit)

        Dim ouIsLoaded As Boolean = False
        ' An empty or Nothing path leaves ouIsLoaded False, so the unit is added under the
        ' parentless root.
        If Not path Is Nothing AndAlso path.Count > 0 Then
            ouIsLoaded = (path.Where(Function(node) node.Id = ou.OrganizationalUnitId AndAlso node.NodeType = NodeType.OrganizationalUnit)).Count > 0
        End If

        If ouIsLoaded Then
            Me.OUTree.LocateNode(path, NodeType.OrganizationalUnit, ou.OrganizationalUnitId)
            ' As with folders, focus is requested before the selection is verified.
            Me.FocusOuTree = True

            If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                ouIsLoaded = (Me.OUTree.SelectedNodeBase.Id = OUId AndAlso Me.OUTree.SelectedNodeBase.NodeType = NodeType.OrganizationalUnit)
            Else
                ouIsLoaded = False
            End If
        End If

        If Not ouIsLoaded Then
            'ou could not be located. add ou node to no group root node and locate it.
            Dim ouNode As GartaNia.Fundamentals.Model.Nodes.OU = GartaNia.Fundamentals.Model.Nodes.OU.Create(ou)
            ' The new OU node becomes the tree selection and is also added to the explorer grid.
            Me.OUTree.SelectedNode = Me.OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(ouNode)
            If Not Me.OUTreeExplorer Is Nothing Then
                Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(ouNode)
                Me.OUTreeExplorer.RefreshGrid(False, False, FavouritesListFilter.All, False)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' The missing-unit message gets the file name through String.Format, while its title label
    ''' receives it through GetLabel's argument array.
    ''' </summary>
    Private Function LoadFromDbAndCheckOuFromDno(ByVal ouId As Integer, ByVal shortcutFileName As String) As OrganizationalUnit
        Dim orgUnit As OrganizationalUnit = OrganizationalUnit.LoadById(My.MyApplication.Provider, ouId, False)
        If orgUnit Is Nothing Then
            Dim Msg As String = String.Format(Client.Label.GetLabel("@General_DepartmentShortcutNoLongerValid"), shortcutFileName)
            ShowErrorMessage(Msg, Client.Label.GetLabel("@General_ConflictWithDepartment", New String() {shortcutFileName}))
            Return Nothing
        End If
        ' The permission check uses the requested id; the message names that id.
        If Not CanViewOU(ouId) Then
            Dim Msg As String = Client.Label.GetLabel("@General_NoPersmissionToOU", New String() {ouId.ToString()})
            ShowErrorMessage(Msg, Client.Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
            Return Nothing
        End If
        Return orgUnit
    End Function


    ''' <summary>
    ''' Returns False only when the parent cannot be located in the tree. Every other early exit
    ''' returns True, in the permission cases after a message: a tag that is not a NodeBase, a node
    ''' that is neither file folder nor file, no create permission, or a template that cannot be
    ''' viewed.
    ''' </summary>
    Private Function LoadCreateDocumentFromTemplateDNO(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType, ByVal templateId As Integer) As Boolean
        Dim result As Boolean = True
        ' The org tab is activated before any lookup, and the same node id and type are passed as
        ' both target and last argument of GetTreePath.
        Me.ActivateOrgTab()
        Dim parent As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase) = New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
        parent = NodeBase.GetTreePath(My.MyApplication.Provider, parentId, parentType, parentType)

        Dim nodeLoaded As Boolean = False
        If Not parent Is Nothing AndAlso parent.Count > 0 Then
            ' Present only if a path node matches both parentId and parentType.
            nodeLoaded = (parent.Where(Function(node) node.Id = parentId AndAlso node.NodeType = parentType)).Count > 0
        End If

        If nodeLoaded Then
            Me.OUTree.LocateNode(parent, parentType, parentId)

            ' Here the check reads the selected node's Tag directly rather than SelectedNodeBase.
            If Not Me.OUTree.SelectedNode Is Nothing AndAlso Not Me.OUTree.SelectedNode.Tag Is Nothing Then
                nodeLoaded = (TryCast(Me.OUTree.SelectedNode.Tag, NodeBase).Id = parentId AndAlso TryCast(Me.OUTree.SelectedNode.Tag, NodeBase).NodeType = parentType)
            Else
                nodeLoaded = False
            End If
        End If
        ' When the parent is not found, the user is told and the tree is resynchronised. The
        ' handler is rerun for the current selection, or the first root node is selected when
        ' nothing is selected.
        If Not nodeLoaded Then
            'parent object could not be located. inform the user and reselect a node.
            Dim parentLabelDeleted As String = Client.Label.GetLabel("@General_ParentObjectDeleted")
            MyBase.MsgBox(parentLabelDeleted, MsgBoxStyle.Exclamation, Client.Label.GetLabel("@General_GartaNia"), Nothing)
            If Not Me.OUTree.SelectedNode Is Nothing Then
                ' The event args carry eTreeAction.Code, marking the selection as made by code
                ' rather than by the user.
                OU_AfterNodeSelect(OUTree, New DevComponents.AdvTree.AdvTreeNodeEventArgs(DevComponents.AdvTree.eTreeAction.Code, Me.OUTree.SelectedNode))
            ElseIf Not Me.OUTree.Nodes Is Nothing AndAlso Me.OUTree.Nodes.Count > 0 Then
                Me.OUTree.SelectedNode = Me.OUTree.Nodes(0)
            End If
            Return False
        End If

        If Not Me.OUTree.SelectedNode Is Nothing Then
            ' A tag that is not a NodeBase ends the routine with True and no message.
            Dim selectedNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(Me.OUTree.SelectedNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If selectedNode Is Nothing Then
                Return True
            End If
            'get create permission
            Dim newDocumentPermission As Boolean = False
            Dim template As Fundamentals.Model.Document = Nothing
            ' Creation needs three things: the node and its parent file unlocked, new-document
            ' permission for publish or draft, and Document_Create. Folders use
            ' FileFolderPermission and files use FilePermission.
            If TypeOf selectedNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
                Dim selectedFileFolder As GartaNia.Fundamentals.Model.Nodes.FileFolder = DirectCast(selectedNode, GartaNia.Fundamentals.Model.Nodes.FileFolder)
                newDocumentPermission = (Not selectedNode.LockedOrParentFileLocked() AndAlso ActionModel.DocumentAction.HasNewDocumentPermissionForPublishOrDraft(Client.CommonFunctions.FileFolderPermission(selectedFileFolder.Id)) AndAlso Client.CommonFunctions.FileFolderPermission(selectedFileFolder.Id).HasPermission([Function].Document_Create))
            ElseIf TypeOf selectedNode Is Fundamentals.Model.Nodes.File Then
                Dim selectedFile As Fundamentals.Model.Nodes.File = DirectCast(selectedNode, Fundamentals.Model.Nodes.File)
                newDocumentPermission = (Not selectedNode.LockedOrParentFileLocked() AndAlso ActionModel.DocumentAction.HasNewDocumentPermissionForPublishOrDraft(Client.CommonFunctions.FilePermission(selectedFile.Id)) AndAlso Client.CommonFunctions.FilePermission(selectedFile.Id).HasPermission([Function].Document_Create))
            Else
                Return True
            End If

            ' The form is brought forward before any permission message or creation dialog
            ' appears.
            Me.Activate()
            'no permission
            If Not newDocumentPermission Then
                MyBase.MsgBox(Client.Label.GetLabel("@DNWE_NoPermissionsToCreateDocuments"), MsgBoxStyle.Exclamation, "GartaNia", Nothing)
                Return True
            End If

            ' The template is loaded with every optional flag False; CanViewTemplate then decides
            ' whether it may be used.
            template = Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, templateId, False, False, False, False, False, False, False)
            If Not CanViewTemplate(template) Then
                'we dont have permission to view template.
                MyBase.MsgBox(Client.Label.GetLabel("@General_NoPermissionsToCreateDocFromTemplate"), MsgBoxStyle.Exclamation, "GartaNia", Nothing)

                Return True
            End If

            ' The action carries the parent as Id/Type, the template id as ActionId and the tree
            ' as opener. It is wrapped in an Action and executed.
            Dim documentAction As New ActionModel.DocumentAction(Nothing)
            documentAction.Job = Job.CreateDocumentFromTemplate
            documentAction.Tree = Me.OUTree
            documentAction.Explorer = Me.OUTreeExplorer
            documentAction.OpenerType = ActionModel.Action.OpenerType.Tree
            documentAction.Id = parentId
            documentAction.Type = parentType
            documentAction.ActionId = templateId
            Dim action As New ActionModel.Action(documentAction)
            action.Execute()
        End If
        ' result is never changed from True, so success here only means the request was handed to
        ' the action.
        Return result
    End Function


    ''' <summary>
    ''' Access is denied when the global Template_View permission is missing. It is also denied when
    ''' the caller did not request an empty folder and CanViewTemplate fails. With
    ''' showEmptyFolderIfNotPermissionsToViewTemplates True, Template_View alone is enough to
    ''' continue.
    ''' </summary>
    Public Sub LocateTemplate(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal progress As GartaNia.Client.App.RunningProcess, ByVal showEmptyFolderIfNotPermissionsToViewTemplates As Boolean, ByVal parentForm As Form)
        If Not Client.CommonFunctions.GeneralPermission.HasPermission([Function].Template_View) OrElse (Not showEmptyFolderIfNotPermissionsToViewTemplates AndAlso Not CanViewTemplate(document)) Then
            Dim Msg As String
            ' The message names the template by number when it has one, otherwise by title.
            If Not String.IsNullOrEmpty(document.Number) Then
                Msg = Client.Label.GetLabel("@Template_NoPermissionToAccessTemplate", New String() {document.Number})
            Else
                Msg = Client.Label.GetLabel("@Template_NoPermissionsToAccessTemplateWithTitle", New String() {document.Title})
            End If
            ' Any running progress is ended, and pending UI messages are pumped, before the
            ' message box appears.
            If Not progress Is Nothing Then
                progress.EndIfProgressRunning()
            End If
            Application.DoEvents()

            ' With a parent form the message is owned by it as information; otherwise
            ' ShowErrorMessage uses the permissions-conflict title.
            If Not parentForm Is Nothing Then
                Common.MyApplication.MsgBox(Msg, MsgBoxStyle.Information, Nothing, parentForm, "")
            Else
                ShowErrorMessage(Msg, Client.Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"), MessageBoxIcon.Information, progress)
            End If

            ' Even on denial the explorer is made visible before returning.
            Me.Visible = True
            Exit Sub
        End If

        ' CalledFromLoggingForm acts once: it is reset here, so only the first call after login
        ' skips SendToBack.
        If CalledFromLoggingForm Then
            'this is the first time we load gartania its not sendToBack...
            CalledFromLoggingForm = False
        Else
            Me.SendToBack()
        End If

        Dim templateExploreForm As TemplateExplorerForm
        ' The existing template explorer is reused without calling OpenForm only when the caller
        ' asked and one exists.
        If DoNotCreateNewTemplateExploreForm AndAlso Not My.Application.TemplateExplorer Is Nothing Then
            templateExploreForm = My.Application.TemplateExplorer
        Else
            ' Otherwise the shared explorer is reused when shortcuts open in the same client and
            ' no new client was started for the shortcut. Failing that, templateExploreForm is
            ' still Nothing and a new form is created, flagged CalledFromShortcut and shown.
            If My.Application.OpenDnoInSameClient() AndAlso Not My.Application.NewGartaNiaForShortcutOpened Then
                'here we open gartania with mutual client for shortcut. see MyApplication.OpenGartaNiaClient
                templateExploreForm = My.Application.TemplateExplorer
            End If
            If templateExploreForm Is Nothing Then
                templateExploreForm = New TemplateExplorerForm()
                templateExploreForm.CalledFromShortcut = True
                templateExploreForm.Show()

            End If
            ' OpenForm runs for both the reused and the newly created form in this branch.
            OpenForm(templateExploreForm)
        End If

        templateExploreForm.BringToFront()
        ' The template is selected through ExplorerManager's TemplateExplorer rather than through
        ' templateExploreForm directly.
        Client.Common.MyApplication.ExplorerManager.TemplateExplorer.SetSelectedItem(document.Id, NodeType.Document)

        ' ActionType "properties" opens the edit form and "view" opens the viewer; any other value
        ' only selects the template.
        If Me.ActionType = "properties" Then
            Client.CommonDocumentAction.Document_Edit(document, templateExploreForm, My.Application.OfficeDocumentSleep, False, False, Nothing, True, False, ActionModel.Action.ActionType.None, Designer.NewModelFormDesignBase.OpenFormMode.Edit, False, False, Nothing, False)

        ElseIf Me.ActionType = "view" Then
            ' The viewer runs only when a latest version exists whose minor plus major numbers
            ' exceed zero. Version 0.0 shows the no-version message; 0.1 or 1.0 opens the viewer.
            If Not document.LatestVersion Is Nothing AndAlso document.LatestVersion.MinorVersion + document.LatestVersion.MajorVersion > 0 Then
                ActionModel.DocumentAction.ExecuteDocumentViewProcess(document.Id, My.Application.OfficeDocumentSleep, False)
                ' After viewing, DoNotActivateExplorer is set and both windows are pushed back.
                DoNotActivateExplorer = True
                templateExploreForm.SendToBack()
                Me.SendToBack()
            Else
                'document has no versions
                MyBase.MsgBox(Client.Label.GetLabel("@General_DocumentWIthNoActiveVersionAvailable"), MsgBoxStyle.OkOnly, Nothing, Nothing)
            End If
        End If

        ' Both activation flags are set on every path that passes the permission check.
        Me.ActivateTemplateExplorer = True
        My.Application.ActivateTemplateExplorer = True
    End Sub

    ''' <summary>
    ''' Stores the caller's flags as form state, and sets DoNotActivateExplorer, before delegating.
    ''' The main overload reads CalledFromLoggingForm and DoNotCreateNewTemplateExploreForm, so they
    ''' must be set first.
    ''' </summary>
    Public Sub LocateTemplate(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal calledFromLoggingForm As Boolean, ByVal doNotCreateNewTemplateExploreForm As Boolean, ByVal progress As GartaNia.Client.App.RunningProcess, ByVal showEmptyFolderIfNotPermissionsToViewTemplates As Boolean, ByVal parentForm As Form)
        Me.DoNotActivateExplorer = True
        Me.CalledFromLoggingForm = calledFromLoggingForm
        Me.DoNotCreateNewTemplateExploreForm = doNotCreateNewTemplateExploreForm
        LocateTemplate(document, progress, showEmptyFolderIfNotPermissionsToViewTemplates, parentForm)
    End Sub

    ''' <summary>
    ''' Returns True only when a committee switch happened; an invalid item, an exception or staying
    ''' on the same committee gives False.
    ''' </summary>
    Public Function LocateAgendaItem(ByVal document As GartaNia.Fundamentals.Model.Document) As Boolean
        If Not CheckAgendaItemForLocation(document) Then
            Return False
        End If
        Dim isLocated As Boolean = False

        ' The start menu is collapsed so it does not cover the agenda view.
        If Me.StartButton.Expanded = True Then
            Me.StartButton.Expanded = False
        End If

        ' A missing or hidden agenda explorer is opened by simulating a mouse click on its button,
        ' after making the button visible if needed.
        If Me.AgendaExplorer Is Nothing OrElse Not Me.AgendaExplorer.Visible Then
            'if Agenda Is not Visible we need to open it...
            If Not AgendaButtonItem.Visible Then

                AgendaButtonItem.Visible = True
            End If
            AgendaButtonItem.RaiseClick(DevComponents.DotNetBar.eEventSource.Mouse)
        End If

        Dim committeeFound As Boolean = False

        ' RespondToSelect stays False during the programmatic selection. Finally sets it back to
        ' True even after an exception, whatever its value was before.
        Common.MyApplication.ExplorerManager.RespondToSelect = False
        Try
            If Not Me.AgendaTree Is Nothing Then
                committeeFound = Me.AgendaTree.LocateCommitee(document.AgendaItem.CommitteeId, document.AgendaItem.FolderType)
                'committeeFound is True only if needed to locate another commitee, if we are on the same commitee committeeFound id False
                If Not Me.AgendaTree.SelectedNode Is Nothing Then
                    ' The after-select handler is called directly for whatever node ends up
                    ' selected, whether or not the committee changed.
                    Me.AgendaTree_AfterNodeSelect(Me.AgendaTree.SelectedNode)
                End If
            End If

            If committeeFound Then

                ' For meeting folders, the meeting is opened in the built-in editor before the
                ' item is selected.
                If document.AgendaItem.FolderType = AgendaCommitteeChild.Meeting Then
                    If Not Me.AgendaExplorer Is Nothing Then
                        Me.AgendaExplorer.EditMeetingInBuiltInEditor(document.AgendaItem.Meeting(True))
                        Me.AgendaExplorer.SelectAgendaObject(document)
                    End If
                Else
                    If Not Me.AgendaExplorer Is Nothing Then
                        Me.AgendaExplorer.SelectAgendaObject(document)
                    End If
                End If

                ' isLocated is set only here, after the agenda object has been selected.
                isLocated = True
            End If
        Catch ex As Exception
            ' Exceptions are shown in a dialog and not rethrown, so the method still returns,
            ' normally False.
            Dim expTxt As New Client.Forms.ExceptionMessage(ex, Client.Forms.ExceptionMessageDialogImage.Error)
            expTxt.ShowDialog()
        Finally
            Common.MyApplication.ExplorerManager.RespondToSelect = True
        End Try

        Return isLocated
    End Function
#End Region

#Region "Properties"

#End Region

End Class
End Namespace
