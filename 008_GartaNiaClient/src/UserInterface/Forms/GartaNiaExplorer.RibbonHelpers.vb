' Sizes and collapses DotNetBar ribbon items so that buttons fit their measured text and images,
' maps ribbon tab items to panels and enum values, and reacts when the user switches tabs.
' FixButtonSize measures text with TextRenderer and writes both Size and FixedSize.
' ExpandItemContainer and ExpandGorizontalItemContainer call it for each button and then size the
' container from the results. CollapceRibbonBar and CollapceItemContainer shrink everything to
' zero and mark the bar's Tag. Tab changes go through AllTab_CheckedChanged, which guards against
' re-entry with AllTab_CheckedChanged_ProcessingFlag and a static tab id.
' MainRibbonSelectedRibbonTabChanged enables only the selected tab's panel.
Imports GartaNia.Client.Fundamentals
Imports System.ComponentModel
Imports System.IO
Imports System.Security.Cryptography
Imports System.Drawing
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Common
Imports GartaNia.Client.Managers
Imports GartaNia.Client.UserControls.Personal
Imports GartaNia.Client.UserControls.Common
Imports GartaNia.Client.UserControls.Organization
Imports GartaNia.Client.UserInterface.Address
Imports GartaNia.Client.UserInterface.Organization
Imports GartaNia.Client.UserInterface.Tasks
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Functions
Imports GartaNia.Functions.ShellIntegration
Imports GartaNia.Functions.ExceptionHelper
Imports GartaNia.Functions.SharedInformation
Imports GartaNia.Client.Helpers


Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "Ribbon helper functions"
    ''' <summary>
    ''' The method expands all Visible button items in the item container given,<br/>
    ''' and adjusts their sizes to be equal to each other.<br/>
    ''' The method returns the width of the item container determined,<br/>
    ''' for the given control to adjust to it's size.
    ''' </summary>
    ''' <param name="itemContainer"></param>
    ''' <returns></returns>
    Private Shared Function ExpandItemContainer(ByVal itemContainer As ItemContainer) As Integer
        ' Hidden buttons are given width 0 below, so they can only set maxWidth when no visible
        ' button exists, and in that case the container is zeroed anyway.
        Dim maxWidth As Integer = -1
        Dim foundVisibleButton As Boolean = False

        ' First pass sizes each visible button from its own content through FixButtonSize and
        ' zeroes each hidden one, while tracking the widest button. Subitems that are not
        ' ButtonItem are ignored in both passes.
        For I As Integer = itemContainer.SubItems.Count - 1 To 0 Step -1
            Dim subitem As BaseItem = itemContainer.SubItems.Item(I)
            If TypeOf subitem Is ButtonItem Then
                Dim buttonItem As ButtonItem = subitem

                If subitem.Visible Then
                    foundVisibleButton = True
                    FixButtonSize(buttonItem)
                Else
                    ' Zeroing FixedSize as well as Size keeps a hidden button from reserving room
                    ' when the container lays out again.
                    subitem.Size = New Size(0, 0)
                    buttonItem.FixedSize = New Size(0, 0)
                End If

                If maxWidth < subitem.Size.Width Then maxWidth = subitem.Size.Width
            End If
        Next

        ' Second pass widens every narrower visible button to the widest one, so the column has
        ' one width. Example: measured widths 80, 64 and 72 all become FixedSize width 80, and
        ' each keeps its own height.
        If foundVisibleButton Then
            For I As Integer = itemContainer.SubItems.Count - 1 To 0 Step -1
                Dim subitem As BaseItem = itemContainer.SubItems.Item(I)
                If TypeOf subitem Is ButtonItem Then
                    Dim buttonItem As ButtonItem = subitem

                    If subitem.Visible Then
                        ' Buttons only grow here. A button already at maxWidth keeps the FixedSize
                        ' that FixButtonSize set.
                        If buttonItem.FixedSize.Width < maxWidth Then buttonItem.FixedSize = New Size(maxWidth, buttonItem.FixedSize.Height)
                    End If

                End If
            Next
        End If

        ' Expanded is set to True even when nothing is visible, but the size below is then zero,
        ' so the container still takes no space.
        itemContainer.Expanded = True
        If foundVisibleButton Then
            ' The container keeps its current height and takes the widest button's width.
            ' MinimumSize is set first so that layout cannot shrink it below that width.
            Dim containerHeight As Integer = itemContainer.Size.Height
            itemContainer.MinimumSize = New Size(maxWidth, containerHeight)
            itemContainer.Size = New Size(maxWidth, containerHeight)
            itemContainer.Refresh()
        Else
            itemContainer.MinimumSize = New Size(0, 0)
            itemContainer.Size = New Size(0, 0)
            itemContainer.Refresh()
        End If

        ' The width is read back from the container after sizing, and callers use it to fit the
        ' hosting control.
        Return itemContainer.Size.Width
    End Function

    ''' <summary>
    ''' The method expands  all the button items in the item container given, and adjusts<br/> 
    ''' its sizes to be equal to each other horizontally.<br/>
    ''' The method returns the width of the item container determined, for the given control to adjust to it's size.
    ''' </summary>
    ''' <param name="itemContainer"></param>
    ''' <returns></returns>
    Private Shared Function ExpandGorizontalItemContainer(ByVal itemContainer As ItemContainer) As Integer
        ' The width is the sum of each button's width plus one bar margin per button. Example:
        ' buttons 70 and 50 wide with Margin.All of 3 give 73 + 53 = 126.
        Dim totalSubItemsWidth As Integer = 0
        ' The container must be hosted on a RibbonBar, because that bar's Margin is read for every
        ' button in the loop.
        Dim ribbonBar As RibbonBar = itemContainer.ContainerControl

        For I As Integer = itemContainer.SubItems.Count - 1 To 0 Step -1
            ' Unlike the vertical variant, hidden buttons are not skipped here: each ButtonItem is
            ' sized and counted.
            Dim buttonItem As ButtonItem = TryCast(itemContainer.SubItems.Item(I), ButtonItem)
            If buttonItem IsNot Nothing Then
                FixButtonSize(buttonItem)
                totalSubItemsWidth += buttonItem.Size.Width + ribbonBar.Margin.All
            End If
        Next

        ' Only the width changes; the container keeps its current height.
        Dim containerHeight As Integer = itemContainer.Size.Height
        itemContainer.MinimumSize = New Size(totalSubItemsWidth, containerHeight)
        itemContainer.Size = New Size(totalSubItemsWidth, containerHeight)
        itemContainer.Refresh()

        Return itemContainer.Size.Width
    End Function

    ''' <summary>
    ''' Collapses a RibbonBar and all of its ItemContainer items so that they<br/>
    ''' take no space.
    ''' </summary>
    Public Shared Sub CollapceRibbonBar(ribbonBar As DevComponents.DotNetBar.RibbonBar)
        ' A Nothing bar is ignored, so callers may pass an optional bar directly.
        If ribbonBar Is Nothing Then Return
        ' Only direct ItemContainer items are collapsed. Other direct items keep their size, but
        ' the bar itself is zeroed below.
        For Each item In ribbonBar.Items
            If TypeOf item Is ItemContainer Then
                CollapceItemContainer(DirectCast(item, ItemContainer))
            End If
        Next

        ' MinimumSize is cleared before Size is set, because a Control clamps Size to its
        ' MinimumSize and would otherwise keep its old minimum.
        ribbonBar.MinimumSize = New Size(0, 0)
        ribbonBar.Size = New Size(0, 0)

        'set the tag to indicate this item was collapsed
        ribbonBar.Tag = True
        ribbonBar.Refresh()
    End Sub

    ''' <summary>
    ''' Collapses a ItemContainer so it takes no space.<br/>
    ''' To expand it, use ExpandItemContainer or ExpandGorizontalItemContainer.
    ''' </summary>
    ''' <param name="itemContainer">Item to collapse.</param>
    Private Shared Sub CollapceItemContainer(ByVal itemContainer As ItemContainer)
        ' Expanded goes back to True only through ExpandItemContainer, which sets it again.
        itemContainer.Expanded = False
        itemContainer.MinimumSize = New Size(0, 0)
        itemContainer.Size = New Size(0, 0)
    End Sub

    ''' <summary>
    ''' Changes style of a button based on new guidlines we got from them.<br/>
    ''' ONLY works for vertical buttons.<br/>
    ''' This cannot be reversed!
    ''' </summary>
    ''' <param name="buttonItem">A button in gartania except search</param>
    Public Shared Sub FixButtonSize(ByVal buttonItem As ButtonItem)
        ' The height fix runs first, so the buttonItem.Size.Height that is later copied into
        ' borderHeight already includes that adjustment.
        FixButtonHeightForZeroSize(buttonItem)
        ' The font and the Graphics used for measuring come from the hosting RibbonBar, so the
        ' button must be placed on one.
        Dim ribbonBar As RibbonBar = buttonItem.ContainerControl
        Dim height As Integer = buttonItem.Size.Height


        Dim font As Font = ribbonBar.Font
        ' The Graphics created here is disposed once all text measurement is done, before any
        ' sizes are written.
        Dim graphics As Graphics = ribbonBar.CreateGraphics
        Dim text As String = buttonItem.Text
        Dim isOnTopRibbonBar As Boolean = False
        ' Buttons on the two bars named here get the wrapped, image-on-top layout. Buttons on
        ' every other bar are measured as a single line.
        If buttonItem.ContainerControl IsNot Nothing AndAlso TypeOf buttonItem.ContainerControl Is RibbonBar Then
            Dim mainRibbonBar As RibbonBar = TryCast(buttonItem.ContainerControl, RibbonBar)
            If mainRibbonBar IsNot Nothing Then
                If mainRibbonBar.Name = "EPPrintRibbonBar" _
                Or mainRibbonBar.Name = "EPRibbonBar" Then
                    isOnTopRibbonBar = True
                End If
            End If
        End If

        Dim requiredSize As Size
        If Not isOnTopRibbonBar Then
            ' Single-line measurement: the width is the full text width with no wrapping.
            requiredSize = TextRenderer.MeasureText(graphics, text, font)
        Else
            ' lineHeight is the height of one line of sample text, used to test whether wrapped
            ' text fits within three lines.
            Dim lineHeight As Integer = TextRenderer.MeasureText(graphics, "Test", font).Height
            Dim widthTrying As Integer = buttonItem.Size.Width
            ' Makes up to four word-wrapped measurements, widening by 20 pixels each time, until
            ' the text is at most three lines high. On the first pass requiredSize is still empty
            ' (height 0), so at least one measurement is always made. Example: a width of 60 with
            ' 15-pixel lines wraps to 60 pixels high, so 80 is tried next. A 45-pixel result then
            ' exits the loop. The fourth measurement is kept without being checked.
            For I As Integer = 0 To 3
                If requiredSize.Height <> 0 AndAlso requiredSize.Height <= lineHeight * 3 Then
                    Exit For
                End If
                requiredSize = TextRenderer.MeasureText(graphics, text, font,
                                                        New Size(widthTrying, buttonItem.Size.Height),
                                                        TextFormatFlags.WordBreak)
                widthTrying += 20
            Next
        End If
        graphics.Dispose()
        Dim borderWidth As Integer
        Dim borderHeight As Integer

        ' Side layout: the current height is kept, and the width is the text width plus the bar
        ' margin on both sides.
        If Not isOnTopRibbonBar Then
            borderHeight = buttonItem.Size.Height
            borderWidth = requiredSize.Width + ribbonBar.Margin.All * 2

            If buttonItem.Image IsNot Nothing Then
                ' With the image on top, the text width and the image width (each with margins)
                ' are compared, and the larger one gets 3 pixels added. Example: text 50 and
                ' margin 3 give 56, a 32-pixel image gives 38, so the result is 59. With the image
                ' beside the text, the widths add: 56 + 32 + 3 = 91.
                If buttonItem.ImagePosition = eImagePosition.Top Then
                    Dim imageWidth As Integer = buttonItem.Image.Width + ribbonBar.Margin.All * 2
                    borderWidth = Math.Max(borderWidth, imageWidth) + 3
                Else
                    borderWidth += (buttonItem.Image.Width) + 3
                End If
            End If

            ' A button that has sub items gets 18 more pixels of width.
            If buttonItem.SubItems.Count > 0 Then
                borderWidth += 18
            End If
        Else
            ' Top layout: the height is the wrapped text height plus two margins plus the image
            ' height, and the width is the wrapped text width plus 3.
            borderHeight = requiredSize.Height + ribbonBar.Margin.All * 2
            borderWidth = requiredSize.Width + 3
            If buttonItem.Image IsNot Nothing Then
                borderHeight += buttonItem.Image.Height
            End If
        End If

        ' The style is forced to ImageAndText for every button, and the image is moved on top only
        ' for the two named bars.
        buttonItem.ButtonStyle = eButtonStyle.ImageAndText
        If isOnTopRibbonBar Then
            buttonItem.ImagePosition = eImagePosition.Top
        End If
        ' Size and FixedSize are set together so that later layout keeps the computed size instead
        ' of recalculating it.
        buttonItem.Size = New Size(borderWidth, borderHeight)
        buttonItem.FixedSize = New Size(borderWidth, borderHeight)
    End Sub

    ''' <summary>
    ''' We do not use buttons with images of less than 32*32.<br/>
    ''' But you still may want to insert such images, so that they reflect in the UI.<br/>
    ''' This is caused by an issue in the the Gartania.<br/>
    ''' This function makes up for this issue and adjusts the height of the button.
    ''' </summary>
    ''' <param name="buttonItem">A button item to fix sized for</param>
    Private Shared Sub FixButtonHeightForZeroSize(ByVal buttonItem As ButtonItem)
        ' Only visible buttons with an image at least 32 pixels high, a current height of 60 or
        ' less, and a RibbonBar host are adjusted. Every other button is left unchanged.
        If buttonItem Is Nothing OrElse buttonItem.Visible = False Then Exit Sub
        If buttonItem.Size.Height > 60 OrElse buttonItem.Image Is Nothing Then Exit Sub ' all loaded good!
        If buttonItem.Image.Size.Height < 32 Then Exit Sub 'we have no control of this icon size. NOTE: all icons should be 32.
        If buttonItem.ContainerControl Is Nothing OrElse Not TypeOf buttonItem.ContainerControl Is RibbonBar Then Exit Sub

        'assume we may modify the buttonItem's height
        Dim ribbonBar As RibbonBar = TryCast(buttonItem.ContainerControl, RibbonBar)
        If ribbonBar Is Nothing OrElse ribbonBar.Items.Count = 0 Then Exit Sub

        ' maxHeight is the tallest of 60 and every ButtonItem placed directly on the bar. Buttons
        ' nested inside ItemContainers are not counted.
        Dim maxHeight As Integer = 60 ' Gartania does not consider the image, so always assume a minimum size of 60.
        For Each item As Object In ribbonBar.Items
            If TypeOf item Is ButtonItem Then
                Dim buttonItemInsideRibbonBar As ButtonItem = TryCast(item, ButtonItem)
                If buttonItemInsideRibbonBar IsNot Nothing Then
                    maxHeight = Math.Max(maxHeight, buttonItemInsideRibbonBar.Size.Height)
                End If
            End If
        Next

        ' Because maxHeight never falls below 60, this always holds, so a qualifying button is
        ' raised to at least 60. Example: a 40-pixel button whose siblings are 40 and 66 pixels
        ' high becomes 66.
        If maxHeight >= 60 Then
            buttonItem.Size = New Size(buttonItem.Size.Width, maxHeight)
        End If
    End Sub

#End Region

#Region "UserMenu related"

    Private Sub RecalcUserMenu()

    End Sub

    Private Sub RelocateUserMenu()

    End Sub

#End Region

    ''' <summary>
    ''' Matches the tab item's Id against each known tab. JournalRibbonTabItem maps to
    ''' TaxonomiRibbonPanel. Tabs not listed here, such as MediaTabItem's counterpart for
    ''' RecycleBinRibbonTabItem, return Nothing, so callers must handle that.
    ''' </summary>
    Private Function GetRibbonPanelByRibbonTabEnumItem(ByVal ribbonTabEnumItem As RibbonTabItem) As RibbonPanel
        Dim buttonItemId As Long = ribbonTabEnumItem.Id
        If buttonItemId = OrganisationTab.Id Then
            Return OrganizationRibbonPanel
        ElseIf buttonItemId = AddressBookRibbonTabItem.Id Then
            Return AddressRibbonPanel
        ElseIf buttonItemId = TaskTabItem.Id Then
            Return TaskRibbonPanel
        ElseIf buttonItemId = JournalRibbonTabItem.Id Then
            Return TaxonomiRibbonPanel
        ElseIf buttonItemId = SearchTabItem.Id Then
            Return SearchRibbonPanel
        ElseIf buttonItemId = MediaTabItem.Id Then
            Return MediaRibbonPanel
        ElseIf buttonItemId = MailListRibbonTabItem.Id Then
            Return MailListRibbonPanel
        ElseIf buttonItemId = EPRibbonTabItem.Id Then
            Return EPRibbonPanel
        ElseIf buttonItemId = AgendaRibbonTabItem.Id Then
            Return AgendaRibbonPanel
        ElseIf buttonItemId = SigningRibbonTabItem.Id Then
            Return SigningRibbonPanel
        ElseIf buttonItemId = OneDriveRibbonTabItem.Id Then
            Return OneDriveRibbonPanel
        ElseIf buttonItemId = DigitalPostRibbonTabItem.Id Then
            Return DigitalPostRibbonPanel
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Same Id matching as above, but it also covers RecycleBinRibbonTabItem, which has no panel
    ''' there. Returns Unknown when no tab is selected or the Id matches none.
    ''' </summary>
    Private Function GetRibbonTabEnumItemByMainRibbonSelectedTab() As RibbonTabEnumItem
        If MainRibbon.SelectedRibbonTabItem Is Nothing Then Return RibbonTabEnumItem.Unknown

        Dim buttonItemId As Long = MainRibbon.SelectedRibbonTabItem.Id
        If buttonItemId = OrganisationTab.Id Then
            Return RibbonTabEnumItem.OrganisationTab
        ElseIf buttonItemId = AddressBookRibbonTabItem.Id Then
            Return RibbonTabEnumItem.AddressBookRibbonTabItem
        ElseIf buttonItemId = JournalRibbonTabItem.Id Then
            Return RibbonTabEnumItem.JournalRibbonTabItem
        ElseIf buttonItemId = SearchTabItem.Id Then
            Return RibbonTabEnumItem.SearchTabItem
        ElseIf buttonItemId = TaskTabItem.Id Then
            Return RibbonTabEnumItem.TaskTabItem
        ElseIf buttonItemId = MediaTabItem.Id Then
            Return RibbonTabEnumItem.MediaTabItem
        ElseIf buttonItemId = MailListRibbonTabItem.Id Then
            Return RibbonTabEnumItem.MailListTabItem
        ElseIf buttonItemId = EPRibbonTabItem.Id Then
            Return RibbonTabEnumItem.ExternalPublishTabItem
        ElseIf buttonItemId = RecycleBinRibbonTabItem.Id Then
            Return RibbonTabEnumItem.RecycleBinRibbonTabItem
        ElseIf buttonItemId = AgendaRibbonTabItem.Id Then
            Return RibbonTabEnumItem.AgendaTabItem
        ElseIf buttonItemId = SigningRibbonTabItem.Id Then
            Return RibbonTabEnumItem.SigningTabItem
        ElseIf buttonItemId = OneDriveRibbonTabItem.Id Then
            Return RibbonTabEnumItem.OneDriveTabItem
        ElseIf buttonItemId = DigitalPostRibbonTabItem.Id Then
            Return RibbonTabEnumItem.DigitalPostTabItem
        Else
            Return RibbonTabEnumItem.Unknown
        End If

    End Function

    ''' <summary>
    ''' Handles right clicks only, and only from the ribbon control, a panel, a strip or a bar.
    ''' Other mouse buttons and senders are ignored.
    ''' </summary>
    Private Sub RibbonControlItems_MouseDown(sender As Object, e As MouseEventArgs)
        If Not e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        If Not (TypeOf sender Is DevComponents.DotNetBar.RibbonControl) _
            AndAlso Not (TypeOf sender Is DevComponents.DotNetBar.RibbonPanel) _
            AndAlso Not (TypeOf sender Is DevComponents.DotNetBar.RibbonStrip) _
            AndAlso Not (TypeOf sender Is DevComponents.DotNetBar.RibbonBar) Then Exit Sub
        ' The popup shows only when Tag is a Boolean True. MainRibbon_BeforeCustomizeMenuPopup
        ' sets it False when the customize menu belongs to a ButtonItem, which suppresses one
        ' popup. The assignment after this block re-arms it. While Tag is still unset, the first
        ' right click shows nothing and only arms it.
        If TypeOf (MainRibbonContextButtonItem.Tag) Is Boolean AndAlso CBool(MainRibbonContextButtonItem.Tag) Then
            CType(MainRibbonContextButtonItem, PopupItem).Popup(System.Windows.Forms.Cursor.Position)
        End If
        MainRibbonContextButtonItem.Tag = True
    End Sub

    ''' <summary>
    ''' The handler is attached to the control and to its direct children only; deeper descendants
    ''' do not get it.
    ''' </summary>
    Private Sub AssignHandlersForRibbonControls(control As Control, includingChildControls As Boolean)
        AddHandler control.MouseDown, AddressOf Me.RibbonControlItems_MouseDown
        For Each c As Control In control.Controls
            AddHandler c.MouseDown, AddressOf Me.RibbonControlItems_MouseDown
        Next
    End Sub

