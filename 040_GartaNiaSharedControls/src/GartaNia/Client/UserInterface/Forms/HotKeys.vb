Namespace Global.GartaNia.Client.UserInterface.Forms
    ''' <summary>
    ''' A form or control whose buttons get their keyboard shortcuts in SetHotKeys.
    ''' </summary>
    Public Interface IHotKeysDefinable
        Sub SetHotKeys()
    End Interface

    ''' <summary>
    ''' Puts the shortcut of a hot key action (the user's preference, else the administrator's
    ''' setting, else the action's default) on a button.
    ''' </summary>
    Partial Public NotInheritable Class HotKeysManager
        Private Sub New()
        End Sub

        Public Shared Sub SetShortCut(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then
                Return
            End If
            item.Shortcuts.Clear()
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
            If keys <> System.Windows.Forms.Keys.None Then
                item.Shortcuts.Add(CType(keys, DevComponents.DotNetBar.eShortcut))
            End If
        End Sub

        ''' <summary>Puts the action's shortcut on item (as SetShortCut) and adds it to the tooltip.</summary>
        Public Shared Sub SetShortCutAndRewriteToolTip(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            SetShortCut(item, action)
            RewriteToolTipByActionWithoutSetShortcut(item, action)
        End Sub

        ''' <summary>Writes the action's shortcut after the item's text in its tooltip, leaving the item's shortcuts alone.</summary>
        Public Shared Sub RewriteToolTipByActionWithoutSetShortcut(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then
                Return
            End If
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
            Dim text As String = If(String.IsNullOrEmpty(item.Text), item.Tooltip, item.Text)
            If keys <> System.Windows.Forms.Keys.None Then
                item.Tooltip = String.Format("{0} ({1})", text, New System.Windows.Forms.KeysConverter().ConvertToString(keys))
            Else
                item.Tooltip = text
            End If
        End Sub
        ''' <summary>As SetShortCut for a bar item, for a button control.</summary>
        Public Shared Sub SetShortCut(item As DevComponents.DotNetBar.ButtonX, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then
                Return
            End If
            item.Shortcuts.Clear()
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
            If keys <> System.Windows.Forms.Keys.None Then
                item.Shortcuts.Add(CType(keys, DevComponents.DotNetBar.eShortcut))
            End If
        End Sub

        ''' <summary>Puts the action's shortcut on a menu item (when the menu takes it as a shortcut).</summary>
        Public Shared Sub SetShortCut(item As System.Windows.Forms.ToolStripMenuItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then
                Return
            End If
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
            If keys = System.Windows.Forms.Keys.None OrElse System.Windows.Forms.ToolStripManager.IsValidShortcut(keys) Then
                item.ShortcutKeys = keys
            End If
        End Sub

        ''' <summary>As RewriteToolTipByActionWithoutSetShortcut for a bar item, for a button control.</summary>
        Public Shared Sub RewriteToolTipByActionWithoutSetShortcut(item As DevComponents.DotNetBar.ButtonX, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            If item Is Nothing Then
                Return
            End If
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(action)
            Dim text As String = If(String.IsNullOrEmpty(item.Text), item.Tooltip, item.Text)
            If keys <> System.Windows.Forms.Keys.None Then
                item.Tooltip = String.Format("{0} ({1})", text, New System.Windows.Forms.KeysConverter().ConvertToString(keys))
            Else
                item.Tooltip = text
            End If
        End Sub
    End Class
End Namespace
