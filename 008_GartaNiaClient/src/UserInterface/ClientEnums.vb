' Enums and ids the main window and the user forms name and no file holds, written from their callers
' (GartaNiaExplorer.AddressBookSearch/.SearchResults/.StyleAndTaskList/.DocumentChecks.vb, EditCurrentUserPasswordForm.vb): only the members used.

Namespace Global.GartaNia.Fundamentals.Model.AddressBook
    ''' <summary>The column layouts of the address book's contact lists (SearchArguments.ColumnView).</summary>
    Public Enum ColumnView
        Details = 0
        Largedetails = 1
    End Enum
End Namespace

Namespace Global.GartaNia.Fundamentals.Enums
    ''' <summary>
    ''' The choices of the password history setting by the name the password form compares with:
    ''' the history is checked unless the setting is left at its default choice (No).
    ''' </summary>
    Public Enum PasswordPolicyHistoryOrder_CheckHistoryTimes
        UserIsNotAllowedToReuseCurrentAndSpecifiedPreviousPasswords = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.No
    End Enum
End Namespace

Namespace UserInterface
    ''' <summary>The explorer views a search may be limited to; All (0, no view chosen) shows every column.</summary>
    Public Enum ExplorerViewTypeEnum
        All = 0
    End Enum

    ''' <summary>The ids of the buttons of the task tree's button panel (nodes of type PanelTreeButton).</summary>
    Public Enum PanelTreeButtons
        Agenda = 1
    End Enum

    ''' <summary>The ids of the special files of the file system (inbox files that are no case).</summary>
    Public Enum FileSystemSpecialFile
        GartaNiaMailSpecialFile = -1
    End Enum
End Namespace
