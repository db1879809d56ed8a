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
    Public NotInheritable Class HotKeysManager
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
    End Class
End Namespace
