' Draws a DotNetBar button itself: it fills the background, then draws an optional 16-pixel image
' and single-line text. When the button holds menu entries, it also draws a small down-arrow at
' the right edge. On click, it opens a context menu below itself. The AddSubItem overloads chain
' into one another and all add to the same menu that the Click handler shows, and the background
' color comes from the color scheme or the nearest non-transparent parent.
Imports System.ComponentModel
Imports DevComponents.DotNetBar

Public Class ButtonWithContextMenuSubItems
    Inherits ButtonX

    ''' <summary>
    ''' Created on first access through ContextMenu, so a button that never gets entries never
    ''' allocates a menu, and SubItems and the click handler share the one instance.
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

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Private Shadows ReadOnly Property ShowSubItems As Boolean
        Get
            Return True
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Private Shadows ReadOnly Property SubItemsExpandWidth As Integer
        Get
            Return MyBase.SubItemsExpandWidth
        End Get
    End Property

    Public Sub New()
        Me.AutoSize = True
        Me.AccessibleRole = AccessibleRole.PushButton

        ' BackColor is set transparent so that GetBackColor uses the color scheme or the parent
        ' colors rather than a fixed fill.
        MyBase.ColorTable = eButtonColor.Office2007WithBackground
        Me.Style = eDotNetBarStyle.StyleManagerControlled
        Me.BackColor = Color.Transparent
    End Sub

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

    Private Sub ButtonWithContextMenuSubItems_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Using backBrush As New SolidBrush(GetBackColor())
            e.Graphics.FillRectangle(backBrush, 0, 0, Width, Height)
        End Using

        ' The image is always scaled to 16x16 at x=5; without one, text starts at x=2.
        Dim imgWidth As Integer = If(Image Is Nothing, 0, 16)
        Dim imgHeight As Integer = If(Image Is Nothing, 0, 16)
        Dim imgX As Integer = If(Image Is Nothing, 0, 5)
        Dim imgY As Integer = CInt(Math.Ceiling((Height / 2) - (16 / 2)))
        Dim textSize As Size = TextRenderer.MeasureText(Text, Font)

        ' Text is vertically centered: with Height 24 and a measured text height of 15, y =
        ' Ceiling(12 - 7.5) = 5, and x = 5 + 16 + 2 = 23 when an image is set.
        Dim textPositon As New Point(imgX + imgWidth + 2, CInt(Math.Ceiling((Height / 2) - (textSize.Height / 2))))
        Dim flags As TextFormatFlags = TextFormatFlags.SingleLine
        TextRenderer.DrawText(e.Graphics, Text, Font, textPositon, GetTextColor(), flags)

        If Not Image Is Nothing Then
            If Enabled Then
                e.Graphics.DrawImage(Image, imgX, imgY, imgWidth, imgHeight)
            Else
                ' When disabled, the button uses DisabledImage if set, and otherwise builds a gray
                ' copy on each paint and disposes it right after drawing.
                If Not DisabledImage Is Nothing Then
                    e.Graphics.DrawImage(DisabledImage, imgX, imgY, imgWidth, imgHeight)
                Else
                    Using grayImage As Image = GartaNia.ImageHelperFunctions.Image.ConvertToBlackAndWhite(Image, False)
                        e.Graphics.DrawImage(grayImage, imgX, imgY, imgWidth, imgHeight)
                    End Using
                End If
            End If
        End If

        If SubItems.Count > 0 Then
            Dim brush As SolidBrush
            If Enabled Then
                brush = New SolidBrush(Color.Black)
            Else
                brush = New SolidBrush(Color.Gray)
            End If

            ' The arrow is a downward triangle 4 pixels wide near the right edge: with Width 80
            ' and Height 24, its corners are (68,10), (70,14) and (72,10).
            Dim buttonPoint As New Point(Width - 12, CInt(Height / 2.0) - 2)
            Dim p1 As New Point(buttonPoint.X + 2, buttonPoint.Y + 4)
            Dim p2 As New Point(buttonPoint.X + 4, buttonPoint.Y)

            Dim p3 As Point() = New Point() {buttonPoint, p1, p2}
            e.Graphics.FillPolygon(brush, p3)
            brush.Dispose()
        End If
    End Sub

    Private Function GetBackColor() As Color
        Dim result As Color = BackColor
        Dim ancestor As Control = Parent

        ' Only a transparent BackColor uses the scheme's menu bar color, which is darkened by 20
        ' while the button is enabled and the cursor is over it.
        If Me.BackColor = Color.Transparent AndAlso Not ColorScheme Is Nothing Then
            result = ColorScheme.MenuBarBackground

            If Enabled AndAlso MouseIsOverControl() AndAlso result <> Color.Transparent Then
                result = GartaNia.ImageHelperFunctions.ColorHelper.GetDarkColor(result, 20.0F, 1.0)
            End If

        End If

        ' Parents are walked upward until one has a non-transparent BackColor; if none has,
        ' Transparent is returned.
        While result = Color.Transparent AndAlso Not ancestor Is Nothing
            result = ancestor.BackColor
            ancestor = ancestor.Parent
        End While

        Return result
    End Function

    Private Function GetTextColor() As Color
        If Enabled Then
            Return ForeColor
        Else
            Return Color.Gray
        End If
    End Function

    Public Function MouseIsOverControl() As Boolean
        ' Converts the current screen cursor position to client coordinates, so it also works
        ' outside mouse events, such as during Paint.
        Return ClientRectangle.Contains(PointToClient(Control.MousePosition))
    End Function

    Private Sub ButtonWithContextMenuSubItems_Click(sender As Object, e As EventArgs) Handles Me.Click
        If SubItems.Count > 0 Then
            ' (0, Height) is the bottom-left corner, so the menu opens directly below the button;
            ' with no entries, a click shows nothing.
            Dim p As Point = New Point(0, Height)
            Dim pAufScreen As Point = PointToScreen(p)
            ContextMenu.Show(pAufScreen)
        End If

    End Sub

End Class
