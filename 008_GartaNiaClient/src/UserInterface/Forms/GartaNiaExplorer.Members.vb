' Members of the main window its other pieces call and no piece holds, written from those callers
' (GartaNiaExplorer.Agenda/.DigitalPostReports/.LocateDnoItems/.DnoViewChecks.vb): window show states, permission look-ups past the cache, the
' shortcut text of ribbon buttons and the action object of a meeting job.
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.Forms
    Partial Class GartaNiaExplorer

        ' ShowWindow states (Win32).
        Private Const SW_NORMAL As Integer = 1
        Private Const SW_SHOWMAXIMIZED As Integer = 3
        Private Const SW_RESTORE As Integer = 9

        ''' <summary>The permissions of the record, read past the permission cache.</summary>
        Private Shared Function LoadPermission(tableId As TableId, id As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return Fundamentals.Model.Permission.Permission.LoadPermission(Common.MyApplication.Provider, tableId, id)
        End Function

        Private Function GetFilePermission(fileId As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return LoadPermission(TableId.File, fileId)
        End Function

        Private Function GetFileFolderPermission(fileFolderId As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return LoadPermission(TableId.FileFolder, fileFolderId)
        End Function

        Private Function GetOuFolderPermission(ouFolderId As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return LoadPermission(TableId.OUFolder, ouFolderId)
        End Function

        Private Function GetOuPermission(ouId As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return LoadPermission(TableId.OU, ouId)
        End Function

        Private Function GetFormFolderPermission(formFolderId As Integer) As Fundamentals.Model.Permission.PermissionHashTable
            Return LoadPermission(TableId.FormFolder, formFolderId)
        End Function

        ''' <summary>Shows the hotkey of action on the ribbon button (its tooltip and shortcut text).</summary>
        Private Sub SetShortCut(item As DevComponents.DotNetBar.BaseItem, action As Fundamentals.Model.HotKeys.HotKey.HotKeyAction)
            HotKeysManager.SetShortCut(item, action)
        End Sub

        ''' <summary>The action object that runs a meeting job (an agenda action).</summary>
        Private Function GetNewModelAction(job As Job) As ActionModel.ActionBase
            Return New ActionModel.AgendaAction()
        End Function
    End Class
End Namespace

Namespace UserInterface
    ''' <summary>The tab a shortcut (.dno) asks the located object's window to show.</summary>
    Public Enum ShortcutSelectTabId
        DefaultTab = 0
        ConversationTab = 1
    End Enum
End Namespace

''' <summary>The file functions by the names the notification handling uses.</summary>
Public Enum Function_File
    View_File = Fundamentals.Enums.Function.File_View
End Enum

''' <summary>The node type of a table id, as a function and as an extension of TableId.</summary>
Public Module TableIdExtensions
    <Runtime.CompilerServices.Extension>
    Public Function TableIdToNodeType(tableId As TableId, Optional isDefined As Boolean = True) As NodeType
        Return Fundamentals.Enums.Convert.TableIdToNodeType(tableId, isDefined)
    End Function
End Module
