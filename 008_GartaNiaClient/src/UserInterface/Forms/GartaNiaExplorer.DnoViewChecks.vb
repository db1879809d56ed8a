' Runs the access checks made before an agenda item, file, folder, organisational unit or template
' is opened from the explorer, shows error messages, and returns the user to the template
' explorer. CheckAgendaItemForLocation follows an agenda item through its committee, committee
' permission, folder and meeting, stopping at the first failure and showing the message itself.
' The CanView helpers each read one permission table and test a single function in it. The
' ShowErrorMessage overloads end any running progress before a modal message box, and some of them
' also reselect the tree node first. BringTemplateExplorerToFront and ClearDocumentByDNOTimer hand
' focus back to the template explorer and clear the pending DocumentByDNO one second later.
#Region "Imports"

Imports GartaNia.Client.UI.GartaniaTreeView
Imports System.Collections.Generic.List(Of GartaNia.Fundamentals.Model.Document)
Imports System.IO
Imports GartaNia.Functions
Imports GartaNia.CacheHelperFunctions.DocumentPermissionCache

Imports System.Drawing.Printing

Imports GartaNia.Client.DocuSign
Imports GartaNia.CommonClasses
Imports GartaNia.Client.WebService
Imports GartaNia.DocumentToPDFConvertor
Imports GartaNia.Client.App
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.StringHelperFunctions
Imports GartaNia.Client.FileUtils
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.Classes

Imports GartaNia.Client.OpenXml
Imports GartaNia.Client.SigningHelper
Imports GartaNia.SigningEnums
Imports GartaNia.Client.TemplateDocument
Imports GartaNia.CommonEnums
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports GartaNia.Client.GartaniaControls
Imports DevComponents.AdvTree
Imports System.Drawing.Imaging

Imports GartaNia.Client.Functions.ImageHelper

Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.Forms._ControlForms
Imports SpellChecker.Net.Spell
Imports GartaNia.Client.SpellChecker
Imports System.Threading
Imports GartaNia.Reports
Imports GartaNia.Client.UserInterface.BaseClasses
Imports DevComponents.DotNetBar.Rendering
Imports GartaNia.Client.UserInterface.DIalogForms
Imports GartaNia.Client.UserInterface.Classes
Imports GartaNia.Client.UserInterface.Components
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.JSON
Imports GartaNia.Client.Classes.ScriptEditor
Imports GartaNia.Client.Incadea
Imports GartaNia.Client.UI
Imports GartaNia.Client.CustomCode
Imports GartaNia.Client.Email
Imports GartaNia.Functions.ScriptHelper
Imports GartaNia.Client.FileManagementClient
Imports GartaNia.Client.UI.Tabs
Imports GartaNia.Client.UI.DocumentControls.DocumentNotes
Imports GartaNia.Client.CustomCode.JSON_Functions.Philippines
Imports GartaNia.EInvoicing.Philippines
Imports GartaNia.Fundamentals
Imports GartaNia.Email.BuiltInMessages

