' The shortcut of a hot key defined per object (action, node type, record), as the client's (008)
' main window puts it on its external publish buttons (GartaNiaExplorer.ExternalPublish.vb).
Namespace Global.GartaNia.Client.UserInterface.Forms
    Partial Public NotInheritable Class HotKeysManager
        ''' <summary>Puts the shortcut of the edited item key (user's, else the setting's, else the default) on item.</summary>
        Public Shared Sub SetShortCut(item As DevComponents.DotNetBar.BaseItem, key As Fundamentals.Model.HotKeys.HotKeyEditedItemKey)
            If item Is Nothing Then
                Return
            End If
            item.Shortcuts.Clear()
            Dim keys As System.Windows.Forms.Keys = Fundamentals.Model.HotKeys.HotKey.GetShortCut(key)
            If keys <> System.Windows.Forms.Keys.None Then
                item.Shortcuts.Add(CType(keys, DevComponents.DotNetBar.eShortcut))
            End If
        End Sub
    End Class
End Namespace
