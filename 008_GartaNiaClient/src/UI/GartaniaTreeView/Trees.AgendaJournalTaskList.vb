' The trees of the main window (agenda, journal, task lists, address book), written from their
' callers in this part. Each tree holds its model node (NodeBase) in a tree node's Tag and loads the
' children of a node from the provider when the node is expanded.
Namespace UI.GartaniaTreeView

    ''' <summary>
    ''' The argument of the tree indent's change: the indent (in pixels) the trees now use.
    ''' </summary>
    Public Class TreeViewIndentChangesArguments
        Inherits EventArgs

        Public Sub New(indent As Integer)
            Me.Indent = indent
        End Sub

        Public ReadOnly Property Indent As Integer
    End Class

    ''' <summary>
    ''' The agenda tree: the agenda root, its committees and their folders.
    ''' </summary>
    Public Class AgendaTree
        Inherits GartaniaTreeView

        Public Sub New()
            TreeType = Fundamentals.Enums.TreeType.AgendaTree
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Nodes.Count = 0 AndAlso Provider IsNot Nothing Then
                Nodes.Add(CreateTreeNode(Fundamentals.Model.Nodes.AgendaNode.LoadTreeRoot(Provider)))
            End If
        End Sub

        ''' <summary>Selects the committee; False when the tree holds no such committee.</summary>
        Public Function LocateCommitee(committeeId As Integer, folderType As Object) As Boolean
            Return SelectAndShowNode(FindNode(Nodes, Function(m) m.Id = committeeId AndAlso m.NodeType = Fundamentals.Enums.NodeType.AgendaCommittee))
        End Function

        ''' <summary>Selects the given child folder (e.g. the published agendas) of the committee.</summary>
        Public Function LocateAgendaPublishedCommitee(committeeId As Integer, child As Fundamentals.Enums.AgendaCommitteeChild) As Boolean
            Dim committee As DevComponents.AdvTree.Node = FindNode(Nodes, Function(m) m.Id = committeeId AndAlso m.NodeType = Fundamentals.Enums.NodeType.AgendaCommittee)
            If committee Is Nothing Then Return False
            If committee.Nodes.Count = 1 AndAlso committee.Nodes(0).Name = DummyNodeName Then LoadChildNodes(committee)
            For Each node As DevComponents.AdvTree.Node In committee.Nodes
                Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
                If model IsNot Nothing AndAlso model.Id = CInt(child) Then Return SelectAndShowNode(node)
            Next
            Return SelectAndShowNode(committee)
        End Function
    End Class

    ''' <summary>
    ''' The journal tree (the items of the journal plan).
    ''' </summary>
    Public Class JournalTree
        Inherits GartaniaTreeView

        Public Sub New(loadRoot As Boolean, crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            ' It fills the journal's panel, which its callers add it to as it is.
            Dock = DockStyle.Fill
            If loadRoot Then LoadRootNodes()
        End Sub

        Public Sub LoadRootNodes()
            Nodes.Clear()
            If Provider Is Nothing Then Return
            For Each model As Fundamentals.Model.Nodes.NodeBase In Fundamentals.Model.Nodes.JournalItemNode.LoadTreeRoot(Provider)
                Nodes.Add(CreateTreeNode(model))
            Next
        End Sub

        Protected Overrides Function LoadChildren(model As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
            Return Fundamentals.Model.Nodes.JournalItemNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
        End Function
    End Class

    ''' <summary>
    ''' The tree of task lists, notification folders and alerts.
    ''' </summary>
    Public Class TaskListTree
        Inherits GartaniaTreeView

        ''' <summary>Raised when the "only pinned alerts" choice changes.</summary>
        Public Event ShowOnlyPinnedAlertsValueChanged(newValue As Boolean)

        Private _ShowOnlyPinnedAlerts As Boolean

        Public Sub New()
            TreeType = Fundamentals.Enums.TreeType.Browse
        End Sub

        Public Property ShowOnlyPinnedAlerts As Boolean
            Get
                Return _ShowOnlyPinnedAlerts
            End Get
            Set(value As Boolean)
                If value = _ShowOnlyPinnedAlerts Then Return
                _ShowOnlyPinnedAlerts = value
                RaiseEvent ShowOnlyPinnedAlertsValueChanged(value)
            End Set
        End Property

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Nodes.Count = 0 AndAlso Provider IsNot Nothing Then
                Nodes.Add(CreateTreeNode(Fundamentals.Model.Nodes.TaskListNode.LoadTreeRoot(Provider)))
            End If
        End Sub

        Protected Overrides Function LoadChildren(model As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
            If TypeOf model Is Fundamentals.Model.Nodes.VirtualNode Then
                Return Fundamentals.Model.Nodes.TaskListNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
            End If
            Return MyBase.LoadChildren(model)
        End Function

        ''' <summary>Selects the node of the active alerts; False when the tree has none.</summary>
        Public Function LocateActiveAlertsNode() As Boolean
            Return SelectAndShowNode(FindNode(Nodes, Function(m) TypeOf m Is Fundamentals.Model.Nodes.VirtualNode AndAlso
                                           DirectCast(m, Fundamentals.Model.Nodes.VirtualNode).VirtualNodeType = Fundamentals.Enums.VirtualNodeType.AlertRoot, 2))
        End Function
    End Class

End Namespace

