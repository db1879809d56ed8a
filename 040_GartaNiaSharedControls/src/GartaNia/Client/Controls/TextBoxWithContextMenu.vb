Namespace Global.GartaNia.Client.Controls
    ''' <summary>
    ''' A text box whose context menu inserts field names at the caret. TagString lists the menu
    ''' as "@labelKey%FIELD|@labelKey%FIELD..."; each item shows the label and inserts FIELD.
    ''' </summary>
    Public Class TextBoxWithContextMenu
        Inherits Global.GartaNia.SharedControls.UserInterface.Controls.TextBoxX

        Private _TagString As String

        Public Property IsMirrorField As Boolean
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property TrimTextAtLostFocus As Boolean

        Public Property TagString As String
            Get
                Return _TagString
            End Get
            Set(value As String)
                _TagString = value
                BuildContextMenu()
            End Set
        End Property

        Private Sub BuildContextMenu()
            If String.IsNullOrEmpty(_TagString) Then
                ContextMenuStrip = Nothing
                Return
            End If
            Dim menu As New System.Windows.Forms.ContextMenuStrip()
            For Each entry As String In _TagString.Split("|"c)
                Dim parts() As String = entry.Split("%"c)
                If parts.Length < 2 OrElse String.IsNullOrEmpty(parts(1)) Then
                    Continue For
                End If
                Dim item As New System.Windows.Forms.ToolStripMenuItem(Fundamentals.Label.GetLabel(parts(0))) With {.Tag = parts(1)}
                AddHandler item.Click, AddressOf MenuItem_Click
                menu.Items.Add(item)
            Next
            ContextMenuStrip = menu
        End Sub

        Private Sub MenuItem_Click(sender As Object, e As EventArgs)
            Dim field As String = CStr(DirectCast(sender, System.Windows.Forms.ToolStripItem).Tag)
            Dim position As Integer = SelectionStart
            Text = Text.Substring(0, position) & field & Text.Substring(position + SelectionLength)
            SelectionStart = position + field.Length
            SelectionLength = 0
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            If TrimTextAtLostFocus AndAlso Text IsNot Nothing Then
                Text = Text.Trim()
            End If
            MyBase.OnLeave(e)
        End Sub
    End Class
End Namespace
