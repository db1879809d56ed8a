' Stand-in for the item-hosting controls of DevComponents.DotNetBar: Bar, RibbonBar, ItemPanel,
' ContextMenuBar, RibbonControl with RibbonTabItem/RibbonPanel, and the docking classes.
' They lay out the plain controls that their items build, in a FlowLayoutPanel; a ribbon panel lays its bars
' out in rows, and the ribbon grows to hold them.
Namespace DevComponents.DotNetBar

    ''' <summary>A control that shows a row (or column) of items.</summary>
    <ToolboxItem(False)>
    Public Class ItemControl
        Inherits FlowLayoutPanel
        Implements IItemHost, ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private ReadOnly _items As SubItemsCollection

        Public Sub New()
            _items = New SubItemsCollection(Me)
            AddHandler _items.Changed, Sub(s, e) RecalcLayout()
            WrapContents = False
        End Sub

        Public ReadOnly Property Items As SubItemsCollection Implements IItemHost.Items
            Get
                Return _items
            End Get
        End Property

        Public Property Style As eDotNetBarStyle
        Public Property LicenseKey As String = ""
        Public Property AntiAlias As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property BackgroundStyle As New ElementStyle
        Public Property ColorScheme As New ColorScheme
        Public Property ItemSpacing As Integer

        Public Overridable Property LayoutOrientation As eOrientation
            Get
                Return If(FlowDirection = FlowDirection.TopDown, eOrientation.Vertical, eOrientation.Horizontal)
            End Get
            Set(value As eOrientation)
                FlowDirection = If(value = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            End Set
        End Property

        ''' <summary>Re-creates the item views after items changed.</summary>
        Public Overridable Sub RecalcLayout()
            ItemHost.Fill(Me, _items)
        End Sub

        ''' <summary>Whether the shortcut keys of the items are dispatched while the form has the focus.</summary>
        Friend Overridable ReadOnly Property DispatchesShortcuts As Boolean
            Get
                Return Enabled
            End Get
        End Property

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ItemShortcuts.Register(Me)
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            ItemShortcuts.Unregister(Me)
            MyBase.OnHandleDestroyed(e)
        End Sub
    End Class

    ''' <summary>A tool bar, status bar or dock bar.</summary>
    Public Class Bar
        Inherits ItemControl

        Public Property AutoSyncBarCaption As Boolean
        Public Property BarType As eBarType
        Public Property CloseSingleTab As Boolean
        Public Property DockOffset As Integer
        Public Property DockSide As eDockSide
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property IsMaximized As Boolean
        Public Property LayoutType As eLayoutType
        Public Property Stretch As Boolean
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        ''' <summary>Items that do not fit are offered in a "more items" menu.</summary>
        Public Property DisplayMoreItemsOnMenu As Boolean

        ''' <summary>Lays the bar's items out again.</summary>
        Public Sub RecalcSize()
            PerformLayout()
        End Sub
    End Class

    ''' <summary>A bar holding the context menus of a form; its items show as pop-up menus.</summary>
    Public Class ContextMenuBar
        Inherits Bar

        Public Sub New()
            Visible = False
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Public Overrides Sub RecalcLayout()
        End Sub
    End Class

    ''' <summary>A group of ribbon items with a title.</summary>
    Public Class RibbonBar
        Inherits ItemControl

        Public Property AutoOverflowEnabled As Boolean
        Public Property BackgroundMouseOverStyle As New ElementStyle
        Public Property TitleStyle As New ElementStyle
        Public Property TitleStyleMouseOver As New ElementStyle
        Public Property TitleVisible As Boolean = True
        Public Property ResizeItemsToFit As Boolean
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property AutoSizeItems As Boolean = True
        Public Property CanCustomize As Boolean = True
        Public Property ResizeOrderIndex As Integer
        Public Property OverflowButtonText As String = ""
        Public Property ShortcutsEnabled As Boolean = True
        Private _minimumSize As Size
        Private _maximumSize As Size

        Public Sub New()
            WrapContents = True
        End Sub

        Friend Overrides ReadOnly Property DispatchesShortcuts As Boolean
            Get
                Return ShortcutsEnabled AndAlso Enabled
            End Get
        End Property

        ''' <summary>In a ribbon panel, kept for the panel, which sizes its bars (the height their items need); elsewhere as for any control.</summary>
        Public Overrides Property MinimumSize As Size
            Get
                Return _minimumSize
            End Get
            Set(value As Size)
                _minimumSize = value
                If Not TypeOf Parent Is RibbonPanel Then MyBase.MinimumSize = value
            End Set
        End Property

        Public Overrides Property MaximumSize As Size
            Get
                Return _maximumSize
            End Get
            Set(value As Size)
                _maximumSize = value
                If Not TypeOf Parent Is RibbonPanel Then MyBase.MaximumSize = value
            End Set
        End Property

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            Dim inPanel = TypeOf Parent Is RibbonPanel
            MyBase.MinimumSize = If(inPanel, Size.Empty, _minimumSize)
            MyBase.MaximumSize = If(inPanel, Size.Empty, _maximumSize)
            MyBase.OnParentChanged(e)
        End Sub

        ''' <summary>The width the bar's items needed in one row when its ribbon panel last laid it out.</summary>
        Friend LaidOutNaturalWidth As Integer

        ''' <summary>In a ribbon panel, a bar whose items now need another width or height has the panel lay its bars out again.</summary>
        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim panel = TryCast(Parent, RibbonPanel)
            If panel Is Nothing OrElse Not Visible Then Return
            If BarRows.NaturalWidth(Me, panel.DisplayRectangle.Width) <> LaidOutNaturalWidth OrElse BarRows.HeightAt(Me, Width) <> Height Then panel.PerformLayout()
        End Sub

        ''' <summary>Fits the bar to the size its items need.</summary>
        Public Sub AutoSyncSize()
            Dim s = GetPreferredSize(New Size(0, Height))
            If s.Width > 0 Then Width = s.Width
        End Sub

        Public Sub ResetCachedContentSize()
            RecalcLayout()
        End Sub
    End Class

    ''' <summary>A panel of items; MultiLine wraps them onto further rows.</summary>
    Public Class ItemPanel
        Inherits ItemControl

        Public Property ReserveLeftSpace As Boolean

        Public Property MultiLine As Boolean
            Get
                Return WrapContents
            End Get
            Set(value As Boolean)
                WrapContents = value
            End Set
        End Property
    End Class

    ''' <summary>A ribbon tab; selecting it shows its panel.</summary>
    Public Class RibbonTabItem
        Inherits ButtonItem

        Private _panel As RibbonPanel

        Public Sub New()
            AutoCheckOnClick = False
        End Sub


        Public Property Panel As RibbonPanel
            Get
                Return _panel
            End Get
            Set(value As RibbonPanel)
                _panel = value
                If value IsNot Nothing Then value.RibbonTabItem = Me
            End Set
        End Property

        Public Sub [Select]()
            Checked = True
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            Checked = True
            MyBase.OnClick(e)
        End Sub
    End Class

    ''' <summary>The panel shown by a ribbon tab; its bars are laid out in rows (BarRows).</summary>
    Public Class RibbonPanel
        Inherits ElementStylePanel

        Public Property RibbonTabItem As RibbonTabItem
        Private ReadOnly _rows As New BarRows

        Public Overrides ReadOnly Property LayoutEngine As Layout.LayoutEngine
            Get
                Return _rows
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lays the shown bars of a ribbon panel out left to right in their order (top, then left), each as
    ''' wide as its items need in one row (within the bar's maximum width) or as the rest of the row
    ''' allows, its items then wrapped onto further rows; the bar's minimum width widens it as far as
    ''' the row allows. A bar whose widest item does not fit in the rest of the row, or that would be
    ''' higher there than in a row of its own, starts the next row. The ribbon grows to hold the rows.
    ''' </summary>
    Friend Class BarRows
        Inherits Layout.LayoutEngine

        Public Overrides Function Layout(container As Object, e As LayoutEventArgs) As Boolean
            Dim panel = DirectCast(container, Control)
            Dim area = panel.DisplayRectangle
            Dim x = area.Left, y = area.Top, rowHeight = 0
            For Each bar In panel.Controls.Cast(Of Control)().Where(Function(c) c.Visible).OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left).ToList()
                Dim natural = NaturalWidth(bar, area.Width)
                Dim narrowest = Math.Min(natural, bar.GetPreferredSize(New Size(1, 0)).Width)
                If x > area.Left AndAlso (narrowest > area.Right - x OrElse HeightAt(bar, Math.Min(natural, area.Right - x)) > HeightAt(bar, natural)) Then
                    x = area.Left
                    y += rowHeight
                    rowHeight = 0
                End If
                Dim width = Math.Max(Math.Min(natural, area.Right - x), Math.Min(bar.MinimumSize.Width, area.Right - x))
                Dim height = HeightAt(bar, width)
                bar.SetBounds(x, y, width, height)
                If TypeOf bar Is RibbonBar Then DirectCast(bar, RibbonBar).LaidOutNaturalWidth = natural
                x += width
                rowHeight = Math.Max(rowHeight, height)
            Next
            Dim ribbon = TryCast(panel.Parent, RibbonControl)
            If ribbon IsNot Nothing AndAlso panel.Visible Then ribbon.FitPanel(y + rowHeight + panel.Padding.Bottom)
            Return False
        End Function

        ''' <summary>The width a bar's items need in one row, within its maximum width and the panel's width.</summary>
        Friend Shared Function NaturalWidth(bar As Control, panelWidth As Integer) As Integer
            If Not TypeOf bar Is ItemControl Then Return bar.Width
            Dim wanted = bar.GetPreferredSize(Size.Empty).Width
            If bar.MaximumSize.Width > 0 Then wanted = Math.Min(wanted, bar.MaximumSize.Width)
            Return Math.Max(1, Math.Min(wanted, panelWidth))
        End Function

        ''' <summary>The height a bar's items need at that width: one row where they fit in it, else wrapped.</summary>
        Friend Shared Function HeightAt(bar As Control, width As Integer) As Integer
            If Not TypeOf bar Is ItemControl Then Return bar.Height
            Dim oneRow = bar.GetPreferredSize(Size.Empty)
            Return If(width >= oneRow.Width, oneRow.Height, bar.GetPreferredSize(New Size(width, 0)).Height)
        End Function
    End Class

    ''' <summary>A ribbon: a strip of tabs, the quick access items and the panel of the selected tab.</summary>
    Public Class RibbonControl
        Inherits ContainerControl
        Implements IItemHost, ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private ReadOnly _strip As New RibbonStrip With {.Dock = DockStyle.Top, .AutoSize = True}
        Private ReadOnly _items As SubItemsCollection
        Private ReadOnly _qat As SubItemsCollection
        Private _selected As RibbonTabItem

        ''' <summary>The tab groups are shown above their tabs.</summary>
        Public Property TabGroupsVisible As Boolean

        Public Event SelectedRibbonTabChanged As EventHandler
        Public Event BeforeCustomizeMenuPopup As EventHandler(Of RibbonCustomizeEventArgs)

        Public Sub New()
            _items = New SubItemsCollection(Me)
            _qat = New SubItemsCollection(Me)
            AddHandler _items.Changed, Sub(s, e) RebuildStrip()
            AddHandler _qat.Changed, Sub(s, e) RebuildStrip()
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property Items As SubItemsCollection Implements IItemHost.Items
            Get
                Return _items
            End Get
        End Property

        Public ReadOnly Property QuickToolbarItems As SubItemsCollection
            Get
                Return _qat
            End Get
        End Property

        Public Property Style As eDotNetBarStyle
        Public Property BackgroundStyle As New ElementStyle
        Public Property CaptionVisible As Boolean
        Public Property EnableQatPlacement As Boolean
        Public Property KeyTipsFont As Font
        Public Property SystemText As New RibbonLocalization
        Public Property TabGroupHeight As Integer
        Public Property UseCustomizeDialog As Boolean
        Public Property CanCustomize As Boolean = True
        Private _expanded As Boolean = True

        ''' <summary>False shows only the tab strip, True also the panel of the selected tab.</summary>
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                _expanded = value
                SyncPanels()
            End Set
        End Property

        Public ReadOnly Property RibbonStrip As RibbonStrip
            Get
                Return _strip
            End Get
        End Property

        Public Property SelectedRibbonTabItem As RibbonTabItem
            Get
                Return _selected
            End Get
            Set(value As RibbonTabItem)
                If value Is Nothing OrElse value Is _selected Then Return
                value.Checked = True
            End Set
        End Property

        Private Sub RebuildStrip()
            For Each i In _items.Concat(_qat)
                Dim t = TryCast(i, RibbonTabItem)
                If t IsNot Nothing Then
                    RemoveHandler t.CheckedChanged, AddressOf TabCheckedChanged
                    AddHandler t.CheckedChanged, AddressOf TabCheckedChanged
                    If t.Checked AndAlso _selected Is Nothing Then TabCheckedChanged(t, EventArgs.Empty)
                End If
            Next
            Dim all As New SubItemsCollection(Nothing)
            For Each i In _qat.Concat(_items)
                all.Add(i)
            Next
            ItemHost.Fill(_strip, all)
            If _selected Is Nothing Then
                Dim first = _items.OfType(Of RibbonTabItem)().FirstOrDefault(Function(t) t.Visible)
                ' Selected before the tab is checked: the handlers of the tab's CheckedChanged that
                ' ran before the ribbon's own find the ribbon's selected tab set, as in the library.
                If first IsNot Nothing Then
                    _selected = first
                    first.Checked = True
                End If
            End If
        End Sub

        Private Sub TabCheckedChanged(sender As Object, e As EventArgs)
            Dim t = DirectCast(sender, RibbonTabItem)
            If Not t.Checked Then Return
            _selected = t
            For Each other In _items.OfType(Of RibbonTabItem)()
                If other IsNot t AndAlso other.Checked Then other.Checked = False
            Next
            SyncPanels()
            RaiseEvent SelectedRibbonTabChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Shows the panel of the selected tab only (panels may be attached after the tabs).</summary>
        Private Sub SyncPanels()
            Dim sel = If(_selected Is Nothing, Nothing, _selected.Panel)
            For Each p In Controls.OfType(Of RibbonPanel)()
                Dim show = _expanded AndAlso p Is sel
                If p.Visible <> show Then p.Visible = show
            Next
            If sel IsNot Nothing Then
                If sel.Dock <> DockStyle.Fill Then sel.Dock = DockStyle.Fill
                ' In front of the strip, so that docking lays the strip out first and the panel below it.
                If Controls.GetChildIndex(sel) <> 0 Then sel.BringToFront()
                If sel.Visible Then sel.PerformLayout()
            End If
        End Sub

        Private _designedHeight As Integer

        ''' <summary>Makes the ribbon as high as the strip and the rows of the shown panel need, never lower than designed.</summary>
        Friend Sub FitPanel(panelHeight As Integer)
            If _designedHeight = 0 Then _designedHeight = Height
            Dim wanted = Math.Max(_designedHeight, _strip.Height + panelHeight)
            If wanted <> Height Then Height = wanted
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            SyncPanels()
            MyBase.OnLayout(e)
        End Sub

        Public Sub RecalcLayout()
            RebuildStrip()
        End Sub

        Public Overrides Sub Refresh()
            RebuildStrip()
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim p = TryCast(e.Control, RibbonPanel)
            If p IsNot Nothing Then p.Visible = (_selected IsNot Nothing AndAlso _selected.Panel Is p)
        End Sub
    End Class

    ''' <summary>The strip of a ribbon that shows its tabs and quick access items.</summary>
    Public Class RibbonStrip
        Inherits ItemControl

        Public Sub New()
            WrapContents = True
        End Sub
    End Class

    ''' <summary>Texts of the ribbon's own menus.</summary>
    Public Class RibbonLocalization
        Public Property MaximizeRibbonText As String = ""
        Public Property MinimizeRibbonText As String = ""
        Public Property QatAddItemText As String = ""
        Public Property QatCustomizeMenuLabel As String = ""
        Public Property QatCustomizeText As String = ""
        Public Property QatDialogAddButton As String = ""
        Public Property QatDialogCancelButton As String = ""
        Public Property QatDialogCaption As String = ""
        Public Property QatDialogCategoriesLabel As String = ""
        Public Property QatDialogOkButton As String = ""
        Public Property QatDialogPlacementCheckbox As String = ""
        Public Property QatDialogRemoveButton As String = ""
        Public Property QatPlaceAboveRibbonText As String = ""
        Public Property QatPlaceBelowRibbonText As String = ""
        Public Property QatRemoveItemText As String = ""
    End Class

    ''' <summary>Event data of a ribbon customize menu.</summary>
    Public Class RibbonCustomizeEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
        Public Property ContextObject As Object
    End Class

    ''' <summary>Event data sent before a pop-up opens.</summary>
    Public Class PopupOpenEventArgs
        Inherits EventArgs
        Public Property Cancel As Boolean
    End Class

    ''' <summary>Colours of a scheme; kept as set.</summary>
    Public Class ColorScheme
        Public Property Style As eDotNetBarStyle
        Public Property MenuBarBackground As Color = SystemColors.MenuBar
    End Class

    ''' <summary>A site at a form edge that holds docked bars.</summary>
    Public Class DockSite
        Inherits Panel

        Public Property BackColor2 As Color
        Public Property BackColorGradientAngle As Integer
        Public Property DocumentDockContainer As DocumentDockContainer

        Public Sub RecalcLayout()
            PerformLayout()
        End Sub
    End Class

    ''' <summary>Root of the document layout of a dock site.</summary>
    Public Class DocumentBaseContainer
    End Class

    ''' <summary>Holds the bars or containers laid out side by side.</summary>
    Public Class DocumentDockContainer
        Inherits DocumentBaseContainer

        Public ReadOnly Property Documents As New List(Of DocumentBaseContainer)
        Public Property Orientation As eOrientation

        Public Sub New()
        End Sub

        Public Sub New(documents As DocumentBaseContainer(), orientation As eOrientation)
            If documents IsNot Nothing Then Me.Documents.AddRange(documents)
            Me.Orientation = orientation
        End Sub
    End Class

    ''' <summary>Holds one bar in the document layout.</summary>
    Public Class DocumentBarContainer
        Inherits DocumentBaseContainer

        Public Property Bar As Bar

        Public Sub New()
        End Sub

        Public Sub New(bar As Bar, width As Integer, height As Integer)
            Me.Bar = bar
        End Sub
    End Class

    ''' <summary>An item of a dock bar that shows a control.</summary>
    Public Class DockContainerItem
        Inherits ControlContainerItem

        Public Sub New()
        End Sub

        Public Sub New(name As String, text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property DefaultFloatingSize As Size
        Public Property GlobalItem As Boolean
    End Class

    ''' <summary>The panel of a dock container item.</summary>
    Public Class PanelDockContainer
        Inherits PanelControl
        Public Property DockContainerItem As DockContainerItem
    End Class

    ''' <summary>Manages the bars and dock sites of a form and dispatches its shortcuts.</summary>
    Public Class DotNetBarManager
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property AutoDispatchShortcuts As New ShortcutsCollection
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property TopDockSite As DockSite
        Public Property ToolbarBottomDockSite As DockSite
        Public Property ToolbarLeftDockSite As DockSite
        Public Property ToolbarRightDockSite As DockSite
        Public Property ToolbarTopDockSite As DockSite
        Public Property EnableFullSizeDock As Boolean
        Public Property LicenseKey As String = ""
        Public Property MdiSystemItemVisible As Boolean
        Public Property ParentForm As Form
        Public Property Style As eDotNetBarStyle
    End Class

End Namespace
