''' <summary>
''' Names for the permission functions that the move checks ask for. Each name stands for the
''' member of Fundamentals.Enums.Function that grants it, so P.HasPermission takes it as it is.
''' </summary>
Public NotInheritable Class PermissionConstants

    Public NotInheritable Class PermissionNumbers
        Public Const MoveDocumentV2 As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].Document_Move
        Public Const MoveFileV2 As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].File_Move
        Public Const ManageShortcutsToCasesFromRootFolder As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].Manage_Shortcuts
        Public Const CreateFileInOUFolder As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].File_CreateInOU
        Public Const CreateFileIncasefile As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].File_CreateInFile
        ''' <summary>
        ''' Supplements are the minor (draft) versions of a document.
        ''' </summary>
        Public Const AddDocumentSupplements As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].Document_VersionDraft
        Public Const EditDocumentProperties As Fundamentals.Enums.[Function] = Fundamentals.Enums.[Function].Document_EditProperties

        Private Sub New()
        End Sub
    End Class

    Private Sub New()
    End Sub

End Class
