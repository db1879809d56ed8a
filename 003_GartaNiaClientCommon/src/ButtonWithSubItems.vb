' Combines a main button and a separate arrow button into one control. Text, Image and
' AccessibleRole forward to the main button, while Style and ColorTable are copied to both
' buttons, and main-button clicks are relayed as this control's Click. Clicking the arrow button
' opens a lazily created context menu filled by the AddSubItem overloads, and the arrow button
' paints a triangle only while entries exist. Property getters fall back to fixed defaults while
' MainButton is Nothing.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Public Class ButtonWithSubItems

    ''' <summary>
    ''' Created on first use, so SubItems and the arrow click handler share the same menu instance.
    ''' </summary>
    Private _ContextMenu As ContextMenuStrip

    Private Shadows ReadOnly Property ContextMenu As ContextMenuStrip
        Get
            If _ContextMenu Is Nothing Then
                _ContextMenu = New ContextMenuStrip
            End If
            Return _ContextMenu
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public ReadOnly Property SubItems As ToolStripItemCollection
        Get
            Return ContextMenu.Items
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    Public Overloads Property Text As String
        Get
            ' Text is stored only on MainButton; while MainButton is Nothing, reads return an
            ' empty string and writes are dropped.
            If Not Me.MainButton Is Nothing Then Return Me.MainButton.Text
            Return String.Empty
        End Get
        Set(ByVal value As String)
            If Not Me.MainButton Is Nothing Then
                Me.MainButton.Text = value
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    Public Overloads Property Image As Image
        Get
            If Not Me.MainButton Is Nothing Then Return Me.MainButton.Image
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If Not Me.MainButton Is Nothing Then
                Me.MainButton.Image = value
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <DefaultValue(eDotNetBarStyle.Office2007)> _
    <Description("Specifies the visual style of the button.")> _
    Public Overloads Property Style As eDotNetBarStyle
        Get
            ' Style and ColorTable are pushed to both buttons so the two halves keep the same
            ' look, but the getter reads MainButton alone.
            If Not Me.MainButton Is Nothing Then Return Me.MainButton.Style
            Return eDotNetBarStyle.Office2007
        End Get
        Set(ByVal value As eDotNetBarStyle)
            If Not Me.MainButton Is Nothing Then
                Me.MainButton.Style = value
            End If
            If Not Me.SubItemsButton Is Nothing Then
                Me.SubItemsButton.Style = value
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <Category("Appearance")> _
    <DefaultValue(eButtonColor.Orange)> _
    <Description("Indicates predefined color of button when Office 2007 style is used.")> _
    Public Overloads Property ColorTable() As eButtonColor
        Get
            If Not Me.MainButton Is Nothing Then Return Me.MainButton.ColorTable
            Return eButtonColor.Orange
        End Get
        Set(ByVal value As eButtonColor)
            If Not Me.MainButton Is Nothing Then
                Me.MainButton.ColorTable = value
            End If
            If Not Me.SubItemsButton Is Nothing Then
                Me.SubItemsButton.ColorTable = value
            End If
        End Set
    End Property

    <DefaultValue(AccessibleRole.Default)> _
    <System.ComponentModel.Browsable(True)>
    Public Overloads Property AccessibleRole As AccessibleRole
        Get
            If Not Me.MainButton Is Nothing Then Return Me.MainButton.AccessibleRole
            Return AccessibleRole.Default
        End Get
        Set(ByVal value As AccessibleRole)
            If Not Me.MainButton Is Nothing Then
                Me.MainButton.AccessibleRole = value
            End If
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shadows Sub PerformClick()
        ' Raises this control's Click directly, the same path MainButton_Click uses, so callers
        ' get one Click event whatever its source; it does not open the menu.
        OnClick(New EventArgs())
    End Sub

    ''' <summary>
    ''' Each overload builds on the shorter one, so every item passes through the same
    ''' add-to-collection step.
    ''' </summary>
    Public Function AddSubItem(text As String) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem
        item.Text = text
        SubItems.Add(item)
        Return item
    End Function

    Public Function AddSubItem(text As String, image As Image) As ToolStripMenuItem
        Dim item As ToolStripMenuItem = AddSubItem(text)
        item.Image = image
        Return item
    End Function

    Public Function AddSubItem(text As String, image As Image, shortcutKeys As Keys) As ToolStripMenuItem
        Dim item As ToolStripMenuItem = AddSubItem(text, image)
        item.ShortcutKeys = shortcutKeys
        Return item
    End Function

    Private Sub ButtonWithContextMenuSubItems_Paint(sender As Object, e As PaintEventArgs) Handles SubItemsButton.Paint
        If SubItems.Count > 0 Then
            Dim brush As SolidBrush
            If Enabled Then
                brush = New SolidBrush(Color.Black)
            Else
                brush = New SolidBrush(Color.Gray)
            End If

            ' The triangle is centered in the arrow button: for a 16x24 button, its corners are
            ' (6,10), (8,14) and (10,10), giving a downward arrow 4 pixels wide.
            Dim buttonPoint As New Point(CInt(SubItemsButton.Width / 2.0) - 2, CInt(SubItemsButton.Height / 2.0) - 2)
            Dim p1 As New Point(buttonPoint.X + 2, buttonPoint.Y + 4)
            Dim p2 As New Point(buttonPoint.X + 4, buttonPoint.Y)

            Dim p3 As Point() = New Point() {buttonPoint, p1, p2}
            e.Graphics.FillPolygon(brush, p3)
            brush.Dispose()
        End If
    End Sub

    Private Sub ButtonWithContextMenuSubItems_Click(sender As Object, e As EventArgs) Handles SubItemsButton.Click
        If SubItems.Count > 0 Then
            ' The point is in SubItemsButton coordinates. Shifting it left by MainButton's width
            ' and down by this control's height places the menu under the main button's left edge,
            ' provided the main button sits directly left of the arrow button.
            Dim p As Point = New Point(-Me.MainButton.Width, Me.Height)
            Dim pAufScreen As Point = Me.SubItemsButton.PointToScreen(p)
            ContextMenu.Show(pAufScreen)
        End If

    End Sub

    Private Sub MainButton_Click(sender As Object, e As EventArgs) Handles MainButton.Click
        ' Relaying the event lets subscribers to this control's Click react to main-button
        ' presses, while arrow-button presses only open the menu.
        OnClick(e)
    End Sub

End Class
