' Builds the workflow activity dialogs that pick a destination for moving a document, a file or a
' form. The document and file dialogs share MoveBaseForm, which supports two modes. In absolute
' mode the user picks a destination node through a location prompt. In relative mode the user
' gives a levels-up count and path items, which are stored on the RelativePath control. The
' relative checkbox switches modes, and validation checks only the active one. The form dialog
' goes through SelectTreeBased instead: it loads tree levels from the provider, drops nodes that
' IsNeedShowNode rejects, and validates the selected node with CanSelectNode.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.UserInterface
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UITypeEditors.ActivityDesigner
Public Class MoveBaseForm
    Inherits ActivityDesigner.AtomicActivityPropertiesBaseForm

#Region " Constructors "
    ''' <summary>
    ''' Passes Nothing as the workflow version, so this constructor suits the designer rather than a
    ''' real activity.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region


#Region " Variables "
#End Region

#Region " Properties "

    ''' <summary>
    ''' Not Overridable here, so MoveBaseForm and its subclasses always report OUBrowseActiveForm.
    ''' </summary>
    Protected ReadOnly Property TreeType() As TreeType
        Get
            Return TreeType.OUBrowseActiveForm
        End Get
    End Property

    ''' <summary>
    ''' Holds the absolute destination. SetSelectedNode or the location prompt fills it, Load shows
    ''' its name, and absolute-mode validation requires it.
    ''' </summary>
    Property SelectedNode() As NodeBase

    ''' <summary>
    ''' Load copies this into the checkbox, and the checkbox handler writes it back, so set it
    ''' before the form loads.
    ''' </summary>
    Property IsRelativePath() As Boolean

    ''' <summary>
    ''' This and the next three properties have no field of their own; they read and write the
    ''' RelativePath control directly.
    ''' </summary>
    Public Property LevelsUpCount() As Integer
        Get
            Return RelativePath.LevelsUpCount
        End Get
        Set(ByVal value As Integer)
            RelativePath.LevelsUpCount = value
        End Set
    End Property

    ''' <summary>
    ''' Can be Nothing until Load assigns an empty list, so IsDerivedValid relies on Load having run
    ''' before it reads Count.
    ''' </summary>
    Public Property PathItemList() As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList
        Get
            Return RelativePath.PathItemList
        End Get
        Set(ByVal value As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList)
            RelativePath.PathItemList = value
        End Set
    End Property

    Public Property RootNodeType() As Integer
        Get
            Return RelativePath.RootNodeType
        End Get
        Set(ByVal value As Integer)
            RelativePath.RootNodeType = value
        End Set
    End Property

    Public Property RootRecordId() As Integer
        Get
            Return RelativePath.RootRecordId
        End Get
        Set(ByVal value As Integer)
            RelativePath.RootRecordId = value
        End Set
    End Property

    Protected ReadOnly Property SelectTreeNodeErrorText() As String
        Get
            Return Label.GetLabel("@Workflow_DestinationItemMustBeSet")
        End Get
    End Property

#End Region

