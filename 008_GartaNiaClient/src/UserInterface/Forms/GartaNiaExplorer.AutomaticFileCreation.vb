' Handles the automatic file creation flow in the explorer form: it checks a configuration, finds
' or builds its archive hierarchy, resolves and permission-checks the root OU or OU folder node,
' locates the resulting node in the tree, and reports errors. Most helpers take errorMsg ByRef and
' append one line per problem, each with a leading vbNewLine. Several also take exceptionType
' ByRef and Or flags into it, so flags and messages from earlier steps are kept. The two
' ShowException overloads are where the gathered text is finally shown, and both clear errorMsg
' afterwards. A single cached OrganizationalUnit, held behind AutomaticFileCreation_ParentOU, is
' shared by the lookup, permission and locate helpers.
Imports System.Security
Imports GartaNia.Client.UserInterface.TreeView
Imports GartaNia.Client.FileViewer
Imports GartaNia.Client.FileViewer.FileListViewer
Imports GartaNia.Client.ClientAppContext
Imports GartaNia.Client.UserInterface.Grid
Imports CommonFunctions
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Model
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.Text
Imports DocumentFormat.OpenXml.Office2010.Word
Imports GartaNia.Fundamentals.Enums.EnumDescription
Imports ServerException = GartaNia.Fundamentals.WebService.ServerException
Imports AutomaticFileCreation = GartaNia.Fundamentals.Model.Integration.AutomaticFileCreation
Imports GartaNia.Fundamentals.Exceptions.AutomaticFileCreation
Imports GartaNia.Client.Forms
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UserInterface.File
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Model.Exceptions
Imports System.Windows.Forms.VisualStyles
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.GartaNiaIdentifiers
Imports GartaNia.Fundamentals.HelpObjects
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses.Dialog
Imports System.Drawing.Printing
Imports PictureLibrary = GartaNia.Client.My.Resources.Resources
Imports System.ComponentModel
Imports GartaNia.Client.UI.MDI
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.UserInterface.GraphFiling
Imports GartaNia.Fundamentals.Model.Transaction
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UI.DeputyLists
Imports GartaNia.Client.UserInterface.Table
Imports GartaNia.Client.UI.DirectoryQuery
Imports GartaNia.Client.UserInterface.Reporting
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Fundamentals.Model.PluginClient
Imports GartaNia.Client.UserInterface.Signing
Imports GartaNia.Fundamentals.HelpObjects.Dao
Imports GartaNia.Client.UserInterface.GartaNiaSign
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Client.UserInterface.SerialEletters
Imports GartaNia.Fundamentals.HelpObjects.PendingTransactions
Imports GartaNia.Fundamentals.HelpObjects.PartialTransaction
Imports GartaNia.Client.UserInterface.FileConversion
Imports GartaNia.Client.UserInterface.Documents
Imports GartaNia.Fundamentals.ClientServerTransfer.FileContactPicker
Imports GartaNia.Client.UserInterface.FileContactPicker
Imports GartaNia.Client.UserInterface.CompareDocuments
Imports GartaNia.Client.UserInterface.DocuSearch
Imports GartaNia.Fundamentals.Kofax
Imports GartaNia.Client.UserInterface.HotKeys
Imports GartaNia.Client.UserInterface.LocationMap

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase

