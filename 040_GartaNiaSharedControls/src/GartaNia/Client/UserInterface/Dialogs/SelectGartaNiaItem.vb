Namespace Global.GartaNia.Client.Forms.TreeOrganization
    ''' <summary>
    ''' Modal picker over the browse tree that accepts only nodes of the given types. OK on a node
    ''' of another type keeps the dialog open. The start node, when given, is remembered as the
    ''' initial choice.
    ''' </summary>
    Public Class NodeSelectForm
        Inherits Global.GartaNia.SharedControls.Forms.TreeOrganization.TreeSelectionBase

        Private ReadOnly _AllowedTypes As Fundamentals.Enums.NodeType()

        Public Sub New(caption As String, startNode As Fundamentals.Model.Nodes.NodeBase, ParamArray allowedTypes As Fundamentals.Enums.NodeType())
            MyBase.New()
            _AllowedTypes = allowedTypes
            FormCaption = caption
            LabelCaption = caption
            SelectedNodeBase = startNode
        End Sub

        Public Overrides ReadOnly Property TreeType As Fundamentals.Enums.TreeType
            Get
                Return Fundamentals.Enums.TreeType.Browse
            End Get
        End Property

        Protected Overrides Function LoadRootNodes() As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Return LoadLevel(0, Fundamentals.Enums.NodeType.Root)
        End Function

        Protected Overrides Function LoadChildNodes(ParentData As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Return LoadLevel(ParentData.Id, ParentData.NodeType)
        End Function

        Private Function LoadLevel(parentId As Integer, parentType As Fundamentals.Enums.NodeType) As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Return Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Global.GartaNia.SharedControls.My.Application.Provider, parentId, parentType, parentType, TreeType,
                Fundamentals.Model.HierachyItems.Organization.OrganizationItem.FileViewId, 0, Fundamentals.Enums.NodeType.None, False, "", -2, 0,
                Fundamentals.Enums.NodeType.None, 0, True, True, False, _AllowedTypes.Contains(Fundamentals.Enums.NodeType.Document), False, False, False, "")
        End Function

        ''' <summary>Documents are shown only when a document can be chosen.</summary>
        Protected Overrides Sub FilterDataNodes(ByRef dataNodes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase), parentNodeType As Fundamentals.Enums.NodeType, parentRecordId As Integer)
            If _AllowedTypes.Contains(Fundamentals.Enums.NodeType.Document) Then Return
            For i As Integer = dataNodes.Count - 1 To 0 Step -1
                If dataNodes(i).NodeType = Fundamentals.Enums.NodeType.Document Then dataNodes.RemoveAt(i)
            Next
        End Sub

        Protected Overrides Sub OnOKButton(sender As Object, e As EventArgs)
            Dim node As Fundamentals.Model.Nodes.NodeBase = If(TreeControl.SelectedNode Is Nothing, Nothing, TryCast(TreeControl.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase))
            If node Is Nothing OrElse Not _AllowedTypes.Contains(node.NodeType) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Return
            End If
            MyBase.OnOKButton(sender, e)
        End Sub

        ''' <summary>Shows the dialog; the chosen node, or Nothing when cancelled.</summary>
        Public Shared Function Prompt(caption As String, startNode As Fundamentals.Model.Nodes.NodeBase, ParamArray allowedTypes As Fundamentals.Enums.NodeType()) As Fundamentals.Model.Nodes.NodeBase
            Using form As New NodeSelectForm(caption, startNode, allowedTypes)
                If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then Return form.SelectedNodeBase
            End Using
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Picks the place of a case: a file or a file folder. InitialNode is the current place,
    ''' TargetNode the chosen one after OK. Only the folder choice is offered here; the other
    ''' options of the constructor show nothing more.
    ''' </summary>
    Public Class DocumentLocationSelect
        Inherits NodeSelectForm

        Public Sub New(foldersOnly As Boolean, rootNode As Fundamentals.Model.Nodes.NodeBase, showDocuments As Boolean, allowNew As Boolean, multiSelect As Boolean)
            MyBase.New(Fundamentals.Label.GetLabel("@General_SelectLocation"), rootNode, Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.FileFolder)
        End Sub

        Public Property InitialNode As Fundamentals.Model.Nodes.NodeBase
            Get
                Return SelectedNodeBase
            End Get
            Set(value As Fundamentals.Model.Nodes.NodeBase)
                SelectedNodeBase = value
            End Set
        End Property

        Public ReadOnly Property TargetNode As Fundamentals.Model.Nodes.NodeBase
            Get
                Return If(DialogResult = System.Windows.Forms.DialogResult.OK, SelectedNodeBase, Nothing)
            End Get
        End Property

    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.Dialogs
    ''' <summary>
    ''' Prompts for a GartaNia item in the browse tree. Each prompt accepts the node types its name
    ''' says and returns the chosen node, or Nothing when cancelled; the given node is the start.
    ''' </summary>
    Partial Public NotInheritable Class SelectGartaNiaItem
        Private Sub New()
        End Sub

        Public Shared Function PromptForDocument(Optional startNode As Fundamentals.Model.Nodes.NodeBase = Nothing) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectDocument", startNode, Fundamentals.Enums.NodeType.Document)
        End Function

        ''' <summary>A file (case) is created in an organisation unit or one of its folders.</summary>
        Public Shared Function PromptForCreateFileLocation(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.OUFolder)
        End Function

        ''' <summary>A document is created in a file or a file folder.</summary>
        Public Shared Function PromptForCreateDocumentLocation(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.FileFolder)
        End Function

        Public Shared Function PromptForSelectOUFolder(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.OUFolder)
        End Function

        Public Shared Function PromptForCreateOUFolderLocation(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.OUFolder)
        End Function

        Public Shared Function PromptForSelectOU(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.OU)
        End Function

        ''' <summary>An organisation unit is created under another one.</summary>
        Public Shared Function PromptForCreateOULocation(startNode As Fundamentals.Model.Nodes.NodeBase) As Fundamentals.Model.Nodes.NodeBase
            Return Prompt("@General_SelectLocation", startNode, Fundamentals.Enums.NodeType.OU)
        End Function

        Private Shared Function Prompt(captionLabel As String, startNode As Fundamentals.Model.Nodes.NodeBase, ParamArray allowedTypes As Fundamentals.Enums.NodeType()) As Fundamentals.Model.Nodes.NodeBase
            Return Global.GartaNia.Client.Forms.TreeOrganization.NodeSelectForm.Prompt(Fundamentals.Label.GetLabel(captionLabel), startNode, allowedTypes)
        End Function

    End Class
End Namespace