#End Region

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

    'Required by the Windows Form Designer

    Private Function CheckAgendaItemForLocation(document As GartaNia.Fundamentals.Model.Document) As Boolean
        ' Starts True and only ever becomes False. The checks are nested or guarded by result, so
        ' at most one failure message is set, and every message is filled with the document
        ' number.
        Dim result As Boolean = True
        Dim message As String = String.Empty
        If document.AgendaItem Is Nothing Then
            result = False

            message = GartaNia.Client.Label.GetLabel("@Agenda_ItemMovedOrDeleted", {document.Number})
        Else
            Dim user As Integer = Common.MyApplication.Provider.UserId

            ' A missing committee ends the walk before CommitteeId is read, so the later checks
            ' never run against an item without a committee.
            If document.AgendaItem.Committee(True) Is Nothing Then
                result = False
                message = GartaNia.Client.Label.GetLabel("@Agenda_CommitteeMovedOrDeleted", {document.Number})
            Else
                Dim committeeId As Integer = document.AgendaItem.CommitteeId


                ' Committee-level agenda access is checked first. If it fails, the If result guard
                ' below skips every folder-specific check.
                If Not GartaNia.Functions.Permission.AgendaPemissionCache.CheckAgendaPermission(Common.MyApplication.Provider, user, committeeId, Fundamentals.Enums.Function.AgendaAccess) Then
                    result = False
                    message = GartaNia.Client.Label.GetLabel("@Agenda_NoPermissionsAccessCommittee", {document.Number})
                End If

                If result Then
                    ' The item's folder type chooses the extra check. Meetings, Outbox and
                    ' FixedItems each have their own permission function, and any other folder
                    ' type falls to the item-level view check.
                    If document.AgendaItem.FolderType = Fundamentals.Enums.AgendaCommitteeChild.Meetings Then
                        If Not GartaNia.Functions.Agenda.AgendaFunctions.IsCurrentUserAllowedToSeeMeetingsFolder(Common.MyApplication.Provider, committeeId) Then
                            result = False
                            message = GartaNia.Client.Label.GetLabel("@Agenda_NoPermissionsAccessMeetings", {document.Number})
                        Else
                            ' The meeting is loaded from the item's MeetingId. Its visibility
                            ' check uses the meeting's AgendaCommitteeId, not the committeeId read
                            ' from the item.
                            Dim meeting As GartaNia.Fundamentals.Model.Agenda.AgendaMeeting = GartaNia.Fundamentals.Model.Agenda.AgendaMeeting.LoadById(Common.MyApplication.Provider, document.AgendaItem.MeetingId, False)

                            If meeting Is Nothing Then
                                result = False
                                message = GartaNia.Client.Label.GetLabel("@Agenda_MeetingMovedOrDeleted", {document.Number})
                            Else
                                If Not GartaNia.Functions.Agenda.AgendaFunctions.CheckCurrentUserCanSeeAgendaItemsInMeeting(Common.MyApplication.Provider, meeting.AgendaCommitteeId) Then
                                    result = False
                                    message = GartaNia.Client.Label.GetLabel("@Agenda_NoPermissionsAccessItemsInMeeting", {document.Number})
                                End If
                            End If

                        End If
                    ElseIf document.AgendaItem.FolderType = Fundamentals.Enums.AgendaCommitteeChild.Outbox Then
                        If Not GartaNia.Functions.Agenda.AgendaFunctions.IsCurrentUserAllowedToSeeAgendaOutbox(Common.MyApplication.Provider, committeeId) Then
                            result = False

                            message = GartaNia.Client.Label.GetLabel("@Agenda_NoPermissionsAccessOutbox", {document.Number})
                        End If
                    ElseIf document.AgendaItem.FolderType = Fundamentals.Enums.AgendaCommitteeChild.FixedItems Then
                        If Not GartaNia.Functions.Agenda.AgendaFunctions.IsCurrentUserAllowedToSeeFixedItemsFolder(Common.MyApplication.Provider, committeeId) Then
                            result = False

                            message = GartaNia.Client.Label.GetLabel("@Agenda_NoAccessToFixedItemsFolder", {document.Number})
                        End If
                    ElseIf result Then
                        ' This branch passes CurrentUser rather than the user id, together with
                        ' the item's LockedType, so locked items can be refused even when the
                        ' committee is open.
                        If Not GartaNia.Functions.Permission.AgendaViewCache.CanViewItems(Common.MyApplication.Provider, Common.MyApplication.Provider.CurrentUser, document.AgendaItem.CommitteeId, document.AgendaItem.LockedType) Then
                            result = False

                            message = GartaNia.Client.Label.GetLabel("@Agenda_NoPermissionsAccessItem", {document.Number})
                        End If
                    End If
                End If
            End If
        End If


        If Not result Then

            ' The form is hidden while the critical message box is open and shown again once the
            ' user dismisses it.
            Visible = False
            MsgBox(message, MsgBoxStyle.Critical, GartaNia.Client.Label.GetLabel("@Agenda_ConflictWithItem"))
            Visible = True
        End If

        ' On False the user has already seen the reason, so a caller only has to stop opening the
        ' document.
        Return result
    End Function

    ''' <summary>
    ''' Does not use permission cache and filters out files which doesn't have the View File function (only controller level)
    ''' </summary>
    ''' <param name="fileId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanViewFile(fileId As Integer) As Boolean
        Dim filePerm As Fundamentals.Model.Permission.PermissionHashTable = GetFilePermission(fileId)
        ' The result depends only on FileAccess in the returned table; no other function in it is
        ' looked at.
        Return filePerm.HasPermission(GartaNia.Fundamentals.Enums.Function.FileAccess)
    End Function

    ''' <summary>
    ''' Does not use permission cache and filters out file folders which doesn't have the View File folder function (only controller level)
    ''' </summary>
    ''' <param name="fileFolderId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanViewFileFolder(fileFolderId As Integer) As Boolean
        Dim fileFolderPerm As Fundamentals.Model.Permission.PermissionHashTable = GetFileFolderPermission(fileFolderId)
        Return fileFolderPerm.HasPermission(GartaNia.Fundamentals.Enums.Function.FileFolderAccess)
    End Function

    ''' <summary>
    ''' Same pattern as the file checks, testing OUFolderAccess for a folder and OUAccess for the
    ''' unit itself.
    ''' </summary>
    Private Function CanViewOUFolder(OUFolderId As Integer) As Boolean
        Dim ouFolderPerm As Fundamentals.Model.Permission.PermissionHashTable = GetOuFolderPermission(OUFolderId)
        Return ouFolderPerm.HasPermission(Enums.Function.OUFolderAccess)
    End Function
    Private Function CanViewOU(ouId As Integer) As Boolean
        Dim ouPerm As Fundamentals.Model.Permission.PermissionHashTable = GetOuPermission(ouId)
        Return ouPerm.HasPermission(Enums.Function.OUAccess)
    End Function

    ''' <summary>
    ''' Does not use permission cache and filters out form folders which doesn't have the View Form function (only controller level)
    ''' </summary>
    ''' <param name="formFolderId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanViewFormFolder(formFolderId As Integer) As Boolean
        Dim formFolderPerm As Fundamentals.Model.Permission.PermissionHashTable = GetFormFolderPermission(formFolderId)
        Return formFolderPerm.HasPermission(GartaNia.Fundamentals.Enums.Function.FormFolderAccess)
    End Function

    ''' <summary>
    ''' Does not use permission cache and filters out Template under Root Folder which doesn't have the View function (only controller level)
    ''' </summary>
    ''' <param name="document"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CanViewTemplate(document As GartaNia.Fundamentals.Model.Document) As Boolean

        ' Defaults to True. It turns False only when the parent has permissions, the
        ' role-permission setting is off, and Template_View is missing. With the setting on, the
        ' template is viewable without any permission lookup.
        Dim canView As Boolean = True
        If GartaNia.Fundamentals.Model.Nodes.TemplateBase.RootFolderHasNoPermissions(document.ParentId) Then
            canView = True
        Else
            Dim useTemplateRolePermissionsAction As Boolean = GartaNia.Fundamentals.Model.Setting.Values.GetUseTemplateRolePermissionsAction()
            If Not useTemplateRolePermissionsAction Then
                ' The table is built for the parent document row and the current user, so the
                ' template inherits its view right from its folder.
                Dim perm As Fundamentals.Model.Permission.PermissionHashTable = New GartaNia.Client.ClientObjects.Permission(GartaNia.Fundamentals.Enums.TableId.Document, document.ParentId, My.MyApplication.Provider.UserId, Nothing)
                canView = perm.HasPermission(Fundamentals.Enums.Function.Template_View)

            End If
        End If

        Return canView
    End Function

    ''' <summary>
    ''' The short overload uses the Error icon and no progress, so it takes the path that reselects
    ''' the tree node.
    ''' </summary>
    Private Sub ShowErrorMessage(prompt As String, title As String)
        ShowErrorMessage(prompt, title, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Generic error handler. It's need to correct handler refreshing of tree
    ''' </summary>
    ''' <param name="prompt"></param>
    ''' <param name="title"></param>
    ''' <remarks></remarks>
    Private Sub ShowErrorMessage(prompt As String, title As String, messageBoxIcon As MessageBoxIcon, Optional progress As GartaNia.Client.App.RunningProcess = Nothing)
        'refresh OU to recover selected node
        Dim node As DevComponents.AdvTree.Node = OUTree.SelectedNode
        ' Assigning Nothing first makes reassigning the same node a real change, so the tree
        ' treats the node as freshly selected.
        If node IsNot Nothing Then
            OUTree.SelectedNode = Nothing
            OUTree.SelectedNode = node
        End If

        ' Any running progress is ended before the modal box, so it is not left running behind the
        ' message.
        If Not (progress Is Nothing) Then
            progress.EndIfProgressRunning()
        End If

        ' Lets pending UI messages, including the reselection and the ended progress, be processed
        ' before MsgBox blocks.
        System.Windows.Forms.Application.DoEvents()
        ' The icon is combined into the style bits. MessageBoxIcon.Error has the value 16, the
        ' same as MsgBoxStyle.Critical, so it shows as the critical icon.
        MsgBox(prompt, MsgBoxStyle.OkOnly Or messageBoxIcon, title)


    End Sub

    ''' <summary>
    ''' The overloads that take progress first skip the tree reselection and default to the Error
    ''' icon.
    ''' </summary>
    Private Sub ShowErrorMessage(ByVal progress As GartaNia.Client.App.RunningProcess, prompt As String, title As String)
        ShowErrorMessage(progress, prompt, title, MessageBoxIcon.Error)
    End Sub

    Private Sub ShowErrorMessage(ByVal progress As GartaNia.Client.App.RunningProcess, prompt As String, title As String, messageBoxIcon As MessageBoxIcon)

        ' Here DoEvents runs before the progress is ended, the reverse of the order in the
        ' overload that reselects the node.
        System.Windows.Forms.Application.DoEvents()
        Dim style As MsgBoxStyle = MsgBoxStyle.OkOnly Or messageBoxIcon

        If Not (progress Is Nothing) Then
            progress.EndIfProgressRunning()
        End If

        MsgBox(prompt, style, title)

    End Sub

    ''' <summary>
    ''' Method for return from template explorer to GartaNia Explorer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BringTemplateExplorerToFront()

        ' The flag is cleared and this form sent back before the template explorer is raised, so
        ' this form ends up behind it.
        ActivateTemplateExplorer = False
        Me.SendToBack()

        ' The timer is only armed when a DNO document is pending. It is created once and added to
        ' components, so it is disposed with the form.
        If Not My.MyApplication.DocumentByDNO Is Nothing Then
            If ClearDocumentByDNOTimer Is Nothing Then
                ClearDocumentByDNOTimer = New System.Windows.Forms.Timer(components)
            End If
            If Not ClearDocumentByDNOTimer.Enabled Then
                ClearDocumentByDNOTimer.Enabled = True
            End If
            ' Setting the interval to one second and starting the timer means the pending DNO
            ' document stays set for about one second after the switch.
            ClearDocumentByDNOTimer.Interval = 1000
            ClearDocumentByDNOTimer.Start()
        End If
        ' Focus is passed down in order: the template explorer form, its tree explorer, the tree's
        ' grid, and finally Activate on the form.
        If Not My.Application.TemplateExplorer Is Nothing Then

            My.Application.TemplateExplorer.BringToFront()
            My.Application.TemplateExplorer.Focus()
            Common.MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer.Focus()
            Common.MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer.OUTreeExplorerDataGridView.Focus()
            CType(My.Application.TemplateExplorer, System.Windows.Forms.Form).Activate()

        End If
    End Sub

    ''' <summary>
    ''' This timer is used to correct MyApplication.DocumentByDNO object and exclude instance of this class.
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents ClearDocumentByDNOTimer As System.Windows.Forms.Timer

    ''' <summary>
    ''' Timer handler for return user from DNO internal link
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ClearDocumentByDNOTimer_Tick(sender As Object, e As EventArgs) Handles ClearDocumentByDNOTimer.Tick
        ' Disabled before DocumentByDNO is cleared, so the tick runs once per arming by
        ' BringTemplateExplorerToFront.
        ClearDocumentByDNOTimer.Enabled = False
        My.MyApplication.DocumentByDNO = Nothing
        ClearDocumentByDNOTimer.Stop()
        ClearDocumentByDNOTimer.Enabled = False
    End Sub

    Friend Shared Sub ShowHelp()
        ' Shared, so it reads SelectedControl without a form instance; the help path is trimmed
        ' before it is passed on.
        CommonFunctions.ShowHelp(SelectedControl.HelpPath.Trim())
    End Sub

End Class

End Namespace
