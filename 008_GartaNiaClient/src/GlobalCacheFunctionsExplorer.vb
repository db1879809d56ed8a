' The shared look-ups GartaNiaExplorer_Ribbon_AddressBook.vb imports (Imports
' GartaNia.Client.GlobalCacheFunctionsExplorer) and calls unqualified; each hands on to the
' model's or the functions library's cached look-up.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

''' <summary>Cached look-ups of the explorer: user menus, report permissions, settings, logging.</summary>
Public NotInheritable Class GlobalCacheFunctionsExplorer
    Private Sub New()
    End Sub

    ''' <summary>The user defined menu of the type (cached per type and node type).</summary>
    Public Shared Function GetUserDefinedContextMenu(provider As Provider, typeId As Integer, nodeType As NodeType, menuStyle As UserDefinedMenuStyle, Optional objectTypeId As Integer = Nothing) As Global.GartaNia.Fundamentals.Model.Menu.UserDefinedMenu
        Return Global.GartaNia.Functions.UserDefinedMenuCache.GetUserDefinedContextMenu(provider, typeId, nodeType, menuStyle, objectTypeId)
    End Function

    ''' <summary>Whether the current user has the function on the report (cached).</summary>
    Public Shared Function HasPermission(provider As Provider, reportId As Integer, functionId As [Function]) As Boolean
        Return Global.GartaNia.Functions.Permission.ReportPermissionCache.HasPermission(provider, reportId, functionId)
    End Function

    ''' <summary>Whether synchronized contacts may be edited (the setting, cached).</summary>
    Public Shared Function ContactAllowEditSynchronizedSetting() As Boolean
        Return Setting.Values.GetSettingContactAllowEditSynchronizedSetting()
    End Function

    ''' <summary>Logs the exception text in parts, as LogException.MultipleLog does.</summary>
    Public Shared Sub MultipleLog(provider As Provider, prefixException As String, exceptionMessage As String, exceptionType As Log.ExceptionType, isTryCatched As Boolean, maxCountParts As Integer)
        Log.LogException.MultipleLog(provider, prefixException, exceptionMessage, exceptionType, isTryCatched, maxCountParts)
    End Sub
End Class
