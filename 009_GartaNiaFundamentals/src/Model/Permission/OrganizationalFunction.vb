' Defines the set of organizational functions that permissions can be granted on, and routes
' permission checks for them to the data provider. LoadAllFunctions builds the full catalogue in a
' fixed order, adding three entries only when the matching license is present. The Create and
' HasPermission-style members first reject a Nothing provider and then either build an instance or
' forward the query to provider.[Function]. The members are declared Shared Shadows, so they hide
' the same-named members of [Function], and which version runs depends on the type named at the
' call site.
Option Strict Off
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.SerializableObject

Namespace Model.Permission
Public NotInheritable Class OrganizationalFunction
    Inherits [Function]

#Region "Constructor"
    ''' <summary>
    ''' Friend, so code outside the assembly must go through Create, which checks for a Nothing
    ''' provider before reaching this constructor; the provider and id are passed on to the base
    ''' class as given.
    ''' </summary>
    Friend Sub New(provider As Provider, functionId As Enums.Function)
        MyBase.New(provider, functionId)
        Select Case functionId
            Case _
                Enums.Function.File_ViewProperties,
                Enums.Function.File_ViewFolderProperties,
                Enums.Function.Document_View,
                Enums.Function.Document_ViewProperties,
                Enums.Function.FileFolder_ChangeResponsible,
                Enums.Function.FileFolder_ConvertToDocumentFolder,
                Enums.Function.FileFolder_ConvertToEmailFolder,
                Enums.Function.FormData_Create,
                Enums.Function.FormData_Delete,
                Enums.Function.FormData_Edit,
                Enums.Function.FormData_Move,
                Enums.Function.LogModule_ViewLogs
                Exit Select
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Public factory that throws ArgumentNullException for a Nothing provider and otherwise
    ''' returns a new instance for the given function id; the id itself is not checked.
    ''' </summary>
    Public Shared Shadows Function Create(provider As Provider, functionId As Enums.Function) As OrganizationalFunction
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return New OrganizationalFunction(provider, functionId)
    End Function

#Region "LoadAllFunctions"

    ''' <summary>
    ''' Builds a new list on each call, adding one instance per function in a fixed grouped order:
    ''' OU, OU folder, file, file folder, document, shortcuts, form folder, form data, logs,
    ''' publishing, web, tree, file creation, archive state, permissions, OneDrive. Eighty-three
    ''' entries are always added, and three more depend on licenses, so the count is 83 with neither
    ''' license and 86 with both. The list order is the order in which the Add calls are made.
    ''' Unlike Create, this method does not check the provider here.
    ''' </summary>
    Public Shared Shadows Function LoadAllFunctions(provider As Provider) As GartaNiaObjectList(Of [Function])
        Dim result = New GartaNiaObjectList(Of [Function])()
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_View))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_Create))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_Edit))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_MoveCurrentToOther))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OU_Delete))

        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_View))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_Create))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_Edit))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_MoveGlobal))
        result.Add(New OrganizationalFunction(provider, Enums.Function.OUFolder_Delete))

        result.Add(New OrganizationalFunction(provider, Enums.Function.File_View))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_CreateInOU))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_CreateInFile))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_EditProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_Move))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_Copy))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_Delete))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ChangeFileType))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_LockFileAndDocuments))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_UnlockFileAndDocuments))
        ' The file discarding-code function is listed only when the ScannerTrennblätter license is
        ' present; the document counterpart further down checks the same license type.
        If HasLicense(LicenseType.ScannerTrennblätter) Then
            result.Add(New OrganizationalFunction(provider, Enums.Function.File_ChangeDiscardingCode))
        End If
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ChangeResponsible))

        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ViewFolder))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_CreateFileFolder))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ViewFolderProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_EditFolderProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_FileFolderMoveGlobal))
        result.Add(New OrganizationalFunction(provider, Enums.Function.File_DeleteDocumentOrPictureFolder))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FileFolder_ChangeResponsible))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FileFolder_ConvertToEmailFolder))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FileFolder_ConvertToDocumentFolder))

        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_View))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ShowOthersUnpublishedDocuments))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ViewDraftDocuments))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_Create))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionDraft))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionPublish))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_CheckOut))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_EditProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_Copy))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_Move))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_DeleteCreated))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_Delete))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_UndoCheckOutOfAnotherUser))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionOverwriteOwnMinor))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionOverwriteOtherMinor))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionOverwriteOwnMajor))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionOverwriteOtherMajor))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionRollBack))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_VersionUnpublish))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_SaveDocument))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ChangeDocumentType))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_DeleteVersions))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_AssignCustomVersion))
        ' Same license type as the file discarding-code check above, so the file and document
        ' discarding-code entries are meant to appear or disappear together.
        If HasLicense(LicenseType.ScannerTrennblätter) Then
            result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ChangeDiscardingCode))
        End If
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_ChangeResponsible))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Document_SendForSigning))

        result.Add(New OrganizationalFunction(provider, Enums.Function.Manage_Shortcuts))

        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_View))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_Create))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_Edit))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_Move))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormFolder_Delete))

        result.Add(New OrganizationalFunction(provider, Enums.Function.FormData_Create))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormData_ViewProperties))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormData_Edit))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormData_Move))
        result.Add(New OrganizationalFunction(provider, Enums.Function.FormData_Delete))

        result.Add(New OrganizationalFunction(provider, Enums.Function.LogModule_ViewLogs))

        result.Add(New OrganizationalFunction(provider, Enums.Function.ExternalPublish_PublishDocuments))

        result.Add(New OrganizationalFunction(provider, Enums.Function.Web_CreateWebSpace))

        result.Add(New OrganizationalFunction(provider, Enums.Function.Tree_AllowDuplicateFilesInSameLavel))

        result.Add(New OrganizationalFunction(provider, Enums.Function.File_SetDateAtFileCreation))

        result.Add(New OrganizationalFunction(provider, Enums.Function.File_ChangeOrganizationUnitWhenEditing))
        ' The archive-state function is added only with the Bankarchiv license. It sits between
        ' the file-editing entry and the permission entries, so its presence shifts the position
        ' of every later item by one.
        If HasLicense(LicenseType.Bankarchiv) Then
            result.Add(New OrganizationalFunction(provider, Enums.Function.StateArchive_ChangeArchiveState))
        End If
        result.Add(New OrganizationalFunction(provider, Enums.Function.Permissions_SetRights))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Permissions_ViewRights))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Permissions_SetPermissionOnOwnDocuments))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Permissions_SetPermissionOnOwnFileFolder))
        result.Add(New OrganizationalFunction(provider, Enums.Function.Permissions_SetPermissionOnOwnFile))

        result.Add(New OrganizationalFunction(provider, Enums.Function.OneDrive_PublishDocuments))

        Return result
    End Function

#End Region

    ''' <summary>
    ''' Check, if a user has a given permission on a function (as specified by table and record id).
    ''' </summary>
    ''' <param name="provider">The instance of the data provider.</param>
    ''' <param name="userId">The user's id.</param>
    ''' <param name="functionId">The function id.</param>
    ''' <param name="tableId">The table id.</param>
    ''' <param name="recordId">The record id.</param>
    ''' <returns>True if the permission is given or false if not.</returns>
    Public Shared Shadows Function HasPermission(provider As Provider, userId As Integer, functionId As Enums.Function, tableId As TableId, recordId As Integer) As Boolean
        ' A Nothing provider throws here instead of failing on the provider.[Function] access
        ' below.
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' The check is done by the provider's function component; this method only validates the
        ' provider and passes the four arguments through unchanged.
        Return provider.[Function].HasPermission(userId, functionId, tableId, recordId)
    End Function

    ''' <summary>
    ''' Same null guard and pass-through pattern as HasPermission, but forwards to the provider's
    ''' HasPermissionOnObject, so the rule applied is the one the provider uses for that call.
    ''' </summary>
    Public Shared Shadows Function HasPermissionOnObject(provider As Provider, userId As Integer, functionId As Enums.Function, tableId As TableId, recordId As Integer) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.[Function].HasPermissionOnObject(userId, functionId, tableId, recordId)
    End Function

    ''' <summary>
    ''' Takes a document id rather than a table and record pair. After the provider null check it
    ''' delegates to the provider's shortcut permission query and returns its result unchanged.
    ''' </summary>
    Public Shared Shadows Function HasImplicitShortcutPermission(provider As Provider, userId As Integer, functionId As Enums.Function, documentId As Integer) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Return provider.[Function].HasImplicitShortcutPermission(userId, functionId, documentId)
    End Function
End Class
End Namespace
