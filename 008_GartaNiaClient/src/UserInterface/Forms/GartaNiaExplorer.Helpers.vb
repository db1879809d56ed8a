' Helpers of the main window that its pieces in UserInterface/Forms and
' GartaNiaExplorer_Ribbon_AddressBook.vb call and no file holds, written from those callers.
Imports System.Windows.Forms
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.UserInterface.OU

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer

        Private _HotKeyDownLastKeys As Keys = Keys.None
        Private _HotKeyDownCount As Integer

        ''' <summary>A row that is a link (a link item in the explorer).</summary>
        Private Function IsOUItemLink(item As OUItem) As Boolean
            Return item IsNot Nothing AndAlso item.Type = NodeType.Link
        End Function

        ''' <summary>
        ''' Empties the sub items of a ribbon button whose items are rebuilt: the click handler the
        ''' items were given is taken off each, and their shortcuts are cleared.
        ''' </summary>
        Private Sub GartaNiaRibbonButton_ClearSubItems(button As ButtonItem, clickHandler As EventHandler)
            If button Is Nothing Then Exit Sub
            For Each item As BaseItem In button.SubItems
                If clickHandler IsNot Nothing Then RemoveHandler item.Click, clickHandler
                item.Shortcuts.Clear()
            Next
            button.SubItems.Clear()
        End Sub

        ''' <summary>The ribbon for a file selected in the tree (its node): as for the file itself.</summary>
        Private Sub CheckCreateRibbonForSelectedFile(nodeFile As Fundamentals.Model.Nodes.File)
            If nodeFile Is Nothing Then Exit Sub
            CheckCreateRibbonForSelectedFile(nodeFile.ConvertToFile())
        End Sub

        ''' <summary>Ribbon state for a media explorer row, with no tree node.</summary>
        Friend Sub CheckRibbonButtons(sender As Object, OUitem As OUItem)
            CheckRibbonButtons(sender, OUitem, Nothing, False)
        End Sub

        ''' <summary>Shows the help topic of the alias.</summary>
        Friend Shared Sub ShowHelp(helpAlias As String)
            CommonFunctions.ShowHelp(helpAlias)
        End Sub

        ''' <summary>The main window's own buttons get the user's hot keys (again, after the settings changed).</summary>
        Private Sub SetHotkeysForExplorer()
            SetHotKeys()
        End Sub

        ''' <summary>
        ''' Called when the main window's settings are applied. No reminder sound is kept in the
        ''' settings or preferences of this version, so there is nothing to set.
        ''' </summary>
        Private Sub SetReminderSound()
        End Sub

        ''' <summary>
        ''' Called when the main window is set up. No external publish table is read by any piece of
        ''' this version's main window, so nothing is built.
        ''' </summary>
        Private Sub CreateEPTdataTable()
        End Sub

        ''' <summary>Selects the row and scrolls the grid so that it is the first row shown.</summary>
        Private Sub GridSelectAndScroll(grid As DataGridView, rowIndex As Integer)
            If grid Is Nothing OrElse rowIndex < 0 OrElse rowIndex >= grid.Rows.Count Then Exit Sub
            grid.Rows(rowIndex).Selected = True
            If grid.Rows(rowIndex).Visible Then
                grid.FirstDisplayedScrollingRowIndex = rowIndex
                If grid.Columns.Count > 0 Then
                    For Each cell As DataGridViewCell In grid.Rows(rowIndex).Cells
                        If cell.Visible Then
                            grid.CurrentCell = cell
                            Exit For
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Counts the same key pressed again and again: True once keys came count times in a row.
        ''' Another key starts the count anew; Keys.None resets it.
        ''' </summary>
        Private Function HotKeyDown_IsPressedInARow(keys As Keys, count As Integer) As Boolean
            If keys = Keys.None Then
                _HotKeyDownLastKeys = Keys.None
                _HotKeyDownCount = 0
                Return False
            End If
            If keys = _HotKeyDownLastKeys Then
                _HotKeyDownCount += 1
            Else
                _HotKeyDownLastKeys = keys
                _HotKeyDownCount = 1
            End If
            If _HotKeyDownCount >= count Then
                _HotKeyDownCount = 0
                Return True
            End If
            Return False
        End Function

    End Class

End Namespace