#Region "AutomaticFileCreation Error handling"

        ''' <summary>
        ''' Builds an error dialog from an exception and, for known cases, from configName. When ex
        ''' is given, the dialog text comes from ex and the caller's errorMsg is discarded; errorMsg
        ''' is only shown on the fallback paths. Trim is called on configName, so it must not be
        ''' Nothing on the server-exception and wrong-configuration paths.
        ''' </summary>
        Private Sub AutomaticFileCreation_ShowException(ByVal ex As Exception, ByRef errorMsg As String, ByVal configName As String)

            ' With no exception there is nothing to analyse, so the accumulated errorMsg is shown
            ' instead.
            If (ex Is Nothing) Then

                AutomaticFileCreation_ShowException(errorMsg)
                Return
            End If

            ' Short message for the dialog. It stays empty for server exceptions of any type other
            ' than the not-found one, and for other exception classes, so those dialogs only carry
            ' details.
            Dim exceptionMsg As String = String.Empty

            ' The details text collects the server's long message, when there is one, and the full
            ' exception text appended at the end.
            Dim serverExceptionMsg As String = String.Empty
            Dim serverExceptionType As String = String.Empty

            If (TypeOf (ex) Is ServerException) Then

                Dim webServerException As ServerException = TryCast(ex, ServerException)

                If (webServerException Is Nothing) Then

                    AutomaticFileCreation_ShowException(errorMsg)
                    Return
                Else

                    If (webServerException.ServerException IsNot Nothing) Then

                        If (Not (String.IsNullOrEmpty(webServerException.ServerException.ExceptionType))) Then

                            serverExceptionType = webServerException.ServerException.ExceptionType
                        End If

                        If ((webServerException.ServerException IsNot Nothing) AndAlso
                            (Not (String.IsNullOrEmpty(webServerException.ServerException.MessageLong)))) Then

                            serverExceptionMsg = webServerException.ServerException.MessageLong
                        End If
                    End If

                    ' The server reports a missing configuration only by its exception type name.
                    ' A blank configName leaves nothing to name in the message, so the plain
                    ' errorMsg dialog is shown instead.
                    If (serverExceptionType = "NotFoundAutomaticFileCreationException") Then

                        If (String.IsNullOrEmpty(configName.Trim)) Then

                            AutomaticFileCreation_ShowException(errorMsg)
                            Return
                        Else

                            exceptionMsg = GetLabel("@General_ConfigurationNotFound", configName)
                        End If
                    End If
                End If


            ElseIf (TypeOf ex Is WrongConfigurationException) Then

                Dim wrongConfigException As WrongConfigurationException = TryCast(ex, WrongConfigurationException)

                If (wrongConfigException Is Nothing) Then
                    AutomaticFileCreation_ShowException(errorMsg)
                    Return
                Else

                    ' A corrupted configuration is always reported by name. Any unknown parts the
                    ' exception lists are added on a second line, e.g. unknownParts " X " yields
                    ' the contact-picker label with "X".
                    exceptionMsg = GetLabel("@General_CorruptedConfigurationName", configName)

                    Dim unknownParts As String = wrongConfigException.UnknownParts

                    If (Not (String.IsNullOrEmpty(unknownParts.Trim))) Then

                        exceptionMsg += vbNewLine +
                            GetLabel("@FileCreating_ContactPickerFieldDoesNotExist", unknownParts.Trim)
                    End If
                End If
            End If

            ' Appended after a line break even when serverExceptionMsg is empty, so the details
            ' always end with ex.ToString.
            serverExceptionMsg += vbNewLine + ex.ToString

            Dim exceptionMessageDialog As New ExceptionMessage(exceptionMsg, serverExceptionMsg, ExceptionMessageDialogImage.Error)
            AutomaticFileCreation_ExceptionMessageDialog(exceptionMessageDialog)

            ' Cleared so the caller does not show the same text again later.
            errorMsg = String.Empty
            ex = Nothing
        End Sub

        ''' <summary>
        ''' Shows the gathered errorMsg in an error dialog with no details, then clears it.
        ''' </summary>
        Private Sub AutomaticFileCreation_ShowException(ByRef errorMsg As String)

            Dim exceptionMessageDialog As ExceptionMessage


            ' Every helper prefixes its message with vbNewLine, so the text is trimmed before
            ' testing and display. Only whitespace, e.g. vbNewLine alone, counts as empty and
            ' falls back to the unknown-error label.
            If (String.IsNullOrEmpty(errorMsg.Trim)) Then


                exceptionMessageDialog = New ExceptionMessage(GetLabel("@ClientUpdate_UnknownError"),
                                                String.Empty, ExceptionMessageDialogImage.Error)
            Else

                exceptionMessageDialog = New ExceptionMessage(errorMsg.Trim,
                                                              String.Empty, ExceptionMessageDialogImage.Error)
            End If


            AutomaticFileCreation_ExceptionMessageDialog(exceptionMessageDialog)

            errorMsg = String.Empty
        End Sub

        ''' <summary>
        ''' Shared display step for both overloads. The dialog is made topmost and visible in the
        ''' taskbar, and this form is shown and brought to the foreground before the modal call, so
        ''' the dialog appears above the explorer window.
        ''' </summary>
        Private Sub AutomaticFileCreation_ExceptionMessageDialog(ByVal exceptionMessageDialog As ExceptionMessage)

            exceptionMessageDialog.TopMost = True
            exceptionMessageDialog.ShowIcon = True
            exceptionMessageDialog.ShowInTaskbar = True

            FormBase.ShowWindow(Me.Handle.ToInt32, 1)
            FormBase.SetForegroundWindow(Me.Handle.ToInt32)

            exceptionMessageDialog.ShowDialog()


        End Sub

#End Region

