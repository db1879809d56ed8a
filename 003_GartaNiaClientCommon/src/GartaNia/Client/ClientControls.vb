' The client's object forms, dialogs, trees and lists that the import wizards use and no file of
' the sources holds. Written from their callers (the designer settings included): only the members
' they use, each doing its plain job on the model of 009.

Namespace Global.GartaNia.Client.UserInterface.Designer
    ''' <summary>
    ''' The form of a file (a case): its title, number and description, built for the file type's
    ''' design form. Saving writes the file; File then holds the saved file.
    ''' </summary>
    Public Class FileFormDesign
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _TitleBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _NumberBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DescriptionBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Multiline = True}

        Public Sub New(form As Global.GartaNia.Fundamentals.Model.MetaForms.Form, file As Global.GartaNia.Fundamentals.Model.File, typeOpenForm As NewModelFormDesignBase.OpenFormMode, Optional title As String = "")
            Me.Form = form
            Me.File = file
            Me.TypeOpenForm = typeOpenForm
            ObjectData = file
            Key = If(file IsNot Nothing AndAlso file.Id > 0, "Project_" & file.Id.ToString(), "Project_New_" & Guid.NewGuid().ToString())
            Size = New System.Drawing.Size(480, 320)
            Dim saveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Save")}
            Controls.Add(_DescriptionBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Description")})
            Controls.Add(_NumberBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Number")})
            Controls.Add(_TitleBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Title")})
            Controls.Add(saveButton)
            If file IsNot Nothing Then
                _TitleBox.Text = If(String.IsNullOrEmpty(title), file.Title, title)
                _NumberBox.Text = file.Number
                _DescriptionBox.Text = file.Description
            End If
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property Form As Global.GartaNia.Fundamentals.Model.MetaForms.Form
        Public ReadOnly Property File As Global.GartaNia.Fundamentals.Model.File
        Public Property TypeOpenForm As NewModelFormDesignBase.OpenFormMode
        Public Property ReloadFileNumberAfterSave As Boolean = True

        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return File IsNot Nothing AndAlso File.Id > 0
        End Function

        Public Overrides Function ValidateAndSave() As Boolean
            If File Is Nothing OrElse IsReadOnly Then Return False
            If String.IsNullOrWhiteSpace(_TitleBox.Text) Then
                DocumentBaseErrorProvider.SetError(_TitleBox, Global.GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                IsValidated = False
                Return False
            End If
            File.Title = _TitleBox.Text.Trim()
            File.Number = _NumberBox.Text.Trim()
            File.Description = _DescriptionBox.Text
            File.Save(False, False, False)
            If ReloadFileNumberAfterSave Then _NumberBox.Text = File.Number
            AfterSaveSuccess()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The form of a document: its title and description, for the document type's design form.
    ''' Saving writes the values into the document, and the document to the database when
    ''' saveToDatabase.
    ''' </summary>
    Public Class DocumentFormDesign
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _TitleBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DescriptionBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Multiline = True}
        Private ReadOnly _SaveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom}
        Private ReadOnly _SaveToDatabase As Boolean

        Public Sub New(document As Global.GartaNia.Fundamentals.Model.Document, form As Global.GartaNia.Fundamentals.Model.MetaForms.Form, saveToDatabase As Boolean, Optional isReadOnly As Boolean = False, Optional showTitle As Boolean = True, Optional showDescription As Boolean = True)
            Me.Document = document
            Me.Form = form
            _SaveToDatabase = saveToDatabase
            Me.IsReadOnly = isReadOnly
            ObjectData = document
            Key = "Document_" & If(document Is Nothing, Guid.NewGuid().ToString(), document.Id.ToString())
            Size = New System.Drawing.Size(480, 300)
            Controls.Add(_DescriptionBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Description"), .Visible = showDescription})
            Controls.Add(_TitleBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Title"), .Visible = showTitle})
            Controls.Add(_SaveButton)
            _TitleBox.Visible = showTitle
            _DescriptionBox.Visible = showDescription
            If document IsNot Nothing Then
                _TitleBox.Text = document.Title
                _DescriptionBox.Text = document.Description
            End If
            AddHandler _SaveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property Document As Global.GartaNia.Fundamentals.Model.Document
        Public ReadOnly Property Form As Global.GartaNia.Fundamentals.Model.MetaForms.Form
        Public Property TypeOpenForm As NewModelFormDesignBase.OpenFormMode

        ''' <summary>The save button reads "Save" instead of "Create" for a new document.</summary>
        Public Property UseSaveLabelForCreateButton As Boolean

        Protected Overrides Sub OnLoad(e As EventArgs)
            _SaveButton.Text = Global.GartaNia.Client.Label.GetLabel(If(UseSaveLabelForCreateButton OrElse ObjectIsInDatabase(), "@General_Save", "@General_Create"))
            _SaveButton.Enabled = Not IsReadOnly
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return Document IsNot Nothing AndAlso Document.Id > 0
        End Function

        Public Overrides Function ValidateAndSave() As Boolean
            If Document Is Nothing OrElse IsReadOnly Then Return False
            Document.Title = _TitleBox.Text.Trim()
            Document.Description = _DescriptionBox.Text
            If _SaveToDatabase AndAlso Document.Id > 0 Then Document.Save(False, False, False)
            AfterSaveSuccess()
            Return True
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.FileFolder
    ''' <summary>The form of a file folder: its name and description; saving writes the folder.</summary>
    Public Class FileFolderEditField
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _NameBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DescriptionBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Multiline = True}
        Private _FileFolder As Global.GartaNia.Fundamentals.Model.FileFolder

        Public Sub New(fileFolder As Global.GartaNia.Fundamentals.Model.FileFolder, treeView As Global.GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView)
            Me.TreeView = treeView
            Size = New System.Drawing.Size(420, 240)
            Dim saveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Save")}
            Controls.Add(_DescriptionBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Description")})
            Controls.Add(_NameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Name")})
            Controls.Add(saveButton)
            Me.FileFolder = fileFolder
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property TreeView As Global.GartaNia.Client.UI.GartaniaTreeView.FileLocationTreeView
        Public Property IsOpenedFromOfficeAddIn As Boolean

        Public Property FileFolder As Global.GartaNia.Fundamentals.Model.FileFolder
            Get
                Return _FileFolder
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.FileFolder)
                _FileFolder = value
                ObjectData = value
                Key = "FileFolder_" & If(value Is Nothing, String.Empty, value.Id.ToString())
                _NameBox.Text = If(value Is Nothing, String.Empty, value.Name)
                _DescriptionBox.Text = If(value Is Nothing, String.Empty, value.Description)
            End Set
        End Property

        Public Overrides Function ValidateAndSave() As Boolean
            If _FileFolder Is Nothing OrElse IsReadOnly Then Return False
            If String.IsNullOrWhiteSpace(_NameBox.Text) Then
                DocumentBaseErrorProvider.SetError(_NameBox, Global.GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                Return False
            End If
            _FileFolder.Name = _NameBox.Text.Trim()
            _FileFolder.Description = _DescriptionBox.Text
            _FileFolder.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.OUFolder
    ''' <summary>The form of an OU folder: its name and description; saving writes the folder.</summary>
    Public Class OUFolderEditField
        Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private ReadOnly _NameBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DescriptionBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Multiline = True}

        Public Sub New(ouFolder As Global.GartaNia.Fundamentals.Model.OUFolder)
            Me.OUFolder = ouFolder
            ObjectData = ouFolder
            Key = "OUFolder_" & If(ouFolder Is Nothing, String.Empty, ouFolder.OUFolderId.ToString())
            Size = New System.Drawing.Size(420, 240)
            Dim saveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Save")}
            Controls.Add(_DescriptionBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Description")})
            Controls.Add(_NameBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Name")})
            Controls.Add(saveButton)
            If ouFolder IsNot Nothing Then
                _NameBox.Text = ouFolder.Name
                _DescriptionBox.Text = ouFolder.Description
            End If
            AddHandler saveButton.Click, Sub(sender As Object, e As EventArgs) SaveAndClose()
        End Sub

        Public ReadOnly Property OUFolder As Global.GartaNia.Fundamentals.Model.OUFolder

        Public Overrides Function ValidateAndSave() As Boolean
            If OUFolder Is Nothing OrElse IsReadOnly Then Return False
            If String.IsNullOrWhiteSpace(_NameBox.Text) Then
                DocumentBaseErrorProvider.SetError(_NameBox, Global.GartaNia.Client.Label.GetLabel("@Validation_RequiredFieldsAreNotFilledOut"))
                Return False
            End If
            OUFolder.Name = _NameBox.Text.Trim()
            OUFolder.Description = _DescriptionBox.Text
            OUFolder.Save()
            AfterSaveSuccess()
            Return True
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.UI.Forms.File
    ''' <summary>Asks for the type of a new file under the node parentId/parentType.</summary>
    Public Class NewFileDialog
        Inherits System.Windows.Forms.Form

        Private ReadOnly _TypeList As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .DisplayMember = "Name"}

        Public Sub New(parentId As Integer, parentType As Global.GartaNia.Fundamentals.Enums.NodeType)
            Me.ParentId = parentId
            Me.ParentType = parentType
            Text = Global.GartaNia.Client.Label.GetLabel("@General_NewFile")
            Size = New System.Drawing.Size(360, 400)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            Dim okButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Global.GartaNia.Client.Label.GetLabel("@General_OK"), .DialogResult = System.Windows.Forms.DialogResult.OK}
            Controls.Add(_TypeList)
            Controls.Add(okButton)
            AcceptButton = okButton
            AddHandler _TypeList.DoubleClick, Sub(sender As Object, e As EventArgs) DialogResult = System.Windows.Forms.DialogResult.OK
            If Global.GartaNia.Client.Common.MyApplication.Provider IsNot Nothing Then
                For Each fileType As Global.GartaNia.Fundamentals.Model.FileType In Global.GartaNia.Fundamentals.Model.FileType.LoadAllAllowed(Global.GartaNia.Client.Common.MyApplication.Provider)
                    _TypeList.Items.Add(fileType)
                Next
            End If
            If _TypeList.Items.Count > 0 Then _TypeList.SelectedIndex = 0
        End Sub

        Public ReadOnly Property ParentId As Integer
        Public ReadOnly Property ParentType As Global.GartaNia.Fundamentals.Enums.NodeType

        ''' <summary>The chosen file type; 0 when none is chosen.</summary>
        Public ReadOnly Property SelectedFileTypeId As Integer
            Get
                Dim fileType As Global.GartaNia.Fundamentals.Model.FileType = TryCast(_TypeList.SelectedItem, Global.GartaNia.Fundamentals.Model.FileType)
                Return If(fileType Is Nothing, 0, fileType.FileTypeId)
            End Get
        End Property

        ''' <summary>The contract the new file belongs to; 0 (none) as no contract is chosen here.</summary>
        Public ReadOnly Property SelectedContractId As Integer
    End Class
End Namespace

Namespace Global.GartaNia.Client.UI.GartaniaTreeView
    ''' <summary>
    ''' The tree of GartaNia locations (OUs, files, file folders) the wizards import into. Each
    ''' tree node holds its model node (NodeBase) in Tag; children are loaded from the provider
    ''' when a node is expanded (a "dummy" child marks a node whose children are not loaded yet).
    ''' Nodes can be checked and marked for verification; searches put their results at the root.
    ''' </summary>
    Public Class FileLocationTreeView
        Inherits GartaniaTreeView

        Private ReadOnly _NodesToVerify As New List(Of DevComponents.AdvTree.Node)

        Public Sub New()
            AddHandler BeforeExpand, AddressOf LoadChildrenOnExpand
        End Sub

        ' The designer's settings of the tree.
        Public Property AreEventsAllowed As Boolean = True
        Public Property CurrentContextMenu As System.Windows.Forms.ContextMenuStrip
        Public Property IsDailyMailAllowed As Boolean
        Public Property ParentId As Integer
        Public Property ParentType As Global.GartaNia.Fundamentals.Enums.NodeType
        Public Property SearchText As String
        Public Property ShowCheckBoxes As Boolean
        Public Property ShowFileShortCuts As Boolean
        Public Property SkipPermissions As Boolean
        Public Property SkipVirtualRootNode As Boolean
        Public Property CallFromWizard As Boolean
        Public Property AllowMultySelectByCTRLClick As Boolean
        Public Property AutoSelectLastUsedFolder As Boolean
        Public Property DestinationRootNode As DevComponents.AdvTree.Node

        ''' <summary>A tree node for model, with a dummy child when model has children.</summary>
        Public Overrides Function CreateTreeNode(model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As DevComponents.AdvTree.Node
            Dim node As New DevComponents.AdvTree.Node(model.Name) With {.Tag = model, .Tooltip = model.ToolTip, .CheckBoxVisible = ShowCheckBoxes}
            node.Image = Global.GartaNia.Client.Images.GetBitmap(model.Image)
            If model.HasChildren Then node.Nodes.Add(New DevComponents.AdvTree.Node() With {.Name = DummyNodeName})
            Return node
        End Function

        ''' <summary>
        ''' Loads the top level (under ParentId/ParentType) again; in the add-in's save wizard (IsDailyMailAllowed,
        ''' set by FillOutlookAddinTree) the add-in's root list, with the mail's recipients and its destination.
        ''' </summary>
        Public Sub RefreshWholeTree()
            Nodes.Clear()
            If Provider Is Nothing Then Return
            Dim level = If(IsDailyMailAllowed, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Provider, 0, Global.GartaNia.Fundamentals.Enums.NodeType.None, Global.GartaNia.Fundamentals.Enums.NodeType.RootNode, Global.GartaNia.Fundamentals.Enums.TreeType.OutlookLoadOnlyMyFiles,
                searchText:=SearchText, destinationFolderId:=ParentId, destinationFolderType:=ParentType, showShortCuts:=ShowFileShortCuts),
                Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Provider, ParentId, ParentType, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, showShortCuts:=ShowFileShortCuts))
            For Each model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In level
                Nodes.Add(CreateTreeNode(model))
            Next
        End Sub

        Private Sub LoadChildrenOnExpand(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs)
            If e.Node IsNot Nothing AndAlso RemoveDummyNode(e.Node.Nodes) > 0 Then
                UpdateChildNodes(e.Node, False, False, Nothing, False, Nothing)
            End If
        End Sub

        ''' <summary>Removes the "not loaded" mark from nodes; the number removed.</summary>
        Public Function RemoveDummyNode(nodes As DevComponents.AdvTree.NodeCollection) As Integer
            Dim removed As Integer = 0
            For i As Integer = nodes.Count - 1 To 0 Step -1
                If nodes(i).Name = DummyNodeName Then
                    nodes.RemoveAt(i)
                    removed += 1
                End If
            Next
            Return removed
        End Function

        ''' <summary>Adds a tree node for model under parent (at the top, or in name order) and returns it.</summary>
        Public Function InsertChildNode(parent As DevComponents.AdvTree.Node, model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, selectNode As Boolean, atTop As Boolean, Optional expand As Boolean = False) As DevComponents.AdvTree.Node
            Dim node As DevComponents.AdvTree.Node = CreateTreeNode(model)
            Dim target As DevComponents.AdvTree.NodeCollection = If(parent Is Nothing, Nodes, parent.Nodes)
            If atTop Then
                target.Insert(0, node)
            Else
                Dim index As Integer = 0
                While index < target.Count AndAlso String.Compare(target(index).Text, node.Text, StringComparison.CurrentCultureIgnoreCase) <= 0
                    index += 1
                End While
                target.Insert(index, node)
            End If
            If expand Then node.Expand()
            If selectNode Then SelectedNode = node
            Return node
        End Function

        ''' <summary>
        ''' Loads the children of parent from the provider again (or shows childNodes when given),
        ''' replacing the old ones.
        ''' </summary>
        Public Sub UpdateChildNodes(parent As DevComponents.AdvTree.Node, expand As Boolean, Optional keepSelection As Boolean = True, Optional childNodes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) = Nothing, Optional showDocuments As Boolean = False, Optional searchText As String = Nothing)
            Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(parent?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If model Is Nothing OrElse (Provider Is Nothing AndAlso childNodes Is Nothing) Then Return
            Dim selected As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = If(keepSelection, SelectedNodeBase, Nothing)
            parent.Nodes.Clear()
            Dim children As IEnumerable(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) = childNodes
            If children Is Nothing Then children = Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Provider, model.Id, model.NodeType, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, searchText:=If(searchText, ""), showShortCuts:=ShowFileShortCuts, showDocuments:=showDocuments)
            For Each child As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In children
                Dim childNode As DevComponents.AdvTree.Node = CreateTreeNode(child)
                parent.Nodes.Add(childNode)
                If selected IsNot Nothing AndAlso selected.Id = child.Id AndAlso selected.NodeType = child.NodeType Then SelectedNode = childNode
            Next
            If expand Then parent.Expand()
        End Sub

        ''' <summary>Puts model (e.g. a saved file) into node and shows its new name.</summary>
        Public Sub UpdateNode(node As DevComponents.AdvTree.Node, model As Object)
            If node Is Nothing Then Return
            Dim nodeModel As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(model, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If nodeModel Is Nothing AndAlso TypeOf model Is Global.GartaNia.Fundamentals.Model.File Then
                nodeModel = Global.GartaNia.Fundamentals.Model.Nodes.File.Create(DirectCast(model, Global.GartaNia.Fundamentals.Model.File))
            End If
            If nodeModel Is Nothing Then Return
            node.Tag = nodeModel
            node.Text = nodeModel.Name
            node.Tooltip = nodeModel.ToolTip
        End Sub

        ''' <summary>Selects (and shows) DestinationRootNode.</summary>
        Public Sub SelectDestinationFolder()
            If DestinationRootNode Is Nothing Then Return
            DestinationRootNode.EnsureVisible()
            SelectedNode = DestinationRootNode
        End Sub

        Private Iterator Function AllNodes(collection As DevComponents.AdvTree.NodeCollection) As IEnumerable(Of DevComponents.AdvTree.Node)
            For Each node As DevComponents.AdvTree.Node In collection
                Yield node
                For Each child As DevComponents.AdvTree.Node In AllNodes(node.Nodes)
                    Yield child
                Next
            Next
        End Function

        ''' <summary>Unchecks every checked node except keep.</summary>
        Public Sub UncheckAllCheckedNodes(keep As DevComponents.AdvTree.Node)
            For Each node As DevComponents.AdvTree.Node In AllNodes(Nodes).ToList()
                If node IsNot keep AndAlso node.Checked Then node.Checked = False
            Next
        End Sub

        ''' <summary>Unchecks the checked nodes of the daily mail.</summary>
        Public Sub UncheckDailyMailNode()
            For Each node As DevComponents.AdvTree.Node In AllNodes(Nodes).ToList()
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If node.Checked AndAlso model IsNot Nothing AndAlso model.IsDailyMailNode Then node.Checked = False
            Next
        End Sub

        ''' <summary>Unchecks the checked nodes that are not of the daily mail.</summary>
        Public Sub UncheckAllNotDailyMailNodes()
            For Each node As DevComponents.AdvTree.Node In AllNodes(Nodes).ToList()
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If node.Checked AndAlso (model Is Nothing OrElse Not model.IsDailyMailNode) Then node.Checked = False
            Next
        End Sub

        ''' <summary>Unchecks the other nodes that show the same object (id and type) as keep.</summary>
        Public Sub UncheckAllNodesByIdAndType(id As Integer, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, keep As DevComponents.AdvTree.Node)
            For Each node As DevComponents.AdvTree.Node In AllNodes(Nodes).ToList()
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If node IsNot keep AndAlso node.Checked AndAlso model IsNot Nothing AndAlso model.Id = id AndAlso model.NodeType = nodeType Then node.Checked = False
            Next
        End Sub

        Public Sub ClearVerifyNodesList()
            _NodesToVerify.Clear()
        End Sub

        ''' <summary>Marks the tree node (a checked import location) for verification.</summary>
        Public Sub AddNodeToVerify(node As DevComponents.AdvTree.Node)
            If node IsNot Nothing AndAlso Not _NodesToVerify.Contains(node) Then _NodesToVerify.Add(node)
        End Sub

        Public Sub RemoveNodeToVerify(node As DevComponents.AdvTree.Node)
            _NodesToVerify.Remove(node)
        End Sub

        ''' <summary>The tree nodes marked for verification (the checked import locations).</summary>
        Public ReadOnly Property NodesToVerify As IList(Of DevComponents.AdvTree.Node)
            Get
                Return _NodesToVerify.AsReadOnly()
            End Get
        End Property

        ''' <summary>Shows the locations whose name holds text at the root; the number found.</summary>
        Public Function SearchByFreeText(text As String, ByRef warningMessage As String) As Integer
            Return SearchRoot(text, warningMessage, Function(model) model.Name IsNot Nothing AndAlso model.Name.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
        End Function

        ''' <summary>Shows the files whose number starts with number at the root; the number found.</summary>
        Public Function SearchByNumber(number As String, ByRef warningMessage As String) As Integer
            Return SearchRoot(number, warningMessage, Function(model) model.Name IsNot Nothing AndAlso model.Name.StartsWith(number, StringComparison.CurrentCultureIgnoreCase))
        End Function

        ''' <summary>Shows the locations that name the contact at the root; the number found.</summary>
        Public Function SearchByContact(contact As String, ByRef warningMessage As String) As Integer
            Return SearchByFreeText(contact, warningMessage)
        End Function

        ''' <summary>As SearchByContact, for an address book account.</summary>
        Public Function SearchByAccountForAB(account As String, ByRef warningMessage As String) As Integer
            Return SearchByFreeText(account, warningMessage)
        End Function

        Private Function SearchRoot(text As String, ByRef warningMessage As String, matches As Func(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, Boolean)) As Integer
            warningMessage = String.Empty
            SearchText = text
            If String.IsNullOrWhiteSpace(text) Then
                RefreshWholeTree()
                NodeIsSearchResult = False
                Return 0
            End If
            If Provider Is Nothing Then Return 0
            Nodes.Clear()
            Dim found As Integer = 0
            For Each model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Provider, ParentId, ParentType, Global.GartaNia.Fundamentals.Enums.NodeType.Unknown, searchText:=text, showShortCuts:=ShowFileShortCuts)
                If matches(model) Then
                    Nodes.Add(CreateTreeNode(model))
                    found += 1
                End If
            Next
            NodeIsSearchResult = True
            NodeIsFound = found > 0
            If found = 0 Then warningMessage = Global.GartaNia.Client.Label.GetLabel("@Search_NothingFound")
            Return found
        End Function
    End Class

    ''' <summary>
    ''' The tree of the organisation (OUs, their folders and files) a location is picked in.
    ''' PathChanged follows every change of the selected node (the path shown above the tree).
    ''' </summary>
    Partial Public Class OU
        Inherits FileLocationTreeView

        Public Event PathChanged As EventHandler

        Public Sub New()
            AddHandler AfterNodeSelect, Sub(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs) RaiseEvent PathChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The tree shows the organisation's top level once it is on screen (its windows call no load).</summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Nodes.Count = 0 Then RefreshWholeTree()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.OU
    ''' <summary>
    ''' The documents of the location selected in a tree (AfterNodeSelect), listed by name; the
    ''' path of the location is shown in CrumbBar.
    ''' </summary>
    Public Class DocumentExplorer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _List As New System.Windows.Forms.ListView() With {.Dock = System.Windows.Forms.DockStyle.Fill, .View = System.Windows.Forms.View.Details, .FullRowSelect = True}

        Public Sub New()
            _List.Columns.Add(Global.GartaNia.Client.Label.GetLabel("@General_Name"), 300)
            Controls.Add(_List)
            Controls.Add(CrumbBar)
        End Sub

        ' The designer's settings of the list.
        Public Property CanGenerateEvent As Boolean = True
        Public Property FileStatusId As Integer
        Public Property FolderType As Global.GartaNia.Fundamentals.Model.FileFolder.FolderTypes
        Public Property IsClickedOnFreeSpace As Boolean
        Public Property IsOpenedFromFavouriteTab As Boolean
        Public Property LastRow As Integer = -1
        Public Property NameCellEditor As Object
        Public Property NodeName As String
        Public Property NodeTitle As String
        Public Property OUItemList As Object
        Public Property ParentNodeType As Global.GartaNia.Fundamentals.Enums.NodeType
        Public Property PathHintEnabled As Boolean
        Public Property TreeType As Global.GartaNia.Fundamentals.Enums.TreeType
        Public ReadOnly Property CrumbBar As New DevComponents.DotNetBar.CrumbBar() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 24}

        ''' <summary>Lists the documents of the selected location and shows its path.</summary>
        Public Sub AfterNodeSelect(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs)
            _List.Items.Clear()
            Dim location As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = If(e?.Node Is Nothing, Nothing, TryCast(e.Node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase))
            If location Is Nothing Then Return
            NodeName = location.Name
            ParentNodeType = location.NodeType
            CrumbBar.Text = e.Node.FullPath
            If Global.GartaNia.Client.Common.MyApplication.Provider Is Nothing Then Return
            For Each node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Global.GartaNia.Client.Common.MyApplication.Provider, location.Id, location.NodeType, Global.GartaNia.Fundamentals.Enums.NodeType.Document, showDocuments:=True)
                If TypeOf node Is Global.GartaNia.Fundamentals.Model.Nodes.Document Then
                    _List.Items.Add(New System.Windows.Forms.ListViewItem(node.Name) With {.Tag = node})
                End If
            Next
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.Search
    ''' <summary>
    ''' Searches files and OU folders by name: a text box and a search button; SearchPerformed
    ''' follows each search, with the found nodes in SearchResults.
    ''' </summary>
    Public Class MultipleMoveSearchOUFile
        Inherits System.Windows.Forms.UserControl

        Public Event SearchPerformed()

        Private ReadOnly _SearchBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}

        Public Sub New()
            Height = 26
            Dim searchButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 80, .Text = Global.GartaNia.Client.Label.GetLabel("@General_Search")}
            Controls.Add(_SearchBox)
            Controls.Add(searchButton)
            AddHandler searchButton.Click, Sub(sender As Object, e As EventArgs) Search()
            AddHandler _SearchBox.KeyDown, Sub(sender As Object, e As System.Windows.Forms.KeyEventArgs)
                                               If e.KeyCode = System.Windows.Forms.Keys.Enter Then Search()
                                           End Sub
        End Sub

        Public ReadOnly Property SearchResults As New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Public Property SearchForNodeType As Global.GartaNia.Fundamentals.Enums.NodeType = Global.GartaNia.Fundamentals.Enums.NodeType.File
        Public ReadOnly Property SearchString As String
            Get
                Return _SearchBox.Text.Trim()
            End Get
        End Property

        Public Sub SelectSearchTextBox()
            _SearchBox.Select()
            _SearchBox.SelectAll()
        End Sub

        ''' <summary>Finds the nodes of SearchForNodeType whose name holds the search text.</summary>
        Public Sub Search()
            SearchResults.Clear()
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing OrElse SearchString.Length = 0 Then Return
            For Each node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, 0, Global.GartaNia.Fundamentals.Enums.NodeType.TreeNull, SearchForNodeType, searchText:=SearchString)
                If node.Name IsNot Nothing AndAlso node.Name.IndexOf(SearchString, StringComparison.CurrentCultureIgnoreCase) >= 0 Then SearchResults.Add(node)
            Next
            RaiseEvent SearchPerformed()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.Dialogs
    ''' <summary>
    ''' Base of the dialogs that pick one GartaNia object from a tree (AdvTree1): the subclass gives
    ''' the first level (LoadInitialValues) and each next level (LoadNextlevel, loaded when a node is
    ''' expanded), the caption, the tooltips and when Select may be pressed (GetSaveButtonState).
    ''' Select (SaveButtonItem) raises SaveButtonClick; SelectedNode is then the chosen object.
    ''' </summary>
    Public Class SelectGartaNiaItemBase
        Inherits System.Windows.Forms.Form

        Public Event SaveButtonClick()

        Private Const DummyNodeName As String = "__dummy__"
        Protected Friend WithEvents AdvTree1 As New Global.GartaNia.Client.UI.GartaniaTreeView.OU() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Protected Friend ReadOnly MainTableLayoutPanel As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ColumnCount = 2, .RowCount = 2}
        Protected Friend ReadOnly SaveButtonItem As New DevComponents.DotNetBar.ButtonItem("SaveButtonItem")
        Private ReadOnly _SaveButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 100}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Right, .Width = 100, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Private _Loaded As Boolean

        Public Sub New()
            Size = New System.Drawing.Size(640, 520)
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            ShowInTaskbar = False
            MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
            MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
            MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100))
            MainTableLayoutPanel.Controls.Add(AdvTree1, 0, 1)
            MainTableLayoutPanel.SetColumnSpan(AdvTree1, 2)
            Dim buttons As New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 32}
            buttons.Controls.Add(_SaveButton)
            buttons.Controls.Add(_CancelButton)
            Controls.Add(MainTableLayoutPanel)
            Controls.Add(buttons)
            CancelButton = _CancelButton
            _CancelButton.Text = Global.GartaNia.Client.Label.GetLabel("@General_Cancel")
            AddHandler _SaveButton.Click, Sub(sender As Object, e As EventArgs) SaveButtonItem.RaiseClick()
            AddHandler SaveButtonItem.Click, Sub(sender As Object, e As EventArgs) RaiseEvent SaveButtonClick()
        End Sub

        Public Property AllowMultiSelect As Boolean

        Protected Overridable ReadOnly Property FormCaption As String
            Get
                Return Text
            End Get
        End Property

        Public Overridable ReadOnly Property ShowDocuments As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property ShowShortCuts As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overridable ReadOnly Property Description(gartaNiaObject As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As String
            Get
                Return gartaNiaObject.Description
            End Get
        End Property

        Protected Overridable ReadOnly Property ToolTip(gartaNiaObject As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As String
            Get
                Return gartaNiaObject.ToolTip
            End Get
        End Property

        Protected Overridable ReadOnly Property ToolTipInfo(node As DevComponents.AdvTree.Node) As DevComponents.DotNetBar.SuperTooltipInfo
            Get
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model Is Nothing Then Return Nothing
                Return New DevComponents.DotNetBar.SuperTooltipInfo() With {.HeaderText = model.Name, .BodyText = ToolTip(model)}
            End Get
        End Property

        Protected Overridable ReadOnly Property GetFormIcon As System.Drawing.Icon
            Get
                Return Global.GartaNia.Client.Common.MyApplication.GetGartaNiaIcon()
            End Get
        End Property

        ''' <summary>Select may be pressed when a node holding a GartaNia object is selected.</summary>
        Protected Overridable Function GetSaveButtonState(selectedTreeNode As DevComponents.AdvTree.Node) As Boolean
            Return selectedTreeNode IsNot Nothing AndAlso TypeOf selectedTreeNode.Tag Is Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
        End Function

        Protected Overridable Function LoadInitialValues() As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        End Function

        Protected Overridable Function LoadNextlevel(parentNode As DevComponents.AdvTree.Node) As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
        End Function

        Public ReadOnly Property SelectedTreeNode As DevComponents.AdvTree.Node
            Get
                Return AdvTree1.SelectedNode
            End Get
        End Property

        Public ReadOnly Property SelectedNode As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase
            Get
                Return TryCast(AdvTree1.SelectedNode?.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            End Get
        End Property

        ''' <summary>Adds a tree node for model at the root of tree; see AddNode(parent, ...).</summary>
        Protected Function AddNode(tree As DevComponents.AdvTree.AdvTree, model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, selectNode As Boolean) As DevComponents.AdvTree.Node
            Return AddNode(tree.Nodes, model, selectNode)
        End Function

        ''' <summary>Adds a tree node for model under parent; a node with children gets them on expanding.</summary>
        Protected Function AddNode(parent As DevComponents.AdvTree.Node, model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, selectNode As Boolean) As DevComponents.AdvTree.Node
            If parent Is Nothing Then Return AddNode(AdvTree1.Nodes, model, selectNode)
            RemoveDummy(parent)
            Return AddNode(parent.Nodes, model, selectNode)
        End Function

        Private Function AddNode(nodes As DevComponents.AdvTree.NodeCollection, model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase, selectNode As Boolean) As DevComponents.AdvTree.Node
            If model Is Nothing Then Return Nothing
            Dim node As New DevComponents.AdvTree.Node(model.Name) With {.Tag = model, .Tooltip = ToolTip(model)}
            node.Image = Global.GartaNia.Client.Images.GetBitmap(model.Image)
            If model.HasChildren Then node.Nodes.Add(New DevComponents.AdvTree.Node() With {.Name = DummyNodeName})
            nodes.Add(node)
            If selectNode Then AdvTree1.SelectedNode = node
            Return node
        End Function

        Private Function RemoveDummy(node As DevComponents.AdvTree.Node) As Boolean
            For i As Integer = node.Nodes.Count - 1 To 0 Step -1
                If node.Nodes(i).Name = DummyNodeName Then
                    node.Nodes.RemoveAt(i)
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>A virtual node (a group such as the search results) with the given text.</summary>
        Protected Function CreateVirtualNode(virtualNodeType As Global.GartaNia.Fundamentals.Enums.VirtualNodeType, text As String, hasChildren As Boolean, expandable As Boolean) As Global.GartaNia.Fundamentals.Model.Nodes.VirtualNode
            Dim node As Global.GartaNia.Fundamentals.Model.Nodes.VirtualNode = Global.GartaNia.Fundamentals.Model.Nodes.VirtualNode.Create(Global.GartaNia.Client.Common.MyApplication.Provider, virtualNodeType)
            node.Name = text
            node.HasChildren = hasChildren AndAlso expandable
            Return node
        End Function

        ''' <summary>Selects and expands the tree node of the object id/nodeType when it is shown.</summary>
        Protected Sub ExpandNode(nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer, treeType As Global.GartaNia.Fundamentals.Enums.TreeType, selectNode As Boolean)
            Dim found As DevComponents.AdvTree.Node = FindNode(AdvTree1.Nodes, nodeType, id)
            If found Is Nothing Then Return
            found.Expand()
            found.EnsureVisible()
            If selectNode Then AdvTree1.SelectedNode = found
        End Sub

        Private Function FindNode(nodes As DevComponents.AdvTree.NodeCollection, nodeType As Global.GartaNia.Fundamentals.Enums.NodeType, id As Integer) As DevComponents.AdvTree.Node
            For Each node As DevComponents.AdvTree.Node In nodes
                Dim model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.Id = id AndAlso model.NodeType = nodeType Then Return node
                Dim inner As DevComponents.AdvTree.Node = FindNode(node.Nodes, nodeType, id)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnLoad(e As EventArgs)
            If Not _Loaded Then
                _Loaded = True
                Text = FormCaption
                Icon = GetFormIcon
                _SaveButton.Text = If(String.IsNullOrEmpty(SaveButtonItem.Text), Global.GartaNia.Client.Label.GetLabel("@General_Select"), SaveButtonItem.Text)
                AdvTree1.Nodes.Clear()
                For Each model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In LoadInitialValues()
                    AddNode(AdvTree1.Nodes, model, False)
                Next
                _SaveButton.Enabled = GetSaveButtonState(AdvTree1.SelectedNode)
            End If
            MyBase.OnLoad(e)
        End Sub

        Private Sub AdvTree1_BeforeExpand(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles AdvTree1.BeforeExpand
            If e.Node IsNot Nothing AndAlso RemoveDummy(e.Node) Then
                For Each model As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In LoadNextlevel(e.Node)
                    AddNode(e.Node.Nodes, model, False)
                Next
            End If
        End Sub

        Private Sub AdvTree1_AfterNodeSelect(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles AdvTree1.AfterNodeSelect
            _SaveButton.Enabled = GetSaveButtonState(AdvTree1.SelectedNode)
        End Sub

        Private Sub AdvTree1_NodeDoubleClick(sender As Object, e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles AdvTree1.NodeDoubleClick
            If GetSaveButtonState(AdvTree1.SelectedNode) Then SaveButtonItem.RaiseClick()
        End Sub
    End Class
End Namespace
