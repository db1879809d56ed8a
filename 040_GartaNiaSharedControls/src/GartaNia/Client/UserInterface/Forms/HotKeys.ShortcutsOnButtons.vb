' Hot key helpers of the client's (008) windows, written from their callers there.
Namespace Global.GartaNia.Client.UserInterface.Forms
    Partial Public NotInheritable Class HotKeysManager
        ''' <summary>Puts the shortcut of an action on a button of any kind (bar item, button, menu or tool strip item).</summary>
        Private Shared Sub SetShortCutOnAnyButton(item As Object, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If TypeOf item Is DevComponents.DotNetBar.BaseItem Then
                SetShortCutAndRewriteToolTip(DirectCast(item, DevComponents.DotNetBar.BaseItem), action)
            ElseIf TypeOf item Is DevComponents.DotNetBar.ButtonX Then
                SetShortCut(DirectCast(item, DevComponents.DotNetBar.ButtonX), action)
                RewriteToolTipByActionWithoutSetShortcut(DirectCast(item, DevComponents.DotNetBar.ButtonX), action)
            ElseIf TypeOf item Is System.Windows.Forms.ToolStripMenuItem Then
                SetShortCut(DirectCast(item, System.Windows.Forms.ToolStripMenuItem), action)
            ElseIf TypeOf item Is System.Windows.Forms.ToolStripItem Then
                Dim toolItem As System.Windows.Forms.ToolStripItem = DirectCast(item, System.Windows.Forms.ToolStripItem)
                Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
                toolItem.ToolTipText = If(keys = System.Windows.Forms.Keys.None, toolItem.Text, String.Format("{0} ({1})", toolItem.Text, New System.Windows.Forms.KeysConverter().ConvertToString(keys)))
            End If
        End Sub

        ''' <summary>The shortcut that closes the current window, on its close button.</summary>
        Public Shared Sub SetShortCutForCloseButton(item As Object)
            SetShortCutOnAnyButton(item, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CloseCurrentWindow)
        End Sub

        ''' <summary>The shortcut that reloads the current window, on its refresh button.</summary>
        Public Shared Sub SetShortCutForRefreshButton(item As Object)
            SetShortCutOnAnyButton(item, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.ReloadCurrentWindow)
        End Sub

        ''' <summary>Shows the shortcut of action in the tooltip of item without making it the item's shortcut (another item has it).</summary>
        Public Shared Sub SetAlternateShortCutText(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            RewriteToolTipByActionWithoutSetShortcut(item, action)
        End Sub

        ''' <summary>
        ''' Shows in the tooltip of a button the keys that start it although the window handles them
        ''' itself (so they are not the button's shortcut); with no action the tooltip is the text.
        ''' </summary>
        Public Shared Sub RewritePseudoHotKeysForGartaNiaRibbonButton(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then Return
            item.Shortcuts.Clear()
            RewriteToolTipByActionWithoutSetShortcut(item, action)
        End Sub

        ''' <summary>Takes the shortcuts off item and gives it the tooltip.</summary>
        Public Shared Sub ClearShortCutsAndRewriteToolTip(item As DevComponents.DotNetBar.BaseItem, toolTip As String)
            If item Is Nothing Then Return
            item.Shortcuts.Clear()
            item.Tooltip = toolTip
        End Sub

        ''' <summary>Gives a button without a tooltip its text as tooltip.</summary>
        Public Shared Sub SetToolTipToControl(control As Object)
            If TypeOf control Is DevComponents.DotNetBar.ButtonX Then
                Dim button As DevComponents.DotNetBar.ButtonX = DirectCast(control, DevComponents.DotNetBar.ButtonX)
                If String.IsNullOrEmpty(button.Tooltip) Then button.Tooltip = button.Text
            ElseIf TypeOf control Is DevComponents.DotNetBar.BaseItem Then
                Dim item As DevComponents.DotNetBar.BaseItem = DirectCast(control, DevComponents.DotNetBar.BaseItem)
                If String.IsNullOrEmpty(item.Tooltip) Then item.Tooltip = item.Text
            End If
        End Sub
    End Class
End Namespace