#Region " Functions "

    ''' <summary>
    ''' The base labels come first, so a subclass that assigns SelectLocationLabelX after calling
    ''' this (as MoveFile does) replaces the text.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()

        Me.SelectLocationLabelX.Text = Label.GetLabel("@Workflow_SelectDocumentLocation")
    End Sub

    ''' <summary>
    ''' Checks only the active mode and attaches the error to that mode's control. A relative path
    ''' fails only when it has zero levels up and no path items, so LevelsUpCount 1 with an empty
    ''' list passes.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim result As Boolean = True
        If Me.IsRelativePath Then
            If Me.LevelsUpCount = 0 AndAlso Me.PathItemList.Count = 0 Then
                Me.ErrorProvider.SetError(Me.RelativeCheckBoxX, Label.GetLabel("@General_RelativeLocationRequired"))
                result = False
            End If
        Else
            If Me.SelectedNode Is Nothing Then
                ' Sets the icon to the middle-left of the text box before the error is set.
                ErrorProvider.SetIconAlignment(Me.AbsolutePathTextBoxX, ErrorIconAlignment.MiddleLeft)
                Me.ErrorProvider.SetError(Me.AbsolutePathTextBoxX, Label.GetLabel("@General_AbsolutePathRequired"))
                result = False
            End If
        End If
        Return result
    End Function

#End Region

#Region " Events "

    ''' <summary>
    ''' At design time only the label is set; data setup and validation run at runtime.
    ''' </summary>
    Private Sub MoveDocument_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RelativePath.GoUpLabelX.Text = Label.GetLabel("@Workflow_GoUpXLevelsBeforeMove")
        If Not DesignMode Then
            ValidateAll(False)
            'Set to default value in case they are not in designer
            If Me.PathItemList Is Nothing Then
                Me.PathItemList = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.PathItemList
            End If

            If Me.SelectedNode IsNot Nothing Then
                Me.AbsolutePathTextBoxX.Text = Me.SelectedNode.Name
            End If
            ' Checked raises CheckedChanged only when the value actually changes, so the handler's
            ' enabling and revalidation run here only when IsRelativePath differs from the
            ' checkbox's current state.
            Me.RelativeCheckBoxX.Checked = IsRelativePath
        End If
    End Sub

    Private Sub AbsolutePathButtonX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AbsolutePathButtonX.Click

        ShowLocationDialog()

    End Sub

    ''' <summary>
    ''' Keeps the absolute and relative controls mutually exclusive and mirrors the mode into
    ''' IsRelativePath. It then revalidates so the error matches the new mode.
    ''' </summary>
    Private Sub PathCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelativeCheckBoxX.CheckedChanged
        AbsolutePathTextBoxX.Enabled = Not RelativeCheckBoxX.Checked
        AbsolutePathButtonX.Enabled = Not RelativeCheckBoxX.Checked
        RelativePath.Enabled = RelativeCheckBoxX.Checked
        IsRelativePath = RelativeCheckBoxX.Checked
        ValidateAll(False)
    End Sub

    ''' <summary>
    ''' Revalidates on every RelativePath value change so the relative-path error clears or appears
    ''' immediately.
    ''' </summary>
    Private Sub RelativePath_VisibleChanged() Handles RelativePath.ValueChanged
        ValidateAll(False)
    End Sub

#End Region

    ''' <summary>
    ''' Hides Form nodes and keeps all other node types.
    ''' </summary>
    Protected Function IsNeedShowNode(ByVal dataNode As NodeBase) As Boolean
        Dim result As Boolean = True
        If dataNode.NodeType = NodeType.Form Then
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Accepts only File and FileFolder nodes.
    ''' </summary>
    Protected Function CanSelectNode(ByVal nodeBase As NodeBase) As Boolean
        Return TypeOf nodeBase Is Nodes.File OrElse TypeOf nodeBase Is Nodes.FileFolder
    End Function

    ''' <summary>
    ''' The current selection is passed to the prompt as its starting point. A Nothing result leaves
    ''' both the selection and the text box unchanged. Subclasses override this to choose a
    ''' different prompt.
    ''' </summary>
    Protected Overridable Sub ShowLocationDialog()
        Dim dialogResult As NodeBase = Dialogs.SelectGartaNiaItem.PromptForCreateFileLocation(Me.SelectedNode)
        If dialogResult IsNot Nothing Then
            Me.SelectedNode = dialogResult
            Me.AbsolutePathTextBoxX.Text = Me.SelectedNode.Name
        End If
    End Sub

    ''' <summary>
    ''' Loads a record by type and id and wraps it as a tree node. An id of 0, or a record that is
    ''' not found, leaves SelectedNode as it was, and unsupported types throw. The text box is not
    ''' touched here, so call this before Load to have the name shown.
    ''' </summary>
    Public Sub SetSelectedNode(ByVal nodeType As NodeType, ByVal id As Integer)
        If id <> 0 Then
            Select Case (nodeType)
                Case NodeType.File
                    Dim file As Model.File = Model.File.LoadById(My.Application.Provider, id)
                    If file IsNot Nothing Then
                        Me.SelectedNode = Nodes.File.Create(file)
                    End If

                Case NodeType.FileFolder
                    Dim fileFolder As Model.FileFolder = Model.FileFolder.LoadById(My.Application.Provider, id)
                    If fileFolder IsNot Nothing Then
                        Me.SelectedNode = Nodes.FileFolder.Create(fileFolder)
                    End If

                Case NodeType.OU
                    Dim ou As Model.OrganizationalUnit = Model.OrganizationalUnit.LoadById(My.Application.Provider, id)
                    If ou IsNot Nothing Then
                        Me.SelectedNode = Nodes.OU.Create(ou)
                    End If

                Case NodeType.OUFolder
                    Dim ouFolder As Model.OUFolder = Model.OUFolder.LoadById(My.Application.Provider, id)
                    If ouFolder IsNot Nothing Then
                        Me.SelectedNode = Nodes.OUFolder.Create(ouFolder)
                    End If

                Case NodeType.FormFolder
                    Dim ouFolder As Model.WFForm.FormFolder = Model.WFForm.FormFolder.LoadById(My.Application.Provider, id)
                    If ouFolder IsNot Nothing Then
                        Me.SelectedNode = Nodes.FormFolder.Create(ouFolder)
                    End If

                Case Else
                    Throw New NotImplementedException(String.Format("{0} node type is not supported as Destination property", nodeType.ToString))
            End Select
        End If
    End Sub

