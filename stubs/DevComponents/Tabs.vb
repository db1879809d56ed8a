' Stand-in for the tab controls of DevComponents.DotNetBar: TabControl/TabItem/TabControlPanel (TabStrip family),
' SuperTabControl/SuperTabItem/SuperTabControlPanel and NavigationPane/NavigationPanePanel.
' Each shows a strip of buttons, one per tab, and the panel of the selected tab.
Namespace DevComponents.DotNetBar

    ''' <summary>The tabs of a tab control.</summary>
    Public Class TabsCollection(Of T As BaseItem)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Friend Event Changed As EventHandler

        Public Sub AddRange(items As T())
            For Each i In items
                Add(i)
            Next
        End Sub

        ''' <summary>Items of another kind (the buttons of a backstage tab strip), shown after the tabs.</summary>
        Friend ReadOnly Property OtherItems As New List(Of BaseItem)

        Public Sub AddRange(items As BaseItem())
            For Each i In items
                If TypeOf i Is T Then
                    Add(DirectCast(i, T))
                Else
                    OtherItems.Add(i)
                    RaiseEvent Changed(Me, EventArgs.Empty)
                End If
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A panel with a strip of tab buttons on top and the panel of the selected tab below.</summary>
    <ToolboxItem(False)>
    Public MustInherit Class TabHost(Of T As BaseItem)
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private ReadOnly _strip As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .WrapContents = True}
        Private ReadOnly _tabs As New TabsCollection(Of T)
        Private _selected As T

        Public Sub New()
            Controls.Add(_strip)
            AddHandler _tabs.Changed, Sub(s, e) RebuildStrip()
        End Sub

        Public ReadOnly Property Tabs As TabsCollection(Of T)
            Get
                Return _tabs
            End Get
        End Property

        Protected MustOverride Function PanelOf(tab As T) As Control

        Protected MustOverride Sub OnSelectedTabChanged(oldTab As T, newTab As T, source As eEventSource)

        Public Property SelectedTab As T
            Get
                Return _selected
            End Get
            Set(value As T)
                SelectTab(value, eEventSource.Code)
            End Set
        End Property

        Private _pendingIndex As Integer = -1

        Public Property SelectedTabIndex As Integer
            Get
                Return If(_selected Is Nothing, -1, _tabs.IndexOf(_selected))
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _tabs.Count Then
                    SelectTab(_tabs(value), eEventSource.Code)
                Else
                    _pendingIndex = value
                End If
            End Set
        End Property

        ''' <summary>Shows the panel of the selected tab only (panels may be attached after the tabs).</summary>
        Private Sub SyncPanels()
            If _selected Is Nothing Then Return
            For Each t In _tabs
                Dim p = PanelOf(t)
                If p Is Nothing Then Continue For
                If p.Parent Is Nothing Then Controls.Add(p)
                Dim show = t Is _selected
                If p.Visible <> show Then p.Visible = show
                If show AndAlso (p.Dock <> DockStyle.Fill OrElse Controls.GetChildIndex(p) <> 0) Then
                    p.Dock = DockStyle.Fill
                    p.BringToFront()
                End If
            Next
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            SyncPanels()
            MyBase.OnLayout(e)
        End Sub

        Protected Sub SelectTab(tab As T, source As eEventSource)
            If tab Is Nothing OrElse tab Is _selected Then Return
            Dim old = _selected
            _selected = tab
            For Each t In _tabs
                Dim p = PanelOf(t)
                If p IsNot Nothing Then p.Visible = (t Is tab)
                If t.View IsNot Nothing Then t.View.BackColor = If(t Is tab, SystemColors.ControlLightLight, SystemColors.Control)
            Next
            Dim sel = PanelOf(tab)
            If sel IsNot Nothing Then
                sel.Dock = DockStyle.Fill
                sel.BringToFront()
            End If
            OnSelectedTabChanged(old, tab, source)
        End Sub

        Private Sub RebuildStrip()
            For Each t In _tabs
                RemoveHandler t.Click, AddressOf TabClicked
                AddHandler t.Click, AddressOf TabClicked
                RemoveHandler t.VisibleChanged, AddressOf TabVisibleChanged
                AddHandler t.VisibleChanged, AddressOf TabVisibleChanged
                Dim p = PanelOf(t)
                If p IsNot Nothing AndAlso p.Parent Is Nothing Then Controls.Add(p)
            Next
            ItemHost.Fill(_strip, ToItems())
            If _pendingIndex >= 0 AndAlso _pendingIndex < _tabs.Count Then
                Dim pending = _tabs(_pendingIndex)
                _pendingIndex = -1
                SelectTab(pending, eEventSource.Code)
            ElseIf _selected Is Nothing OrElse Not _tabs.Contains(_selected) Then
                _selected = Nothing
                Dim first = _tabs.FirstOrDefault(Function(t) t.Visible)
                If first IsNot Nothing Then SelectTab(first, eEventSource.Code)
            Else
                Dim p = PanelOf(_selected)
                If p IsNot Nothing Then p.Visible = True
            End If
        End Sub

        Private Function ToItems() As SubItemsCollection
            Dim c As New SubItemsCollection(Nothing)
            For Each t In _tabs
                c.Add(t)
            Next
            For Each i In _tabs.OtherItems
                c.Add(i)
            Next
            Return c
        End Function

        Private Sub TabClicked(sender As Object, e As EventArgs)
            SelectTab(DirectCast(sender, T), eEventSource.Mouse)
        End Sub

        Private Sub TabVisibleChanged(sender As Object, e As EventArgs)
            Dim t = DirectCast(sender, T)
            If Not t.Visible AndAlso t Is _selected Then
                Dim other = _tabs.FirstOrDefault(Function(x) x.Visible)
                If other IsNot Nothing Then SelectTab(other, eEventSource.Code)
            End If
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control Is _strip Then Return
            Dim isSelected = _selected IsNot Nothing AndAlso PanelOf(_selected) Is e.Control
            If _tabs.Any(Function(t) PanelOf(t) Is e.Control) Then e.Control.Visible = isSelected
        End Sub

        Public Sub RecalcLayout()
            RebuildStrip()
        End Sub
    End Class

    ''' <summary>A tab of a TabControl.</summary>
    Public Class TabItem
        Inherits BaseItem

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AttachedControl As Control
        Public Property BackColor As Color
        Public Property TextColor As Color

        Protected Overrides Function CreateView() As Control
            Dim b As New Button With {.AutoSize = True, .FlatStyle = FlatStyle.Flat}
            AddHandler b.Click, Sub(s, e) RaiseClick()
            Return b
        End Function
    End Class

    ''' <summary>Event data of a change of the selected tab.</summary>
    Public Class TabStripTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldTab As TabItem, newTab As TabItem, source As eEventSource)
        End Sub
    End Class

    Public Delegate Sub TabStripTabChangedEventHandler(sender As Object, e As TabStripTabChangedEventArgs)

    ''' <summary>A tab control of TabItems, each attached to a TabControlPanel.</summary>
    Public Class TabControl
        Inherits TabHost(Of TabItem)

        Public Event SelectedTabChanged As TabStripTabChangedEventHandler

        Public Property CanReorderTabs As Boolean
        Public Property SelectedTabFont As Font
        Public Property TabLayoutType As eTabLayoutType
        Public Property Style As eTabStripStyle
        Public Property ThemeAware As Boolean
        Public Property ColorScheme As Object

        Protected Overrides Function PanelOf(tab As TabItem) As Control
            Return tab.AttachedControl
        End Function

        Protected Overrides Sub OnSelectedTabChanged(oldTab As TabItem, newTab As TabItem, source As eEventSource)
            RaiseEvent SelectedTabChanged(Me, New TabStripTabChangedEventArgs(oldTab, newTab, source))
        End Sub
    End Class

    ''' <summary>The panel of a TabItem.</summary>
    Public Class TabControlPanel
        Inherits PanelControl

        Public Property TabItem As TabItem
    End Class

    ''' <summary>A plain tab strip (kept for the types the parts name).</summary>
    Public Class TabStrip
        Inherits TabControl
    End Class

    ''' <summary>A tab of a SuperTabControl.</summary>
    Public Class SuperTabItem
        Inherits TabItem

    End Class

    ''' <summary>The panel of a SuperTabItem.</summary>
    Public Class SuperTabControlPanel
        Inherits Panel

        Public Property TabItem As SuperTabItem
        Public Property BackgroundImagePosition As eStyleBackgroundImage
    End Class

    ''' <summary>The close and menu boxes of a SuperTabControl.</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem
        Public Property CloseBox As New BaseItem
        Public Property MenuBox As New BaseItem
    End Class

    ''' <summary>Event data of a change of the selected super tab.</summary>
    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(oldValue As BaseItem, newValue As BaseItem, source As eEventSource)
        End Sub
    End Class

    ''' <summary>A tab control of SuperTabItems.</summary>
    Public Class SuperTabControl
        Inherits TabHost(Of SuperTabItem)

        Public Event SelectedTabChanged As EventHandler(Of SuperTabStripSelectedTabChangedEventArgs)

        Public ReadOnly Property ControlBox As New SuperTabControlBox
        Public ReadOnly Property ItemPadding As New SuperTabItemPadding
        Public Property ReorderTabsEnabled As Boolean
        Public Property SelectedTabFont As Font
        Public Property TabAlignment As eTabStripAlignment
        Public Property TabFont As Font
        Public Property TabHorizontalSpacing As Integer
        Public Property TabVerticalSpacing As Integer
        Public Property TabStyle As eSuperTabStyle

        Protected Overrides Function PanelOf(tab As SuperTabItem) As Control
            Return tab.AttachedControl
        End Function

        Protected Overrides Sub OnSelectedTabChanged(oldTab As SuperTabItem, newTab As SuperTabItem, source As eEventSource)
            RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(oldTab, newTab, source))
        End Sub
    End Class

    ''' <summary>Padding with settable sides (kept as set).</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class SuperTabItemPadding
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class

    ''' <summary>The panel shown for a button of a NavigationPane.</summary>
    ''' <summary>
    ''' The buttons of a NavigationPane, in rows as high as they need (the library shows the buttons that its
    ''' NavigationBarHeight has no room for in a strip of small buttons); its layout can be saved and restored.
    ''' </summary>
    Public Class NavigationBar
        Inherits ItemControl

        Public Sub New()
            WrapContents = True
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim rows = GetPreferredSize(New Size(Width, 0)).Height
            If Height <> rows Then Height = rows
        End Sub

        ''' <summary>The order, visibility and check of the buttons, as
        ''' &lt;navbarlayout&gt;&lt;navigationbar height=".."&gt;&lt;item index name visible checked/&gt;..</summary>
        Public Property LayoutDefinition As String
            Get
                Dim doc As New Xml.XmlDocument
                Dim root = doc.AppendChild(doc.CreateElement("navbarlayout"))
                Dim bar = DirectCast(root.AppendChild(doc.CreateElement("navigationbar")), Xml.XmlElement)
                bar.SetAttribute("height", Height.ToString())
                For i = 0 To Items.Count - 1
                    Dim it = doc.CreateElement("item")
                    it.SetAttribute("index", i.ToString())
                    it.SetAttribute("name", Items(i).Name)
                    it.SetAttribute("visible", Items(i).Visible.ToString().ToLowerInvariant())
                    Dim b = TryCast(Items(i), ButtonItem)
                    it.SetAttribute("checked", (b IsNot Nothing AndAlso b.Checked).ToString().ToLowerInvariant())
                    bar.AppendChild(it)
                Next
                Return doc.OuterXml
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then Return
                Dim doc As New Xml.XmlDocument
                doc.LoadXml(value)
                Dim bar = TryCast(doc.SelectSingleNode("/navbarlayout/navigationbar"), Xml.XmlElement)
                If bar Is Nothing Then Return
                Dim h As Integer
                If Integer.TryParse(bar.GetAttribute("height"), h) AndAlso h > 0 Then Height = h
                Dim ordered As New List(Of BaseItem)
                For Each it In bar.ChildNodes.OfType(Of Xml.XmlElement)().OrderBy(Function(x) CInt(Val(x.GetAttribute("index"))))
                    Dim item = Items(it.GetAttribute("name"))
                    If item Is Nothing Then Continue For
                    item.Visible = (it.GetAttribute("visible") <> "false")
                    Dim b = TryCast(item, ButtonItem)
                    If b IsNot Nothing AndAlso it.GetAttribute("checked") = "true" Then b.Checked = True
                    ordered.Add(item)
                Next
                For Each item In Items.ToList()
                    If Not ordered.Contains(item) Then ordered.Add(item)
                Next
                Dim keep = ordered.ToArray()
                Items.Clear()
                Items.AddRange(keep)
            End Set
        End Property
    End Class

    Public Class NavigationPanePanel
        Inherits PanelControl

        Public Property ParentItem As BaseItem
    End Class

    ''' <summary>Event data sent before a navigation pane shows another panel.</summary>
    Public Class PanelChangingEventArgs
        Inherits EventArgs
        Public Sub New(oldPanel As NavigationPanePanel, newPanel As NavigationPanePanel)
            Me.OldPanel = oldPanel
            Me.NewPanel = newPanel
        End Sub
        Public Property Cancel As Boolean
        Public ReadOnly Property OldPanel As NavigationPanePanel
        Public ReadOnly Property NewPanel As NavigationPanePanel
    End Class

    Public Delegate Sub PanelChangingEventHandler(sender As Object, e As PanelChangingEventArgs)

    ''' <summary>A pane with a title, the panel of the checked button and a column of buttons.</summary>
    Public Class NavigationPane
        Inherits Panel
        Implements IItemHost

        Private ReadOnly _buttons As New NavigationBar With {.Dock = DockStyle.Bottom}
        Private _checked As ButtonItem
        Private _expanded As Boolean = True

        Public Event PanelChanging As PanelChangingEventHandler

        Public Sub New()
            AddHandler _buttons.Items.Changed, Sub(s, e) RecalcLayout()
            TitlePanel = New PanelEx With {.Dock = DockStyle.Top, .Height = 24}
            Controls.Add(TitlePanel)
            Controls.Add(_buttons)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection Implements IItemHost.Items
            Get
                Return _buttons.Items
            End Get
        End Property

        Public ReadOnly Property NavigationBar As NavigationBar
            Get
                Return _buttons
            End Get
        End Property

        ''' <summary>Shows the first hidden button again.</summary>
        Public Sub ShowMoreButtons()
            Dim b = Items.FirstOrDefault(Function(i) Not i.Visible)
            If b IsNot Nothing Then b.Visible = True
        End Sub

        ''' <summary>Hides the last shown button.</summary>
        Public Sub ShowFewerButtons()
            Dim b = Items.LastOrDefault(Function(i) i.Visible)
            If b IsNot Nothing Then b.Visible = False
        End Sub

        Public ReadOnly Property TitlePanel As PanelEx
        Public Property AutoSizeButtonImage As Boolean
        Public Property CanCollapse As Boolean
        Public Property ConfigureAddRemoveVisible As Boolean
        Public Property ConfigureItemVisible As Boolean
        Public Property ConfigureNavOptionsVisible As Boolean
        Public Property ConfigureShowHideVisible As Boolean
        Public Property ItemPaddingBottom As Integer
        Public Property ItemPaddingTop As Integer
        Public Property NavigationBarHeight As Integer
        Public Property Style As eDotNetBarStyle

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                _expanded = value
            End Set
        End Property

        Private Function PanelOf(b As BaseItem) As NavigationPanePanel
            If b Is Nothing Then Return Nothing
            Return Controls.OfType(Of NavigationPanePanel)().FirstOrDefault(Function(p) p.ParentItem Is b)
        End Function

        Public Sub RecalcLayout()
            For Each b In Items.OfType(Of ButtonItem)()
                RemoveHandler b.Click, AddressOf ButtonClicked
                AddHandler b.Click, AddressOf ButtonClicked
            Next
            If _checked Is Nothing Then
                Dim first = Items.OfType(Of ButtonItem)().FirstOrDefault(Function(b) b.Checked)
                If first Is Nothing Then first = Items.OfType(Of ButtonItem)().FirstOrDefault(Function(b) b.Visible)
                If first IsNot Nothing Then Show(first)
            End If
        End Sub

        Private Sub ButtonClicked(sender As Object, e As EventArgs)
            Show(DirectCast(sender, ButtonItem))
        End Sub

        Private Sub Show(b As ButtonItem)
            If b Is _checked Then Return
            Dim args As New PanelChangingEventArgs(PanelOf(_checked), PanelOf(b))
            RaiseEvent PanelChanging(Me, args)
            If args.Cancel Then Return
            _checked = b
            b.Checked = True
            For Each other In Items.OfType(Of ButtonItem)()
                If other IsNot b Then other.Checked = False
            Next
            SyncPanels()
            TitlePanel.Text = b.Text
        End Sub

        ''' <summary>
        ''' Shows the panel of the checked button only (panels may name their button later); it fills
        ''' the room between the title and the buttons (first in the docking order).
        ''' </summary>
        Private Sub SyncPanels()
            If _checked Is Nothing Then Return
            For Each p In Controls.OfType(Of NavigationPanePanel)()
                Dim show = p.ParentItem Is _checked
                If p.Visible <> show Then p.Visible = show
                If show AndAlso (p.Dock <> DockStyle.Fill OrElse Controls.GetChildIndex(p) <> 0) Then
                    p.Dock = DockStyle.Fill
                    p.BringToFront()
                End If
            Next
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            SyncPanels()
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p = TryCast(e.Control, NavigationPanePanel)
            If p IsNot Nothing Then p.Visible = (_checked IsNot Nothing AndAlso p.ParentItem Is _checked)
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            RecalcLayout()
        End Sub
    End Class

End Namespace