#Region "Design"
    ''' <summary>
    ''' Toggles the ribbon between expanded and minimized and keeps the button's Checked state equal
    ''' to "minimized".
    ''' </summary>
    Private Sub MinimizeRibbonButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MinimizeRibbonButtonItem.Click
        MainRibbon.Expanded = Not MainRibbon.Expanded
        MinimizeRibbonButtonItem.Checked = Not MainRibbon.Expanded
    End Sub

    Private Sub MainRibbon_BeforeCustomizeMenuPopup(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.RibbonCustomizeEventArgs) Handles MainRibbon.BeforeCustomizeMenuPopup
        If TypeOf (e.ContextObject) Is DevComponents.DotNetBar.ButtonItem Then
            MainRibbonContextButtonItem.Tag = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The journal bar is reset on every selection change. The shared selected-file id is written
    ''' only while the setting is on, and when it is off the stored value is left as it was.
    ''' </summary>
    Private Sub JournalTreeExplorer_GridSelectionChanged(ByVal Item As HierarchyItem, ByVal node As DevComponents.AdvTree.Node) Handles JournalTreeExplorer.GridSelectionChanged
        ResetJournalRibbonBar()

        If GartaNia.Fundamentals.Model.Setting.Values.GetSettingUseSelectedFileAsLocationForArchiving() Then
            If Item IsNot Nothing AndAlso TypeOf Item Is GartaNia.Fundamentals.Model.HierachyItems.Organization.File Then
                'shared memory following the selected file
                Dim sharedInfo As SharedGartaniaInformation = SharedGartaniaInformation.Initialize(Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.GartaniaSharedInformationPath)
                ' The file's Id is saved so the shared information follows the current grid
                ' selection.
                sharedInfo.SelectedFileId = Item.Id
                sharedInfo.Save()
            Else
                Dim sharedInfo As SharedGartaniaInformation = SharedGartaniaInformation.Initialize(Global.GartaNia.Fundamentals.Model.Providers.Offline.OfflineStorage.GartaniaSharedInformationPath)
                ' Zero is written for any selection that is not a File, including no selection,
                ' which clears an earlier file id.
                sharedInfo.SelectedFileId = 0
                sharedInfo.Save() 'just reset this.
            End If
        End If

    End Sub

    Private Sub MainRibbonSelectedRibbonTabChanged()

        Dim currentRibbonTabEnumItem As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()

        'enable ribbonpanels related to actually selected ribbontab
        Me.OrganizationRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = OrganisationTab.Id
        ' Each panel is enabled only when its own tab is the selected one, so at most one of these
        ' panels is enabled. MediaRibbonPanel is not changed here.
        Me.AddressRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = AddressBookRibbonTabItem.Id
        Me.TaskRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = TaskTabItem.Id
        Me.TaxonomiRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = JournalRibbonTabItem.Id
        Me.SearchRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = SearchTabItem.Id
        Me.MailListRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = MailListRibbonTabItem.Id
        Me.EPRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = EPRibbonTabItem.Id
        Me.AgendaRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = AgendaRibbonTabItem.Id
        Me.SigningRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = SigningRibbonTabItem.Id
        Me.OneDriveRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = OneDriveRibbonTabItem.Id
        Me.DigitalPostRibbonPanel.Enabled = Me.MainRibbon.SelectedRibbonTabItem.Id = DigitalPostRibbonTabItem.Id

        'enable the shortcuts of the ribbon bars inside the enabled ribbon panel
        If Me.OrganizationRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.OrganizationRibbonPanel)

        ' Shortcuts are enabled only for the panel that was just enabled. Disabled panels'
        ' shortcuts are not touched in this method.
        If Me.AddressRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.AddressRibbonPanel)

        If Me.TaskRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.TaskRibbonPanel)

        If Me.TaxonomiRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.TaxonomiRibbonPanel)

        If Me.SearchRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.SearchRibbonPanel)

        If Me.MailListRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.MailListRibbonPanel)

        If Me.EPRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.EPRibbonPanel)

        If Me.AgendaRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.AgendaRibbonPanel)

        If Me.SigningRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.SigningRibbonPanel)

        If Me.OneDriveRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.OneDriveRibbonPanel)

        If Me.DigitalPostRibbonPanel.Enabled Then RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(Me.DigitalPostRibbonPanel)

        'enable/disable some ribbonbars and its ribbonbuttons depending on their memberstates, which can be changed by several other events as well
        If Not Me.AddressRibbonPanel.Enabled Then
            ' These resets run whenever the panel is disabled, including when it was already
            ' disabled before this switch.
            ResetAddressBookRibbon()
        End If

        If Not Me.TaskRibbonPanel.Enabled Then
            GartaNiaExplorerTask_DisableRibbonButtons()
        End If

        If Not Me.SigningRibbonPanel.Enabled Then
            SigningDisableRibbonButtons()
        End If

    End Sub

    Private Sub AllTab_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganisationTab.CheckedChanged, _
                                                                                                    JournalRibbonTabItem.CheckedChanged, _
                                                                                                    MailListRibbonTabItem.CheckedChanged, _
                                                                                                    SearchTabItem.CheckedChanged, _
                                                                                                    TaskTabItem.CheckedChanged, _
                                                                                                    AddressBookRibbonTabItem.CheckedChanged, _
                                                                                                    EPRibbonTabItem.CheckedChanged, _
                                                                                                    AgendaRibbonTabItem.CheckedChanged, _
                                                                                                    SigningRibbonTabItem.CheckedChanged, _
                                                                                                    OneDriveRibbonTabItem.CheckedChanged, _
                                                                                                    DigitalPostRibbonTabItem.CheckedChanged

        'Prerequisites
        If Me.IsBeingClosed Then Exit Sub
        ' Work is skipped while the form is closing or hidden, so tab changes made then do not lay
        ' out or close forms.
        If Not Me.Visible Then Exit Sub

        'Avoid double execution of function.
        'First only call this function once, when a recursion is detected.
        'Caused be eg. changing the view in the middleview.

        Static LastProcessedTabId As Long = 0
        ' While a call is already running, a nested call returns early. It proceeds only when both
        ' it and the running call have non-zero tab ids and those ids differ. Example: while tab 5
        ' is being processed, a nested event for tab 5 returns, but one for tab 7 runs.
        If AllTab_CheckedChanged_ProcessingFlag = True Then
            Dim tabId As Long = GetTabIdBySender(sender)
            Dim prevented As Boolean = False
            ' The And operators here evaluate every operand, which is harmless because all three
            ' are plain comparisons.
            If LastProcessedTabId > 0 And tabId > 0 And Not (LastProcessedTabId = tabId) Then prevented = True
            If Not prevented Then
                Exit Sub
            End If
        End If

        Try
            ' The flag and the tab id are set before any processing so that CheckedChanged events
            ' raised during it see them.
            AllTab_CheckedChanged_ProcessingFlag = True
            LastProcessedTabId = GetTabIdBySender(sender)


            ' Layout is suspended only when the tab can be processed, and it is resumed inside the
            ' same block.
            If CanProcessCheckedTab(sender) Then
                Me.SuspendLayout()
                ' When processing succeeds, the top panel is hidden for the search, task, mail
                ' list and EP tabs. The left ViewBar shows only for the organisation or media tab,
                ' and only when ViewBarIsShown is set.
                If ProcessCheckedTab(sender) Then
                    'make top panel visible/invisible
                    TopTableLayoutPanel.Visible = Not (Me.SearchTabItem.Checked Or Me.TaskTabItem.Checked Or Me.MailListRibbonTabItem.Checked Or Me.EPRibbonTabItem.Checked)

                    'if not org tab or media tab then don't show left side treeview
                    ViewBar.Visible = ((OrganisationTab.Checked OrElse MediaTabItem.Checked) AndAlso ViewBarIsShown)

                    EnableEPViewButtons()
                End If

                ' ShowParentFileControl runs whether or not ProcessCheckedTab succeeded.
                ShowParentFileControl(sender, SourceOfCallTheMethod.RibbonTabChanged)

                Me.ResumeLayout()
                ' LastUsedTab becomes Nothing when the sender is not a RibbonTabItem.
                Me.LastUsedTab = TryCast(sender, RibbonTabItem)
                'New search added members(search forms)
                'go through opened forms and see if search forms from before exists and close them
                For I As Integer = MyApplication.GartaNiaOpenForms.Count - 1 To 0 Step -1
                    ' Open search and address-book search forms are closed on every processed tab
                    ' change. Walking the list from the end keeps the remaining indices valid if
                    ' closing a form removes it from the list.
                    Dim f As Form = MyApplication.GartaNiaOpenForms(I)
                    If TypeOf (f) Is UserInterface.Search.SearchForm OrElse TypeOf (f) Is UserInterface.Search.AddressBookSearchForm Then
                        f.Close()
                    End If
                Next
            End If
        Finally
            ' Runs even when processing throws, so a failed change does not block later tab
            ' changes. Nothing resets the Long id to 0.
            AllTab_CheckedChanged_ProcessingFlag = False
            LastProcessedTabId = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 for Nothing, for a sender that is not a tab item, or after a logged exception. An
    ''' id of 0 never triggers the different-tab bypass in AllTab_CheckedChanged.
    ''' </summary>
    Private Function GetTabIdBySender(ByVal sender As Object) As Long
        Dim ret As Long = 0
        Try
            If sender Is Nothing Then Return ret
            If Not TypeOf sender Is RibbonTabItem Then Return ret
            Dim senderCasted As RibbonTabItem = TryCast(sender, RibbonTabItem)
            If senderCasted IsNot Nothing Then ret = senderCasted.Id
        Catch ex As Exception
            LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns the first checked tab in this fixed order. MediaTabItem and RecycleBinRibbonTabItem
    ''' are not checked, so Nothing comes back when only one of those is checked.
    ''' </summary>
    Private Function GetCheckedTab() As RibbonTabItem
        If OrganisationTab.Checked Then
            Return OrganisationTab
        ElseIf AddressBookRibbonTabItem.Checked Then
            Return AddressBookRibbonTabItem
        ElseIf JournalRibbonTabItem.Checked Then
            Return JournalRibbonTabItem
        ElseIf TaskTabItem.Checked Then
            Return TaskTabItem
        ElseIf SearchTabItem.Checked Then
            Return SearchTabItem
        ElseIf MailListRibbonTabItem.Checked Then
            Return MailListRibbonTabItem
        ElseIf EPRibbonTabItem.Checked Then
            Return EPRibbonTabItem
        ElseIf AgendaRibbonTabItem.Checked Then
            Return AgendaRibbonTabItem
        ElseIf SigningRibbonTabItem.Checked Then
            Return SigningRibbonTabItem
        ElseIf OneDriveRibbonTabItem.Checked Then
            Return OneDriveRibbonTabItem
        ElseIf DigitalPostRibbonTabItem.Checked Then
            Return DigitalPostRibbonTabItem
        Else
            Return Nothing
        End If
    End Function

End Class
End Namespace