#Region "AutomaticFileCreation Validations checking methods"

        ''' <summary>
        ''' Asks the configuration to find or create its archive structure hierarchy, and turns
        ''' failure codes into messages. The raw result is returned either way, so callers must
        ''' treat only values above zero as success.
        ''' </summary>
        Private Function AutomaticFileCreation_FindOrCreateArchiveStructureHierarchy(ByRef errorMsg As String, _
                                                                                ByVal fileCreationConfig As GartaNia.Fundamentals.Model.Integration. _
                                                                                    AutomaticFileCreation) As Integer

            Dim hierarchyResult As Integer = fileCreationConfig.FindOrCreateArchiveStructureHierarchy(
                My.MyApplication.Provider)

            ' Positive results are returned without adding to errorMsg.
            If (hierarchyResult > 0) Then

                Return hierarchyResult

            ElseIf (hierarchyResult = -3) Then

                errorMsg += vbNewLine +
                GetLabel("@FileCreation_CannotCreateHierarchyOfCabinets")

            ElseIf ((hierarchyResult = -2) OrElse (hierarchyResult = -1)) Then

                errorMsg += vbNewLine +
                    GetLabel("@General_RootFolderNotFound", fileCreationConfig.PathToRootFolder)
            Else

                errorMsg += vbNewLine + GetLabel("@ClientUpdate_UnknownError")
            End If

            Return hierarchyResult
        End Function

        ''' <summary>
        ''' Runs the model's Validate on the configuration and returns True only for NoException.
        ''' Otherwise it appends one line for each flag found in the returned value and returns
        ''' False.
        ''' </summary>
        Private Function AutomaticFileCreation_ValidateAfc(ByRef errorMsg As String, _
                                                                            ByVal fileCreationConfig As Fundamentals.Model.Integration. _
                                                                                AutomaticFileCreation) As Boolean
            Dim archiveStructureNotFormattedCorrectly As String = String.Empty
            Dim validationException As Exception = Nothing
            ' Validate returns a flag set and also fills the text of the badly formatted
            ' archive-structure part. That text is used only in the ArchiveStructureFormat
            ' message.
            Dim exceptionType As AutomaticFileCreation.ExceptionType =
                    AutomaticFileCreation.Validate(fileCreationConfig, archiveStructureNotFormattedCorrectly, validationException)

            If (exceptionType = AutomaticFileCreation.ExceptionType.NoException) Then

                Return True
            Else
                ' The checks are independent bitwise tests, not an ElseIf chain. A result with
                ' both NotFoundRootFolder and ArchiveStructure set appends two lines. Flags with
                ' no check here set no message.
                If ((exceptionType And AutomaticFileCreation.ExceptionType.NotFoundConfiguration) = _
                        AutomaticFileCreation.ExceptionType.NotFoundConfiguration) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_ConfigurationWasNotFound")
                End If

                If ((exceptionType And AutomaticFileCreation.ExceptionType.NotFoundRootFolder) = _
                        AutomaticFileCreation.ExceptionType.NotFoundRootFolder) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_RootFolderInvalid")
                End If

                If ((exceptionType And AutomaticFileCreation.ExceptionType.RootFolder) = _
                        AutomaticFileCreation.ExceptionType.RootFolder) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_RootFolderNotSpecified")
                End If

                If ((exceptionType And AutomaticFileCreation.ExceptionType.ArchiveStructure) = _
                        AutomaticFileCreation.ExceptionType.ArchiveStructure) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_ArchiveStructureUnknown",
                                                               fileCreationConfig.ArchiveStructure)
                End If

                If ((exceptionType And AutomaticFileCreation.ExceptionType.ArchiveStructureFormat) = _
                                    AutomaticFileCreation.ExceptionType.ArchiveStructureFormat) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_ArchiveStructureWrongFormat",
                                                            archiveStructureNotFormattedCorrectly)
                End If

                If ((exceptionType And AutomaticFileCreation.ExceptionType.UnknownFileType) = _
                                        AutomaticFileCreation.ExceptionType.UnknownFileType) Then

                    errorMsg += vbNewLine + GetLabel("@FileCreation_UnknownFileType",
                                                           fileCreationConfig.FileTypeId.ToString)
                End If

                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns False with no message for a Nothing configuration or a FileTypeId of zero or
        ''' less. Otherwise it returns False, with a message naming the file type, only when
        ''' FileTypeHasPermission is False.
        ''' </summary>
        Private Function AutomaticFileCreation_CheckFileTypePermission(ByRef errorMsg As String, _
                                                                       ByVal fileCreationConfig _
                                                                       As Fundamentals.Model.Integration. _
                                                                       AutomaticFileCreation) As Boolean


            If ((fileCreationConfig Is Nothing) OrElse (fileCreationConfig.FileTypeId <= 0)) Then

                Return False
            Else
                Dim ok As Boolean = True

                If (Not (fileCreationConfig.FileTypeHasPermission)) Then

                    errorMsg += vbNewLine + GetLabel("@FileFolder_NotPermissionFileTypeAccess",
                                                     fileCreationConfig.FileTypeName)

                    ok = False
                End If

                Return ok
            End If

        End Function

#End Region

#Region "AutomaticFileCreation searching for nodes"

        ''' <summary>
        ''' Resolves the root node the configuration points to, recording problems in both errorMsg
        ''' and the exceptionType flags.
        ''' </summary>
        Private Function AutomaticFileCreation_GetRootFolderNode(ByRef errorMsg As String, _
                                                                 ByVal fileCreationConfig _
                                                                 As Fundamentals.Model.Integration. _
                                                                 AutomaticFileCreation, _
                                                                 ByRef exceptionType As AutomaticFileCreation. _
                                                                    ExceptionType _
                                                                 ) As Fundamentals.Model.Nodes.NodeBase


            Dim rootNodeType As NodeType = fileCreationConfig.NodeType
            Dim rootNodeId As Integer = fileCreationConfig.RecordId


            Dim exceptionMsg As String = String.Empty

            Dim e As Exception = Nothing

            Dim exceptionTypeKofax As AutomaticFileCreation.ExceptionType
            ' Validation runs again here, but a failure only adds a corrupted-configuration line
            ' and the WrongConfiguration flag; the node lookup still goes ahead. The text and
            ' exception filled by Validate are not used here.
            exceptionTypeKofax = AutomaticFileCreation.Validate(fileCreationConfig, exceptionMsg, e)

            If (Not (exceptionTypeKofax = AutomaticFileCreation.ExceptionType.NoException)) Then


                errorMsg += vbNewLine + GetLabel("@FileCreation_CorruptedConfiguration")
                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.WrongConfiguration
            End If


            Dim rootNode As Nodes.NodeBase = Nothing

            ' Only OU and OUFolder are resolved. Any other node type returns Nothing without
            ' adding to errorMsg or exceptionType.
            Select Case fileCreationConfig.NodeType
                Case NodeType.OU
                    rootNode = AutomaticFileCreation_GetRootFolderAsOU(errorMsg, fileCreationConfig.RecordId, _
                                                          exceptionType)

                Case NodeType.OUFolder
                    rootNode = AutomaticFileCreation_GetOU_or_OUFolderNodeById(errorMsg, fileCreationConfig.RecordId, _
                                                               fileCreationConfig.NodeType, exceptionType)
            End Select

            Return rootNode

        End Function

        ''' <summary>
        ''' Resolves an OU id to its tree node. The OU must exist and the user must have both the
        ''' view and create-automatic-file permissions on it. The tree path is then loaded, and its
        ''' last entry is returned.
        ''' </summary>
        Private Function AutomaticFileCreation_GetRootFolderAsOU(ByRef errorMsg As String, _
                                                                 ByVal oUId As Integer, _
                                                                 ByRef exceptionType As AutomaticFileCreation. _
                                                                    ExceptionType) As Fundamentals.Model. _
                                                                        Nodes.NodeBase

            ' Goes through the cached property, so repeated calls for the same id do not reload
            ' the OU.
            Dim parentOU As OrganizationalUnit = AutomaticFileCreation_ParentOU(oUId)

            If (parentOU Is Nothing) Then

                ' No exceptionType flag is set for a deleted OU; only the message records it.
                errorMsg += vbNewLine + GetLabel("@FileCreation_DepartmentDeleted")

                Return Nothing
            End If

            ' Both permissions are read from OuPermission for the same id and passed to the shared
            ' check. That check reports the view permission first, so only one permission message
            ' is added.
            If (Not (AutomaticFileCreation_CheckPermissionForParentOU(errorMsg, exceptionType, oUId, parentOU.Name, _
                                                                      CommonFunctions.OuPermission(oUId).HasPermission( _
                                                                        Fundamentals.Enums.[Function].ViewOuAfc), _
                                                                      CommonFunctions.OuPermission(oUId).HasPermission( _
                                                                     Fundamentals.Enums.[Function].CreateAutomaticFile)))) Then

                Return Nothing
            End If

            Dim treePath As Fundamentals.Model.GartaNiaObjectList(Of Nodes.NodeBase) = _
                        Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, parentOU.OrganizationalUnitId, _
                                                       Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.OU)

            If ((treePath Is Nothing) OrElse (treePath.Count = 0)) Then

                errorMsg += vbNewLine + GetLabel("@FileCreation_DepartmentCannotBeRetrieved", parentOU.Name)
                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.OUCannotBeLoaded

                Return Nothing
            Else

                ' The last entry of the returned path is the node returned for the OU.
                Return treePath.Item(treePath.Count - 1)
            End If

        End Function

        ''' <summary>
        ''' Resolves an OU or OU folder id, matching lastOU_or_OuFolder_NodeType, to its tree node.
        ''' It checks existence and permissions and returns the last entry of its tree path, or
        ''' Nothing with a message and flag. oUId is the OU's own id for an OU, or the owning OU for
        ''' a folder, and is used only for the name shown in permission messages.
        ''' </summary>
        Private Function AutomaticFileCreation_GetOU_or_OUFolderNodeById(ByRef errorMsg As String, _
                                                                         ByVal lastOUID_or_OUFolderId As Integer, _
                                                                         ByVal lastOU_or_OuFolder_NodeType As NodeType, _
                                                                         ByRef exceptionType As AutomaticFileCreation. _
                                                                            ExceptionType) As Fundamentals.Model. _
                                                                             Nodes.NodeBase

            Dim lastOUFolder As GartaNia.Fundamentals.Model.OUFolder
            Dim parentOU As OrganizationalUnit

            Dim oUId As Integer = 0

            ' An id of -1 or below skips loading, so oUId stays 0 and the deleted-cabinet path
            ' below is taken.
            If (lastOUID_or_OUFolderId > -1) Then

                Select Case lastOU_or_OuFolder_NodeType
                    Case NodeType.OU

                        parentOU = OrganizationalUnit.LoadById(My.MyApplication.Provider, lastOUID_or_OUFolderId, False)

                        If (parentOU IsNot Nothing) Then

                            oUId = parentOU.OrganizationalUnitId
                        End If

                    Case NodeType.OUFolder
                        lastOUFolder = GartaNia.Fundamentals.Model.OUFolder.LoadById(My.MyApplication.Provider, lastOUID_or_OUFolderId, False)

                        If (lastOUFolder IsNot Nothing) Then
                            oUId = lastOUFolder.OUId
                        End If
                End Select
            End If

            ' Reached when nothing was loaded or the loaded object gave no positive OU id. This is
            ' reported as a deleted archive cabinet with the NotFoundLastRootFolder flag.
            If (lastOUFolder Is Nothing) And (parentOU Is Nothing) Or (oUId <= 0) Then

                errorMsg += vbNewLine + GetLabel("@GartaNiaExplorer_ArchiveCabinetDeleted")

                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.NotFoundLastRootFolder

                Return Nothing
            End If


            Dim hasPermissionOUView As Boolean = False
            Dim hasPermissionFileCreateInOU As Boolean = False


            ' Permissions are read for the node itself: OuPermission for an OU, OuFolderPermission
            ' for a folder. A folder's owning OU is not checked.
            Select Case lastOU_or_OuFolder_NodeType
                Case NodeType.OU
                    hasPermissionOUView = CommonFunctions.OuPermission(lastOUID_or_OUFolderId).HasPermission(
                        Fundamentals.Enums.[Function].ViewOuAfc)

                    hasPermissionFileCreateInOU = CommonFunctions.OuPermission(lastOUID_or_OUFolderId).HasPermission(
                       Fundamentals.Enums.[Function].CreateAutomaticFile)

                Case NodeType.OUFolder
                    hasPermissionOUView = CommonFunctions.OuFolderPermission(lastOUID_or_OUFolderId).HasPermission(
                        Fundamentals.Enums.[Function].ViewOuAfc)

                    hasPermissionFileCreateInOU = CommonFunctions.OuFolderPermission(lastOUID_or_OUFolderId).HasPermission(
                        Fundamentals.Enums.[Function].CreateAutomaticFile)
            End Select

            ' An empty name is passed, so the check loads the OU name through the cache only if it
            ' has to report a problem.
            If (Not (AutomaticFileCreation_CheckPermissionForParentOU(errorMsg, exceptionType, oUId, String.Empty,
                                                                      hasPermissionOUView,
                                                                      hasPermissionFileCreateInOU))) Then

                Return Nothing
            End If

            Dim treePath As Fundamentals.Model.GartaNiaObjectList(Of Nodes.NodeBase) = _
            Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, lastOUID_or_OUFolderId, lastOU_or_OuFolder_NodeType, lastOU_or_OuFolder_NodeType)

            ' Diagnostic dump of every path entry, written only when the named debug file exists.
            ' Any exception inside is swallowed so logging cannot stop the lookup.
            Try

                If (General.Debug_CheckExistsDebugFile("DEBUG_116263.txt")) Then

                    If (treePath IsNot Nothing) Then

                        Dim logString As New StringBuilder

                        For Each currentNodeBase As Fundamentals.Model.Nodes.NodeBase In treePath

                            If (currentNodeBase IsNot Nothing) Then

                                logString.AppendLine(currentNodeBase.NodeBaseToDebugString())

                            Else
                                logString.AppendLine("!!!!!!! CurrentNodeBase is null !!!!!!!")
                            End If

                        Next

                        General.Debug_CheckExistsDebugFileAndTrackToIt(logString.ToString, "DEBUG_116263.txt")
                    End If
                End If
            Catch ex As Exception
                'NOP Just empty catch
            End Try


            ' An empty or missing path is reported with the name of whichever object was loaded,
            ' e.g. the folder's Name for an OUFolder, and the LastRootFolderCannotBeLoaded flag.
            If ((treePath Is Nothing) OrElse (treePath.Count = 0)) Then

                Dim oUName As String = String.Empty

                Select Case lastOU_or_OuFolder_NodeType
                    Case NodeType.OU

                        If (parentOU IsNot Nothing) Then

                            oUName = parentOU.Name
                        End If
                    Case NodeType.OUFolder

                        If (lastOUFolder IsNot Nothing) Then
                            oUName = lastOUFolder.Name
                        End If
                End Select

                errorMsg += vbNewLine + GetLabel("@FileCreation_ArchiveCabinetCannotbeRetrieved",
                                                 oUName)

                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.LastRootFolderCannotBeLoaded
                Return Nothing
            Else

                Return treePath.Item(treePath.Count - 1)
            End If

        End Function

        ''' <summary>
        ''' Returns True only when both permissions are held. The view permission is checked first,
        ''' so a user lacking both gets just the no-access message and NoPermissionForOUs. When
        ''' oUName is empty, the name is looked up through the cached OU; if that fails, the label
        ''' gets an empty name.
        ''' </summary>
        Private Function AutomaticFileCreation_CheckPermissionForParentOU(ByRef errorMsg As String, _
                                                                          ByRef exceptionType As AutomaticFileCreation. _
                                                                            ExceptionType, _
                                                                          ByVal oUId As Integer, _
                                                                          ByVal oUName As String, _
                                                                          ByVal hasPermissionOUView As Boolean, _
                                                                          ByVal hasPermissionFileCreateInOU As Boolean) As Boolean

            If (Not (hasPermissionOUView)) Then


                If String.IsNullOrEmpty(oUName) Then

                    Dim parentOU As OrganizationalUnit = AutomaticFileCreation_ParentOU(oUId)

                    If (parentOU IsNot Nothing) Then
                        oUName = parentOU.Name
                    End If
                End If

                errorMsg += vbNewLine + GetLabel("@OU_NoAccessPermissions", oUName)

                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.NoPermissionForOUs

                Return False

            ElseIf (Not (hasPermissionFileCreateInOU)) Then

                If String.IsNullOrEmpty(oUName) Then

                    Dim parentOU As OrganizationalUnit = AutomaticFileCreation_ParentOU(oUId)

                    If (parentOU IsNot Nothing) Then
                        oUName = parentOU.Name
                    End If
                End If

                errorMsg += vbNewLine + GetLabel("@General_NoPermissionsToCreateFileInDepartment", oUName)

                exceptionType = exceptionType Or AutomaticFileCreation.ExceptionType.NoPermissionForFileCreation
                Return False

            Else
                Return True
            End If


        End Function

