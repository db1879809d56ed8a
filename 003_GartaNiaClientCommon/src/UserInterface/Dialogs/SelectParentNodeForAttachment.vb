' Runs the dialog that picks where an incoming attachment goes: a file or file folder that
' receives it as a new document, or, for the new-version action, an existing document that
' receives it as a new version. The Attachment property drives the mode, because ShowDocuments and
' LoadDocuments both read its ActionType, so it must be set before the tree loads or the caption
' is read. LoadInitialValues builds the root nodes once and keeps deferred queries over one loaded
' list. LoadNextlevel fills each tree node the first time it is expanded, and AddSearchResults
' appends search hits under a shared virtual root. Every selection goes through
' GetSaveButtonState, which hands off to CanSelectDocument or CanSelectParentLocation; some of
' their checks show a message box as they reject.
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.Explorers
Imports Gartania.StringHelperFunctions

Namespace UserInterface.Dialogs
Partial Class SelectParentNodeForAttachment

    ''' <summary>
    ''' Carries the document the user picked and the attachment's extension when the user answers No
    ''' to the mismatched-extension prompt in CanSelectDocument. The dialog's caller can read it
    ''' back through AutomaticalyChangeMatchedDocumentInfoInstance.
    ''' </summary>
    Public Class AutomaticalyChangeMatchedDocumentInfo
        Public DocumentID As Int32
        Public Extension As String

        ''' <summary>
        ''' Leaves DocumentID at 0 and Extension at Nothing.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Sub New(ByVal documentIdValue As Int32, ByVal extensionValue As String)
            Me.DocumentID = documentIdValue
            Me.Extension = extensionValue
        End Sub
    End Class

    ''' <summary>
    ''' Virtual "search results" root and its tree node. Both are created lazily on the first search
    ''' that finds anything and are reused for every later search, so all result groups share one
    ''' parent.
    ''' </summary>
    Private SearchResultsRoot As Fundamentals.Model.Nodes.NodeBase
    Private SearchResultsTreeNode As DevComponents.AdvTree.Node


    ''' <summary>
    ''' Set only by CanSelectDocument, and only when the user declines the extension-mismatch
    ''' prompt; otherwise it stays Nothing.
    ''' </summary>
    Public AutomaticalyChangeMatchedDocumentInfoInstance As AutomaticalyChangeMatchedDocumentInfo
    Private _Attachment As AttachmentDataSourceObject
    Private _MRUMoveType As GartaNia.Fundamentals.Enums.MostRecentlyUsedId
    Private _FavouriteFolders As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
    Private _MRULocations As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
    Private _MRUFileLocations As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
    Private _InitialNode As Fundamentals.Model.Nodes.NodeBase
    ''' <summary>
    ''' Set by SelectGartaNiaItem_Shown once the dialog has been shown and the initial node
    ''' expanded.
    ''' </summary>
    Private _WasShown As Boolean

    ''' <summary>
    ''' Configures the filed and vies to match the request
    ''' </summary>
    ''' <param name="actionType"></param>
    ''' <remarks>Set-up to be able to give more then a simple folder view</remarks>
    Private Sub CustomizeViewAfterInitialization(ByVal actionType As OutlookDocumentAttachmentClass.AttachmentActionType)
        ' Only the new-version mode gets the extra document columns, tooltip and crumb bar. In
        ' every other mode these members are not created here, which is why OUTree_PathChanged
        ' tests the crumb bar for Nothing.
        If actionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            Me.VersionColumn = New DevComponents.AdvTree.ColumnHeader
            Me.LastEditedDateColumn = New DevComponents.AdvTree.ColumnHeader
            Me.LastEditedByColumn = New DevComponents.AdvTree.ColumnHeader
            Me.DocumentsSuperTooltip = New DevComponents.DotNetBar.SuperTooltip
            Me.ExplorerTreeViewPathSelector = New DevComponents.DotNetBar.CrumbBar
            Me.ExplorerTreeViewPathSelector.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.ExplorerTreeViewPathSelector.ContainerControlProcessDialogKey = True
            Me.ExplorerTreeViewPathSelector.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ExplorerTreeViewPathSelector.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.ExplorerTreeViewPathSelector.Name = "ExplorerTreeViewPathSelector"
            Me.ExplorerTreeViewPathSelector.PathSeparator = ";"
            Me.ExplorerTreeViewPathSelector.Size = New System.Drawing.Size(918, 24)
            ' The crumb bar spans both columns of the main layout table.
            Me.MainTableLayoutPanel.SetColumnSpan(Me.ExplorerTreeViewPathSelector, 2)
            Me.ExplorerTreeViewPathSelector.AutoSize = True
            Me.ExplorerTreeViewPathSelector.TabIndex = 1

            Me.DocumentsSuperTooltip.MaximumWidth = 300
            Me.DocumentsSuperTooltip.DefaultFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.DocumentsSuperTooltip.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
            Me.DocumentsSuperTooltip.PositionBelowControl = False
            '
            'VersionColumn
            '
            Me.VersionColumn.ColumnName = "VersionColumn"
            ' DataFieldName ties each column to a document property of the same name, for example
            ' Version, LastEditedDate and LastEditedBy.
            Me.VersionColumn.DataFieldName = "Version"
            Me.VersionColumn.Name = "VersionColumn"
            Me.VersionColumn.Text = "Version"
            Me.VersionColumn.Width.Absolute = 80
            '
            'LastEditedDateColumn
            '
            Me.LastEditedDateColumn.ColumnName = "LastEditedDateColumn"
            Me.LastEditedDateColumn.DataFieldName = "LastEditedDate"
            Me.LastEditedDateColumn.Name = "LastEditedDateColumn"
            Me.LastEditedDateColumn.Text = "Last edited"
            Me.LastEditedDateColumn.Width.Absolute = 150
            '
            'LastEditedByColumn
            '
            Me.LastEditedByColumn.ColumnName = "LastEditedByColumn"
            Me.LastEditedByColumn.DataFieldName = "LastEditedBy"
            Me.LastEditedByColumn.Name = "LastEditedByColumn"
            Me.LastEditedByColumn.Text = "Last edited by"
            Me.LastEditedByColumn.Width.Absolute = 150
        End If
    End Sub

    Public Property Attachment() As AttachmentDataSourceObject
        Get
            Return _Attachment
        End Get
        Set(ByVal value As AttachmentDataSourceObject)
            _Attachment = value
        End Set
    End Property


    ''' <summary>
    ''' The caption follows the mode: "select document" when choosing an existing document for a new
    ''' version, otherwise "select location".
    ''' </summary>
    Protected Overrides ReadOnly Property FormCaption() As String
        Get
            If ShowDocuments Then
                Return Label.GetLabel("@Workflow_SelectDocument")
            Else
                Return Label.GetLabel("@general_selectlocation")
            End If
        End Get
    End Property

    Public Property MRUMoveType() As Fundamentals.Enums.MostRecentlyUsedId
        Get
            Return _MRUMoveType
        End Get
        Set(ByVal value As Fundamentals.Enums.MostRecentlyUsedId)
            _MRUMoveType = value
        End Set
    End Property

    Public Property FavouriteFolders() As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
        Get
            Return _FavouriteFolders
        End Get
        Set(ByVal value As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase))
            _FavouriteFolders = value
        End Set
    End Property

    Public Property MRULocations() As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
        Get
            Return _MRULocations
        End Get
        Set(ByVal value As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase))
            _MRULocations = value
        End Set
    End Property

    Public Property MRUFileLocations() As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
        Get
            Return _MRUFileLocations
        End Get
        Set(ByVal value As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase))
            _MRUFileLocations = value
        End Set
    End Property

    ''' <summary>
    ''' Always True, so LoadInitialValues always requests MRU files and always adds the
    ''' recently-used-projects root.
    ''' </summary>
    Public ReadOnly Property LoadMruFiles() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True only for the new-version action. It is passed to the root-level load so that documents
    ''' are included in it.
    ''' </summary>
    Public ReadOnly Property LoadDocuments() As Boolean
        Get
            Return Attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument
        End Get
    End Property

    ''' <summary>
    ''' True only for the new-version action. Throughout the dialog it switches between picking a
    ''' document and picking a parent location.
    ''' </summary>
    Public Overrides ReadOnly Property ShowDocuments() As Boolean
        Get
            Return Attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument
        End Get
    End Property

    ''' <summary>
    ''' Shortcuts are never shown in this dialog, and the value is passed through to both
    ''' LoadTreeLevel calls.
    ''' </summary>
    Public Overrides Overloads ReadOnly Property ShowShortCuts() As Boolean
        Get
            Return False
        End Get
    End Property


#Region "Activate/ Deactivate new tooltiptext when hovering a gartania object in the selectdialogbase treeview"
    Protected Overrides ReadOnly Property Description(ByVal gartaNiaObject As Fundamentals.Model.Nodes.NodeBase) As String
        Get
            Return gartaNiaObject.Description
        End Get
    End Property

    ''' <summary>
    ''' Builds a tooltip of up to two lines, the node's path and then its description, joined by a
    ''' newline. A node with neither gives an empty string.
    ''' </summary>
    Protected Overrides ReadOnly Property ToolTip(ByVal gartaniaObject As Fundamentals.Model.Nodes.NodeBase) As String
        Get
            Dim ttText As New List(Of String)
            If Not String.IsNullOrEmpty(gartaniaObject.Path) Then
                ttText.Add(Label.GetLabel("@General_PathToNode", New String() {gartaniaObject.Path}))
            End If

            If Not String.IsNullOrEmpty(gartaniaObject.Description) Then
                ttText.Add(String.Format("{0}: {1}", Label.GetLabel("@general_description"), gartaniaObject.Description))
            End If
            ' With a path and a description this gives two lines; with only one of them, that
            ' single line and no trailing newline.
            Return String.Join(vbNewLine, ttText.ToArray)
        End Get
    End Property

    ''' <summary>
    ''' When set before the dialog is shown, SelectGartaNiaItem_Shown expands the tree to this node.
    ''' </summary>
    Public Property InitialNode() As Fundamentals.Model.Nodes.NodeBase
        Get
            Return _InitialNode
        End Get
        Set(ByVal value As Fundamentals.Model.Nodes.NodeBase)
            _InitialNode = value
        End Set
    End Property

    Public ReadOnly Property WasShown() As Boolean
        Get
            Return _WasShown
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Replaces the fixed English column headings with localized labels. It expects VersionColumn
    ''' and the two edited columns to exist, and CustomizeViewAfterInitialization creates them for
    ''' this same action type.
    ''' </summary>
    Private Sub ControlLabelRender(ByVal actionType As OutlookDocumentAttachmentClass.AttachmentActionType)
        If actionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument Then
            VersionColumn.Text = Label.GetLabel("@General_Version")
            LastEditedDateColumn.Text = Label.GetLabel("@General_LastEdited")
            LastEditedByColumn.Text = Label.GetLabel("@General_LastEditedBy")
        End If
    End Sub

    ''' <summary>
    ''' Decides whether Select is enabled for the tree node the user picked. The tag must be a
    ''' NodeBase, and the mode then selects which rule set applies.
    ''' </summary>
    Protected Overrides Function GetSaveButtonState(ByVal selectedTreeNode As DevComponents.AdvTree.Node) As Boolean
        ' The base result is discarded; only the checks below decide the return value.
        MyBase.GetSaveButtonState(selectedTreeNode)
        If selectedTreeNode Is Nothing OrElse selectedTreeNode.Tag Is Nothing Then
            Return False
        End If
        If Not TypeOf selectedTreeNode.Tag Is Fundamentals.Model.Nodes.NodeBase Then
            Return False
        End If
        Dim selectedBaseNode As Fundamentals.Model.Nodes.NodeBase = selectedTreeNode.Tag
        ' True only when the picked node's parent tag is a FileFolder whose FolderType is Email.
        ' CanSelectDocument uses it to restrict email documents in email folders.
        Dim parentIsEmailFolder As Boolean = (selectedTreeNode.Parent IsNot Nothing AndAlso selectedTreeNode.Parent.Tag IsNot Nothing AndAlso TypeOf selectedTreeNode.Parent.Tag Is Fundamentals.Model.Nodes.FileFolder AndAlso CType(selectedTreeNode.Parent.Tag, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Email)

        If ShowDocuments Then ' SELECT DOCUMENT FOR ATTACHMENTE INSERT:

            Return CanSelectDocument(selectedBaseNode, parentIsEmailFolder)
        Else
            ' IF NOT DOCUMENT - THEN TEST IF PARENT CAN BE SELECTED:
            Return CanSelectParentLocation(selectedBaseNode)
        End If
    End Function

    ''' <summary>
    ''' Checks the current SelectedNode, not the argument. A File needs create-file-folder
    ''' permission and must not be locked; a FileFolder needs the same permission and a parent file
    ''' that is not locked. Any other node type falls through to the Boolean default, False.
    ''' </summary>
    Private Function AllowCreateSubFolder(ByVal destinationNode As Fundamentals.Model.Nodes.NodeBase) As Boolean

        If TypeOf SelectedNode Is Fundamentals.Model.Nodes.File Then
            Return DirectCast(Client.CommonFunctions.FilePermission(SelectedNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].File_CreateFileFolder) AndAlso
           Not DirectCast(SelectedNode, Fundamentals.Model.Nodes.File).Locked
        End If

        If TypeOf SelectedNode Is Fundamentals.Model.Nodes.FileFolder Then
            Return DirectCast(Client.CommonFunctions.FileFolderPermission(SelectedNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].File_CreateFileFolder) AndAlso
            Not DirectCast(SelectedNode, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked

        End If

    End Function


    Protected Overrides ReadOnly Property GetFormIcon() As System.Drawing.Icon
        Get
            Return Client.Images.GetBitIcon(Fundamentals.Enums.Images.InsertAttachments16x16, Fundamentals.Enums.ImageResolution.Ressource16)
        End Get
    End Property

    ' SELECT DOCUMENT FOR ATTACHMENT INSERT:
    Private Function CanSelectDocument(ByVal candidateNode As Fundamentals.Model.Nodes.NodeBase, ByVal parentIsEmailFolder As Boolean) As Boolean
        ' The checks run in order and the first failure decides. Checked-out, read-only and
        ' permission failures show a message box first, while the other failures reject silently.
        If Not TypeOf candidateNode Is Fundamentals.Model.Nodes.Document Then
            Return False
        End If

        Dim docNode As Fundamentals.Model.Nodes.Document = candidateNode

        ' A CheckedOutTo value above zero means the document is checked out, so it cannot take a
        ' new version.
        If docNode.CheckedOutTo > 0 Then
            MsgBox(Label.GetLabel("@General_DocumentOnCheckOutCannotBeEdited"), MsgBoxStyle.Information, "GartaNia")
            Return False
        End If
        If docNode.Deleted Then
            Return False
        End If

        ' Inside an email folder, an email document only accepts an attachment whose extension
        ' matches the msg/eml pattern list. For example, a .pdf attachment is rejected there,
        ' while an .eml attachment passes.
        If docNode.IsEmail AndAlso parentIsEmailFolder AndAlso Not Gartania.StringHelperFunctions.ExtensionHelper.ContainsExtension("*.msg;*.eml", Attachment.Document.Extension) Then
            Return False
        End If

        ' Documents nested under another document or under a file collector cannot be targets.
        If docNode.ParentNodeType = Fundamentals.Enums.NodeType.Document OrElse docNode.ParentNodeType = Fundamentals.Enums.NodeType.FileCollector Then
            Return False
        End If

        If docNode.Type = Fundamentals.Enums.DocumentType.ReportToPrint Then
            Return False
        End If

        If docNode.ParentFileIsLocked Then
            MsgBox(Label.GetLabel("@general_documentisreadonlyyoucanteditdoc"), MsgBoxStyle.Information, "GartaNia")
            Return False
        End If

        ' The file that owns the document is looked up in the import cache. Any exception is
        ' swallowed and treated like a missing file, so the document is rejected without a
        ' message.
        Dim private_doc_file As Fundamentals.Model.File = Nothing
        Try
            private_doc_file = ImportWizardCache.GetTargetFileById(DirectCast(candidateNode, Fundamentals.Model.Nodes.Document).FileID)
        Catch
        End Try

        If private_doc_file Is Nothing Then
            Return False
        End If

        ' The owning file must be neither locked nor a PAC file.
        If Not private_doc_file.NotLockedAndNotPACFile Then
            MsgBox(Label.GetLabel("@general_documentisreadonlyyoucanteditdoc"), MsgBoxStyle.Information, "GartaNia")
            Return False
        End If

        ' The document needs both an unlocked state and save permission; either failure shows the
        ' same read-only message.
        If docNode.Locked OrElse Not DirectCast(Client.CommonFunctions.DocumentPermission(DirectCast(docNode, Fundamentals.Model.Nodes.NodeBase).Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_SaveDocument) Then
            MsgBox(Label.GetLabel("@general_documentisreadonlyyoucanteditdoc"), MsgBoxStyle.Information, "GartaNia")
            Return False
        End If

        ' Publishing a version needs its own permission, checked separately so the user sees a
        ' different message.
        If Not DirectCast(Client.CommonFunctions.DocumentPermission(DirectCast(docNode, Fundamentals.Model.Nodes.NodeBase).Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_VersionPublish) Then
            MsgBox(Label.GetLabel("@General_InsufficientPermissions"), MsgBoxStyle.Information, "GartaNia")
            Return False
        End If

        ' The prompt runs only when the extensions differ and are not an old-to-new Office pair;
        ' And and Or evaluate every ToLower, but AndAlso keeps MsgBox for last. Document ".doc"
        ' with attachment ".docx" skips the prompt and passes. Document ".pdf" with attachment
        ' ".docx" asks the user, and Yes also passes.
        If Not (((docNode.Extension.ToLower = ".doc" And Attachment.Document.Extension.ToLower = ".docx")) Or ((docNode.Extension.ToLower = ".xls" And Attachment.Document.Extension.ToLower = ".xlsx")) Or ((docNode.Extension.ToLower = ".ppt" And Attachment.Document.Extension.ToLower = ".pptx"))) _
            AndAlso (docNode.Extension.ToLower <> Attachment.Document.Extension.ToLower) AndAlso
           MsgBox(Label.GetLabel("@Explorer_DragNDrop_UploadNewDocument"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
            ' When the user answers No, the document id and attachment extension are recorded
            ' before the selection is refused.
            AutomaticalyChangeMatchedDocumentInfoInstance = New AutomaticalyChangeMatchedDocumentInfo(docNode.Id, Attachment.Document.Extension)
            Return False
        End If

        ' Reaching here means every check above passed.
        Return True
    End Function

    ''' <summary>
    ''' Rules for a parent location in the new-document mode. Only a File or a FileFolder can
    ''' qualify, and any other node type, including virtual nodes, returns False at the end.
    ''' </summary>
    Private Function CanSelectParentLocation(ByVal candidateNode As Fundamentals.Model.Nodes.NodeBase) As Boolean
        ' A File must be unlocked, not the general archive, permit both document creation and
        ' version publishing, and carry no PAC reference (PACReferenceId 0).
        If TypeOf candidateNode Is Fundamentals.Model.Nodes.File Then
            If DirectCast(candidateNode, Fundamentals.Model.Nodes.File).Locked Then
                Return False
            End If

            If DirectCast(candidateNode, Fundamentals.Model.Nodes.File).IsGeneralArchive Then
                Return False
            End If

            If Not DirectCast(Client.CommonFunctions.FilePermission(candidateNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_Create) Then
                MsgBox(Label.GetLabel("@General_NoPermissionsToCreateDocumentsInX", New String() {candidateNode.Name}), MsgBoxStyle.Information, "GartaNia")
                Return False
            End If

            If Not DirectCast(Client.CommonFunctions.FilePermission(candidateNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_VersionPublish) Then
                MsgBox(Label.GetLabel("@General_NoPermissionsToCreatePublishedDocuments", New String() {candidateNode.Name}), MsgBoxStyle.Information, "GartaNia")
                Return False
            End If

            ' A non-zero PAC reference blocks the file even after both permission checks have
            ' passed.
            If DirectCast(candidateNode, Fundamentals.Model.Nodes.File).PACReferenceId <> 0 Then
                Return False
            End If

            Return True
        End If

        ' A FileFolder is rejected silently when its parent file is locked, when it has a PAC
        ' reference, or when a media folder receives an attachment that is not media. Only after
        ' those checks come the permission checks that show messages.
        If TypeOf candidateNode Is Fundamentals.Model.Nodes.FileFolder Then
            Dim selectedFileFolder = DirectCast(candidateNode, Fundamentals.Model.Nodes.FileFolder)
            If DirectCast(candidateNode, Fundamentals.Model.Nodes.FileFolder).ParentFileIsLocked Then
                Return False

            End If

            If DirectCast(candidateNode, Fundamentals.Model.Nodes.FileFolder).PACReferenceId <> 0 Then
                Return False
            End If

            ' The flag can only become True for a Media folder. In every other folder type, media
            ' and non-media attachments alike are allowed by this check.
            Dim restrictInsertAttachment As Boolean = False
            If selectedFileFolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
                restrictInsertAttachment = Not Attachment.IsDocumentMedia
            End If

            If restrictInsertAttachment Then
                Return False
            End If


            If Not DirectCast(Client.CommonFunctions.FileFolderPermission(candidateNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_Create) Then
                MsgBox(Label.GetLabel("@General_NoPermissionsToCreateDocumentsInX", New String() {candidateNode.Name}), MsgBoxStyle.Information, "GartaNia")
                Return False
            End If

            If Not DirectCast(Client.CommonFunctions.FileFolderPermission(candidateNode.Id), Fundamentals.Model.Permission.PermissionHashTable).HasPermission(Fundamentals.Enums.[Function].Document_VersionPublish) Then
                MsgBox(Label.GetLabel("@General_NoPermissionsToCreatePublishedDocuments", New String() {candidateNode.Name}), MsgBoxStyle.Information, "GartaNia")
                Return False
            End If

            ' An email folder accepts only attachments whose extension matches the msg/eml pattern
            ' list.
            If DirectCast(candidateNode, Fundamentals.Model.Nodes.FileFolder).FolderType = Fundamentals.Model.FileFolder.FolderTypes.Email AndAlso Not Gartania.StringHelperFunctions.ExtensionHelper.ContainsExtension("*.msg;*.eml", Attachment.Document.Extension) Then
                Return False
            End If

            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Runs after each search. Each search that finds something adds one group node under the
    ''' shared search-results root, and earlier groups are collapsed; an empty result only shows a
    ''' message.
    ''' </summary>
    Private Sub AddSearchResults() Handles SearchOUFileControl.SearchPerformed
        If SearchOUFileControl.SearchResults.Count > 0 Then
            ' The root is created once and then kept in the two fields, so later searches stack
            ' their groups beneath the same root.
            If SearchResultsRoot Is Nothing Then
                SearchResultsRoot = CreateVirtualNode(Fundamentals.Enums.VirtualNodeType.SearchResultsRoot, Label.GetLabel("@General_SearchResults"), True, True)
                SearchResultsTreeNode = Me.AddNode(Me.AdvTree1, SearchResultsRoot, False)
            End If
            SearchResultsTreeNode.CollapseAll()

            ' The group's label names the searched node type and the search text, built by
            ' GetSearchResultNodeText.
            Dim searchResultNode As Fundamentals.Model.Nodes.VirtualNode = CreateVirtualNode(Fundamentals.Enums.VirtualNodeType.SearchResultType, GetSearchResultNodeText(SearchOUFileControl.SearchForNodeType, SearchOUFileControl.SearchString), True, True)
            Dim searchResultTreeNode = Me.AddNode(SearchResultsTreeNode, searchResultNode, False)

            Dim foundScrollTarget As Boolean = False
            ' Picks the result to scroll to, so that the view settles on a spot inside the list
            ' rather than on the group header.
            Dim scrollTargetNodeInSearchResults As Fundamentals.Model.Nodes.NodeBase = EnsureVisibleSearchResult()

            Dim ScrollTarget As DevComponents.AdvTree.Node
            For Each searchResult In SearchOUFileControl.SearchResults
                ' Every result is marked as expandable and re-parented to the search-result
                ' virtual type before it is added as a tree node.
                searchResult.HasChildren = True
                searchResult.Parent = Fundamentals.Enums.VirtualNodeType.SearchResultType

                Dim foundNode = AddNode(searchResultTreeNode, searchResult, False)
                ' Only the first result matching both Id and NodeType becomes the scroll target.
                If (Not foundScrollTarget) AndAlso Not scrollTargetNodeInSearchResults Is Nothing AndAlso searchResult.Id = scrollTargetNodeInSearchResults.Id AndAlso searchResult.NodeType = scrollTargetNodeInSearchResults.NodeType Then
                    ScrollTarget = foundNode
                    foundScrollTarget = True
                End If
            Next
            SearchResultsTreeNode.Expand()
            searchResultTreeNode.Expand()

            ' With no target the group node itself is scrolled into view; otherwise the chosen
            ' result is.
            If scrollTargetNodeInSearchResults Is Nothing Then
                searchResultTreeNode.EnsureVisible()
            Else
                ScrollTarget.EnsureVisible()
            End If
        Else
            MsgBox(Label.GetLabel("@Search_NoResultsFound"), MsgBoxStyle.OkOnly, Label.GetLabel("@general_gartania"))
        End If
    End Sub

    ''' <summary>
    ''' With more than five results it returns the sixth one (index 5), otherwise the last one. For
    ''' example, 12 results give index 5 and 3 results give index 2. When SearchResults is Nothing,
    ''' the function returns Nothing.
    ''' </summary>
    Private Function EnsureVisibleSearchResult() As Fundamentals.Model.Nodes.NodeBase
        If Not SearchOUFileControl.SearchResults Is Nothing Then
            If SearchOUFileControl.SearchResults.Count > 5 Then
                Return SearchOUFileControl.SearchResults(5)
            Else
                Return SearchOUFileControl.SearchResults.Last
            End If
        End If
    End Function
    ''' <summary>
    ''' Chooses the localized heading for a result group by the searched node type, with the search
    ''' text inserted. Node types not listed return Nothing.
    ''' </summary>
    Private Function GetSearchResultNodeText(ByVal searchFor As Fundamentals.Enums.NodeType, ByVal searchWhat As String) As String
        Select Case searchFor
            Case Fundamentals.Enums.NodeType.Department
                Return Label.GetLabel("@Search_SearchResultsInDepartments", New String() {searchWhat})
            Case Fundamentals.Enums.NodeType.ArchiveCabinet
                Return Label.GetLabel("@Search_SearchResultsInArchiveCabinets", New String() {searchWhat})
            Case Fundamentals.Enums.NodeType.Project
                Return Label.GetLabel("@Search_SearchResultsInProjects", New String() {searchWhat})
            Case Fundamentals.Enums.NodeType.Folder
                Return Label.GetLabel("@Search_SearchResultsInDocumentFolders", New String() {searchWhat})
            Case Fundamentals.Enums.NodeType.Document
                Return Label.GetLabel("@General_SearchResultsInDocuments", New String() {searchWhat})
        End Select
    End Function

    ''' <summary>
    ''' Builds the dialog's top-level nodes. In order, these are the recently-used-projects root,
    ''' the first root-level department, and the favourite-folders root. It also stores the deferred
    ''' queries that LoadNextlevel later uses for the virtual roots.
    ''' </summary>
    Protected Overrides Function LoadInitialValues() As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        ' The number of MRU entries comes from the user's value of the MRU-on-page setting,
        ' converted by GetMRUOnPage.
        Dim MRUOnPage As Integer = GartaNia.Fundamentals.Model.Setting.Values.GetMRUOnPage(DirectCast(GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.MRUonOUFilePage).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting))

        ' One call loads every root-level object: MRU entries for this move type, favourites,
        ' departments and, in new-version mode, documents. The queries below only partition this
        ' list.
        Dim GartaNiaObjectListAll As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase) = Fundamentals.Model.Nodes.NodeBase.LoadMixedObjectsMoveRootLevel(MyApplication.Provider, MRUMoveType, MRUOnPage, LoadMruFiles, LoadDocuments)

        ' Where is deferred, so these properties hold queries over GartaNiaObjectListAll that are
        ' re-run each time they are enumerated, not snapshots.
        MRULocations = GartaNiaObjectListAll.Where(Function(N) N.Parent = Fundamentals.Enums.VirtualNodeType.RootRecentlyUsedMoveLocations)
        FavouriteFolders = GartaNiaObjectListAll.Where(Function(N) (N.ParentNodeType = Fundamentals.Enums.TableId.Table135_FavouriteFolders) And N.Parent = Fundamentals.Enums.VirtualNodeType.RootFavouriteFolders)

        MRUFileLocations = GartaNiaObjectListAll.Where(Function(N) N.Parent = Fundamentals.Enums.VirtualNodeType.Projects)

        ' Because LoadMruFiles is always True, this virtual root is always present. Its children
        ' come from MRUFileLocations when it is expanded.
        If LoadMruFiles Then
            Dim vNode As GartaNia.Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(MyApplication.Provider, Fundamentals.Enums.VirtualNodeType.Projects)
            vNode.AutoExpand = False
            vNode.Name = Label.GetLabel("@General_RecentlyUsedProjects")
            vNode.HasChildren = True
            newObjectList.Add(vNode)
        End If

        ' Only departments at root level (Parent 0) are considered, and at most the first one is
        ' added.
        Dim nodeList As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase) = GartaNiaObjectListAll.Where(Function(N) N.Parent = 0 And N.NodeType = Fundamentals.Enums.NodeType.Department)

        If Not nodeList Is Nothing AndAlso nodeList.Count > 0 Then
            Dim departmentNode = nodeList.ElementAtOrDefault(0)
            departmentNode.AutoExpand = False
            departmentNode.HasChildren = True
            newObjectList.Add(departmentNode)
        End If

        ' The favourite-folders root is always added. Its children come from the FavouriteFolders
        ' query on expansion.
        Dim virtualNodeFavouriteFolders As Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(MyApplication.Provider, Fundamentals.Enums.VirtualNodeType.RootFavouriteFolders)
        virtualNodeFavouriteFolders.AutoExpand = False
        virtualNodeFavouriteFolders.Name = Label.GetLabel("@General_FavouriteFolders")
        virtualNodeFavouriteFolders.HasChildren = True
        newObjectList.Add(virtualNodeFavouriteFolders)

        Return newObjectList
    End Function

    ''' <summary>
    ''' Builds fresh FavouriteFolderNode copies of each favourite rather than adding the loaded
    ''' nodes themselves. Every item must be a FavouriteFolderNode, because TableId, and
    ''' HasChildDocuments in document mode, are read through DirectCast.
    ''' </summary>
    Private Function FillFavouriteFolders(ByVal folderList As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)) As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        For Each folder In folderList
            Dim _node = Fundamentals.Model.Nodes.FavouriteFolderNode.Create(MyApplication.Provider)
            With _node
                .Id = folder.Id
                .Name = folder.Name
                .Parent = folder.Parent
                .ParentNodeType = folder.ParentNodeType
                .NodeType = folder.NodeType
                .AutoExpand = False
                If ShowDocuments Then
                    ' In document mode a favourite counts as expandable when it has sub-nodes or
                    ' child documents, so folders that hold only documents can still be opened.
                    .HasChildren = folder.HasChildren Or DirectCast(folder, Fundamentals.Model.Nodes.FavouriteFolderNode).HasChildDocuments
                Else
                    .HasChildren = folder.HasChildren
                End If
                .TableId = DirectCast(folder, Fundamentals.Model.Nodes.FavouriteFolderNode).TableId
                .Description = folder.Description
                .Path = folder.Path
            End With
            newObjectList.Add(_node)
        Next

        Return newObjectList

    End Function

    ''' <summary>
    ''' Adds the loaded MRU nodes themselves, not copies, after changing them in place: each is
    ''' collapsed and marked expandable.
    ''' </summary>
    Private Function FillMRUMoveLocations(ByVal MRUNodeList As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)) As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        For Each mRUNode In MRUNodeList
            mRUNode.AutoExpand = False
            mRUNode.HasChildren = True 'ALWAYS HAS CHILDREN
            newObjectList.Add(mRUNode)
        Next
        Return newObjectList

    End Function

    ''' <summary>
    ''' Adds the loaded recently-used project nodes themselves after changing them in place. In
    ''' document mode each item must be a File, because HasChildDocuments is read through
    ''' DirectCast.
    ''' </summary>
    Private Function FillMRUFileLocations(ByVal MRUNodeList As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)) As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        For Each mRUNode In MRUNodeList
            mRUNode.AutoExpand = False
            mRUNode.HasChildren = True 'ALWAYS HAS CHILDREN
            If ShowDocuments Then
                mRUNode.HasChildren = mRUNode.HasChildren Or DirectCast(mRUNode, Fundamentals.Model.Nodes.File).HasChildDocuments
            End If

            newObjectList.Add(mRUNode)
        Next

        Return newObjectList

    End Function

    ''' <summary>
    ''' Called when a tree node is expanded. It returns that node's children, or an empty list when
    ''' the node is Nothing or already has child nodes, so each node loads only once.
    ''' </summary>
    Protected Overrides Function LoadNextlevel(ByVal parentNode As DevComponents.AdvTree.Node) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

        If Not parentNode Is Nothing AndAlso parentNode.Nodes.Count = 0 Then

            ' FIRST CHECK FOR VIRTUAL ROOT NODES ELSE CHECK FOR SINGLE NODE CHILDREN 
            If TypeOf parentNode.Tag Is Fundamentals.Model.Nodes.VirtualNode Then
                Dim parentVnode As Fundamentals.Model.Nodes.VirtualNode = parentNode.Tag
                ' Virtual roots take their children from the deferred queries set up in
                ' LoadInitialValues. Other virtual node types get no children here.
                If parentVnode.VirtualNodeType = Fundamentals.Enums.VirtualNodeType.RootFavouriteFolders Then
                    newObjectList.AddRange(FillFavouriteFolders(FavouriteFolders))
                ElseIf parentVnode.VirtualNodeType = Fundamentals.Enums.VirtualNodeType.RootRecentlyUsedMoveLocations Then
                    newObjectList.AddRange(FillMRUMoveLocations(MRULocations))
                ElseIf parentVnode.VirtualNodeType = Fundamentals.Enums.VirtualNodeType.Projects Then
                    newObjectList.AddRange(FillMRUFileLocations(MRUFileLocations))
                End If

            ElseIf TypeOf parentNode.Tag Is Fundamentals.Model.Nodes.FavouriteFolderNode Then
                Dim vParentNode As Fundamentals.Model.Nodes.FavouriteFolderNode = parentNode.Tag
                ' Favourites are expanded through the favourite-folders table. The result is then
                ' filtered, and in location mode any document folders and documents are also
                ' removed.
                Dim favoriteTree = Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, vParentNode.Id, Fundamentals.Enums.TableId.Table135_FavouriteFolders, Fundamentals.Enums.TableId.Table135_FavouriteFolders, Fundamentals.Enums.TreeType.Management, 0, 0, Fundamentals.Enums.NodeType.Undefined, False, "", -2, 0, Fundamentals.Enums.NodeType.Undefined, 0, True, ShowShortCuts, True, ShowDocuments, False, False, False, "").ToList
                ' Removes favourites whose TableId is not explorer bars, GartaNia objects or the
                ' free table.
                favoriteTree.RemoveAll(AddressOf FilterFavouriteFolders)
                If Not ShowDocuments Then
                    favoriteTree.RemoveAll(AddressOf IsFavouriteDocumentFolderOrDocument)
                End If
                newObjectList = GenericNodeListToGartaniaObjectList(favoriteTree)
            Else
                ' Every other node loads its children by its own Id and NodeType, with documents
                ' included only in document mode.
                Dim sNode As Fundamentals.Model.Nodes.NodeBase = parentNode.Tag

                newObjectList = Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, sNode.Id, sNode.NodeType, sNode.NodeType, Fundamentals.Enums.TreeType.Management, 0, 0, Fundamentals.Enums.NodeType.Undefined, False, "", -2, 0, Fundamentals.Enums.NodeType.Undefined, 0, True, ShowShortCuts, False, ShowDocuments, False, False, False, "")
            End If
        End If
        Return newObjectList
    End Function

    ''' <summary>
    ''' Returns True, meaning remove, for a favourite whose TableId is not explorer bars, GartaNia
    ''' objects or the free table. Non-favourite nodes are kept.
    ''' </summary>
    Private Function FilterFavouriteFolders(ByVal node As Fundamentals.Model.Nodes.NodeBase) As Boolean
        ' Nodes that are not favourites skip the If and return the Boolean default, False, so
        ' RemoveAll keeps them.
        If TypeOf node Is Fundamentals.Model.Nodes.FavouriteFolderNode Then
            Dim favFolder = DirectCast(node, Fundamentals.Model.Nodes.FavouriteFolderNode)
            If favFolder.TableId <> Fundamentals.Enums.TableId.Table99_Explorerbars AndAlso favFolder.TableId <> Fundamentals.Enums.TableId.Table4_GartaNiaObjects AndAlso favFolder.TableId <> Fundamentals.Enums.TableId.Table5_the_Free_table Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Marks for removal favourites stored in the free table and plain documents. It is used only
    ''' in location mode, where documents cannot be picked.
    ''' </summary>
    Private Function IsFavouriteDocumentFolderOrDocument(ByVal node As Fundamentals.Model.Nodes.NodeBase) As Boolean
        If TypeOf node Is Fundamentals.Model.Nodes.FavouriteFolderNode Then
            If DirectCast(node, Fundamentals.Model.Nodes.FavouriteFolderNode).TableId = Fundamentals.Enums.TableId.Table5_the_Free_table Then
                Return True
            Else
                Return False
            End If
        End If
        If TypeOf node Is Fundamentals.Model.Nodes.Document Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Copies the list into the tree's list type. In document mode it also widens HasChildren on
    ''' File and FileFolder nodes to include child documents, so folders that hold only documents
    ''' stay expandable.
    ''' </summary>
    Private Function GenericNodeListToGartaniaObjectList(ByVal nodeList As List(Of Fundamentals.Model.Nodes.NodeBase)) As Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Dim newObjectList As New Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        For Each node In nodeList
            If ShowDocuments Then
                If TypeOf node Is Fundamentals.Model.Nodes.File Then
                    DirectCast(node, Fundamentals.Model.Nodes.File).HasChildren = node.HasChildren Or DirectCast(node, Fundamentals.Model.Nodes.File).HasChildDocuments
                ElseIf TypeOf node Is Fundamentals.Model.Nodes.FileFolder Then
                    DirectCast(node, Fundamentals.Model.Nodes.FileFolder).HasChildren = node.HasChildren Or DirectCast(node, Fundamentals.Model.Nodes.FileFolder).HasChildDocuments
                End If
            End If
            newObjectList.Add(node)
        Next
        Return newObjectList
    End Function


    ''' <summary>
    ''' In new-version mode a document node gets a rich tooltip with its created, edited and version
    ''' details. Every other node uses the base tooltip.
    ''' </summary>
    Protected Overrides ReadOnly Property ToolTipInfo(ByVal node As DevComponents.AdvTree.Node) As DevComponents.DotNetBar.SuperTooltipInfo
        Get
            If Attachment.ActionType = OutlookDocumentAttachmentClass.AttachmentActionType.NewVersionToDocument AndAlso
    node.Tag IsNot Nothing AndAlso TypeOf node.Tag Is Fundamentals.Model.Nodes.Document Then
                Dim currentDoc As Fundamentals.Model.Nodes.Document = TryCast(node.Tag, Fundamentals.Model.Nodes.Document)
                Return CreateToolTipInfoForDocument(currentDoc)
            End If

            Return MyBase.ToolTipInfo(node)
        End Get
    End Property

    Private Function CreateToolTipInfoForDocument(ByRef currentDoc As Fundamentals.Model.Nodes.Document) As DevComponents.DotNetBar.SuperTooltipInfo
        Dim documentTooltip = New DevComponents.DotNetBar.SuperTooltipInfo
        documentTooltip.HeaderText = Nothing
        documentTooltip.FooterText = Nothing
        documentTooltip.BodyImage = GetImageByDocumentNode(currentDoc)
        ' The body uses the SuperTooltip markup for bold text and line breaks. The version is
        ' shown as major.minor, so MajorVersion 3 and MinorVersion 1 give "3.1".
        documentTooltip.BodyText = String.Format("<strong>Created:</strong> {0} {1} <br/><strong>Last edited:</strong> {2} {3} <br/><strong>Version:</strong> {4}.{5}", currentDoc.Created_LocalTime, currentDoc.CreatedBy, currentDoc.LastEdited_LocalTime, currentDoc.LastEditedBy, currentDoc.MajorVersion, currentDoc.MinorVersion)
        Return documentTooltip
    End Function

    ''' <summary>
    ''' Builds a 16-pixel icon for the document, with overlays for shortcut, lock, confidential,
    ''' signing and greyscale. Any exception is logged and Nothing is returned, and a failure while
    ''' logging is swallowed too.
    ''' </summary>
    Private Function GetImageByDocumentNode(ByVal documentNode As Fundamentals.Model.Nodes.Document) As System.Drawing.Bitmap
        Try
            Dim img As Fundamentals.Enums.Images = Nothing
            Dim bmp As Bitmap = Nothing
            ' When the extension is empty, img keeps its default enum value. That value is also
            ' the fallback image used below.
            If Not documentNode Is Nothing Then
                If Not String.IsNullOrEmpty(documentNode.Extension) Then
                    img = Fundamentals.Model.Document.GetImageWithIgnoreShortcutAndLock(documentNode)
                End If
                bmp = Client.Icons.DocumentImages.GetBitmapForDocument(New Client.Icons.DocumentImageParams() With {.ImageEnum = img, .Extension = documentNode.Extension.ToLower, .ImageResolution = Fundamentals.Enums.ImageResolution.Ressource16, .IsShortcut = documentNode.IsShortCut, .IsLocked = documentNode.Locked, .IsConfidential = documentNode.ShowDocumentAsConfidential, .CertifiedBySigning = documentNode.CertifiedBySigning, .ConvertToBlackAndWhite = documentNode.ShowIconInGreyTone}, documentNode)
            End If
            ' When the document icon builder returns nothing, or documentNode was Nothing, the
            ' plain image for img is used.
            If bmp Is Nothing Then
                bmp = Images.GetBitmap(img, Fundamentals.Enums.ImageResolution.Ressource16)
            End If
            Return bmp
        Catch ex As Exception
            ' The log entry includes both the exception text and the current stack trace.
            Try
                Dim errorText As String = ex.ToString & vbNewLine & Environment.StackTrace
                Fundamentals.Model.Log.LogException.MultipleLog(MyApplication.Provider, "119298 05", errorText, Fundamentals.Model.Log.ExceptionType.Client, False, 5)
            Catch
            End Try
        End Try
        Return Nothing
    End Function

    Private Sub SelectGartaNiaItem_Load(sender As Object, e As EventArgs)
        ' Object Path
        Dim colhead1 As New DevComponents.AdvTree.ColumnHeader
        ' The first column stretches to fill the width, and the second is fixed at 200 pixels.
        colhead1.StretchToFill = True

        AdvTree1.Columns.Add(colhead1)

        ' Object Gartania
        Dim colhead2 As New DevComponents.AdvTree.ColumnHeader
        colhead2.Width.Absolute = 200
        AdvTree1.Columns.Add(colhead2)

        ' Document mode retitles the form and hides every create button, since a new folder or
        ' file cannot be the target there. The agenda-folder button is always hidden and disabled.
        If ShowDocuments Then
            Me.Text = Label.GetLabel("@Workflow_SelectDocument")
        End If
        SaveButtonItem.Text = Label.GetLabel("@General_Select")
        SaveButtonItem.Image = My.Resources.OK_16x16

        CreateNewFileButton.Visible = Not ShowDocuments
        CreateNewFolderButton.Visible = Not ShowDocuments
        CreateNewDocumentFolderButton.Visible = Not ShowDocuments
        CreateNewMediaFolderButton.Visible = Not ShowDocuments
        CreateNewEmailFolderButton.Visible = Not ShowDocuments
        CreateNewAgendaFolderButton.Visible = False
        CreateNewAgendaFolderButton.Enabled = False
    End Sub
    ''' <summary>
    ''' Setting DialogResult on a modally shown form closes it with OK. The Select button can only
    ''' be used when GetSaveButtonState allowed it.
    ''' </summary>
    Private Sub Me_SaveButtonClick() Handles MyBase.SaveButtonClick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Creates a new file under the selected node through the action framework. A virtual node is
    ''' passed as Id 0, and its type, name and parent are still copied from the node.
    ''' </summary>
    Private Sub CreateNewFileButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim fa As New FileAction
        fa.Job = Fundamentals.Enums.Job.NewFile
        fa.OpenerType = Action.OpenerType.GUI
        If TypeOf SelectedNode Is Fundamentals.Model.Nodes.VirtualNode Then
            fa.Id = 0
        Else
            fa.Id = SelectedNode.Id
        End If
        fa.Type = SelectedNode.NodeType
        fa.Name = SelectedNode.Name
        fa.ParentId = SelectedNode.Parent
        fa.ParentType = SelectedNode.ParentNodeType

        Dim r = New Action(fa).Execute


        If r = Windows.Forms.DialogResult.OK Then
            Dim expandNode = True

            ' expandNode becomes False only when the node was collapsed and had no child nodes. In
            ' that case the node is only expanded, and the new file is not added by hand.
            If Not Me.SelectedTreeNode.Expanded Then
                If Not Me.SelectedTreeNode.HasChildNodes Then
                    expandNode = False

                End If
                Me.SelectedTreeNode.Expand()
            End If
            If expandNode Then
                Dim newId = fa.ActionId
                ' fa.ActionId holds the id of the file the action created, and the file is
                ' reloaded from the store by that id.
                Dim newDocument As Fundamentals.Model.Nodes.File = Fundamentals.Model.File.LoadNodeById(MyApplication.Provider, newId)
                If newDocument IsNot Nothing Then
                    Dim father As DevComponents.AdvTree.Node = Me.SelectedTreeNode
                    ' In document mode a new file that already holds documents is marked
                    ' expandable.
                    If ShowDocuments AndAlso newDocument.HasChildDocuments Then
                        newDocument.HasChildren = True
                    End If
                    Dim newNode As DevComponents.AdvTree.Node = AddNode(father, newDocument, True)
                    If newNode IsNot Nothing Then
                        ' Clearing the selection first makes assigning the new node a real change
                        ' of selection.
                        Me.AdvTree1.SelectedNode = Nothing
                        Me.AdvTree1.SelectedNode = newNode
                        Me.AdvTree1.Update()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles four create-folder buttons, told apart by sender to pick the job. A sender matching
    ''' none of them leaves Job at its default.
    ''' </summary>
    Private Sub CreateNewDocumentFolderButton_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim ffa As New FileFolderAction
        If sender Is CreateNewDocumentFolderButton Then
            ffa.Job = Fundamentals.Enums.Job.NewFileFolder
        ElseIf sender Is CreateNewMediaFolderButton Then
            ffa.Job = Fundamentals.Enums.Job.NewMediaFolder
        ElseIf sender Is CreateNewEmailFolderButton Then
            ffa.Job = Fundamentals.Enums.Job.NewEmailFolder
        ElseIf sender Is CreateNewAgendaFolderButton Then
            ffa.Job = Fundamentals.Enums.Job.NewAgendaFolder
        End If

        ffa.OpenerType = Action.OpenerType.GUI
        ' A virtual node is passed as Id 0, as in CreateNewFileButton_Click.
        If TypeOf SelectedNode Is Fundamentals.Model.Nodes.VirtualNode Then
            ffa.Id = 0
        Else
            ffa.Id = SelectedNode.Id
        End If
        ffa.Type = SelectedNode.NodeType
        ffa.Name = SelectedNode.Name
        ffa.ParentId = SelectedNode.Parent
        ffa.ParentType = SelectedNode.ParentNodeType

        Dim r = New Action(ffa).Execute


        If r = Windows.Forms.DialogResult.OK Then
            Dim newFileFolder As Fundamentals.Model.FileFolder = ffa.CurrentFileFolder
            If newFileFolder IsNot Nothing Then
                ' The new folder is reloaded from the store by its id before a tree node is built
                ' from it. If the reload finds nothing, no node is added.
                Dim checkFileFolder = Fundamentals.Model.FileFolder.LoadById(MyApplication.Provider, newFileFolder.Id, False)
                If checkFileFolder IsNot Nothing Then
                    Dim MyFileFolder = Fundamentals.Model.Nodes.FileFolder.Create(checkFileFolder)

                    ' The folder's FileID comes from the selected File's Id or the selected
                    ' FileFolder's FileID. For any other selection it stays -1.
                    Dim fileID As Int32 = -1
                    If TypeOf SelectedNode Is Fundamentals.Model.Nodes.File Then
                        fileID = DirectCast(SelectedNode, Fundamentals.Model.Nodes.File).Id
                    ElseIf TypeOf SelectedNode Is Fundamentals.Model.Nodes.FileFolder Then
                        fileID = DirectCast(SelectedNode, Fundamentals.Model.Nodes.FileFolder).FileID
                        If fileID > 0 Then
                            Fundamentals.Model.File.LoadById(MyApplication.Provider, fileID, False, False, True, True, False, False)
                        End If
                    End If
                    ' The new node is added under the selected tree node and then selected, using
                    ' the same clear-then-set step as for new files.
                    MyFileFolder.FileID = fileID
                    Dim newnode As DevComponents.AdvTree.Node = AddNode(Me.SelectedTreeNode, MyFileFolder, True)
                    If newnode IsNot Nothing Then
                        Me.AdvTree1.SelectedNode = Nothing
                        Me.AdvTree1.SelectedNode = newnode
                        Me.AdvTree1.Update()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The crumb bar exists only in new-version mode, so both uses are guarded against Nothing.
    ''' </summary>
    Private Sub OUTree_PathChanged() Handles AdvTree1.PathChanged
        If ExplorerTreeViewPathSelector IsNot Nothing Then ExplorerTreeViewPathSelector.Visible = True
        If Not Me.AdvTree1.SelectedNode Is Nothing Then
            Me.AdvTree1.SelectedNode.EnsureVisible()
        End If
        If ExplorerTreeViewPathSelector IsNot Nothing Then ExplorerTreeViewPathSelector.Refresh()
    End Sub

    Private Sub SelectGartaNiaItem_Shown(sender As Object, e As EventArgs)
        ' Define max height
        ' If the screen is small, set it to the max available
        Dim availableScreenBounds = FormState.GetCurrentScreenBounds()
        ' Caps the height at the screen height minus 10 pixels. For example, an 800-pixel form on
        ' a 768-pixel screen becomes 758.
        If Me.Height > availableScreenBounds.Height - 10 Then
            Me.Height = availableScreenBounds.Height - 10
        End If

        ' Expand node if initial node is set
        If Not InitialNode Is Nothing Then
            ' Expands the tree to the initial node in the management tree.
            ExpandNode(InitialNode.NodeType, InitialNode.Id, Fundamentals.Enums.TreeType.Management, True)
        End If

        ' Focus goes to the search box, so the user can type a search at once.
        SearchOUFileControl.SelectSearchTextBox()
        _WasShown = True
    End Sub

    Private Sub EnableHelpSupport()

    End Sub
End Class
End Namespace
