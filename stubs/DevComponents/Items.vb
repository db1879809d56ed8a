' Stand-in for the item model of DevComponents.DotNetBar (BaseItem, ButtonItem, ItemContainer and the
' other items hosted by bars, ribbons and panels). Each item builds a plain WinForms control to show it.
Namespace DevComponents.DotNetBar

    ''' <summary>Collection of the items held by an item or by a host control.</summary>
    Public Class SubItemsCollection
        Inherits System.Collections.ObjectModel.Collection(Of BaseItem)

        Private ReadOnly _owner As Object
        Friend Event Changed As EventHandler

        Public Sub New(owner As Object)
            _owner = owner
        End Sub

        Public Sub AddRange(items As BaseItem())
            If items Is Nothing Then Return
            For Each i In items
                Add(i)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As BaseItem
            Get
                For Each i In Me
                    If i.Name = name Then Return i
                Next
                Return Nothing
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing Then item.SetParent(_owner)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim old = Me(index)
            MyBase.RemoveItem(index)
            If old IsNot Nothing Then old.SetParent(Nothing)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each i In Me
                If i IsNot Nothing Then i.SetParent(Nothing)
            Next
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            MyBase.SetItem(index, item)
            If item IsNot Nothing Then item.SetParent(_owner)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>Shortcut keys of an item.</summary>
    Public Class ShortcutsCollection
        Inherits List(Of eShortcut)
    End Class

    ''' <summary>Base of every item: text, image, visibility, sub items and the Click event.</summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public Class BaseItem
        Inherits Component

        ''' <summary>The same item (the forms find their items with Select Case sender ... Case Me.SomeButton).</summary>
        Public Shared Operator =(left As BaseItem, right As BaseItem) As Boolean
            Return left Is right
        End Operator

        Public Shared Operator <>(left As BaseItem, right As BaseItem) As Boolean
            Return left IsNot right
        End Operator

        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _image As Image
        Private _tooltip As String = ""
        Private _subItems As SubItemsCollection
        Friend View As Control

        Public Event Click As EventHandler
        Public Event VisibleChanged As EventHandler
        Public Event TextChanged As EventHandler
        Public Event EnabledChanged As EventHandler

        Public Sub New()
            _subItems = New SubItemsCollection(Me)
            AddHandler _subItems.Changed, Sub(s, e) OnSubItemsChanged()
        End Sub

        Private Shared _lastId As Integer
        Private ReadOnly _id As Integer = Threading.Interlocked.Increment(_lastId)

        ''' <summary>A number that tells this item from every other item.</summary>
        Public ReadOnly Property Id As Integer
            Get
                Return _id
            End Get
        End Property

        Public Property Name As String = ""
        Public Property Tag As Object
        Public ReadOnly Property Shortcuts As New ShortcutsCollection
        Public Property ShowSubItems As Boolean = True
        Public Property CanCustomize As Boolean = True
        Private _fixedSize As Size

        Public Property FixedSize As Size
            Get
                Return _fixedSize
            End Get
            Set(value As Size)
                _fixedSize = value
                UpdateView()
            End Set
        End Property
        Private _expanded As Boolean

        Public Overridable Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
            End Set
        End Property

        Public Event ExpandChange As EventHandler

        Protected Sub OnExpandChange()
            RaiseEvent ExpandChange(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Where the item is shown, in the coordinates of its host control.</summary>
        Public ReadOnly Property Bounds As Rectangle
            Get
                If View Is Nothing OrElse View.Parent Is Nothing Then Return New Rectangle(Point.Empty, Size)
                Dim host = If(TryCast(HostOf(), Control), View.Parent)
                Return host.RectangleToClient(View.RectangleToScreen(View.ClientRectangle))
            End Get
        End Property

        Public ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return Bounds
            End Get
        End Property

        ''' <summary>The control that shows the item (its own host or the host of its parent).</summary>
        Private Function HostOf() As Object
            If HostControl IsNot Nothing Then Return HostControl
            If Parent IsNot Nothing Then Return Parent.HostOf()
            Return ContainerControl
        End Function

        Public ReadOnly Property InvokeRequired As Boolean
            Get
                Dim c = TryCast(HostOf(), Control)
                Return c IsNot Nothing AndAlso c.InvokeRequired
            End Get
        End Property

        Public Overridable Sub RecalcSize()
            UpdateView()
        End Sub

        Public Property GlobalName As String = ""
        Public Property GlobalItem As Boolean
        Public Property Category As String = ""
        Public Property BeginGroup As Boolean
        Public Property Stretch As Boolean
        Public Property ItemAlignment As eItemAlignment
        Public Property Style As eDotNetBarStyle
        Public Property AccessibleRole As AccessibleRole
        Public Property KeyTips As String = ""
        Public Property Command As Command
        Public Property CommandParameter As Object
        Public Property Cursor As Cursor
        Public Property ContainerControl As Object
        Public ReadOnly Property Parent As BaseItem
        Friend HostControl As Control

        Friend Sub SetParent(owner As Object)
            If TypeOf owner Is BaseItem Then
                _Parent = DirectCast(owner, BaseItem)
                HostControl = Nothing
            ElseIf TypeOf owner Is Control Then
                _Parent = Nothing
                HostControl = DirectCast(owner, Control)
                ContainerControl = owner
            Else
                _Parent = Nothing
                HostControl = Nothing
            End If
        End Sub

        Public Overridable Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If _text = value Then Return
                _text = value
                UpdateView()
                RaiseEvent TextChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overridable Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                UpdateView()
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overridable Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                If _enabled = value Then Return
                _enabled = value
                UpdateView()
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overridable Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                UpdateView()
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return _tooltip
            End Get
            Set(value As String)
                _tooltip = If(value, "")
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                Return _subItems
            End Get
        End Property

        Public Property Size As Size
        Public Overridable Property Width As Integer
            Get
                Return Size.Width
            End Get
            Set(value As Integer)
                Size = New Size(value, Size.Height)
            End Set
        End Property
        Public Overridable Property Height As Integer
            Get
                Return Size.Height
            End Get
            Set(value As Integer)
                Size = New Size(Size.Width, value)
            End Set
        End Property

        ''' <summary>True while the item is shown; setting False hides its view.</summary>
        Public Property Displayed As Boolean
            Get
                Return View IsNot Nothing AndAlso View.Visible
            End Get
            Set(value As Boolean)
                If Not value AndAlso View IsNot Nothing Then View.Visible = False
            End Set
        End Property

        ''' <summary>Raises Click as when the user clicks the item.</summary>
        Public Overridable Sub RaiseClick()
            OnClick(EventArgs.Empty)
        End Sub

        Public Sub RaiseClick(source As eEventSource)
            RaiseClick()
        End Sub

        Protected Overridable Sub OnClick(e As EventArgs)
            RaiseEvent Click(Me, e)
            If Command IsNot Nothing Then Command.Execute(Me)
        End Sub

        Protected Overridable Sub OnSubItemsChanged()
            UpdateView()
        End Sub

        Public Overridable Sub Refresh()
            UpdateView()
        End Sub

        Public Sub Focus()
            If View IsNot Nothing Then View.Focus()
        End Sub

        ''' <summary>The plain control that shows this item.</summary>
        Friend Function GetView() As Control
            If View Is Nothing OrElse View.IsDisposed Then
                View = CreateView()
                UpdateView()
            End If
            Return View
        End Function

        Protected Overridable Function CreateView() As Control
            Dim b As New ItemButton With {.AutoSize = True, .FlatStyle = FlatStyle.Flat}
            b.FlatAppearance.BorderSize = 0
            AddHandler b.Click, AddressOf ViewClicked
            Return b
        End Function

        ''' <summary>True when a click on the view should pop up the sub items (shown, ShowSubItems, or a window's application button) instead of raising Click.</summary>
        Protected Overridable Function PopsUpOnClick() As Boolean
            Return (ShowSubItems OrElse TypeOf Me Is ApplicationButton) AndAlso SubItems.Count > 0 AndAlso TypeOf Me Is PopupItem AndAlso View IsNot Nothing
        End Function

        Protected Sub ViewClicked(sender As Object, e As EventArgs)
            If PopsUpOnClick() Then
                DirectCast(Me, PopupItem).Popup(View.PointToScreen(New Point(0, View.Height)))
            Else
                RaiseClick()
            End If
        End Sub

        Protected Overridable Sub UpdateView()
            If View Is Nothing Then Return
            View.Text = ItemHost.Shown(Text)
            View.Visible = Visible
            View.Enabled = Enabled
            If TypeOf View Is ButtonBase Then DirectCast(View, ButtonBase).Image = Image
            ApplyFixedSize()
        End Sub

        ''' <summary>Gives the view the fixed size set on the item (a zero side keeps the view's own).</summary>
        Protected Sub ApplyFixedSize()
            If View Is Nothing OrElse (FixedSize.Width <= 0 AndAlso FixedSize.Height <= 0) Then Return
            View.AutoSize = False
            View.Size = New Size(If(FixedSize.Width > 0, FixedSize.Width, View.Width), If(FixedSize.Height > 0, FixedSize.Height, View.Height))
        End Sub

        ''' <summary>Builds a menu entry for the item and its sub items.</summary>
        Friend Overridable Function CreateMenuItem() As ToolStripItem
            Dim mi As New ToolStripMenuItem(ItemHost.Shown(Text), Image)
            mi.Visible = Visible
            mi.Enabled = Enabled
            mi.ToolTipText = Tooltip
            For Each s In SubItems
                If s.Visible Then mi.DropDownItems.AddRange(s.CreateMenuItems())
            Next
            AddHandler mi.Click, Sub(sender, e) If SubItems.Count = 0 Then RaiseClick()
            ' The sub menu opens beside its menu, on the left where the screen's edge leaves no room on the right (Mono pushes it back over its entry).
            AddHandler mi.DropDownOpened, Sub(sender, e) If mi.Owner IsNot Nothing AndAlso mi.DropDown.Left < mi.Owner.Right Then mi.DropDown.Left = mi.Owner.Left - mi.DropDown.Width
            Return mi
        End Function

        ''' <summary>The menu entries that show the item in a menu (a container's items stand in its place).</summary>
        Friend Overridable Function CreateMenuItems() As ToolStripItem()
            Return {CreateMenuItem()}
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function

        Public Overridable Function Copy() As BaseItem
            Dim c = DirectCast(Activator.CreateInstance(Me.GetType()), BaseItem)
            c.Name = Name : c.Text = Text : c.Image = Image : c.Tag = Tag : c.Tooltip = Tooltip
            c.Visible = Visible : c.Enabled = Enabled : c.BeginGroup = BeginGroup : c.GlobalName = GlobalName
            For Each s In SubItems
                c.SubItems.Add(s.Copy())
            Next
            Return c
        End Function
    End Class

    ''' <summary>An item that can show its sub items as a pop-up menu.</summary>
    Public Class PopupItem
        Inherits BaseItem

        Private _menu As ContextMenuStrip
        Public Event PopupOpen As EventHandler(Of PopupOpenEventArgs)
        Public Event PopupShowing As EventHandler

        Public Property PopupAnimation As ePopupAnimation
        Public Property PopupType As ePopupType
        Public Property AutoExpandOnClick As Boolean
        Public Property AutoCollapseOnClick As Boolean = True
        Public Property PopupWidth As Integer
        Private _container As PopupContainerControl

        Public Event PopupContainerLoad As EventHandler
        Public Event PopupContainerUnload As EventHandler

        ''' <summary>The control shown when PopupType is Container, while the pop-up is open.</summary>
        Public ReadOnly Property PopupContainerControl As PopupContainerControl
            Get
                Return _container
            End Get
        End Property

        Public Sub PopupMenu(location As Point)
            Popup(location)
        End Sub

        Public Sub PopupMenu(x As Integer, y As Integer)
            Popup(New Point(x, y))
        End Sub


        Public Sub Popup(location As Point)
            Dim args As New PopupOpenEventArgs()
            RaiseEvent PopupOpen(Me, args)
            If args.Cancel Then Return
            RaiseEvent PopupShowing(Me, EventArgs.Empty)
            If _menu IsNot Nothing Then _menu.Dispose()
            _menu = New ContextMenuStrip()
            If PopupType = ePopupType.Container Then
                _container = New PopupContainerControl With {.Size = New Size(If(PopupWidth > 0, PopupWidth, 200), 200)}
                RaiseEvent PopupContainerLoad(Me, EventArgs.Empty)
                _menu.Items.Add(New ToolStripControlHost(_container) With {.AutoSize = False, .Size = _container.Size})
            Else
                For Each s In SubItems
                    If s.Visible Then _menu.Items.AddRange(s.CreateMenuItems())
                Next
            End If
            AddHandler _menu.Closed, Sub(sender, e)
                                         MyBase.Expanded = False
                                         If _container IsNot Nothing Then
                                             RaiseEvent PopupContainerUnload(Me, EventArgs.Empty)
                                             _container = Nothing
                                         End If
                                         OnExpandChange()
                                     End Sub
            MyBase.Expanded = True
            OnExpandChange()
            _menu.Show(location)
        End Sub

        Public Sub Popup(x As Integer, y As Integer)
            Popup(New Point(x, y))
        End Sub

        Public Sub ClosePopup()
            Expanded = False
        End Sub

        ''' <summary>In a menu, the item's sub menu is built anew from its sub items each time it opens, after PopupOpen and PopupShowing.</summary>
        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim entry = DirectCast(MyBase.CreateMenuItem(), ToolStripMenuItem)
            AddHandler entry.DropDownOpening, Sub(sender, e)
                                                  Dim args As New PopupOpenEventArgs()
                                                  RaiseEvent PopupOpen(Me, args)
                                                  If Not args.Cancel Then RaiseEvent PopupShowing(Me, EventArgs.Empty)
                                                  entry.DropDownItems.Clear()
                                                  If args.Cancel Then Return
                                                  For Each s In SubItems
                                                      If s.Visible Then entry.DropDownItems.AddRange(s.CreateMenuItems())
                                                  Next
                                              End Sub
            Return entry
        End Function

        ''' <summary>True while the pop-up is open; setting it opens or closes the pop-up.</summary>
        Public Overrides Property Expanded As Boolean
            Get
                Return MyBase.Expanded
            End Get
            Set(value As Boolean)
                If value = MyBase.Expanded Then Return
                If Not value Then
                    If _menu IsNot Nothing AndAlso _menu.Visible Then _menu.Close() Else MyBase.Expanded = False
                ElseIf View IsNot Nothing AndAlso View.IsHandleCreated Then
                    Popup(View.PointToScreen(New Point(0, View.Height)))
                Else
                    MyBase.Expanded = True
                End If
            End Set
        End Property
    End Class

    ''' <summary>The control a container pop-up shows; the handlers of PopupContainerLoad fill it.</summary>
    Public Class PopupContainerControl
        Inherits Panel

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim b = Rectangle.Empty
            For Each c As Control In Controls
                b = Rectangle.Union(b, c.Bounds)
            Next
            If b.Width > 0 AndAlso b.Height > 0 Then
                Size = New Size(Math.Max(Width, b.Right), Math.Max(Height, b.Bottom))
                Dim host = TryCast(Parent, ToolStripDropDown)
                If host IsNot Nothing Then
                    For Each h In host.Items.OfType(Of ToolStripControlHost)()
                        If h.Control Is Me Then h.Size = Size
                    Next
                End If
            End If
        End Sub
    End Class


    ''' <summary>A button, menu entry or toggle.</summary>
    Public Class ButtonItem
        Inherits PopupItem

        Private _checked As Boolean
        Public Event CheckedChanged As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(name As String, text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property ButtonStyle As eButtonStyle
        Public Property ImagePosition As eImagePosition
        Public Property AutoCheckOnClick As Boolean
        Public Property OptionGroup As String = ""
        Public Property ColorTable As eButtonColor
        Public Property MenuVisibility As eMenuVisibility
        Public Property SubItemsExpandWidth As Integer
        Public Property ForeColor As Color = Color.Empty
        Public Property HotForeColor As Color = Color.Empty
        Public Property ImageFixedSize As Size
        Public Property RibbonWordWrap As Boolean = True
        Public Property SplitButton As Boolean
        Public Property NotificationMarkText As String = ""
        Public Property NotificationMarkSize As Integer
        Public Property NotificationMarkOffset As Point
        Private _fontBold As Boolean

        Public Property FontBold As Boolean
            Get
                Return _fontBold
            End Get
            Set(value As Boolean)
                _fontBold = value
                UpdateView()
            End Set
        End Property
        Public Property CustomColorName As String = ""
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public Property ImagePaddingHorizontal As Integer
        Public Property ImagePaddingVertical As Integer
        Public Property ImageListSizeSelection As eButtonImageListSelection
        Public Property RecentlyUsed As Boolean

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                If value AndAlso OptionGroup <> "" Then
                    For Each sibling In Siblings()
                        Dim b = TryCast(sibling, ButtonItem)
                        If b IsNot Nothing AndAlso b IsNot Me AndAlso b.OptionGroup = OptionGroup Then b.Checked = False
                    Next
                End If
                UpdateView()
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Function Siblings() As IEnumerable(Of BaseItem)
            If Parent IsNot Nothing Then Return Parent.SubItems
            Dim h = TryCast(HostControl, IItemHost)
            If h IsNot Nothing Then Return h.Items
            Return New BaseItem() {}
        End Function

        Protected Overrides Sub OnClick(e As EventArgs)
            If AutoCheckOnClick Then Checked = If(OptionGroup <> "", True, Not Checked)
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub UpdateView()
            MyBase.UpdateView()
            If View IsNot Nothing Then
                View.BackColor = If(_checked, SystemColors.ControlDark, Color.Transparent)
                If View.Font.Bold <> _fontBold Then View.Font = New Font(View.Font, If(_fontBold, FontStyle.Bold, FontStyle.Regular))
                If TypeOf View Is Button AndAlso ImagePosition = eImagePosition.Top Then
                    DirectCast(View, Button).TextImageRelation = TextImageRelation.ImageAboveText
                End If
            End If
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim mi = DirectCast(MyBase.CreateMenuItem(), ToolStripMenuItem)
            mi.Checked = Checked
            Return mi
        End Function
    End Class

    ''' <summary>The application button of a ribbon.</summary>
    Public Class ApplicationButton
        Inherits ButtonItem
    End Class

    ''' <summary>The start button of an Office 2007 ribbon.</summary>
    Public Class Office2007StartButton
        Inherits ApplicationButton

        Private _icon As Icon
        Private _backstage As SuperTabControl

        ''' <summary>The backstage shown over the form while the button is expanded.</summary>
        Public Property BackstageTab As SuperTabControl
            Get
                Return _backstage
            End Get
            Set(value As SuperTabControl)
                _backstage = value
                If value IsNot Nothing Then value.Visible = Expanded
            End Set
        End Property

        Private _backstageShown As Boolean

        ''' <summary>With a backstage: True while it shows. Without: as for any pop-up item.</summary>
        Public Overrides Property Expanded As Boolean
            Get
                Return If(_backstage Is Nothing, MyBase.Expanded, _backstageShown)
            End Get
            Set(value As Boolean)
                If _backstage Is Nothing Then
                    MyBase.Expanded = value
                    Return
                End If
                If _backstageShown = value Then Return
                _backstageShown = value
                _backstage.Visible = value
                If value Then _backstage.BringToFront()
                OnExpandChange()
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If _backstage IsNot Nothing Then Expanded = Not Expanded
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Function PopsUpOnClick() As Boolean
            Return _backstage Is Nothing AndAlso MyBase.PopsUpOnClick()
        End Function

        Public Property Icon As Icon
            Get
                Return _icon
            End Get
            Set(value As Icon)
                _icon = value
                If value IsNot Nothing Then Image = value.ToBitmap()
            End Set
        End Property
    End Class

    ''' <summary>A text label item.</summary>
    Public Class LabelItem
        Inherits BaseItem

        Public Sub New()
        End Sub

        Public Sub New(name As String, text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property SingleLineColor As Color = Color.Empty
        Public Property BorderSide As eBorderSide
        Public Property BorderType As eBorderType
        Public Property ForeColor As Color = Color.Empty
        Public Property BackColor As Color = Color.Empty
        Public Property TextAlignment As StringAlignment
        Public Property TextLineAlignment As StringAlignment

        Protected Overrides Function CreateView() As Control
            Return New Label With {.AutoSize = True}
        End Function

        ''' <summary>A label in the menu; a click on it closes the menu and raises the item's Click.</summary>
        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim entry As New ToolStripLabel(ItemHost.Shown(Text)) With {.Visible = Visible, .Enabled = Enabled}
            AddHandler entry.Click, Sub(sender, e)
                                        Dim menu = TryCast(entry.Owner, ToolStripDropDown)
                                        If menu IsNot Nothing Then menu.Close(ToolStripDropDownCloseReason.ItemClicked)
                                        RaiseClick()
                                    End Sub
            Return entry
        End Function
    End Class

    ''' <summary>An item that lays out its sub items in a row or a column (MultiLine wraps them).</summary>
    Public Class ItemContainer
        Inherits ImageItem

        Public Property LayoutOrientation As eOrientation
        Public Property HorizontalItemAlignment As eHorizontalItemsAlignment
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property ResizeItemsToFit As Boolean = True
        Public Property MinimumSize As Size
        Public Property MultiLine As Boolean
        Public Property ItemSpacing As Integer
        Public Property BackgroundStyle As New ElementStyle
        Public Property TitleStyle As New ElementStyle
        Public Property TitleMouseOverStyle As New ElementStyle

        Protected Overrides Function CreateView() As Control
            Return New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
        End Function

        Protected Overrides Sub UpdateView()
            If View Is Nothing Then Return
            View.Visible = Visible
            View.Enabled = Enabled
            Dim f = DirectCast(View, FlowLayoutPanel)
            f.FlowDirection = If(LayoutOrientation = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            f.WrapContents = MultiLine
            ItemHost.Fill(f, SubItems)
            ApplyFixedSize()
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Return MyBase.CreateMenuItem()
        End Function

        ''' <summary>In a menu, the container's shown items take its place.</summary>
        Friend Overrides Function CreateMenuItems() As ToolStripItem()
            Return SubItems.Where(Function(s) s IsNot Nothing AndAlso s.Visible).SelectMany(Function(s) s.CreateMenuItems()).ToArray()
        End Function
    End Class

    ''' <summary>An item that may show an image.</summary>
    Public Class ImageItem
        Inherits BaseItem
    End Class

    ''' <summary>Hosts any control as an item.</summary>
    Public Class ControlContainerItem
        Inherits ImageItem

        Private _control As Control

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Property AllowItemResize As Boolean = True
        Public Property MenuVisibility As eMenuVisibility

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                View = Nothing
                ' Where the item is shown already, the control shows in its place at once.
                If Parent IsNot Nothing Then
                    Parent.Refresh()
                ElseIf TypeOf HostControl Is ItemControl Then
                    DirectCast(HostControl, ItemControl).RecalcLayout()
                End If
            End Set
        End Property

        Protected Overrides Function CreateView() As Control
            Return If(_control, New Panel With {.Size = New Size(1, 1)})
        End Function

        Protected Overrides Sub UpdateView()
            If View Is Nothing Then Return
            View.Visible = Visible
            View.Enabled = Enabled
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            If _control Is Nothing Then Return New ToolStripSeparator()
            Return New ToolStripControlHost(_control)
        End Function
    End Class

    ''' <summary>A check box item.</summary>
    Public Class CheckBoxItem
        Inherits BaseItem

        Private _checked As Boolean
        Public Event CheckedChanged As EventHandler(Of CheckBoxChangeEventArgs)

        Public Property CheckBoxStyle As eCheckBoxStyle

        Public Property CheckState As CheckState
            Get
                Return If(_checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(value As CheckState)
                Checked = (value <> CheckState.Unchecked)
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                Dim args As New CheckBoxChangeEventArgs()
                _checked = value
                If View IsNot Nothing Then DirectCast(View, CheckBox).Checked = value
                RaiseEvent CheckedChanged(Me, args)
            End Set
        End Property

        Protected Overrides Function CreateView() As Control
            Dim c As New CheckBox With {.AutoSize = True, .Checked = _checked}
            AddHandler c.CheckedChanged, Sub(s, e) Checked = c.Checked
            Return c
        End Function

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim mi As New ToolStripMenuItem(ItemHost.Shown(Text)) With {.Checked = Checked, .CheckOnClick = True}
            AddHandler mi.CheckedChanged, Sub(s, e) Checked = mi.Checked
            Return mi
        End Function
    End Class

    ''' <summary>Event data of a CheckBoxItem change.</summary>
    Public Class CheckBoxChangeEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>A combo box item; its list lives in a real ComboBox.</summary>
    Public Class ComboBoxItem
        Inherits ImageItem

        Private ReadOnly _combo As New Controls.ComboBoxEx With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            AddHandler _combo.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(Me, e)
            ' The user's choice of an entry is also a click on the item (the callers' handlers of Click take it).
            AddHandler _combo.SelectionChangeCommitted, Sub(s, e) RaiseClick()
        End Sub

        Public ReadOnly Property ComboBoxEx As Controls.ComboBoxEx
            Get
                Return _combo
            End Get
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _combo.Items
            End Get
        End Property

        Public Property SelectedIndex As Integer
            Get
                Return _combo.SelectedIndex
            End Get
            Set(value As Integer)
                _combo.SelectedIndex = value
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return _combo.SelectedItem
            End Get
            Set(value As Object)
                _combo.SelectedItem = value
            End Set
        End Property

        Public Property ComboWidth As Integer
            Get
                Return _combo.Width
            End Get
            Set(value As Integer)
                _combo.Width = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return _combo.DropDownHeight
            End Get
            Set(value As Integer)
                If value > 0 Then _combo.DropDownHeight = value
            End Set
        End Property

        Public Property DropDownWidth As Integer
            Get
                Return _combo.DropDownWidth
            End Get
            Set(value As Integer)
                If value > 0 Then _combo.DropDownWidth = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return _combo.ItemHeight
            End Get
            Set(value As Integer)
                If value > 0 Then _combo.ItemHeight = value
            End Set
        End Property

        Public Property FontCombo As Boolean
        Public Property Caption As String = ""

        Public Property DisplayMember As String
            Get
                Return _combo.DisplayMember
            End Get
            Set(value As String)
                _combo.DisplayMember = value
            End Set
        End Property

        Protected Overrides Function CreateView() As Control
            Return _combo
        End Function

        Protected Overrides Sub UpdateView()
            If View Is Nothing Then Return
            View.Visible = Visible
            View.Enabled = Enabled
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Return New ToolStripControlHost(_combo)
        End Function
    End Class

    ''' <summary>A colour picker button.</summary>
    Public Class ColorPickerDropDown
        Inherits ButtonItem

        Public Event SelectedColorChanged As EventHandler
        Public Event ColorPreview As EventHandler(Of ColorPreviewEventArgs)
        Private _color As Color = Color.Empty

        Public Property SelectedColorImageRectangle As Rectangle

        Public Property SelectedColor As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                If _color = value Then Return
                _color = value
                RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Using d As New ColorDialog With {.Color = _color}
                If d.ShowDialog() = DialogResult.OK Then
                    RaiseEvent ColorPreview(Me, New ColorPreviewEventArgs(d.Color))
                    SelectedColor = d.Color
                End If
            End Using
        End Sub
    End Class

    ''' <summary>Event data of a colour preview.</summary>
    Public Class ColorPreviewEventArgs
        Inherits EventArgs
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public ReadOnly Property Color As Color
    End Class

    ''' <summary>A progress bar item.</summary>
    Public Class ProgressBarItem
        Inherits ImageItem

        Private ReadOnly _bar As New ProgressBar
        Public Property ChunkColor As Color
        Public Property ChunkColor2 As Color
        Public Property ChunkGradientAngle As Integer
        Public Property MenuVisibility As eMenuVisibility
        Public Property RecentlyUsed As Boolean
        Public Property TextVisible As Boolean
        Public Property BackStyle As New ElementStyle

        Public Property Value As Integer
            Get
                Return _bar.Value
            End Get
            Set(value As Integer)
                _bar.Value = Math.Max(_bar.Minimum, Math.Min(_bar.Maximum, value))
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _bar.Maximum
            End Get
            Set(value As Integer)
                _bar.Maximum = value
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return _bar.Minimum
            End Get
            Set(value As Integer)
                _bar.Minimum = value
            End Set
        End Property

        Public Overrides Property Width As Integer
            Get
                Return _bar.Width
            End Get
            Set(value As Integer)
                _bar.Width = value
            End Set
        End Property

        Protected Overrides Function CreateView() As Control
            Return _bar
        End Function

        Protected Overrides Sub UpdateView()
            If View Is Nothing Then Return
            View.Visible = Visible
        End Sub
    End Class

    ''' <summary>A slider item.</summary>
    Public Class SliderItem
        Inherits BaseItem

        Private ReadOnly _track As New TrackBar With {.AutoSize = False, .Height = 24}
        Public Event ValueChanged As EventHandler

        Public Sub New()
            AddHandler _track.ValueChanged, Sub(s, e) RaiseEvent ValueChanged(Me, e)
        End Sub

        Public Property Value As Integer
            Get
                Return _track.Value
            End Get
            Set(value As Integer)
                _track.Value = Math.Max(_track.Minimum, Math.Min(_track.Maximum, value))
            End Set
        End Property

        Public Property Maximum As Integer
            Get
                Return _track.Maximum
            End Get
            Set(value As Integer)
                _track.Maximum = value
            End Set
        End Property

        Public Property Minimum As Integer
            Get
                Return _track.Minimum
            End Get
            Set(value As Integer)
                _track.Minimum = value
            End Set
        End Property

        Public Property [Step] As Integer
            Get
                Return _track.SmallChange
            End Get
            Set(value As Integer)
                _track.SmallChange = value
            End Set
        End Property

        Protected Overrides Function CreateView() As Control
            Return _track
        End Function

        Protected Overrides Sub UpdateView()
            If View Is Nothing Then Return
            View.Visible = Visible
            View.Enabled = Enabled
        End Sub
    End Class

    ''' <summary>The customize entry of a quick access toolbar.</summary>
    Public Class QatCustomizeItem
        Inherits BaseItem
    End Class

    ''' <summary>The button that shows an item: a click on it leaves the keyboard focus where it was, as the library's items do.</summary>
    Friend Class ItemButton
        Inherits Button

        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
    End Class

    ''' <summary>
    ''' Dispatches the items' shortcut keys: a key pressed anywhere in a form raises the Click of the first
    ''' shown, enabled item with that shortcut in a bar of the form that dispatches shortcuts, and is used up.
    ''' </summary>
    Friend Class ItemShortcuts
        Implements IMessageFilter

        Private Shared ReadOnly _hosts As New List(Of ItemControl)
        Private Shared _filter As ItemShortcuts

        Friend Shared Sub Register(host As ItemControl)
            SyncLock _hosts
                If _filter Is Nothing Then
                    _filter = New ItemShortcuts
                    Application.AddMessageFilter(_filter)
                End If
                If Not _hosts.Contains(host) Then _hosts.Add(host)
            End SyncLock
        End Sub

        Friend Shared Sub Unregister(host As ItemControl)
            SyncLock _hosts
                _hosts.Remove(host)
            End SyncLock
        End Sub

        Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN = &H100, WM_SYSKEYDOWN = &H104
            If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
            Dim target = Control.FromHandle(m.HWnd)
            Dim form = If(target Is Nothing, Nothing, target.FindForm())
            If form Is Nothing Then Return False
            Dim shortcut = CType((CType(m.WParam.ToInt32(), Keys) And Keys.KeyCode) Or Control.ModifierKeys, eShortcut)
            Dim hosts As List(Of ItemControl)
            SyncLock _hosts
                hosts = _hosts.ToList()
            End SyncLock
            For Each host In hosts
                If host.IsDisposed OrElse host.FindForm() IsNot form OrElse Not host.DispatchesShortcuts Then Continue For
                Dim item = WithShortcut(host.Items, shortcut)
                If item IsNot Nothing Then
                    item.RaiseClick()
                    Return True
                End If
            Next
            Return False
        End Function

        Private Shared Function WithShortcut(items As IEnumerable(Of BaseItem), shortcut As eShortcut) As BaseItem
            For Each item In items
                If item Is Nothing OrElse Not item.Visible OrElse Not item.Enabled Then Continue For
                If item.Shortcuts.Contains(shortcut) Then Return item
                Dim inner = WithShortcut(item.SubItems, shortcut)
                If inner IsNot Nothing Then Return inner
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>Plain host logic shared by the controls that show items.</summary>
    Public Interface IItemHost
        ReadOnly Property Items As SubItemsCollection
    End Interface

    Friend Module ItemHost
        ''' <summary>An item's text as it shows: the library renders its text markup (&lt;b&gt;, &lt;u&gt;, &lt;font ...&gt; ...); here its tags are left out.</summary>
        Friend Function Shown(value As String) As String
            Return Global.System.Text.RegularExpressions.Regex.Replace(If(value, ""), "</?(b|i|u|s|strike|font|a|div|span|p|br|expand|symbol)\b[^>]*>", "", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End Function

        ''' <summary>Puts the views of the items into a container, in order.</summary>
        Friend Sub Fill(container As Control, items As SubItemsCollection, Optional keep As IEnumerable(Of Control) = Nothing)
            container.SuspendLayout()
            Dim views As New List(Of Control)
            For Each i In items
                If i Is Nothing Then Continue For
                views.Add(i.GetView())
            Next
            For Each c In container.Controls.Cast(Of Control)().ToList()
                If Not views.Contains(c) AndAlso (keep Is Nothing OrElse Not keep.Contains(c)) AndAlso IsItemView(c) Then
                    container.Controls.Remove(c)
                End If
            Next
            For Each v In views
                MarkItemView(v)
                If Not container.Controls.Contains(v) Then container.Controls.Add(v)
            Next
            For idx = 0 To views.Count - 1
                container.Controls.SetChildIndex(views(idx), idx)
            Next
            container.ResumeLayout()
        End Sub

        Private ReadOnly _views As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Control, Object)

        Private Sub MarkItemView(c As Control)
            Dim o As Object = Nothing
            If Not _views.TryGetValue(c, o) Then _views.Add(c, True)
        End Sub

        Private Function IsItemView(c As Control) As Boolean
            Dim o As Object = Nothing
            Return _views.TryGetValue(c, o)
        End Function
    End Module

End Namespace