End Class

''' <summary>
''' Differs from the base only in its caption and in prompting for a document location rather than a
''' file location.
''' </summary>
Public Class MoveDocument
    Inherits MoveBaseForm
#Region " Constructors "

    Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
    End Sub
#End Region

#Region " Functions "
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.Text = Label.GetLabel("@General_MoveDocumentActivity")
    End Sub
#End Region

#Region " Events "

    Protected Overrides Sub ShowLocationDialog()
        Dim dialogResult As NodeBase = Dialogs.SelectGartaNiaItem.PromptForCreateDocumentLocation(Me.SelectedNode)
        If dialogResult IsNot Nothing Then
            Me.SelectedNode = dialogResult
            Me.AbsolutePathTextBoxX.Text = Me.SelectedNode.Name
        End If
    End Sub
#End Region
End Class

''' <summary>
''' Changes the caption and location label; its prompt is the same file-location prompt the base
''' uses.
''' </summary>
Public Class MoveFile
    Inherits MoveBaseForm
#Region " Constructors "

    Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
    End Sub
#End Region

#Region " Functions "
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.Text = Label.GetLabel("@Workflow_MoveFileActivity")
        Me.SelectLocationLabelX.Text = Label.GetLabel("@Workflow_SelectFileLocation")
    End Sub
#End Region

#Region " Events "

    Protected Overrides Sub ShowLocationDialog()
        Dim dialogResult As NodeBase = Dialogs.SelectGartaNiaItem.PromptForCreateFileLocation(Me.SelectedNode)
        If dialogResult IsNot Nothing Then
            Me.SelectedNode = dialogResult
            Me.AbsolutePathTextBoxX.Text = Me.SelectedNode.Name
        End If
    End Sub
#End Region
End Class

''' <summary>
''' Chooses the form destination from a tree rather than through a prompt or a relative path.
''' </summary>
Public Class MoveForm
    Inherits SelectTreeBased
#Region " Constructors "
    Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
    End Sub
#End Region

#Region " Properties "

    ''' <summary>
    ''' SelectTreeBased passes this value into every LoadTreeLevel call.
    ''' </summary>
    Protected Overrides ReadOnly Property TreeType() As TreeType
        Get
            Return TreeType.OUBrowseAndMoveForm
        End Get
    End Property

#End Region

