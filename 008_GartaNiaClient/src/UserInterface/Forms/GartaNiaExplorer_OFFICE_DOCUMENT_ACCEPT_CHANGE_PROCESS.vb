' Opens objects named on a DNO command line inside the explorer form: a document, a file or file
' shortcut, a file folder, or a form folder. Each Load/Locate function first calls a
' LoadFromDbAndCheck… helper, which reads the object through My.MyApplication.Provider, checks
' view permission, and shows its own error dialog before returning Nothing. It then builds a path
' with NodeBase.GetTreePath, calls LocateNode on OUTree and compares the resulting selection with
' the expected id and node type. If the item is not reached that way, it is added under the DNO
' root node without a parent and, where an OUTreeExplorer exists, to its grid. The form's
' ActionType ("properties", "view" or "slideshow") then picks the follow-up step, and FocusOuTree,
' RespondToSelect and ActivateSharedPropertyForm carry state back to the rest of the form.
Imports GartaNia.Client.OFFICE_DOCUMENT_ACCEPT_CHANGE_PROCESS
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.OFFICE_DOCUMENT_PROCESSES
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Globalization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Shortcut
Imports GartaNia.Client.UserInterface.Designer
Imports GartaNia.Client.US

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase


#Region " GartaNiaExplorer - Process NEW DNO/SDNO/KDNO - OU/Meta/DailyMails/Agenda structures "

#Region " KDno1 - Locate DailyMail - go to DailyMail view "


    ''' <summary>
    ''' Returns False without locating anything when OUTree is missing, when the daily mail node
    ''' cannot be selected, or when DailyMailExplorer is Nothing. The explorer check runs after the
    ''' selection attempt, so a False return can follow a selection change that has already happened
    ''' in OUTree.
    ''' </summary>
    Private Function LocateDocumentInDailyMailExplorer(ByVal document As GartaNia.Fundamentals.Model.Document) As Boolean
        If Me.OUTree Is Nothing Then Return False

        Dim dailyMailNodeSelected As Boolean
        dailyMailNodeSelected = Me.OUTree.SelectDailyMailNode()

        If Not dailyMailNodeSelected Then Return False

        If Me.DailyMailExplorer Is Nothing Then Return False

        ' Activates the organization tab only when its button is not already checked, so a tab
        ' that is already active is not activated again.
        If Not Me.OrganizationButtonItem.Checked Then
            ActivateOrgTab()
        End If

        Me.DailyMailExplorer.LocateDocument(document)
        Return True
    End Function

#End Region