#End Region

#Region "AutomaticFileCreation locating"

        ''' <summary>
        ''' Tries each candidate in the stack's enumeration order, which for a Stack is last pushed
        ''' first. It stops at the first one that is located. Nothing happens for an empty stack,
        ''' and any exception is swallowed, so locating never stops the caller.
        ''' </summary>
        Private Sub AutomaticFileCreation_TryLocateNode(ByVal toLocateCandidateNodesStack As Stack(Of Nodes.NodeBase), _
                                                       ByVal newFileNodeList As Fundamentals.Model.GartaNiaObjectList(Of _
                                                                                Nodes.NodeBase), ByRef errorMsg As String)

            Try
                If (toLocateCandidateNodesStack.Count = 0) Then
                    Return
                End If

                For Each candidateNode As Fundamentals.Model.Nodes.NodeBase In toLocateCandidateNodesStack

                    ' Nothing candidates are skipped. Each failed attempt may still append a
                    ' message to errorMsg before the next candidate is tried.
                    If ((candidateNode IsNot Nothing) AndAlso AutomaticFileCreation_LocateNode(errorMsg, candidateNode, newFileNodeList)) Then
                        Exit For
                    End If

                Next

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Locates one node in the explorer by dispatching on its node type. When node is Nothing,
        ''' the last entry of nodeList is used instead.
        ''' </summary>
        Private Function AutomaticFileCreation_LocateNode(ByRef errorMsg As String, _
                                                          ByVal node As Fundamentals.Model.Nodes.NodeBase, _
                                                          ByVal nodeList As Fundamentals.Model.GartaNiaObjectList(Of Nodes. _
                                                                            NodeBase)) As Boolean

            If ((node Is Nothing) AndAlso (nodeList IsNot Nothing) AndAlso (nodeList.Count > 0)) Then

                node = nodeList.Item(nodeList.Count - 1)
            End If

            If (node Is Nothing) Then

                Return False
            Else

                Dim nodeId As Integer = node.Id
                Dim currentNodeType As NodeType = node.NodeType
                ' Readable type name, used only in the not-found message. It stays empty for types
                ' other than OU, OU folder and file.
                Dim nodeTypeName As String = String.Empty

                Select Case currentNodeType
                    Case NodeType.OU
                        nodeTypeName = GetLabel("@General_Department")

                    Case NodeType.OUFolder
                        nodeTypeName = GetLabel("@OUFolder")

                    Case NodeType.File
                        nodeTypeName = GetLabel("@General_File")
                End Select

                ' Ids of -1 or below count as not found. An id of 0 still goes on to the
                ' type-specific locate.
                If (nodeId <= -1) Then

                    errorMsg += vbNewLine + GetLabel("@General_NodeNotFound", nodeTypeName, node.Name)

                    Return False
                Else
                    Select Case currentNodeType
                        Case NodeType.OU
                            Return AutomaticFileCreation_LocateOU(errorMsg, node.Id)

                        Case NodeType.OUFolder
                            Return AutomaticFileCreation_LocateOUFolder(errorMsg, node.Id)

                        Case NodeType.File
                            ' Only the file case receives nodeList, so a path the caller already
                            ' loaded can be reused without another GetTreePath call.
                            Return AutomaticFileCreation_LocateFile(errorMsg, node.Id, nodeList)
                    End Select

                    ' Reached for any node type the Select above does not return for. It adds a
                    ' technical message naming the type and returns False.
                    Dim msg As String = String.Format("AutomaticFileCreation_LocateNode - not implemented yet for NodeType {0}",
                                                       currentNodeType.ToString)
                    errorMsg += vbNewLine + msg

                    Return False


                End If

            End If

        End Function

        ''' <summary>
        ''' Locates an OU in the explorer tree. The OU must load through the cache and the current
        ''' user must have the ViewOuAfc permission on it. The node is selected in OUTree along its
        ''' tree path, and then the grid item is tried.
        ''' </summary>
        Private Function AutomaticFileCreation_LocateOU(ByRef errorMsg As String, ByVal oUId As Integer) As Boolean

            Dim foundOU As OrganizationalUnit = AutomaticFileCreation_ParentOU(oUId)

            If (foundOU Is Nothing) Then

                errorMsg += vbNewLine + GetLabel("@General_DepartmentNotFound", oUId.ToString)
                Return False
            Else

                If (Not (OrganizationalFunction.HasPermission(My.MyApplication.Provider, My.MyApplication.Provider.UserId,
                                                              Fundamentals.Enums.[Function].ViewOuAfc,
                                                              TableId.OrganizationalUnits,
                                                                foundOU.OrganizationalUnitId))) Then

                    ' The message is filled with the OU id, not its name.
                    errorMsg += vbNewLine + GetLabel("@OU_NoAccessPermissions", foundOU.OrganizationalUnitId.ToString)

                    Return False
                End If

                Dim treePath As Fundamentals.Model.GartaNiaObjectList(Of Nodes.NodeBase) = _
                        Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, foundOU.OrganizationalUnitId, _
                                               NodeType.OU, NodeType.OU)

                ' Returns True once the OU exists and is permitted, even when there is no OUTree
                ' to show it in.
                If (My.Application.GartaNiaExplorer.OUTree IsNot Nothing) Then
                    My.Application.GartaNiaExplorer.OUTree.LocateNode(treePath, _
                                                                     NodeType.OU, foundOU.OrganizationalUnitId)

                    If (My.Application.GartaNiaExplorer.OUTreeExplorer IsNot Nothing) Then

                        My.Application.GartaNiaExplorer.OUTreeExplorer.Focus()

                        ' When the item cannot be found in the grid, focus returns to the tree so
                        ' the located node stays in view.
                        If (Not (My.Application.GartaNiaExplorer.LocateGridItem(foundOU.OrganizationalUnitId,
                                                       NodeType.OU, treePath, False, -1))) Then
                            OUTree.Focus()
                        End If
                    End If
                End If

                Return True
            End If

        End Function

        ''' <summary>
        ''' Same steps as the OU case for an OU folder. The folder is loaded directly rather than
        ''' through a cache, and access is checked with ViewOuFolderAfc through OuFolderPermission.
        ''' </summary>
        Private Function AutomaticFileCreation_LocateOUFolder(ByRef errorMsg As String, ByVal OUFolderId As Integer) _
                                                                                                          As Boolean

            Dim foundOUFolder As GartaNia.Fundamentals.Model.OUFolder = GartaNia.Fundamentals.Model.OUFolder.LoadById(My.MyApplication.Provider, OUFolderId, False)

            If (foundOUFolder Is Nothing) Then
                errorMsg += vbNewLine + GetLabel("@General_ArchiveCabinetNotFound", OUFolderId.ToString)
                Return False
            Else

                If (Not (OuFolderPermission(OUFolderId).HasPermission(Fundamentals.Enums.[Function].ViewOuFolderAfc))) Then

                    errorMsg += vbNewLine + GetLabel("@OUFolder_NoAccessPermissions", foundOUFolder.OUFolderId.ToString)
                    Return False
                End If

                Dim treePath As Fundamentals.Model.GartaNiaObjectList(Of Nodes.NodeBase) = _
                        Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, foundOUFolder.OUFolderId, _
                                               NodeType.OUFolder, NodeType.OUFolder)

                If (My.Application.GartaNiaExplorer.OUTree IsNot Nothing) Then
                    My.Application.GartaNiaExplorer.OUTree.LocateNode(treePath, _
                                                NodeType.OUFolder, foundOUFolder.OUFolderId)

                    If (My.Application.GartaNiaExplorer.OUTreeExplorer IsNot Nothing) Then

                        My.Application.GartaNiaExplorer.OUTreeExplorer.Focus()

                        If (Not (My.Application.GartaNiaExplorer.LocateGridItem(foundOUFolder.OUFolderId,
                                         NodeType.OUFolder, treePath, False, -1))) Then
                            OUTree.Focus()
                        End If
                    End If

                End If

                Return True
            End If

        End Function

        ''' <summary>
        ''' Locates a file node. The caller's path is used when it has entries; otherwise it is
        ''' loaded from fileId, but only when fileId is above zero. Returns False with a message
        ''' when no path is available, and False with no message when the explorer has no OUTree.
        ''' </summary>
        Private Function AutomaticFileCreation_LocateFile(ByRef errorMsg As String, ByVal fileId As Integer, _
                                                          ByVal nodeList As Fundamentals.Model.GartaNiaObjectList( _
                                                            Of Nodes.NodeBase)) As Boolean

            If ((fileId > 0)) Then

                If ((nodeList Is Nothing) OrElse (nodeList.Count = 0)) Then

                    nodeList = Nodes.NodeBase.GetTreePath(My.MyApplication.Provider, fileId, _
                                                           NodeType.File, NodeType.File)
                End If

            End If

            If ((nodeList Is Nothing) OrElse (nodeList.Count = 0)) Then

                errorMsg += vbNewLine + GetLabel("@General_NewFileNotFound")

                Return False
            ElseIf (My.Application.GartaNiaExplorer.OUTree Is Nothing) Then
                Return False
            End If

            ' The file is located through the application's explorer OUTree, while focus goes to
            ' this form's OUTree.
            My.Application.GartaNiaExplorer.OUTree.LocateNode(nodeList, _
                                                      NodeType.File, fileId)

            OUTree.Focus()

            Return True
        End Function

#End Region

#Region "AutomaticFileCreation parent OuId"

        ''' <summary>
        ''' Returns the OU for an id, caching the last loaded OU in _AutomaticFileCreation_ParentOU,
        ''' which all callers share. A load happens only when the cache is empty or holds another
        ''' id, and only for ids above -1. For an id of -1 or below, whatever the field already
        ''' holds is returned, possibly Nothing. A failed load stores Nothing, so the next call
        ''' tries again.
        ''' </summary>
        Private ReadOnly Property AutomaticFileCreation_ParentOU(ByVal oUId As Integer) As OrganizationalUnit

            Get

                If ((_AutomaticFileCreation_ParentOU Is Nothing) OrElse
                    (_AutomaticFileCreation_ParentOU.OrganizationalUnitId <> oUId)) Then

                    If (oUId > -1) Then
                        _AutomaticFileCreation_ParentOU = OrganizationalUnit.LoadById(My.MyApplication.Provider,
                                               oUId, False)
                    End If

                End If

                Return _AutomaticFileCreation_ParentOU
            End Get
        End Property

#End Region


    End Class
End Namespace
