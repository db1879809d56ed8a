' The grid of the explorers written for this part, with the two members the main window calls on
' it (SetRowsAsUnFocused, SuppressMouseUp).
Namespace UserInterface.BaseClasses

    ''' <summary>
    ''' An explorer's grid: shows its selection in the inactive colour while another control has the
    ''' focus, and can ignore the next mouse-up (after a drag-and-drop started in it).
    ''' </summary>
    Public Class ExplorerDataGridView
        Inherits DevComponents.DotNetBar.Controls.DataGridViewX

        ''' <summary>When True, the next mouse-up is ignored (and the flag reset).</summary>
        Public Property SuppressMouseUp As Boolean

        ''' <summary>Shows the selected rows in the inactive selection colour (until the grid gets the focus again).</summary>
        Public Sub SetRowsAsUnFocused()
            DefaultCellStyle.SelectionBackColor = SystemColors.InactiveCaption
            DefaultCellStyle.SelectionForeColor = SystemColors.InactiveCaptionText
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            DefaultCellStyle.SelectionBackColor = SystemColors.Highlight
            DefaultCellStyle.SelectionForeColor = SystemColors.HighlightText
            MyBase.OnEnter(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If SuppressMouseUp Then
                SuppressMouseUp = False
                Return
            End If
            MyBase.OnMouseUp(e)
        End Sub
    End Class

End Namespace