#Region " Functions "

    Protected Overrides Function IsNeedShowNode(ByVal dataNode As NodeBase) As Boolean
        Dim result As Boolean = True
        ' Removes Form nodes and any FileFolder whose FolderType is File. Other FileFolder types,
        ' and all other node types, stay in the tree.
        If dataNode.NodeType = NodeType.Form OrElse (TypeOf dataNode Is Nodes.FileFolder AndAlso CType(dataNode, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.File) Then
            result = False
        End If
        Return result
    End Function

    Protected Overrides Function CanSelectNode(ByVal nodeBase As NodeBase) As Boolean
        ' Validation accepts only FormFolder nodes; any other selected node gets the invalid-type
        ' error.
        Return TypeOf nodeBase Is Nodes.FormFolder
    End Function

    Protected Overrides ReadOnly Property SelectTreeNodeErrorText As String
        Get
            Return Label.GetLabel("@Workflow_DestinationItemMustBeSet")
        End Get
    End Property

    ''' <summary>
    ''' Sets the caption and label through the base class's properties rather than through Text on
    ''' the controls.
    ''' </summary>
    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.FormCaption = Label.GetLabel("@Workflow_MoveFormActivity")
        Me.LabelCaption = Label.GetLabel("@Workflow_SelectFormLocation")
    End Sub

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Runs validation on load so the error is shown before the user selects anything.
    ''' </summary>
    Private Sub MoveForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ValidateAll(False)
    End Sub

#End Region
End Class

''' <summary>
''' Provides tree loading, filtering and validation. Subclasses must override TreeType,
''' IsNeedShowNode and CanSelectNode, because the versions here throw.
''' </summary>
Public Class SelectTreeBased
    Inherits TreeSelectionActivityBaseForm

    Sub New(ByVal workflowVersion As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
    End Sub

    ''' <summary>
    ''' Walks backwards so RemoveAt never shifts an index not yet visited. With three nodes where
    ''' only index 1 is rejected, index 2 is checked first and keeps its place. A Nothing or empty
    ''' list is left alone.
    ''' </summary>
    Protected Overrides Sub FilterDataNodes(ByRef DataNodes As GartaNiaObjectList(Of NodeBase), ByVal parentNodeType As NodeType, ByVal parentRecordId As Integer)
        If DataNodes IsNot Nothing AndAlso DataNodes.Count <> 0 Then
            For i As Integer = DataNodes.Count - 1 To 0 Step -1
                If Not IsNeedShowNode(DataNodes(i)) Then
                    DataNodes.RemoveAt(i)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the top level from id 0 and NodeType.Root. The other arguments match LoadChildNodes,
    ''' so root and child levels use the same view and options.
    ''' </summary>
    Protected Overrides Function LoadRootNodes() As GartaNiaObjectList(Of NodeBase)
        Return NodeBase.LoadTreeLevel(My.Application.Provider, 0, NodeType.Root, NodeType.Root, TreeType, HierachyItems.Organization.OrganizationItem.FileViewId, 0, NodeType.None, False, "", -2, 0, NodeType.None, 0, True, True, False, False, False, False, False, "")
    End Function

    Protected Overrides Function LoadChildNodes(ByVal ParentData As NodeBase) As GartaNiaObjectList(Of NodeBase)
        ' A virtual OU node has its Id reset to 0 before loading. This changes the passed node
        ' itself, so it keeps Id 0 afterwards.
        If TypeOf ParentData Is VirtualNode AndAlso CType(ParentData, VirtualNode).VirtualNodeType = VirtualNodeType.OU Then
            ParentData.Id = 0
        End If
        Return NodeBase.LoadTreeLevel(My.Application.Provider, ParentData.Id, ParentData.NodeType, ParentData.NodeType, TreeType, HierachyItems.Organization.OrganizationItem.FileViewId, 0, NodeType.None, False, "", -2, 0, NodeType.None, 0, True, True, False, False, False, False, False, "")
    End Function

    ''' <summary>
    ''' FilterDataNodes calls this for each loaded node, so a subclass that does not override it
    ''' fails on the first load.
    ''' </summary>
    Protected Overridable Function IsNeedShowNode(ByVal dataNode As NodeBase) As Boolean
        Throw New NotImplementedException("IsNeedShowNode")
    End Function

    Protected Overridable Function CanSelectNode(ByVal nodeBase As NodeBase) As Boolean
        Throw New NotImplementedException("CanSelectNode")
    End Function

    Protected Overridable ReadOnly Property TreeType() As TreeType
        Get
            Throw New NotImplementedException("TreeType")
        End Get
    End Property

    ''' <summary>
    ''' A missing selection and a selection of the wrong type report different errors, both on
    ''' TreeControlPanel; only a selection that CanSelectNode accepts passes.
    ''' </summary>
    Protected Overrides Function IsDerivedValid() As Boolean
        Dim result As Boolean = True
        If Me.SelectedNodeBase Is Nothing Then
            Me.ErrorProvider.SetError(Me.TreeControlPanel, SelectTreeNodeErrorText)
            result = False
        Else
            If Not CanSelectNode(Me.SelectedNodeBase) Then
                Me.ErrorProvider.SetError(Me.TreeControlPanel, Label.GetLabel("@General_SelectedNodeTypeUnvalid"))
                result = False
            End If
        End If

        Return result
    End Function
End Class
End Namespace
