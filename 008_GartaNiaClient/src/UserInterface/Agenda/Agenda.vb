' The agenda views of the main window (the agenda explorer, the browser of published agendas and the
' meeting forms), written from their callers in this part; meetings and agenda items are loaded
' through the provider.
Namespace UserInterface

    Partial Public Class AgendaExplorer

        ''' <summary>Raised when the selected meeting or agenda item changes.</summary>
        Public Event SelectionChanged As EventHandler
        ''' <summary>Raised when a meeting or agenda item is double-clicked.</summary>
        Public Event SelectionDblClicked As EventHandler

        ''' <summary>The agenda items of the selected folder or meeting (filled by the main window).</summary>
        Public ReadOnly AgendaItemsExplorer As OU.OUTreeExplorer
        Private ReadOnly _Meetings As Agenda.AgendaMeetingExplorerControl
        Private WithEvents _AgendaTree As UI.GartaniaTreeView.AgendaTree

        Public Sub New()
            AgendaItemsExplorer = New OU.OUTreeExplorer() With {.Dock = DockStyle.Fill, .IsOpenedFromAgendaTab = True, .IsAgendaItemFolderExplorer = True}
            _Meetings = New Agenda.AgendaMeetingExplorerControl() With {.Dock = DockStyle.Fill, .Visible = False}
            Controls.Add(AgendaItemsExplorer)
            Controls.Add(_Meetings)
            AddHandler AgendaItemsExplorer.GridSelectionChanged, Sub(sender As Object, item As OU.OUItem, node As DevComponents.AdvTree.Node) RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            AddHandler AgendaItemsExplorer.OUGridDoubleClick, Sub(item As OU.OUItem) RaiseEvent SelectionDblClicked(AgendaItemsExplorer, EventArgs.Empty)
            ' A click selects the row before the list takes the focus, or clicks the row already selected: the change is told once
            ' the click is done, and when the list takes the focus.
            AddHandler _Meetings.MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) BeginInvoke(New MethodInvoker(Sub() RaiseEvent SelectionChanged(Me, EventArgs.Empty)))
            AddHandler _Meetings.MainGrid.Enter, Sub(sender As Object, e As EventArgs) BeginInvoke(New MethodInvoker(Sub() RaiseEvent SelectionChanged(Me, EventArgs.Empty)))
            AddHandler _Meetings.MainGrid.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs) If e.RowIndex >= 0 Then RaiseEvent SelectionDblClicked(_Meetings, EventArgs.Empty)
        End Sub

        ''' <summary>The agenda tree whose selected node the explorer lists.</summary>
        Public Property AgendaTree As UI.GartaniaTreeView.AgendaTree
            Get
                Return _AgendaTree
            End Get
            Set(value As UI.GartaniaTreeView.AgendaTree)
                _AgendaTree = value
                _Meetings.AgendaTree = value
            End Set
        End Property

        Private Sub AgendaTree_AfterNodeSelect(sender As Object, e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles _AgendaTree.AfterNodeSelect
            If Visible Then RefreshList()
        End Sub

        Private ReadOnly Property IsCommitteeSelected As Boolean
            Get
                Return _AgendaTree IsNot Nothing AndAlso _AgendaTree.SelectedNodeBase IsNot Nothing AndAlso
                    _AgendaTree.SelectedNodeBase.NodeType = Fundamentals.Enums.NodeType.AgendaCommittee
            End Get
        End Property

        ''' <summary>Lists the meetings of the selected committee, or the agenda items of the selected folder.</summary>
        Public Sub RefreshList()
            If IsCommitteeSelected Then
                _Meetings.RefreshList()
                _Meetings.Visible = True
                AgendaItemsExplorer.Visible = False
            Else
                Dim node As Fundamentals.Model.Nodes.NodeBase = _AgendaTree?.SelectedNodeBase
                _TreeMeeting = If(node IsNot Nothing AndAlso node.NodeType = Fundamentals.Enums.NodeType.AgendaMeeting,
                                  Fundamentals.Model.Agenda.AgendaMeeting.LoadById(Common.MyApplication.Provider, node.Id, False), Nothing)
                _Meetings.Visible = False
                AgendaItemsExplorer.Visible = True
                AgendaItemsExplorer.Node = _AgendaTree?.SelectedNodeBase
                AgendaItemsExplorer.RefreshGrid(forceReload:=True, keepSelection:=True)
            End If
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Overrides Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, selectItem As Boolean)
            RefreshList()
            If selectItem Then
                If nodeType = Fundamentals.Enums.NodeType.AgendaMeeting Then
                    _Meetings.SelectItem(id, nodeType)
                Else
                    AgendaItemsExplorer.SelectItem(id, nodeType)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The selected meeting: in the meeting list, or the meeting selected in the tree whose agenda
        ''' items are listed; Nothing when the agenda items of a folder are listed.
        ''' </summary>
        Public ReadOnly Property SelectedMeeting As Fundamentals.Model.Agenda.AgendaMeeting
            Get
                Return If(_Meetings.Visible, _Meetings.SelectedItem, _TreeMeeting)
            End Get
        End Property

        Private _TreeMeeting As Fundamentals.Model.Agenda.AgendaMeeting

        Public ReadOnly Property SelectedAgendaItem As OU.OUItem
            Get
                Return If(AgendaItemsExplorer.Visible, AgendaItemsExplorer.SelectedItem, Nothing)
            End Get
        End Property

        Public ReadOnly Property SelectedAgendaItems As List(Of OU.OUItem)
            Get
                Return If(AgendaItemsExplorer.Visible, AgendaItemsExplorer.SelectedItems, New List(Of OU.OUItem))
            End Get
        End Property

        Public ReadOnly Property MultipleSelectionExists As Boolean
            Get
                Return If(_Meetings.Visible, _Meetings.SelectedRowsCount > 1, AgendaItemsExplorer.MultipleSelectionExist)
            End Get
        End Property

        Public ReadOnly Property RowsCount As Integer
            Get
                Return If(_Meetings.Visible, _Meetings.RowsCount, AgendaItemsExplorer.RowsCount)
            End Get
        End Property

        Public ReadOnly Property SelectedRowIndex As Integer
            Get
                Return If(_Meetings.Visible, _Meetings.SelectedRowIndex, AgendaItemsExplorer.GetSelectedRowIndex())
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                If _Meetings.Visible Then Return SelectedMeeting
                Return SelectedAgendaItem
            End Get
        End Property

        ''' <summary>The kind of the selected object (a meeting of the list: Meeting, as the ribbon's check reads it).</summary>
        Public ReadOnly Property CurrentObjectType As Fundamentals.Enums.AgendaObjectType
            Get
                If _Meetings.Visible AndAlso SelectedMeeting IsNot Nothing Then Return Fundamentals.Enums.AgendaObjectType.Meeting
                Dim node As Fundamentals.Model.Nodes.NodeBase = SelectedTreeExplorerNode
                If node Is Nothing Then Return Fundamentals.Enums.AgendaObjectType.Unknown
                Return Fundamentals.Enums.Convert.NodeTypeToAgendaObjectType(node.NodeType)
            End Get
        End Property

        ''' <summary>The selected object as a tree node.</summary>
        Public ReadOnly Property SelectedTreeExplorerNode As Fundamentals.Model.Nodes.NodeBase
            Get
                If _Meetings.Visible Then
                    Dim meeting As Fundamentals.Model.Agenda.AgendaMeeting = SelectedMeeting
                    If meeting Is Nothing Then Return Nothing
                    Return Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Common.MyApplication.Provider, meeting.AgendaCommitteeId, Fundamentals.Enums.NodeType.AgendaCommittee, Fundamentals.Enums.NodeType.AgendaMeeting).FirstOrDefault(Function(n) n.Id = meeting.AgendaMeetingId)
                End If
                Dim items As List(Of Fundamentals.Model.Nodes.NodeBase) = AgendaItemsExplorer.SelectedItemsToNodes()
                Return If(items Is Nothing, Nothing, items.FirstOrDefault())
            End Get
        End Property

        ''' <summary>True while a meeting is edited in the built-in editor.</summary>
        Public ReadOnly Property IsMeetingEditorActive As Boolean
            Get
                Return _EditedMeeting IsNot Nothing
            End Get
        End Property

        ''' <summary>True while the edited meeting shows its ad hoc items.</summary>
        Public ReadOnly Property IsAdHocActive As Boolean

        Private _EditedMeeting As Fundamentals.Model.Agenda.AgendaMeeting

        ''' <summary>Opens meeting in the built-in editor (the meeting mode form).</summary>
        Public Sub EditMeetingInBuiltInEditor(meeting As Fundamentals.Model.Agenda.AgendaMeeting)
            If meeting Is Nothing Then Return
            _EditedMeeting = meeting
            Try
                Using form As New Agenda.AgendaMeetingModeForm(meeting)
                    form.ShowDialog(FindForm())
                End Using
            Finally
                _EditedMeeting = Nothing
            End Try
            ReloadEditedMetting()
        End Sub

        Public Sub ReloadEditedMetting()
            RefreshList()
        End Sub

        ''' <summary>Selects the row of the object (a document of an agenda item or a tree node).</summary>
        Public Sub SelectAgendaObject(agendaObject As Object)
            Dim node As Fundamentals.Model.Nodes.NodeBase = TryCast(agendaObject, Fundamentals.Model.Nodes.NodeBase)
            If node IsNot Nothing Then
                RefreshItem(node.Id, node.NodeType, True)
            ElseIf TypeOf agendaObject Is Fundamentals.Model.Document Then
                AgendaItemsExplorer.SelectItem(DirectCast(agendaObject, Fundamentals.Model.Document).Id, Fundamentals.Enums.NodeType.Document)
            End If
        End Sub

        ''' <summary>Shows a checked-in document of the list again.</summary>
        Public Sub UpdateAfterCheckIn(document As Fundamentals.Model.Document)
            If document Is Nothing Then Return
            RefreshItem(document.Id, Fundamentals.Enums.NodeType.Document, True)
        End Sub
    End Class

End Namespace

Namespace UserInterface.Agenda

    ''' <summary>
    ''' Lists the meetings of the committee selected in the agenda tree (the published agendas).
    ''' </summary>
    Public Class AgendaBrowser
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.Agenda.AgendaMeeting)

        Public Sub New(agendaTree As UI.GartaniaTreeView.AgendaTree)
            Me.AgendaTree = agendaTree
            AddColumn("Title", "@General_Title", True)
            AddColumn("Location", "@Agenda_Location")
        End Sub

        Public Property AgendaTree As UI.GartaniaTreeView.AgendaTree

        ''' <summary>The committee of the selected tree node (or of its parents); 0 when none.</summary>
        Private ReadOnly Property CommitteeId As Integer
            Get
                Dim node As DevComponents.AdvTree.Node = AgendaTree?.SelectedNode
                While node IsNot Nothing
                    Dim model As Fundamentals.Model.Nodes.NodeBase = TryCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
                    If model IsNot Nothing AndAlso model.NodeType = Fundamentals.Enums.NodeType.AgendaCommittee Then Return model.Id
                    node = node.Parent
                End While
                Return 0
            End Get
        End Property

        Public Sub RefreshList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selectedId As Integer = If(SelectedItem Is Nothing, 0, SelectedItem.AgendaMeetingId)
            If CommitteeId > 0 Then
                SetItems(LoadMeetings(provider, CommitteeId))
            Else
                SetItems(Nothing)
            End If
            If selectedId > 0 Then SelectWhere(Function(m) m.AgendaMeetingId = selectedId)
        End Sub

        ''' <summary>The meetings listed for the committee: those held (the published agendas).</summary>
        Protected Overridable Function LoadMeetings(provider As Fundamentals.Model.Provider, committeeId As Integer) As IEnumerable(Of Fundamentals.Model.Agenda.AgendaMeeting)
            Return Fundamentals.Model.Agenda.AgendaMeeting.LoadCompleted(provider, committeeId)
        End Function

        Public Sub UpdateExplorerTypeAfterTreeSelectionChanged()
            RefreshList()
        End Sub

        Public Function SelectItem(meetingId As Integer, nodeType As Fundamentals.Enums.NodeType) As Boolean
            Return SelectWhere(Function(m) m.AgendaMeetingId = meetingId)
        End Function
    End Class

    ''' <summary>
    ''' The meetings of the committee selected in the agenda tree, as the agenda explorer lists them.
    ''' </summary>
    Public Class AgendaMeetingExplorerControl
        Inherits AgendaBrowser

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        ''' <summary>Every meeting of the committee.</summary>
        Protected Overrides Function LoadMeetings(provider As Fundamentals.Model.Provider, committeeId As Integer) As IEnumerable(Of Fundamentals.Model.Agenda.AgendaMeeting)
            Return Fundamentals.Model.Agenda.AgendaMeeting.LoadByCommitteeId(provider, committeeId)
        End Function
    End Class

    ''' <summary>
    ''' A form that lists the agenda items of a meeting (LoadItems says which).
    ''' </summary>
    Public MustInherit Class AgendaMeetingItemsForm
        Inherits BaseClasses.GartaNiaBaseForm

        Protected ReadOnly Meeting As Fundamentals.Model.Agenda.AgendaMeeting
        Protected ReadOnly ItemsList As New ListBox() With {.Dock = DockStyle.Fill, .DisplayMember = "Title"}

        Public Sub New(meeting As Fundamentals.Model.Agenda.AgendaMeeting)
            Me.Meeting = meeting
            Size = New Size(640, 480)
            StartPosition = FormStartPosition.CenterParent
            Text = meeting.Title
            Controls.Add(ItemsList)
            LoadItems()
        End Sub

        Protected MustOverride Sub LoadItems()

        ''' <summary>Lists the items again after a decision document was checked in.</summary>
        Public Sub UpdateAfterDecisionCheckIn(document As Fundamentals.Model.Document)
            LoadItems()
        End Sub
    End Class

    ''' <summary>
    ''' The meeting mode: the agenda items of a meeting, in their order, with their titles.
    ''' </summary>
    Public Class AgendaMeetingModeForm
        Inherits AgendaMeetingItemsForm

        Public Sub New(meeting As Fundamentals.Model.Agenda.AgendaMeeting)
            MyBase.New(meeting)
        End Sub

        Protected Overrides Sub LoadItems()
            ItemsList.DataSource = Fundamentals.Model.Agenda.AgendaItemForMerge.LoadSortedList(Common.MyApplication.Provider, Meeting.AgendaMeetingId, Fundamentals.Enums.AgendaItemType.All, False).ToList()
        End Sub
    End Class

    ''' <summary>
    ''' Shows the decisions of all agenda items of a meeting.
    ''' </summary>
    Public Class AgendaReadAllDecisionsForm
        Inherits AgendaMeetingItemsForm

        Public Sub New(meeting As Fundamentals.Model.Agenda.AgendaMeeting)
            MyBase.New(meeting)
        End Sub

        Protected Overrides Sub LoadItems()
            ItemsList.DataSource = Fundamentals.Model.Agenda.AgendaItemForMerge.LoadSortedListWithDecisions(Common.MyApplication.Provider, Meeting.AgendaMeetingId, Fundamentals.Enums.AgendaItemType.All).ToList()
        End Sub
    End Class

End Namespace
