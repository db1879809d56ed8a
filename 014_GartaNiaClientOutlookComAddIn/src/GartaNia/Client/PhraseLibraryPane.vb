' The phrase library control that the Word task pane and the Outlook form of the add-in host
' (PhraseLibraryADXWordTaskPane, PhraseLibraryADXOlForm), which the first commit lacks. It shows
' the phrase library of GartaNia (the TemplatesPhr tree) and asks its host, through events, to
' insert a phrase, paste a merge code or hand it the selected text; it stores that text as a new
' phrase or as a new version of the selected phrase.

Namespace Global.GartaNia.Client

    Public Class PhraseLibraryPane
        Inherits System.Windows.Forms.UserControl

        ''' <summary>What the selected text is stored as.</summary>
        Public Enum CreationTypes
            NewPhrase = 0
            NewMinorVersion = 1
            NewMajorVersion = 2
        End Enum

        ''' <summary>A phrase was fetched to documentPath; the host inserts it.</summary>
        Public Event DocumentLoaded(ByRef documentPath As String)
        ''' <summary>The host pastes the merge code of the phrase.</summary>
        Public Event MergeCodePasteRequested(ByVal phraseId As Integer)
        ''' <summary>The host shows the text as its title.</summary>
        Public Event LabelChangeRequested(ByVal label As String)
        ''' <summary>The host saves its selected text to a file and hands it to CreateNewDocument or UploadNewVersion.</summary>
        Public Event SelectionSaveRequested(ByVal creationType As CreationTypes)
        ''' <summary>The first level of the library has been loaded.</summary>
        Public Event TreeLoaded()

        Private ReadOnly _ToolStrip As New System.Windows.Forms.ToolStrip()
        Private ReadOnly _InsertButton As New System.Windows.Forms.ToolStripButton()
        Private ReadOnly _PasteMergeCodeButton As New System.Windows.Forms.ToolStripButton()
        Private ReadOnly _NewPhraseButton As New System.Windows.Forms.ToolStripButton()
        Private ReadOnly _NewVersionButton As New System.Windows.Forms.ToolStripButton()
        Private ReadOnly _RefreshButton As New System.Windows.Forms.ToolStripButton()
        Private ReadOnly _Tree As New System.Windows.Forms.TreeView()
        Private WithEvents _LoadWorker As System.ComponentModel.BackgroundWorker
        Private _ForcePasteMergeCode As Boolean

        Public Sub New()
            _InsertButton.Text = "Insert"
            _PasteMergeCodeButton.Text = "Merge code"
            _NewPhraseButton.Text = "New phrase"
            _NewVersionButton.Text = "New version"
            _RefreshButton.Text = "Refresh"
            _ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {_InsertButton, _PasteMergeCodeButton, _NewPhraseButton, _NewVersionButton, _RefreshButton})
            _Tree.Dock = System.Windows.Forms.DockStyle.Fill
            _Tree.HideSelection = False
            Controls.Add(_Tree)
            Controls.Add(_ToolStrip)
            AddHandler _InsertButton.Click, Sub() InsertSelectedPhrase()
            AddHandler _PasteMergeCodeButton.Click, Sub() PasteMergeCodeOfSelectedPhrase()
            AddHandler _NewPhraseButton.Click, Sub() RaiseEvent SelectionSaveRequested(CreationTypes.NewPhrase)
            AddHandler _NewVersionButton.Click, Sub() If SelectedPhraseId() > 0 Then RaiseEvent SelectionSaveRequested(CreationTypes.NewMinorVersion)
            AddHandler _RefreshButton.Click, Sub() RefreshTreeAfterReconnect()
            AddHandler _Tree.BeforeExpand, AddressOf Tree_BeforeExpand
            AddHandler _Tree.NodeMouseDoubleClick, Sub(sender, e) InsertSelectedPhrase()
            AddHandler _Tree.AfterSelect, Sub(sender, e)
                                              UpdateButtons()
                                              RaiseEvent LabelChangeRequested(e.Node.FullPath)
                                          End Sub
            UpdateButtons()
        End Sub

        ''' <summary>The document the host has open (where a phrase goes).</summary>
        Public Property SourcePath As String

        ''' <summary>The user's permissions on the phrase templates, as the host gives them.</summary>
        Public Property TemplatePermission As GartaNia.Fundamentals.Model.Permission.TemplatePermission

        ''' <summary>Keeps the merge code button enabled for any selection (the Outlook form pastes into a mail).</summary>
        Public Sub ForceToEnablePasteMergeCodeToolStripButton(ByVal enable As Boolean)
            _ForcePasteMergeCode = enable
            UpdateButtons()
        End Sub

        ''' <summary>Loads the first level of the phrase library now.</summary>
        Public Sub Initialize()
            FillRoot(LoadLevel(0, GartaNia.Fundamentals.Enums.NodeType.TemplatesPhr))
        End Sub

        ''' <summary>Loads the first level of the phrase library in the background.</summary>
        Public Sub InitializeBackgroundWorker()
            If _LoadWorker Is Nothing Then
                _LoadWorker = New System.ComponentModel.BackgroundWorker()
            End If
            If Not _LoadWorker.IsBusy Then
                _LoadWorker.RunWorkerAsync()
            End If
        End Sub

        ''' <summary>Loads the library again, after the connection to GartaNia came back.</summary>
        Public Sub RefreshTreeAfterReconnect()
            Initialize()
        End Sub

        ''' <summary>Stores the file as a new phrase in the selected folder of the library (or its root).</summary>
        Public Sub CreateNewDocument(ByVal filePath As String)
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            If provider Is Nothing OrElse String.IsNullOrEmpty(filePath) Then Return
            Dim folder As GartaNia.Fundamentals.Model.Nodes.NodeBase = SelectedFolder()
            Dim document As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.Create(provider)
            document.Name = IO.Path.GetFileNameWithoutExtension(filePath)
            document.Title = document.Name
            document.Extension = IO.Path.GetExtension(filePath)
            If folder IsNot Nothing Then
                document.ParentId = folder.Id
                document.ParentType = folder.NodeType
            Else
                document.ParentType = GartaNia.Fundamentals.Enums.NodeType.TemplatesPhr
            End If
            document.Save(False, False, False)
            document.CheckOutPath = filePath
            document.CheckIn("", GartaNia.Fundamentals.Enums.ActionType.NewMinorVersion, False, GartaNia.Fundamentals.Enums.DocumentVersionLogAction.UploadedDocument, Globalization.CultureInfo.CurrentCulture.Name)
            RefreshTreeAfterReconnect()
        End Sub

        ''' <summary>Stores the file as a new minor or major version of the selected phrase.</summary>
        Public Sub UploadNewVersion(ByVal filePath As String, ByVal creationType As CreationTypes)
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            Dim phraseId As Integer = SelectedPhraseId()
            If provider Is Nothing OrElse phraseId <= 0 OrElse String.IsNullOrEmpty(filePath) Then Return
            Dim document As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(provider, phraseId)
            document.CheckOutPath = filePath
            Dim actionType As GartaNia.Fundamentals.Enums.ActionType = If(creationType = CreationTypes.NewMajorVersion, GartaNia.Fundamentals.Enums.ActionType.NewMajorVersion, GartaNia.Fundamentals.Enums.ActionType.NewMinorVersion)
            document.CheckIn("", actionType, False, GartaNia.Fundamentals.Enums.DocumentVersionLogAction.UploadedNewVersion, Globalization.CultureInfo.CurrentCulture.Name)
        End Sub

        Private Function LoadLevel(ByVal parentId As Integer, ByVal parentType As GartaNia.Fundamentals.Enums.NodeType) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            If provider Is Nothing Then Return New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
            Return GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, parentId, parentType, GartaNia.Fundamentals.Enums.NodeType.TemplatesPhr, showDocuments:=True)
        End Function

        Private Sub FillRoot(ByVal nodes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase))
            _Tree.BeginUpdate()
            _Tree.Nodes.Clear()
            AddNodes(_Tree.Nodes, nodes)
            _Tree.EndUpdate()
            UpdateButtons()
            RaiseEvent TreeLoaded()
        End Sub

        Private Shared Sub AddNodes(ByVal target As System.Windows.Forms.TreeNodeCollection, ByVal nodes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase))
            If nodes Is Nothing Then Return
            For Each node As GartaNia.Fundamentals.Model.Nodes.NodeBase In nodes
                Dim treeNode As New System.Windows.Forms.TreeNode(node.Name) With {.Tag = node}
                If node.NodeType <> GartaNia.Fundamentals.Enums.NodeType.Document Then
                    ' A placeholder child, so that the folder can be expanded and loads its level then.
                    treeNode.Nodes.Add(New System.Windows.Forms.TreeNode())
                End If
                target.Add(treeNode)
            Next
        End Sub

        Private Sub Tree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(e.Node.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If node Is Nothing OrElse Not (e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing) Then Return
            e.Node.Nodes.Clear()
            AddNodes(e.Node.Nodes, LoadLevel(node.Id, node.NodeType))
        End Sub

        Private Sub LoadWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _LoadWorker.DoWork
            e.Result = LoadLevel(0, GartaNia.Fundamentals.Enums.NodeType.TemplatesPhr)
        End Sub

        Private Sub LoadWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _LoadWorker.RunWorkerCompleted
            If e.Error Is Nothing Then
                FillRoot(TryCast(e.Result, GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)))
            End If
        End Sub

        ''' <summary>The id of the selected phrase (a document of the library); 0 when no phrase is selected.</summary>
        Private Function SelectedPhraseId() As Integer
            Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = If(_Tree.SelectedNode Is Nothing, Nothing, TryCast(_Tree.SelectedNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase))
            If node IsNot Nothing AndAlso node.NodeType = GartaNia.Fundamentals.Enums.NodeType.Document Then Return node.Id
            Return 0
        End Function

        Private Function SelectedFolder() As GartaNia.Fundamentals.Model.Nodes.NodeBase
            Dim treeNode As System.Windows.Forms.TreeNode = _Tree.SelectedNode
            While treeNode IsNot Nothing
                Dim node As GartaNia.Fundamentals.Model.Nodes.NodeBase = TryCast(treeNode.Tag, GartaNia.Fundamentals.Model.Nodes.NodeBase)
                If node IsNot Nothing AndAlso node.NodeType <> GartaNia.Fundamentals.Enums.NodeType.Document Then Return node
                treeNode = treeNode.Parent
            End While
            Return Nothing
        End Function

        ''' <summary>Fetches the latest version of the selected phrase to a temporary file and hands it to the host.</summary>
        Private Sub InsertSelectedPhrase()
            Dim provider As GartaNia.Fundamentals.Model.Provider = GartaNia.Fundamentals.Model.Settings.SharedProvider
            Dim phraseId As Integer = SelectedPhraseId()
            If provider Is Nothing OrElse phraseId <= 0 Then Return
            Dim document As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(provider, phraseId)
            Dim destinationPath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & document.Extension)
            If GartaNia.Fundamentals.Model.DocumentContent.GetContent(provider, phraseId, document.LatestVersion.Id, destinationPath, Nothing, Nothing, False, True) Then
                RaiseEvent DocumentLoaded(destinationPath)
            End If
        End Sub

        Private Sub PasteMergeCodeOfSelectedPhrase()
            Dim phraseId As Integer = SelectedPhraseId()
            If phraseId > 0 Then
                RaiseEvent MergeCodePasteRequested(phraseId)
            End If
        End Sub

        Private Sub UpdateButtons()
            Dim hasPhrase As Boolean = SelectedPhraseId() > 0
            _InsertButton.Enabled = hasPhrase
            _PasteMergeCodeButton.Enabled = hasPhrase OrElse _ForcePasteMergeCode
            _NewVersionButton.Enabled = hasPhrase
        End Sub

    End Class

End Namespace