#Region " LDnoA - Perform appropriate action: view document from dnoa.. "

    ''' <summary>
    ''' The "properties" and "view" checks are separate Ifs, so any other ActionType falls straight
    ''' through to True. False is returned only when a specific version id no longer loads. A
    ''' missing current version only shows a message and still returns True.
    ''' </summary>
    Private Function PerformDnoActionsAfterLocate(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal shortcutFileName As String) As Boolean
        If Me.ActionType = "properties" Then
            CommonDocumentAction.Document_Edit(document, CommonFunctions.TemplateExplorer,
                My.Application.OfficeDocumentSleep, False, False, Nothing, True, False)
        End If

        If Me.ActionType = "view" Then
            ' DocumentVersionId is text. "0" selects the current version, and any other value is
            ' passed to CInt as a version id.
            If Me.DocumentVersionId = "0" Then ' viewing current version
                ' A version numbered 0.0 counts as having no active version: major 0 plus minor 0
                ' gives 0, so the message is shown. Version 0.1 gives 1, so the viewer is started.
                ' A missing LatestVersion also leads to the message.
                If Not document.LatestVersion Is Nothing AndAlso document.LatestVersion.MinorVersion + document.LatestVersion.MajorVersion > 0 Then
                    ' perform view current version action
                    DocumentAction.ExecuteDocumentViewProcess(
                        document.Id, My.Application.OfficeDocumentSleep, True)
                    ' Moves the explorer behind other windows after the view process has been
                    ' started for the document id.
                    Me.SendToBack()
                Else
                    Me.MsgBox(Label.GetLabel("@General_DocumentWIthNoActiveVersionAvailable"))
                End If
            Else ' viewing some version
                ' The version is reloaded by id because the one named in the shortcut may have
                ' been deleted. A Nothing result leads to the deleted-version message below.
                Dim versionDb As Fundamentals.Model.DocumentVersion = Fundamentals.Model.DocumentVersion.LoadById(Common.MyApplication.Provider, CInt(Me.DocumentVersionId))

                If versionDb Is Nothing Then
                    ShowErrorMessage(Label.GetLabel("@General_DocumentVersionXDeleted", shortcutFileName),
                                     Label.GetLabel("@general_gartania"))
                    Return False
                Else
                    ' Uses the DocumentId stored on the loaded version, not the document argument,
                    ' so the viewer always pairs the version with its own document.
                    DocumentAction.ExecuteDocumentSpecVersionViewProcess(versionDb.DocumentId, versionDb.Id, False)
                End If
            End If
        End If
        Return True

    End Function

#End Region

#Region " KDno - Check if document exists in OU structure .. "

    ''' <summary>
    ''' ReasonForbiddenShow is tested bit by bit with And masks. The ElseIf order sets precedence:
    ''' with NotVisibleInOu and DiscardedDocument both set, only the permissions message appears. If
    ''' none of the listed bits is set, errorMessage stays empty and no dialog is shown.
    ''' </summary>
    Private Sub ShowMessageForNotAllowedDocument(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal reasonForbiddenShow As DocumentAction.ReasonForbiddenShow)
        Dim errorMessage As String = String.Empty
        Dim errorTitle As String = String.Empty

        If (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.NotVisibleInOu) = DocumentAction.ReasonForbiddenShow.NotVisibleInOu Then
            ' For NotVisibleInOu the message names the administrator label instead of the document
            ' number, unlike the other branches.
            errorMessage = Label.GetLabel("@Explorer_NoPermissionToAccessDoc", Label.GetLabel("@MailList_Administrator"))
            errorTitle = Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.NoPermissionsToAccessDocument) = DocumentAction.ReasonForbiddenShow.NoPermissionsToAccessDocument Then
            errorMessage = Label.GetLabel("@Explorer_NoPermissionToAccessDoc", document.Number)
            errorTitle = Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.DocumentNotAllowedFromOu) = DocumentAction.ReasonForbiddenShow.DocumentNotAllowedFromOu Then
            errorMessage = Label.GetLabel("@General_TabDeactivated", Label.GetLabel("@MailList_ImportToMailList"))
            errorTitle = Label.GetLabel("@General_ModuleDeactivated")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.DiscardedDocument) = DocumentAction.ReasonForbiddenShow.DiscardedDocument Then
            errorMessage = Label.GetLabel("@General_CannotAccessDocNumberReasonDiscarded", document.Number)
            errorTitle = Label.GetLabel("@General_GartaNia")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.DailyMailDocument) = DocumentAction.ReasonForbiddenShow.DailyMailDocument Then
            errorMessage = Label.GetLabel("@General_CannotAccessDailyMailDocument", document.Number)
            errorTitle = Label.GetLabel("@General_GartaNia")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.DailyMailDocumentAndNoLicense) = DocumentAction.ReasonForbiddenShow.DailyMailDocumentAndNoLicense Then
            errorMessage = Label.GetLabel("@General_CannotAccessDailyMailDocReasonNoLicense", document.Number)
            errorTitle = Label.GetLabel("@General_ModuleDeactivated")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.AgendaItemDeleted) = DocumentAction.ReasonForbiddenShow.AgendaItemDeleted Then
            errorMessage = Label.GetLabel("@Agenda_ItemMovedOrDeleted", document.Number)
            errorTitle = Label.GetLabel("@General_GartaNia")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.AgendaItemNoPermissions) = DocumentAction.ReasonForbiddenShow.AgendaItemNoPermissions Then
            errorMessage = Label.GetLabel("@Agenda_NoPermissionsAccessItem", document.Number)
            errorTitle = Label.GetLabel("@General_GartaNia")
        ElseIf (reasonForbiddenShow And DocumentAction.ReasonForbiddenShow.AgendaItemNoLicense) = DocumentAction.ReasonForbiddenShow.AgendaItemNoLicense Then
            errorMessage = Label.GetLabel("@Agenda_CannotAccessItemX", document.Number)
            errorTitle = Label.GetLabel("@General_ModuleDeactivated")
        End If

        If Not String.IsNullOrEmpty(errorMessage) Then
            ShowErrorMessage(errorMessage, errorTitle)
        End If
    End Sub

    ''' <summary>
    ''' The document may be Nothing here. In that case, and for any type other than Template, the
    ''' generic "document no longer exists" message is shown with the shortcut name.
    ''' </summary>
    Private Sub ShowMessageForNotFoundOrDeletedDocument(ByVal document As GartaNia.Fundamentals.Model.Document, ByVal shortcutFileName As String)
        Dim errorMessage As String
        Dim errorTitle As String

        If Not document Is Nothing AndAlso document.Type = Fundamentals.Enums.DocumentType.Template Then
            errorMessage = Label.GetLabel("@Template_EitherMovedOrDeleted", shortcutFileName)
            errorTitle = Label.GetLabel("@Template_ConflictWithTemplates")
        Else
            errorMessage = Label.GetLabel("@General_DnoNoLongerExistsDoc", shortcutFileName)
            errorTitle = Label.GetLabel("@General_ConflictWithDoc")
        End If
        ShowErrorMessage(errorMessage, errorTitle)
    End Sub

