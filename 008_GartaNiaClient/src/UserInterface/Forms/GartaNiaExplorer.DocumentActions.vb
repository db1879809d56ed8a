' Handles the main explorer form's document open and edit requests, its administration buttons and
' several window and ribbon-tab events. Each document request fills a DocumentAction with the
' item's id, type, name, parent and the tree and explorer context, then wraps it in an Action and
' calls Execute. Document_AskAction loads the document, builds a task dialog of read and edit
' choices from its versions and permissions, then calls Document_CheckOut or
' Document_ShowSpecVersion. Those paths fall back to Document_ShowActiveVersion when the user only
' wants to read. Apart from the show paths for linked documents, every document path first
' requires a validated document store, either IsDirectoryValidated or a successful
' ValidateDocumentStore call.
Imports CommonClasses
Imports ApplicationContext
Imports CommonEnums
Imports GartaNia.Client.UserInterface.Forms.PropertiesControl
Imports GartaNia.Client.UserInterface.Forms.Search
Imports GartaNia.Client.UserInterface.Forms.Reports
Imports Gartania.CustomColor
Imports GartaNia.Fundamentals.WebService
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.ErrorHandler
Imports GartaNia.Client.UserInterface.BaseClasses
Imports DevComponents.DotNetBar
Imports Gartania.AsposeEmailFunctions
Imports GartaNia.Client.UserInterface.Forms.License
Imports GartaNia.Client.UserInterface.DockForms
Imports GartaNia.Client.UserInterface.ExplorerControls
Imports Gartania.Json.Functions.Client
Imports GartaNia.Client.UI
Imports GartaNia.Client.UserInterface.Forms.Administration
Imports GartaNia.UserInterface.Forms.MsgBoxForm
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Forms.GartaNiaSearch
Imports Gartania.StringHelperFunctions
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.ActionModel
Imports System.IO

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "Fields"

    ''' <summary>
    ''' Declared WithEvents so its events can be bound through Handles clauses on this form.
    ''' </summary>
    Private WithEvents UserBackgroundWorker As System.ComponentModel.BackgroundWorker

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Opens the license modules dialog in edit mode, modal to this form and centred on it; when
    ''' GetLicense returns Nothing, the message it filled into msg is shown first.
    ''' </summary>
    Private Sub ManageModulesButtonItemClick_Click() Handles AdministrationPanel.ManageModulesButtonItemClick

        Dim msg As String = String.Empty
        Dim licenseObj As Fundamentals.Model.License.License = GetLicense(msg)

        If licenseObj Is Nothing Then

            MsgBox(msg, MsgBoxStyle.OkOnly, Nothing, Nothing)
        End If

        Dim form As New LicenseModules(licenseObj)
        form.IsEditMode = True
        form.StyleCommandExist = StyleCommandExist
        form.StartPosition = FormStartPosition.CenterParent
        form.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Shows a message box with fixed text and opens no other form.
    ''' </summary>
    Private Sub ImageLibraryButtonItem_Click() Handles AdministrationPanel.ImageLibraryButtonItemClick
        MsgBox("Image library", MsgBoxStyle.OkOnly, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The preview form is hidden before the modal API manager opens, and the Using block disposes
    ''' the manager once ShowDialog returns.
    ''' </summary>
    Private Sub APIManagerButtonItemClick_Click() Handles AdministrationPanel.APIManagerButtonItemClick

        CommonFunctions.HidePreviewForm()

        Using apiManagerForm As New APIManager.APIManagerForm
            apiManagerForm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Checks the item out for editing by running the OU_Document_CheckOut job, which requires a
    ''' validated store, an item not held by another user, and a permission route. Returns OK after
    ''' the job runs and Cancel when the store cannot be validated; the other outcomes show a
    ''' message box.
    ''' </summary>
    Public Function Document_CheckOut(OUItem As OUItem, tree As UI.GartaniaTreeView.GartaniaTreeView, explorer As BaseClasses.ExplorerBase, Optional skipPermissionCheck As Boolean = False) As DialogResult


        ' Items flagged IsNotJournalizedDailyMailDocument bypass the permission check no matter
        ' what the caller passed.
        If OUItem.IsNotJournalizedDailyMailDocument Then
            skipPermissionCheck = True
        End If

        Dim itemPermission As Permission = Nothing
        ' A positive FileId means a stored document whose permission is looked up by item id. Zero
        ' or negative means a template, whose permission is built on the Template table for the
        ' parent id and the current user. When the check is skipped, itemPermission stays Nothing,
        ' and the OrElse chain below never reaches it.
        If Not skipPermissionCheck Then
            If OUItem.FileId > 0 Then
                itemPermission = DocumentPermission(OUItem.Id)
            Else
                itemPermission = New Permission(Fundamentals.Enums.TableId.Template, OUItem.ParentId, My.MyApplication.Provider.UserId, Nothing)
            End If
        End If

        ' OrElse makes ValidateDocumentStore run only when the directory has not already been
        ' validated.
        If My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore() Then
            ' The item counts as free for this user when nobody holds it, the current user holds
            ' it, or the holder id is 0.
            If OUItem.CheckedOutTo Is Nothing OrElse OUItem.CheckedOutToUserId = My.MyApplication.Provider.UserId OrElse OUItem.CheckedOutToUserId = 0 Then

                ' Three routes allow check-out: the skip flag; an unlocked document with
                ' Document_CheckOut permission; or an unlocked template where either the
                ' template-role-permissions setting is on or the user has AddSectionAtAnyLevel.
                ' For example, an unlocked template with FileId 0 passes when the setting is on,
                ' even without that function permission.
                If skipPermissionCheck _
                    OrElse (OUItem.FileId > 0 AndAlso Not OUItem.Locked AndAlso itemPermission.HasPermission(Fundamentals.Enums.Function.Document_CheckOut)) _
                    OrElse (OUItem.FileId <= 0 AndAlso Not OUItem.Locked AndAlso (Fundamentals.Model.Setting.Values.GetUseTemplateRolePermissionsAction() OrElse itemPermission.HasPermission(Fundamentals.Enums.Function.AddSectionAtAnyLevel))) Then

                    ' Carries the item's identity and parent, so Execute runs the check-out
                    ' against the caller's tree and explorer.
                    Dim documentAction As New DocumentAction(Nothing)
                    documentAction.Job = Fundamentals.Enums.Job.OU_Document_CheckOut
                    documentAction.Tree = tree
                    documentAction.Explorer = explorer
                    documentAction.OpenerType = Action.OpenerType.OU
                    documentAction.Id = OUItem.Id
                    documentAction.Type = OUItem.Type
                    documentAction.Name = OUItem.ItemName
                    documentAction.ParentId = OUItem.ParentId
                    documentAction.ParentType = OUItem.ParentType

                    Dim tmpAction As New Action(documentAction)
                    tmpAction.Execute()

                    ' After check-out the ribbon is re-evaluated. A MediaExplorer caller with a
                    ' selection uses its selected item; otherwise the item itself is used, but
                    ' only while this form is visible.
                    If TypeOf explorer Is MediaExplorer AndAlso MediaExplorer.SelectedItem IsNot Nothing Then

                        CheckRibbonButtons(MediaExplorer, MediaExplorer.SelectedItem, Nothing, False)
                    Else
                        If Me.Visible Then
                            CheckRibbonButtons(Nothing, OUItem, Nothing, False)
                        End If
                    End If

                    Return DialogResult.OK
                Else
                    MsgBox(Label.GetLabel("@Document_NoPermissionForEditDocument"), MsgBoxStyle.OkOnly, Nothing, Nothing)
                End If
            Else
                ' The item is held by someone else, so the user is offered a read-only view that
                ' names the holder; Yes opens it through Document_ShowActiveVersion.
                Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
                Dim result As MsgBoxResult = MsgBox(Label.GetLabel("@Document_CheckedOutWantToSeeReadOnlyVersion", OUItem.CheckedOutTo.DisplayName), style, Label.GetLabel("@Document_InUseTitle"), Nothing)
                If result = MsgBoxResult.Yes Then
                    Document_ShowActiveVersion(OUItem)
                End If
            End If
        Else
            'document store is not valid
            Return DialogResult.Cancel
        End If

    End Function

    ''' <summary>
    ''' Runs one show-active-version job over the current OUTree selection: the pictures job when
    ''' all selected items are pictures, otherwise the documents job. Returns False only after a
    ''' CannotFindDocumentException from the server has been shown to the user; any other server
    ''' exception is rethrown.
    ''' </summary>
    <Obsolete("JLT: 42389 ShowSelectedDocuments is obsolete. Can show only single document", False)>
    Private Function ShowSelectedDocuments() As Boolean
        'show only if the selected node is a document

        If AreAllSelectedItemsPictures Then

            Dim pictureActon As New DocumentAction(Nothing)
            pictureActon.Tree = OUTree
            pictureActon.Explorer = CurrentExplorer
            pictureActon.OpenerType = Action.OpenerType.OU
            pictureActon.Job = Fundamentals.Enums.Job.OU_Pictures_ShowActiveVersion
            Dim tmpAction As New Action(pictureActon)
            tmpAction.Execute()

        Else
            Try
                Dim documentAction As New DocumentAction(Nothing)
                documentAction.Tree = OUTree
                documentAction.Explorer = CurrentExplorer
                documentAction.OpenerType = Action.OpenerType.OU
                documentAction.Job = Fundamentals.Enums.Job.OU_Documents_ShowActiveVersion
                Dim tmpAction As New Action(documentAction)
                tmpAction.Execute()
            Catch ex As ServerException
                ' Only this server exception type becomes a user message; any other type
                ' propagates unchanged through Throw.
                If ex.ServerException.ExceptionType = "CannotFindDocumentException" Then
                    MsgBox(Label.GetLabel("@Document_NeitherDraftNorPublishedVersionAvail"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_ConflictWithDoc"), Nothing)
                Else
                    Throw
                End If
                Return False
            End Try
        End If

        Return True


    End Function

    ''' <summary>
    ''' Opens the item's active version, or runs the linked-document job for linked items. A Nothing
    ''' item returns Cancel. CannotFindDocumentException from the server becomes a message box;
    ''' other server exceptions propagate.
    ''' </summary>
    Public Overrides Function Document_ShowActiveVersion(OUItem As OUItem) As DialogResult

        If OUItem Is Nothing Then
            Return DialogResult.Cancel
        End If

        Try

            'Get the system setting in order to determine if we should Read Only (by default) or Read Write (by default) the document

            Dim skipPermissionCheck As Boolean = False
            If OUItem.Type = Fundamentals.Enums.NodeType.Document Then
                ' Only Document nodes take this setting into account: the check is skipped when
                ' the current value of the ReadOnlyDocumentDefault drop-down setting equals 10017.
                ' DirectCast throws if the setting value is not a DropDownValueNew.
                skipPermissionCheck = DirectCast(Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.ReadOnlyDocumentDefault).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.Current) = 10017
            End If


            ' Linked documents open without document-store validation; for all other items an
            ' invalid store returns Cancel before any job is built.
            If Not OUItem.IsLinkedDocument Then
                If Not My.Application.IsDirectoryValidated Then
                    If Not My.Application.ValidateDocumentStore Then
                        Return DialogResult.Cancel
                    End If
                End If
            End If

            ' The job kind depends only on IsLinkedDocument; the remaining fields are filled the
            ' same way for both jobs.
            Dim documentAction As New DocumentAction(Nothing)
            If OUItem.IsLinkedDocument Then
                documentAction.Job = Fundamentals.Enums.Job.OU_OpenLinkedDocument
            Else
                documentAction.Job = Fundamentals.Enums.Job.OU_Document_ShowActiveVersion
            End If

            documentAction.Tree = OUTree
            documentAction.Explorer = CurrentExplorer
            documentAction.OpenerType = Action.OpenerType.OU
            documentAction.Id = OUItem.Id
            documentAction.Type = OUItem.Type
            documentAction.Name = OUItem.ItemName
            documentAction.ParentId = OUItem.ParentId
            documentAction.ParentType = OUItem.ParentType
            documentAction.SkipPermissionCheck = skipPermissionCheck
            Dim tmpAction As New Action(documentAction)
            tmpAction.Execute()

            Return DialogResult.OK
        Catch ex As ServerException
            If ex.ServerException.ExceptionType = "CannotFindDocumentException" Then
                MsgBox(Label.GetLabel("@Document_NeitherDraftNorPublishedVersionAvail"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_ConflictWithDoc"), Nothing)
            Else
                Throw
            End If
        End Try

    End Function


    ''' <summary>
    ''' Works like Document_ShowActiveVersion, but it uses the caller's explorer, sets no
    ''' SkipPermissionCheck, and passes the requested version kind (Published or Draft) to the job.
    ''' </summary>
    Public Overrides Function Document_ShowSpecVersion(OUItem As OUItem, showDocumentTypeVersion As Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion, explorer As BaseClasses.ExplorerBase) As DialogResult

        If OUItem Is Nothing Then
            Return DialogResult.Cancel
        End If

        Try
            If Not OUItem.IsLinkedDocument Then
                If Not My.Application.IsDirectoryValidated Then
                    If Not My.Application.ValidateDocumentStore() Then
                        Return DialogResult.Cancel
                    End If
                End If
            End If
            Dim documentAction As New DocumentAction(Nothing)

            If OUItem.IsLinkedDocument Then
                documentAction.Job = Fundamentals.Enums.Job.OU_OpenLinkedDocument
            Else
                documentAction.Job = Fundamentals.Enums.Job.OU_Document_ShowSpecDocumentVersion
            End If

            documentAction.Tree = OUTree
            documentAction.Explorer = explorer
            documentAction.OpenerType = Action.OpenerType.OU
            documentAction.Id = OUItem.Id
            documentAction.Type = OUItem.Type
            documentAction.Name = OUItem.ItemName
            documentAction.ParentId = OUItem.ParentId
            documentAction.ParentType = OUItem.ParentType
            ' The version kind is passed as the enum's numeric value converted to text, because
            ' UserDefinedTag is a string.
            documentAction.UserDefinedTag = CInt(showDocumentTypeVersion).ToString
            Dim tmpAction As New Action(documentAction)
            tmpAction.Execute()

            Return DialogResult.OK
        Catch ex As ServerException
            If ex.ServerException.ExceptionType = "CannotFindDocumentException" Then
                MsgBox(Label.GetLabel("@Document_NeitherDraftNorPublishedVersionAvail"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_ConflictWithDoc"), Nothing)
            Else
                Throw
            End If

        End Try

    End Function

    ''' <summary>
    ''' Asks the user whether to read the published version, read the draft or edit, and then
    ''' carries out the choice. Which buttons appear depends on the loaded document's version
    ''' numbers and on canEdit.
    ''' </summary>
    Public Sub Document_AskAction(OUItem As OUItem, explorer As BaseClasses.ExplorerBase)

        ' Same FileId rule as in Document_CheckOut, but here the permission is always computed
        ' because canEdit needs it.
        Dim itemPermission As Permission
        If OUItem.FileId <= 0 Then
            itemPermission = New Permission(Fundamentals.Enums.TableId.Template, OUItem.ParentId, My.MyApplication.Provider.UserId, Nothing)
        Else
            itemPermission = DocumentPermission(OUItem.Id)
        End If

        If My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore Then

            ' All optional load flags are False; a Nothing result throws a general exception
            ' rather than showing a message.
            Dim doc As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(My.MyApplication.Provider, OUItem.Id, False, False, False, False, False, False, False)
            If doc Is Nothing Then
                Throw New Exception("Unable to load document information!")
            End If


            ' The image flag only switches the labels and message texts between the picture and
            ' document wording.
            Dim DocIsImage As Boolean = ExtensionHelper.IsExtensionImage(doc.Extension)

            'check if document is checked out for all users CreateForDraftDocumentAgendaEdit (feature 4048)
            Dim IsCheckedOutFromMe As Boolean = doc.CheckOutToId > 0 AndAlso doc.CheckOutToId <> My.MyApplication.Provider.CurrentUser.UserId
            ' Any non-zero latest version counts as published here: 0.0 does not, while 0.3 and
            ' 1.0 do.
            Dim IsPublished As Boolean = doc.LatestVersion.MinorVersion <> 0 Or doc.LatestVersion.MajorVersion <> 0
            ' An unpublished document held by another user ends the method silently, with no
            ' dialog.
            If IsCheckedOutFromMe And Not IsPublished Then
                Exit Sub
            End If


            Dim msg As String = String.Empty
            Dim buttons As New List(Of GartaNiaTaskDialog.DialogButton)()

            If Not DocIsImage Then
                msg = Label.GetLabel("@General_OpenDoc")
            Else
                msg = Label.GetLabel("@general_openpicture")
            End If

            Dim btnOpenPublishedVersion As GartaNiaTaskDialog.DialogButton
            Dim majorVersion As Integer = doc.LatestVersion.MajorVersion
            Dim minorVersion As Integer = doc.LatestVersion.MinorVersion

            ' These stay 0 when there is no active version or no published version in the log, and
            ' that affects the version label below.
            Dim activeVer_MajorVersion As Integer = 0
            Dim activeVer_MinorVersion As Integer = 0

            Dim latestPubVer_MajorVersion As Integer = 0
            Dim latestPubVer_MinorVersion As Integer = 0

            If Not doc.ActiveVersion Is Nothing Then
                activeVer_MajorVersion = doc.ActiveVersion.MajorVersion
                activeVer_MinorVersion = doc.ActiveVersion.MinorVersion
            End If

            Dim latestPubVer As Fundamentals.Model.DocumentVersion = doc.LatestPublishVersionFromLog
            If latestPubVer IsNot Nothing Then
                latestPubVer_MajorVersion = latestPubVer.MajorVersion
                latestPubVer_MinorVersion = latestPubVer.MinorVersion
            End If

            Dim versionToShow As String = String.Empty
            ' Example: active 1.2 with a latest logged published version of 2.0 gives "1.0", made
            ' from the active major and the published minor. Otherwise the active version's own
            ' string is used, and the label stays empty when there is no active version.
            If activeVer_MinorVersion > 0 And latestPubVer_MinorVersion = 0 And activeVer_MajorVersion < latestPubVer_MajorVersion Then
                versionToShow = String.Format("{0}.{1}", activeVer_MajorVersion.ToString(), latestPubVer_MinorVersion.ToString())
            ElseIf String.IsNullOrEmpty(versionToShow) AndAlso Not doc.ActiveVersion Is Nothing Then
                versionToShow = doc.ActiveVersion.Version
            End If

            Dim btnOpenPublishedVersion_MainText_ = Label.GetLabel("@General_ReadVersion", versionToShow)
            Dim btnOpenDraftVersion_MainText_ = Label.GetLabel("@General_ReadVersion", doc.LatestVersion.Version)
            Dim btnCheckOutDraftVersion_MainText_ = Label.GetLabel("@General_EditVersion", doc.LatestVersion.Version)

            Dim tmpImage As Fundamentals.Enums.Images
            Dim ext As String

            ' The published-read button exists only when the latest version's major is above 0;
            ' its icon comes from the active version file's extension.
            If majorVersion > 0 Then

                ext = Path.GetExtension(doc.ActiveVersion.Path)
                tmpImage = Fundamentals.Model.DocumentExtension.GetImage(ext.ToLower(), False, False, False)
                btnOpenPublishedVersion = New GartaNiaTaskDialog.DialogButton() With {
                    .MainText = btnOpenPublishedVersion_MainText_,
                    .SubText = Label.GetLabel("@General_OpenThePublishedVersionAsReadOnly"),
                    .Image = Images.GetBitmap(tmpImage, ext, Fundamentals.Enums.ImageResolution._32),
                    .ExecutionTag = Jobs.OpenPublishedVersionAsReadOnly.ToString()
                }


            End If

            Dim btnOpenDraftVersion As GartaNiaTaskDialog.DialogButton
            ' The draft-read button exists only when the latest version's minor is above 0, with
            ' its icon taken from the latest version file. For example, 1.3 gives both read
            ' buttons, 2.0 only the published one and 0.4 only the draft one.
            If minorVersion > 0 Then

                ext = Path.GetExtension(doc.LatestVersion.Path)
                tmpImage = Fundamentals.Model.DocumentExtension.GetImage(ext.ToLower(), False, False, False)

                btnOpenDraftVersion = New GartaNiaTaskDialog.DialogButton() With {
                    .MainText = btnOpenDraftVersion_MainText_,
                    .SubText = Label.GetLabel("@General_OpenDraftVersionAsReadOnly"),
                    .Image = Images.GetBitmap(tmpImage, ext, Fundamentals.Enums.ImageResolution._32),
                    .ExecutionTag = Jobs.OpenDraftVersionAsReadOnly.ToString()
                }

            End If

            ' Always built, but added to the dialog only when canEdit is True.
            Dim btnCheckOutForEditing As New GartaNiaTaskDialog.DialogButton() With {
                .MainText = btnCheckOutDraftVersion_MainText_,
                .SubText = Label.GetLabel("@General_CheckOutForEditing"),
                .Image = Images.GetBitmap(Fundamentals.Enums.Images.ActionCheckOut, Fundamentals.Enums.ImageResolution._32),
                .ExecutionTag = Jobs.CheckOutForEditing.ToString()
            }


            ' For an unpublished document not held by another user, the edit button gets the plain
            ' Edit and home-directory texts instead of the check-out wording.
            If Not IsPublished And Not IsCheckedOutFromMe Then
                btnCheckOutForEditing.MainText = Label.GetLabel("@General_Edit")
                btnCheckOutForEditing.SubText = Label.GetLabel("@Explorer_EdirFromHomeDir")
            End If

            ' Button order in the dialog is published read, draft read, edit, then cancel.
            If majorVersion > 0 Then
                buttons.Add(btnOpenPublishedVersion)
            End If

            If minorVersion > 0 Then
                buttons.Add(btnOpenDraftVersion)
            End If

            ' True for items of an agenda item (AgendaItemId above 0) that are either templates
            ' (FileId 0 or below) or opened while the agenda explorer is active.
            Dim isParentFileLockForAgenda As Boolean = OUItem.AgendaItemId > 0 AndAlso (OUItem.FileId <= 0 OrElse Common.MyApplication.ExplorerManager.IsAgendaExplorerActive)
            Dim canEdit As Boolean = False
            ' Write-protected documents are never editable. Agenda items defer to
            ' CanEditAgendaItem, and are still refused for a read-only extension or a locked
            ' parent file.
            If Not doc.IsWriteProtected Then
                If isParentFileLockForAgenda Then
                    canEdit = ActionModel.DocumentAction.CanEditAgendaItem(doc)
                    'fix defect 0033064 Form "Invite to agenda" the share doc menu is enabled
                    If canEdit AndAlso (doc.ReadOnlyExtension OrElse doc.ParentFileIsLocked) Then
                        canEdit = False
                    End If
                ElseIf OUItem.FileId <= 0 Then 'template
                    ' Templates are editable when they are blank or agenda templates, when the
                    ' template-role-permissions setting is on, or when the user has
                    ' AddSectionAtAnyLevel.
                    canEdit = OUItem.IsBlankTemplate OrElse Fundamentals.Model.Setting.Values.GetUseTemplateRolePermissionsAction OrElse itemPermission.HasPermission(Fundamentals.Enums.Function.AddSectionAtAnyLevel) OrElse OUItem.IsAgendaTemplate
                Else
                    ' Documents of an agenda item with a committee are never editable; the others
                    ' need every listed condition, including check-out permission and not being
                    ' held by another user.
                    If Not OUItem.AgendaItem Is Nothing AndAlso OUItem.AgendaItem.CommitteeId > 0 Then
                        canEdit = False
                    Else
                        canEdit = Not doc.IsLinkedDocument AndAlso Not doc.IsNative AndAlso Not IsCheckedOutFromMe AndAlso itemPermission.HasPermission(Fundamentals.Enums.Function.Document_CheckOut) AndAlso Not doc.ReadOnlyExtension AndAlso Not doc.ParentFileIsLocked AndAlso Not doc.Locked
                    End If
                End If
            End If

            If canEdit Then
                ' checkout option should be presented on picture or document folder
                buttons.Add(btnCheckOutForEditing)
            End If

            Dim btnCancel As New GartaNiaTaskDialog.DialogButton() With {
                .MainText = Label.GetLabel("@General_Cancel"),
                .SubText = Label.GetLabel("@General_CloseCurrentWindow"),
                .Image = Images.GetBitmap(Fundamentals.Enums.Images.CancelItem, Fundamentals.Enums.ImageResolution._32),
                .ExecutionTag = Jobs.Cancel.ToString()
            }
            buttons.Add(btnCancel)

            Dim dialog As New GartaNiaTaskDialog()
            ' The same message serves as both title and header, so picture and document dialogs
            ' differ only in that text.
            dialog = New GartaNiaTaskDialog() With {
                .Title = msg,
                .Header = msg,
                .Text = Label.GetLabel("@General_ChooseAction"),
                .TaskDialogIcon = eTaskDialogIcon.Information
                }

            dialog.SetCommandButtons(buttons)

            Dim result As Jobs
            ' Document registration types skip the dialog. NoAction matches none of the branches
            ' below, so the method ends without opening anything.
            If Fundamentals.Model.Document.IsDocumentRegistration(OUItem.DocumentType) Then 'Ticket# 63752
                result = Jobs.NoAction
            Else
                result = dialog.ShowTaskDialogAndReturnResult(Nothing)
            End If

            ' canEdit is checked again because the edit choice is handled whatever the dialog
            ' returned.
            If result = Jobs.CheckOutForEditing Then
                Dim message As String = String.Empty
                If canEdit Then
                    If OUItem.CheckedOutTo Is Nothing OrElse OUItem.CheckedOutToUserId = My.MyApplication.Provider.UserId OrElse OUItem.CheckedOutToUserId = 0 Then
                        ' The permission check is skipped because canEdit has already covered it.
                        ' Templates with a negative FileId also refresh the template grid on its
                        ' selected node.
                        Document_CheckOut(OUItem, OUTree, explorer, True)
                        If OUItem.FileId < 0 AndAlso My.Application.TemplateExplorer IsNot Nothing Then
                            My.Application.TemplateExplorer.RefreshTemplateGrid(My.Application.TemplateExplorer.TemplateTree.SelectedNode)
                        End If
                        Exit Sub
                        'ask if the user can see de document in readonly
                    Else 'Someone else checked out the document
                        ' The holder's display name is shown, and the texts switch between the
                        ' picture and document wording.
                        Dim title As String
                        If DocIsImage = False Then
                            message = Label.GetLabel("@Document_CheckedOutWantToSeeReadOnlyVersion", OUItem.CheckedOutTo.DisplayName)
                            title = Label.GetLabel("@Document_TheDocumentIsCheckedOut")
                        Else
                            message = Label.GetLabel("@Picture_CheckedOutWantToSeeReadOnlyVersion", OUItem.CheckedOutTo.DisplayName)
                            title = Label.GetLabel("@Picture_EditedByAnotherUser")
                        End If

                        Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
                        Dim response As MsgBoxResult = MsgBox(message, style, title, Nothing)
                        If response = MsgBoxResult.Yes Then
                            Document_ShowActiveVersion(OUItem)
                            Exit Sub
                        End If
                    End If
                Else
                    'check if the current user is into ownerGroup, Decision maker or admin group -YES-
                    'if not (NO) -> have no role permissions
                    If DocIsImage = False Then
                        ' Without edit rights the user is offered the active version read-only;
                        ' answering No ends the method without any action.
                        message = Label.GetLabel("@Document_NoPermissionToEditDocumentWantToView")
                    Else
                        message = Label.GetLabel("@General_NoPermissionToEditPictureWantToView")
                    End If

                    Dim style As MsgBoxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Question
                    Dim response As MsgBoxResult = MsgBox(message, style, Label.GetLabel("@General_NoPermission"), Nothing)
                    If response = MsgBoxResult.Yes Then
                        Document_ShowActiveVersion(OUItem)
                        Exit Sub
                    End If
                End If
            ElseIf result = Jobs.OpenPublishedVersionAsReadOnly Then
                ' The read choices map to Published or Draft; Cancel and NoAction fall through and
                ' do nothing.
                Document_ShowSpecVersion(OUItem, Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.Published, explorer)
            ElseIf result = Jobs.OpenDraftVersionAsReadOnly Then
                Document_ShowSpecVersion(OUItem, Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.Draft, explorer)
            End If
        End If
    End Sub

    Private Sub DiagnosticsButtonItem_Click() Handles AdministrationPanel.DiagnosticsButtonItemClick

        ' FormClosedHandler is attached before OpenForm so it also runs when the diagnostics form
        ' is closed.
        Dim Form As New Diagnostics
        AddHandler Form.FormClosed, AddressOf FormClosedHandler
        OpenForm(Form)

    End Sub

    ''' <summary>
    ''' Restores the form only when it is minimized: normal state, tray icon hidden, form shown, and
    ''' MinimizeToTray cleared so the next minimize starts from a known state.
    ''' </summary>
    Private Sub GartaNiaExplorerNotifyIcon_MouseClick(sender As Object, e As MouseEventArgs) Handles GartaNiaExplorerNotifyIcon.MouseClick

        If WindowState = FormWindowState.Minimized Then

            WindowState = FormWindowState.Normal
            GartaNiaExplorerNotifyIcon.Visible = False
            Me.Visible = True
            MinimizeToTray = False
        End If

    End Sub

    ''' <summary>
    ''' The new size goes to ParentFileControl first. When the form is minimized without tray mode,
    ''' its taskbar button is shown. Preferences are written only after the explorer has been shown
    ''' and while no logout is in progress.
    ''' </summary>
    Private Sub GartaNiaExplorer_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        If Me.ParentFileControl IsNot Nothing Then
            Me.ParentFileControl.ResizeFormatField(Me.Size)
        End If

        If WindowState = FormWindowState.Minimized AndAlso Not MinimizeToTray Then
            ShowInTaskbar = True
        End If

        ' Dont update User ApplicationUserPreferences for Window Size/State if we already logged out
        If ExplorerWasShown AndAlso Not IsBeingLoggedOut Then
            UpdateApplicationUserPreferencesOnResize()
        End If

    End Sub

    ''' <summary>
    ''' The window state is saved unless minimized, so a later start never opens minimized. Width
    ''' and height are saved only in Normal state: after maximizing, Maximized is stored while the
    ''' last normal size is kept.
    ''' </summary>
    Private Sub UpdateApplicationUserPreferencesOnResize()

        If WindowState <> FormWindowState.Minimized Then
            Common.MyApplication.ApplicationUserPreferences.GartaNiaWindowState = WindowState.ToFundamentalsState()
        End If
        If WindowState = FormWindowState.Normal Then
            Common.MyApplication.ApplicationUserPreferences.GartaNiaWidth = Width
            Common.MyApplication.ApplicationUserPreferences.GartaNiaHeight = Height
        End If

    End Sub

    ''' <summary>
    ''' The click is raised from code only when the button is unchecked, so its click handlers run
    ''' once rather than on every call.
    ''' </summary>
    Public Sub CheckOrganizationTabItem()
        'Show Organization Tab

        If Not OrganizationButtonItem.Checked Then

            OrganizationButtonItem.RaiseClick(eEventSource.Code)

        End If

    End Sub

    ''' <summary>
    ''' Checks OrganisationTab unless the journal panel is inactive and the selected node is a
    ''' File-type folder while the media tab is hidden and unchecked; in that case the tab is left
    ''' as it is. A missing selection, a non-NodeBase tag, or a non-folder node all lead to checking
    ''' it.
    ''' </summary>
    Private Sub ActivateOrgTab()
        ' Activate for this case when the OrganizationButtonItem tab has been cheked when active test explorer
        IsSearchListActive = False

        PlacePathSelectorAndViewBar()
        If Not OrganisationTab.Checked Then
            If Not IsJournalPanelActive AndAlso OUTree IsNot Nothing AndAlso OUTree.SelectedNode IsNot Nothing AndAlso OUTree.SelectedNode.Tag IsNot Nothing Then
                Dim nodeToDisplay As Fundamentals.Model.Nodes.NodeBase = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
                If nodeToDisplay IsNot Nothing Then
                    If nodeToDisplay.NodeType = Fundamentals.Enums.NodeType.Folder Then
                        Dim folderToDisplay As Fundamentals.Model.Nodes.FileFolder = DirectCast(nodeToDisplay, Fundamentals.Model.Nodes.FileFolder)
                        If folderToDisplay IsNot Nothing Then
                            If folderToDisplay.FolderType = Fundamentals.Model.FileFolder.FolderTypes.File AndAlso MediaTabItem IsNot Nothing AndAlso Not MediaTabItem.Visible AndAlso Not MediaTabItem.Checked Then
                                Exit Sub
                            Else
                                OrganisationTab.Checked = True
                            End If
                        Else
                            OrganisationTab.Checked = True
                        End If
                    Else
                        OrganisationTab.Checked = True
                    End If
                Else
                    OrganisationTab.Checked = True
                End If
            Else
                OrganisationTab.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' When the tab becomes checked, the ribbon panel is enabled, and a parent file control showing
    ''' search results without a visible filter flow is taken back. The feature ad is closed on
    ''' every change, checked or not.
    ''' </summary>
    Private Sub OrganisationTab_CheckedChanged(sender As Object, e As EventArgs) Handles OrganisationTab.CheckedChanged

        If OrganisationTab.Checked Then
            OrganizationRibbonPanel.Enabled = True
            If Me.ParentFileControl IsNot Nothing AndAlso Me.ParentFileControl.IsSearchResultsMode AndAlso Not SearchFilterFlowControl.Visible Then
                Me.ParentFileControl.RemoveNecassaryControlsAndGoBack(True, True, True, True)
            End If
        End If

        'prevent dialog overlap (e.g multifeature online)
        Common.MyApplication.CloseFeatureAd()

    End Sub

    ''' <summary>
    ''' Fires on CheckedChanged. A checked tab shows the address book feature ad anchored to the
    ''' permissions ribbon bar, but only while that bar is visible; unchecking closes the ad.
    ''' </summary>
    Private Sub AddressBookRibbonTabItem_VisibleChanged(sender As Object, e As EventArgs) Handles AddressBookRibbonTabItem.CheckedChanged

        If AddressBookRibbonTabItem.Checked Then
            If ABPermissionsRibbonBar.Visible Then
                Common.MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.Module_AddressBook, ABPermissionsRibbonBar, Me)
            End If
        Else 'right away
            Common.MyApplication.CloseFeatureAd()
        End If

    End Sub

#End Region

End Class
End Namespace