#End Region

#Region " FDno - Check if FILE exists in OU structure - show file in tree or FILE properties "

    ''' <summary>
    ''' Load File DNO from the command line and show its properties, or locates it in the treeview
    ''' </summary>
    ''' <param name="fileNumber">fileNumber to load</param>
    ''' <param name="shortcutFileName">Shortcut fileNumber specified in dno file</param>
    ''' <param name="recordId">record id specified in DNO file</param>
    ''' <param name="shortcutId">when aplicable: shortcut of file that is targetet to be edite in properties</param>
    ''' <returns>flag if loading dno file was successful</returns>
    Private Function LoadFileDNO(ByVal fileNumber As String, ByVal shortcutFileName As String, _
                                  ByVal recordId As Integer, Optional ByVal shortcutId As Integer = 0) As Boolean
        ' The loader has already shown the reason for a failed load, so this caller only returns
        ' False.
        Dim fileToLoadDb As GartaNia.Fundamentals.Model.File = LoadFromDbAndCheckFileFromDno(fileNumber, shortcutFileName, recordId, shortcutId)

        If fileToLoadDb Is Nothing Then Return False

        'load shortcut from db if dno file has s
        Dim shortcutDb As GartaNia.Fundamentals.Model.Shortcut.Shortcut
        ' shortcutDb gets a value only when shortcutId > 0. Every later use of it is guarded by
        ' the same test, so it is never read unassigned.
        If shortcutId > 0 Then
            shortcutDb = LoadFromDbAndCheckFileShortcutFromDno(shortcutId, shortcutFileName)
            If shortcutDb Is Nothing Then
                Return False
            End If
        End If

        ' The tree check comes after both database loads, so a missing file or shortcut is still
        ' reported even when the tree has not been created.
        If Me.OUTree Is Nothing Then Return False

        Dim treePath As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        treePath = LoadFileDNO_GetTreePath(fileToLoadDb.Id, shortcutId, shortcutDb)

        Dim itemFoundInTree As Boolean = False
        ' The path counts as containing the item only when one of its nodes matches both id and
        ' type. For a shortcut, that is the node holding the shortcut (shortcutDb.NodeId and
        ' NodeType). Otherwise it is the file node itself.
        If Not treePath Is Nothing AndAlso treePath.Count > 0 Then
            If shortcutId > 0 Then
                itemFoundInTree = treePath.
                    Where(Function(currentNode) currentNode.Id = shortcutDb.NodeId AndAlso
                                                currentNode.NodeType = shortcutDb.NodeType).
                    Count > 0
            Else
                itemFoundInTree = treePath.
                    Where(Function(currentNode) currentNode.Id = fileToLoadDb.Id AndAlso
                                                currentNode.NodeType = NodeType.File).
                    Count > 0
            End If
        End If
        If itemFoundInTree Then
            ' With "properties" the tree selection is left alone, because the properties dialog
            ' opens further down instead of navigating.
            If Me.ActionType <> "properties" Then
                If shortcutId > 0 Then
                    ' For a shortcut, LocateNode gets the shortcut id as the target and the holder
                    ' node id as the extra argument, so the shortcut entry under its holder is
                    ' chosen rather than the file's home location.
                    CType(Me.OUTree, GartaniaTreeView).LocateNode(treePath, NodeType.FileShortcut, shortcutId, True, shortcutDb.NodeId)
                Else
                    CType(Me.OUTree, GartaniaTreeView).LocateNode(treePath, NodeType.File, fileToLoadDb.Id)
                End If
                Me.FocusOuTree = True
            End If

            ' The path check is replaced by what LocateNode actually selected. The selected node
            ' must carry the file id and be a File or FileShortcut. If, for example, locating
            ' stopped at a parent folder, this becomes False and the fallback below adds the file
            ' under the DNO root.
            If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                itemFoundInTree = (Me.OUTree.SelectedNodeBase.Id = fileToLoadDb.Id AndAlso (Me.OUTree.SelectedNodeBase.NodeType = NodeType.File OrElse Me.OUTree.SelectedNodeBase.NodeType = NodeType.FileShortcut))
            Else
                itemFoundInTree = False
            End If
        End If

        ' "properties" wins whether or not the file was found, so the fallback node is not added
        ' in that case.
        If Me.ActionType = "properties" Then
            LoadFileDNO_ShowProperties(fileToLoadDb)
        ElseIf Not itemFoundInTree Then
            ' save dno should use standard pages like any other file node:

            Dim selectedFile As GartaNia.Fundamentals.Model.Nodes.File = GartaNia.Fundamentals.Model.Nodes.File.Create(fileToLoadDb)
            ' Marks the fallback node as a shortcut when the command line named one, so it behaves
            ' like a shortcut node even though it sits under the DNO root.
            selectedFile.IsShortCut = shortcutId > 0
            ' The added node becomes the tree selection, so the standard file pages load for it as
            ' for any other file node.
            Me.OUTree.SelectedNode = Me.OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(selectedFile)

            ' The grid is updated only when OUTreeExplorer already exists. Unlike the file-folder
            ' path, no explorer is created here.
            If Not Me.OUTreeExplorer Is Nothing Then
                Dim item As OUItem = OUItem.ConvertFileToOUItem(fileToLoadDb, shortcutId)
                Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(item)
                Me.OUTreeExplorer.RefreshGrid()
            End If
            'not in tree an not opened properties - open regular save objects in the standard OU structure with full structure
        End If

        ' True means the file loaded and the tree existed, whether the file was located, added
        ' under the DNO root, or shown in properties.
        Return True
    End Function

    ''' <summary>
    ''' Returns the loaded FILE from the database
    ''' </summary>
    ''' <param name="fileNumber">Number of the file to load</param>
    ''' <param name="shortcutFileName">Number of the shortcut file</param>
    ''' <param name="recordId">Record id of of the file to load</param>
    ''' <param name="shortcutId">Shortcut ID of the file to load</param>
    ''' <returns>Returns the loaded FILE from the database</returns>
    ''' <remarks>If there is no File in the database for the given parameter, an error message is shown</remarks>
    Private Function LoadFromDbAndCheckFileFromDno(ByVal fileNumber As String, _
                                                   ByVal shortcutFileName As String, _
                                                   ByVal recordId As Integer, _
                                                   ByVal shortcutId As Integer) As GartaNia.Fundamentals.Model.File
        Dim result As GartaNia.Fundamentals.Model.File
        Dim isDeleted As Boolean = False

        ' With no record id, result keeps its default of Nothing and the lookup by number below is
        ' the only attempt.
        If recordId > 0 Then
            ' if record id exists (newer version) - try assign based on record id 
            result = GartaNia.Fundamentals.Model.File.LoadById(My.MyApplication.Provider, recordId, False, False, True, True, False)
            'check deleted state he smartest way 
            isDeleted = CanViewFile(recordId)
        End If

        ' The number lookup also runs when a record id was given but LoadById returned Nothing.
        If result Is Nothing Then
            ' try load based on file number
            result = GartaNia.Fundamentals.Model.File.LoadFilesByNumber(My.MyApplication.Provider, fileNumber, isDeleted)
        End If
        If Not result Is Nothing Then
            ' A file that loads but fails CanViewFile on its own id is reported and returned as
            ' Nothing, so callers treat "no access" the same as "not found".
            If Not CanViewFile(result.Id) Then
                ShowErrorMessage(Label.GetLabel("@Explorer_NoAccessToFile", fileNumber), _
                                 Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                result = Nothing
            End If
        Else
            If isDeleted Then
                ShowErrorMessage(Label.GetLabel("@Explorer_NoAccessToFile", fileNumber), _
                                 Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
            Else
                ' Without a shortcut name there is nothing to quote, so a plain case-not-found box
                ' is shown instead of the shortcut conflict dialog.
                If String.IsNullOrEmpty(shortcutFileName) Then
                    Me.MsgBox(Label.GetLabel("@General_CaseNotFound"), MsgBoxStyle.OkOnly, "GartaNia")
                Else
                    ShowErrorMessage(Label.GetLabel("@General_DnoNoLongerExistsFile", shortcutFileName), _
                                     Label.GetLabel("@Explorer_ConflictWithFile"))
                End If
            End If
        End If
        Return result
    End Function

    Private Function LoadFromDbAndCheckFileShortcutFromDno(ByVal shortcutId As Integer, _
                                                           ByVal shortcutFileName As String) _
                                                           As GartaNia.Fundamentals.Model.Shortcut.Shortcut
        Dim shortcutDb As GartaNia.Fundamentals.Model.Shortcut.Shortcut
        ' A shortcut that loads is returned as is; only its absence is reported, with the shortcut
        ' file name in the message.
        shortcutDb = GartaNia.Fundamentals.Model.Shortcut.Shortcut.LoadById(My.MyApplication.Provider, shortcutId)
        If shortcutDb Is Nothing Then
            ShowErrorMessage(Label.GetLabel("@General_ShrtcutNotFound", shortcutFileName), _
                             Label.GetLabel("@General_CaseShortcutConflict"))
            Return Nothing
        End If
        Return shortcutDb
    End Function

    ''' <summary>
    ''' Returns the tree path of the given File or Shortcut
    ''' </summary>
    ''' <param name="fileId">ID of the File</param>
    ''' <param name="shortcutId">ID of the Shortcut</param>
    ''' <param name="shortcut">Instance of Shortcut if a shortcut is to be loaded</param>
    ''' <returns>Returns the tree path of the given File or Shortcut</returns>
    ''' <remarks></remarks>
    Private Function LoadFileDNO_GetTreePath(ByVal fileId As Integer, _
                                             ByVal shortcutId As Integer, _
                                             ByVal shortcut As GartaNia.Fundamentals.Model.Shortcut.Shortcut) _
                                             As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        ' The empty list created here is replaced by GetTreePath in both branches.
        Dim result As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        If shortcutId > 0 Then
            ' The first lookup asks for the file's path as a FileShortcut node. Only the last node
            ' of that result is kept, and only when it really is a FileShortcut.
            result = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, fileId, NodeType.FileShortcut, NodeType.FileShortcut)

            ' Rebuilds the path as the path to the shortcut's holder node plus the kept shortcut
            ' node. For example, holder path [root, unit, folder] becomes [root, unit, folder,
            ' shortcut]. If the first lookup is empty or ends on another type, it is returned
            ' unchanged, and the caller's match test decides. shortcut must not be Nothing here;
            ' LoadFileDNO ensures this by loading it whenever shortcutId > 0.
            If Not result Is Nothing AndAlso result.Count > 0 AndAlso result(result.Count - 1).NodeType = NodeType.FileShortcut Then
                Dim lastNode As Fundamentals.Model.Nodes.NodeBase = result(result.Count - 1)
                result = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, shortcut.NodeId, shortcut.NodeType, shortcut.NodeType)
                result.Add(lastNode)
            End If
        Else
            result = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, fileId, NodeType.File, NodeType.File)
        End If
        Return result
    End Function

    Private Sub LoadFileDNO_ShowProperties(ByVal file As Fundamentals.Model.File)
        ' Describes the properties dialog for the file to the action model. The tree and explorer
        ' are passed so the dialog can act on them, and ParentId comes from the file's RefNodeId.
        Dim fileAction As New ActionModel.FileAction
        fileAction.Job = Fundamentals.Enums.Job.DialogProperties
        fileAction.Tree = Me.OUTree
        fileAction.Explorer = Me.OUTreeExplorer
        fileAction.OpenerType = ActionModel.Action.OpenerType.MainExplorer
        fileAction.Id = file.Id
        fileAction.Type = Fundamentals.Enums.NodeType.File

        fileAction.Name = file.Title
        fileAction.ParentId = file.RefNodeId

        Dim action As New ActionModel.Action(fileAction)
        action.Execute()

        ' Set only after Execute returns, so the shared property form is activated for the dialog
        ' just opened.
        Me.ActivateSharedPropertyForm = True
    End Sub

#End Region

#Region " FFDno/KFDno - Show FILE FOLDER - SlideShow "

    Private Function LoadFileFolderDNO(ByVal fileFolderId As Integer, ByVal shortcutFileName As String) As Boolean
        Dim fileFolderDb As GartaNia.Fundamentals.Model.FileFolder = LoadFromDbAndCheckFileFolderFromDno(fileFolderId, shortcutFileName)

        If fileFolderDb Is Nothing Then Return False


        ' Both slideshow flags depend only on ActionType and the folder type. They are worked out
        ' before any tree change, so later selection events cannot alter them.
        Dim startSlideshow As Boolean = NeedStartSlideShowForFileFolderFromDno(fileFolderDb)
        Dim startMediaSlideshow As Boolean = NeedStartMediaSlideShowForFileFolderFromDno(fileFolderDb)

        ' GetTreePath replaces this new list, so treePath can be Nothing, and the next check
        ' guards against that.
        Dim treePath As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        treePath = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider,
                                                                          fileFolderDb.Id, NodeType.FileFolder, NodeType.FileFolder)

        Dim itemFoundInTree As Boolean = False
        If Not treePath Is Nothing AndAlso treePath.Count > 0 Then
            itemFoundInTree = treePath.
                Where(Function(currentNode) currentNode.Id = fileFolderDb.Id AndAlso
                                            currentNode.NodeType = Fundamentals.Enums.NodeType.FileFolder).
                Count > 0
        End If
        ' A missing OUTree does not end this function as it does for files. Locating and the
        ' fallback are skipped, but True is still returned and a slideshow may still start.
        If itemFoundInTree AndAlso Not Me.OUTree Is Nothing Then
            If startMediaSlideshow Then
                ' Selection events are ignored while LocateNode moves the tree, and the Finally
                ' restores them even if LocateNode throws. The media grid is then filled
                ' explicitly for the selected node and folder.
                Me.RespondToSelect = False
                Try
                    CType(Me.OUTree, GartaniaTreeView).LocateNode(treePath, NodeType.FileFolder, fileFolderDb.Id)
                Finally
                    Me.RespondToSelect = True
                End Try

                Dim selectedFileFolder As Fundamentals.Model.Nodes.FileFolder
                selectedFileFolder = Fundamentals.Model.Nodes.FileFolder.Create(fileFolderDb)
                RefreshMediaExplorerGrid(Me.OUTree.SelectedNode, selectedFileFolder, 0)
            Else
                CType(Me.OUTree, GartaniaTreeView).LocateNode(treePath, NodeType.FileFolder, fileFolderDb.Id)
            End If

            ' FocusOuTree is set before the re-check, so the tree gets focus even when the final
            ' selection is not the folder.
            Me.FocusOuTree = True
            If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                ' As with files, the actual selection decides: it must be this folder id with type
                ' FileFolder, or the fallback below runs.
                itemFoundInTree = (Me.OUTree.SelectedNodeBase.Id = fileFolderDb.Id AndAlso _
                                   Me.OUTree.SelectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder)
            Else
                itemFoundInTree = False
            End If
        End If

        If Not itemFoundInTree AndAlso Not Me.OUTree Is Nothing Then
            ' save dno should use standard pages like any other file node:

            Dim selectedFileFolder As Fundamentals.Model.Nodes.FileFolder
            selectedFileFolder = Fundamentals.Model.Nodes.FileFolder.Create(fileFolderDb)
            Me.OUTree.SelectedNode = Me.OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(selectedFileFolder)
            ' When no explorer exists yet, one is created with the DNO root node, so the added
            ' folder can appear in a grid. The model object, not the tree node, is passed to
            ' AddDnoObjectWithoutParentRoot.
            If Me.OUTreeExplorer Is Nothing Then CreateOuTreeExplorer(Me.OUTree.GetDnoObjectWithoutParentRootNode(), Nothing)
            If Not Me.OUTreeExplorer Is Nothing Then
                Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(fileFolderDb)
                Me.OUTreeExplorer.RefreshGrid()
            End If
            'not in tree an not opened properties - open regular save objects in the standard OU structure with full structure
        End If

        ' Both flags come from the same test, so whenever a slideshow is requested both are True,
        ' and this If/ElseIf runs only StartSlideShowForFileFolderFromDno.
        If startSlideshow Then
            StartSlideShowForFileFolderFromDno(fileFolderDb)
        ElseIf startMediaSlideshow Then
            StartMediaSlideShowForFileFolderFromDno(fileFolderDb)
        End If

        Return True
    End Function

    Private Function LoadFromDbAndCheckFileFolderFromDno(ByVal fileFolderId As Integer, _
                                                         ByVal shortcutFileName As String) As GartaNia.Fundamentals.Model.FileFolder
        Dim fileFolderDb As GartaNia.Fundamentals.Model.FileFolder
        ' A missing folder and a folder without view permission give different messages. The
        ' permission message quotes the numeric id because no name is available.
        fileFolderDb = GartaNia.Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, fileFolderId, False)
        If fileFolderDb Is Nothing Then
            ShowErrorMessage(Label.GetLabel("@gartaniaexplorer_filefolderdeleted", shortcutFileName), _
                             Label.GetLabel("@Explorer_ConflictWithFile"))
            Return Nothing
        Else
            If Not CanViewFileFolder(fileFolderId) Then
                ShowErrorMessage(Label.GetLabel("@filefolder_noaccesspermissions", fileFolderId.ToString), _
                                 Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                Return Nothing
            End If
        End If
        Return fileFolderDb
    End Function

    Private Function NeedStartSlideShowForFileFolderFromDno(ByVal fileFolder As GartaNia.Fundamentals.Model.FileFolder) As Boolean
        Dim result As Boolean = False
        ' True only for ActionType "slideshow" on a folder of type Mail. A Nothing folder gives
        ' False.
        If Me.ActionType = "slideshow" AndAlso Not fileFolder Is Nothing AndAlso fileFolder.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Mail Then
            result = True
        End If
        Return result
    End Function

    Private Sub StartSlideShowForFileFolderFromDno(ByVal fileFolder As GartaNia.Fundamentals.Model.FileFolder)
        ' Hands the folder id to MediaExplorer only when it exists and is visible; otherwise the
        ' request is silently dropped.
        If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible AndAlso Not fileFolder Is Nothing Then
            Me.MediaExplorer.FolderIdFromDNOCommandLine = fileFolder.Id
        End If
    End Sub

#End Region

#Region "FF - Load a FileFolder Media"

    Private Function NeedStartMediaSlideShowForFileFolderFromDno(ByVal fileFolder As GartaNia.Fundamentals.Model.FileFolder) As Boolean
        Dim result As Boolean = False
        ' Uses the same test as NeedStartSlideShowForFileFolderFromDno: "slideshow" and a Mail
        ' folder.
        If Me.ActionType = "slideshow" AndAlso Not fileFolder Is Nothing AndAlso fileFolder.FolderType = GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Mail Then
            result = True
        End If
        Return result
    End Function

    Private Sub StartMediaSlideShowForFileFolderFromDno(ByVal fileFolder As GartaNia.Fundamentals.Model.FileFolder)
        ' Does nothing when MediaExplorer is missing or hidden, not even showing a message.
        If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible Then
            ' Starts the slideshow by raising the full-screen button's click, so it runs through
            ' the same handler as a user click. A hidden or disabled button leads to the
            ' no-preview message instead.
            If Me.Media_FullScreenSlideShowButton.Visible AndAlso Me.Media_FullScreenSlideShowButton.Enabled Then
                Me.Media_FullScreenSlideShowButton.RaiseClick()
            Else
                Me.MsgBox(Label.GetLabel("@General_NoPreviewAvailable"),
                          MsgBoxStyle.OkOnly,
                          Label.GetLabel("@General_Slideshow"))
            End If
        End If
    End Sub

#End Region

#Region " FOF - Locate Form Folder "

    ''' <summary>
    ''' The path is built from the loaded FormFolderId, but the match and the final selection are
    ''' compared with the formFolderId argument.
    ''' </summary>
    Private Function LocateFormFolder(ByVal formFolderId As Integer, ByVal formFolderName As String) As Boolean
        Dim formFolderDb As GartaNia.Fundamentals.Model.WFForm.FormFolder = LoadFromDbAndCheckFormFolderFromDno(formFolderId, formFolderName)

        If formFolderDb Is Nothing Then Return False

        ' The tree check comes after the load, so not-found and permission messages still appear
        ' when the tree is missing.
        If Me.OUTree Is Nothing Then
            Return False
        Else
            Dim treePath As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            treePath = GartaNia.Fundamentals.Model.Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, formFolderDb.FormFolderId, NodeType.FormFolder, NodeType.FormFolder)

            Dim itemFoundInTree As Boolean = False
            ' The folder counts as found only if the path contains a FormFolder node with the
            ' requested id. Otherwise the fallback adds it under the DNO root without calling
            ' LocateNode.
            If Not treePath Is Nothing AndAlso treePath.Count > 0 Then
                itemFoundInTree = treePath.
                    Where(Function(currentNode) currentNode.Id = formFolderId AndAlso
                                                currentNode.NodeType = NodeType.FormFolder).
                    Count > 0
            End If
            If itemFoundInTree Then
                CType(Me.OUTree, GartaniaTreeView).LocateNode(treePath, NodeType.FormFolder, formFolderDb.FormFolderId)
                Me.FocusOuTree = True
                ' The selection after LocateNode decides the final outcome, as for files and file
                ' folders.
                If Not Me.OUTree.SelectedNodeBase Is Nothing Then
                    itemFoundInTree = (Me.OUTree.SelectedNodeBase.Id = formFolderId AndAlso
                                       Me.OUTree.SelectedNodeBase.NodeType = NodeType.FormFolder)
                Else
                    itemFoundInTree = False
                End If
            End If

            If Not itemFoundInTree Then
                ' save dno should use standard pages like any other file node:
                Dim selectedFormFolder As Fundamentals.Model.Nodes.FormFolder = Fundamentals.Model.Nodes.FormFolder.Create(formFolderDb)
                Me.OUTree.SelectedNode = Me.OUTree.AddNodeUnderDnoObjectWithoutParentRootNode(selectedFormFolder)
                If Not Me.OUTreeExplorer Is Nothing Then
                    ' Here the tree node object, not the database object, is passed to the
                    ' explorer's DNO root.
                    Me.OUTreeExplorer.AddDnoObjectWithoutParentRoot(selectedFormFolder)
                    Me.OUTreeExplorer.RefreshGrid()
                End If
                'not in tree an not opened properties - open regular save objects in the standard OU structure with full structure
            End If
        End If
        ' True once the folder loaded and the tree existed, whether it was located or added under
        ' the DNO root.
        Return True
    End Function

    Private Function LoadFromDbAndCheckFormFolderFromDno(ByVal formFolderId As Integer, _
                                                         ByVal formFolderName As String) As GartaNia.Fundamentals.Model.WFForm.FormFolder
        Dim folderDb As GartaNia.Fundamentals.Model.WFForm.FormFolder
        ' Not found and no permission give separate messages. The not-found message quotes the
        ' name from the command line, and the permission message quotes the folder's id.
        folderDb = GartaNia.Fundamentals.Model.WFForm.FormFolder.LoadById(My.MyApplication.Provider, formFolderId)
        If folderDb Is Nothing Then
            ShowErrorMessage(Label.GetLabel("@ExplorerCommandLine_NotValidShortcut", formFolderName), _
                             Label.GetLabel("@General_FormFolderConflict"))
            Return Nothing
        Else
            If Not CanViewOUFolder(formFolderId) Then
                ShowErrorMessage(Label.GetLabel("@General_NoPermissionsToAccessFormFolder", folderDb.FormFolderId.ToString), _
                                 Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions"))
                Return Nothing
            End If
        End If
        Return folderDb
    End Function

#End Region

#End Region

End Class
End Namespace
