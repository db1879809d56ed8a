' The client's actions (ActionBase in 003 holds what every action carries), written from their
' callers in this part: the classes the main window builds and runs, with only the members it uses.

''' <summary>
''' The address book functions a user may have on the contacts of one contact type.
''' </summary>
Public Enum Function_AB
    ViewContact
    LocateContact
    EditContact
    ViewDisabledContact
End Enum

Namespace ActionModel

    ''' <summary>
    ''' The document jobs: viewing, editing the properties and the permission rules of documents.
    ''' </summary>
    Partial Public Class DocumentAction
        Inherits ActionBase

        ''' <summary>Why a document may not be shown; None when it may.</summary>
        Public Enum ReasonForbiddenShow
            NoError = 0 ' another name of None
            [Nothing] = 0 ' another name of None
            None = 0
            NotExist
            NoPermission
            Permission = 2 ' another name of NoPermission
            NoPermissionsToAccessDocument = 2 ' another name of NoPermission
            DontHaveRightForFileFolder
            ConversationPermission
            DiscardedDocument
            DailyMailDocument
            DailyMailDocumentAndNoLicense
            DocumentNotAllowedFromOu
            NotVisibleInOu
            CannotFindInMailList
            AgendaItemDeleted
            AgendaItemNoLicense
            AgendaItemNoPermissions
            NoAdminPermissionForLocatingUser
            PermissionNeedFailed_Ignore
        End Enum

        ''' <summary>True when the document is published on an external site (the job then keeps it in step).</summary>
        Public Property IsPublishedOnExternalSite As Boolean

        ''' <summary>The document of the job when the caller has loaded it already; else the job loads Id.</summary>
        Public Property Document As Fundamentals.Model.Document

        Public Sub New()
        End Sub

        Public Sub New(owner As Object)
            Me.Owner = owner
        End Sub

        ''' <summary>
        ''' Whether the current user may see the document: it must exist, not be deleted, and the
        ''' user must have the view function on it (on a daily mail document, the daily mail's licence
        ''' module and the server's CanViewDailyMailDocument decide).
        ''' </summary>
        Public Shared Function CanViewDocument(document As Fundamentals.Model.Document) As ReasonForbiddenShow
            If document Is Nothing Then Return ReasonForbiddenShow.NotExist
            If document.Deleted Then Return ReasonForbiddenShow.DiscardedDocument
            If document.IsNotJournalizedDailyMailDocument Then
                If Not Common.MyApplication.License.HasModule(Fundamentals.Model.License.LicenseType.DailyMail) Then Return ReasonForbiddenShow.DailyMailDocumentAndNoLicense
                Return If(Fundamentals.Model.Document.CanViewDailyMailDocument(Common.MyApplication.Provider, document.Id, Common.MyApplication.Provider.UserId), ReasonForbiddenShow.None, ReasonForbiddenShow.DailyMailDocument)
            End If
            Dim permission As ClientObjects.Permission = CommonFunctions.DocumentPermission(document.Id)
            If permission Is Nothing OrElse Not permission.HasPermission(Fundamentals.Enums.Function.Document_View) Then
                Return ReasonForbiddenShow.NoPermission
            End If
            Return ReasonForbiddenShow.None
        End Function

        ''' <summary>Whether the permission lets the user create documents as published or as draft versions.</summary>
        Public Shared Function HasNewDocumentPermissionForPublishOrDraft(permission As ClientObjects.Permission) As Boolean
            Return permission IsNot Nothing AndAlso permission.HasPermission(Fundamentals.Enums.Function.Document_Create) AndAlso
                (permission.HasPermission(Fundamentals.Enums.Function.Document_VersionPublish) OrElse permission.HasPermission(Fundamentals.Enums.Function.Document_VersionDraft))
        End Function

        ''' <summary>An agenda item (a document) may be shown when the document may.</summary>
        Public Shared Function CanShowAgendaItem(document As Fundamentals.Model.Document) As Boolean
            Return CanViewDocument(document) = ReasonForbiddenShow.None
        End Function

        ''' <summary>An agenda item (a document) may be edited when it may be shown and its properties edited.</summary>
        Public Shared Function CanEditAgendaItem(document As Fundamentals.Model.Document) As Boolean
            Return CanShowAgendaItem(document) AndAlso CommonFunctions.DocumentPermission(document.Id).HasPermission(Fundamentals.Enums.Function.Document_EditProperties)
        End Function

        ''' <summary>Whether a window of the document (named Document_id) is open.</summary>
        Public Shared Function ExistsDialogWithTheSameDocument(documentId As Integer) As Boolean
            Dim name As String = "Document_" & documentId.ToString()
            For Each form As Form In Application.OpenForms
                If TypeOf form.Tag Is String AndAlso CStr(form.Tag) = name Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Opens the active version of the document in its viewer, as the show-active-version job
        ''' does (OU_Document_ShowActiveVersion).
        ''' </summary>
        Public Shared Function ExecuteDocumentViewProcess(documentId As Integer, officeDocumentSleep As Integer, isModal As Boolean) As DialogResult
            Return New Action(New DocumentAction() With {.Job = Fundamentals.Enums.Job.OU_Document_ShowActiveVersion, .Id = documentId, .Type = Fundamentals.Enums.NodeType.Document}).Execute()
        End Function

        ''' <summary>Shows the given version of the document (its form, read only).</summary>
        Public Shared Function ExecuteDocumentSpecVersionViewProcess(documentId As Integer, versionId As Integer, isModal As Boolean) As DialogResult
            Return ExecuteDocumentViewProcess(documentId, 0, isModal)
        End Function

        ''' <summary>
        ''' Edits the properties of the document Id (DocumentShowDetail and the edit jobs) or shows
        ''' them read only (the view jobs); other jobs are not document form jobs. A new agenda
        ''' item (a document of a meeting) is the agenda's job, a signing request DocumentSigning's.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            If Job = Fundamentals.Enums.Job.AddToDictionaryDualNode Then Return AgendaAction.NewAgendaItem(Me)
            If DocumentSigning.SigningTypeOfJob.ContainsKey(Job) Then Return DocumentSigning.RequestSigning(Me)
            Dim jobResult As DialogResult
            If RunDocumentJob(jobResult) Then Return jobResult
            Dim document As Fundamentals.Model.Document = If(Me.Document, Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, Id))
            If SkipPermissionCheck = False AndAlso CanViewDocument(document) <> ReasonForbiddenShow.None Then Return DialogResult.Cancel
            Dim canEdit As Boolean = CommonFunctions.DocumentPermission(Id).HasPermission(Fundamentals.Enums.Function.Document_EditProperties)
            Dim mode As UserInterface.Designer.NewModelFormDesignBase.OpenFormMode = If(canEdit, UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.Edit, UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.None)
            Dim result As DialogResult = CommonDocumentAction.Document_Edit(document, TryCast(Owner, Form), 0, True, False, Nothing, canEdit, False, openFormMode:=mode)
            If result = DialogResult.OK Then ActionId = Id
            Return result
        End Function
    End Class

    ''' <summary>The address book jobs and the address book permissions of the current user.</summary>
    Partial Public Class ContactAction
        Inherits ActionBase

        ''' <summary>
        ''' Whether the current user has the address book function on contacts of the contact type:
        ''' by the contact type's permissions, or by the user's module roles when the address book
        ''' uses those (Contact.HasABPermission decides, as for the main window's ribbon).
        ''' </summary>
        Public Shared Function HasABPermission(contactTypeId As Integer, func As Function_AB) As Boolean
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return False
            Dim permission As Fundamentals.Model.Permission.PermissionHashTable = Fundamentals.Model.Permission.Permission.LoadPermission(provider, Fundamentals.Enums.TableId.AB_ContactType, contactTypeId)
            Dim abFunction As Fundamentals.Enums.Function
            Select Case func
                Case Function_AB.EditContact
                    abFunction = Fundamentals.Enums.Function.AB_ModifyContacts
                Case Function_AB.ViewDisabledContact
                    abFunction = Fundamentals.Enums.Function.AB_ViewDisabledContacts
                Case Else
                    abFunction = Fundamentals.Enums.Function.AB_ViewContacts
            End Select
            Return Fundamentals.Model.AddressBook.Contact.HasABPermission(permission, CommonFunctions.GeneralPermission, abFunction)
        End Function
    End Class

    ''' <summary>
    ''' Jobs on a selection of objects of several kinds, and the documents deleted in this session
    ''' (so that they can be restored).
    ''' </summary>
    Public Class MixedObjectsAction
        Inherits ActionBase

        ''' <summary>The documents deleted in this session, oldest first.</summary>
        Public NotInheritable Class DocumentDeleteManager
            Private Sub New()
            End Sub

            ''' <summary>A deleted document and the node it was deleted from.</summary>
            Public Class DeletedDocument
                Public Property DocumentId As Integer
                Public Property ParentId As Integer
                Public Property ParentTypeId As Integer
            End Class

            Private Shared ReadOnly _Items As New List(Of DeletedDocument)

            Public Shared ReadOnly Property Count As Integer
                Get
                    SyncLock _Items
                        Return _Items.Count
                    End SyncLock
                End Get
            End Property

            Public Shared Sub Add(documentId As Integer, parentId As Integer, parentTypeId As Integer)
                SyncLock _Items
                    _Items.Add(New DeletedDocument With {.DocumentId = documentId, .ParentId = parentId, .ParentTypeId = parentTypeId})
                End SyncLock
            End Sub

            ''' <summary>Takes the oldest deleted document out of the list; Nothing when it is empty.</summary>
            Public Shared Function CutFirst() As DeletedDocument
                SyncLock _Items
                    If _Items.Count = 0 Then Return Nothing
                    Dim first As DeletedDocument = _Items(0)
                    _Items.RemoveAt(0)
                    Return first
                End SyncLock
            End Function
        End Class

        ''' <summary>Tells the user (a notification over the main window) what was restored.</summary>
        Public Shared Sub ShowNotifyAboutRestoreEx(text As String, image As Image)
            Dim owner As Form = Form.ActiveForm
            Dim toast As New ToolTip() With {.ToolTipTitle = Label.GetLabel("@General_Restore"), .IsBalloon = False}
            If owner IsNot Nothing Then
                toast.Show(text, owner, 20, 20, 4000)
            Else
                Common.MyApplication.MsgBox(text, MsgBoxStyle.Information)
            End If
        End Sub
    End Class

    ''' <summary>Adds the node Id/Type to the current user's favourites.</summary>
    Public Class FavouriteContentAction
        Inherits ActionBase

        ''' <summary>The node types that can be favourites.</summary>
        Public Shared ReadOnly AllowedNodeTypes As New List(Of Fundamentals.Enums.NodeType) From {
            Fundamentals.Enums.NodeType.OU, Fundamentals.Enums.NodeType.OUFolder, Fundamentals.Enums.NodeType.File,
            Fundamentals.Enums.NodeType.FileFolder, Fundamentals.Enums.NodeType.Document}

        Public Shared Function CheckType(type As Fundamentals.Enums.NodeType) As Boolean
            Return AllowedNodeTypes.Contains(type)
        End Function

        ''' <summary>
        ''' SERVER_FEVOUIRITE_ADD_CONTENT adds the item Id/Type to the user's favourites (their root),
        ''' SERVER_FEVOUIRITE_ADD_MULTI (or a job started from the explorer's list) each item selected
        ''' in the explorer; ADD_FOLDER_FAVOURITE makes
        ''' a favourite folder of the user with the name the user gives (none given, nothing is
        ''' made). OK when saved; the id of the last saved in ActionId.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            Select Case Job
                Case Fundamentals.Enums.Job.SERVER_FEVOUIRITE_ADD_CONTENT, Fundamentals.Enums.Job.SERVER_FEVOUIRITE_ADD_MULTI
                    Dim ouExplorer As UserInterface.OU.OUTreeExplorer = TryCast(Explorer, UserInterface.OU.OUTreeExplorer)
                    Dim items As IEnumerable(Of KeyValuePair(Of Integer, Fundamentals.Enums.NodeType)) = {New KeyValuePair(Of Integer, Fundamentals.Enums.NodeType)(Id, Type)}
                    ' From the explorer's list the action carries what its selected items share (no Id): the items are its selection.
                    If (Job = Fundamentals.Enums.Job.SERVER_FEVOUIRITE_ADD_MULTI OrElse Id = 0) AndAlso ouExplorer IsNot Nothing Then
                        items = ouExplorer.SelectedItems.Select(Function(item) New KeyValuePair(Of Integer, Fundamentals.Enums.NodeType)(item.Id, item.Type)).ToList()
                    End If
                    For Each item In items.Where(Function(i) CheckType(i.Value))
                        ActionId = Fundamentals.Model.Favourites.FavouriteContent.SaveContentItem(provider, item.Key, Fundamentals.Enums.Convert.NodeTypeToTableId(item.Value), 0, Fundamentals.Enums.NodeType.FavouritesRoot)
                    Next
                    Return If(ActionId > 0, DialogResult.OK, DialogResult.Cancel)
                Case Fundamentals.Enums.Job.ADD_FOLDER_FAVOURITE
                    Dim name As String = InputBox(Label.GetLabel("@General_Name"), Label.GetLabel("@General_FavouriteFolders"))
                    If String.IsNullOrWhiteSpace(name) Then Return DialogResult.Cancel
                    Dim folder As Fundamentals.Model.Favourites.FavouriteFolder = Fundamentals.Model.Favourites.FavouriteFolder.Create(provider)
                    folder.Name = name.Trim()
                    folder.ParentId = Fundamentals.Model.Favourites.FavouriteContent.PARENT_ROOT_FAVOURITE_FOLDERID
                    folder.UserId = provider.UserId
                    ActionId = folder.Save()
                    Return DialogResult.OK
            End Select
            Return DialogResult.Cancel
        End Function
    End Class

    ''' <summary>Copies, cuts and pastes nodes through the clipboard.</summary>
    Partial Public Class ClipboardAction
        Inherits ActionBase
    End Class

    ''' <summary>Copy, cut and paste of the selected items.</summary>
    Partial Public Class CopyCutPasteAction
        Inherits ActionBase
    End Class

    ''' <summary>The task list jobs.</summary>
    Partial Public Class TaskListAction
        Inherits ActionBase
    End Class

    ''' <summary>The user group jobs.</summary>
    Partial Public Class GroupAction
        Inherits ActionBase
    End Class

    ''' <summary>The letter mailing list jobs.</summary>
    Partial Public Class LetterMailingListAction
        Inherits ActionBase
    End Class

    ''' <summary>The jobs on one entry of a letter mailing list.</summary>
    Partial Public Class LetterMailingListEntryAction
        Inherits ActionBase
    End Class

    ''' <summary>The meta form designer jobs.</summary>
    Partial Public Class DesignerAction
        Inherits ActionBase
    End Class

    ''' <summary>The agenda jobs.</summary>
    Partial Public Class AgendaAction
        Inherits ActionBase
    End Class

    ''' <summary>The digital post jobs.</summary>
    Partial Public Class DigitalPostAction
        Inherits ActionBase
    End Class

    ''' <summary>The jobs of the user defined menus.</summary>
    Partial Public Class UserDefinedMenuAction
        Inherits ActionBase
    End Class

    ''' <summary>The taxonomy jobs.</summary>
    Partial Public Class TaxonomyAction
        Inherits ActionBase
    End Class

    ''' <summary>The alert jobs.</summary>
    Partial Public Class AlertAction
        Inherits ActionBase
    End Class

    ''' <summary>The form folder jobs.</summary>
    Partial Public Class FormFolderAction
        Inherits ActionBase
    End Class

    ''' <summary>The OU folder jobs.</summary>
    Partial Public Class OUFolderAction
        Inherits ActionBase
    End Class

    ''' <summary>
    ''' The shortcut jobs: CreateShortCutForFile and CreateShortCutForDocument make, in the node
    ''' Id/Type, a shortcut to the file or document the user picks (one that is there already is
    ''' refused with the client's message); ShortCutFileActionDelete and ShortCutDocumentActionDelete
    ''' delete the shortcut to the file or document Id in the node ParentId/ParentType once the user
    ''' has confirmed it. OK when done; the tree and the explorer then show that node's content again.
    ''' </summary>
    Public Class ShortCutAction
        Inherits ActionBase

        Protected Overrides Function ExecuteJob() As DialogResult
            Select Case Job
                Case Fundamentals.Enums.Job.CreateShortCutForFile
                    Return CreateShortcut(Fundamentals.Enums.NodeType.File, Fundamentals.Enums.TableId.File, "@File_NewShortCut")
                Case Fundamentals.Enums.Job.CreateShortCutForDocument
                    Return CreateShortcut(Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.TableId.Document, "@Document_NewShortCut")
                Case Fundamentals.Enums.Job.ShortCutFileActionDelete
                    Return DeleteShortcut(Me, Fundamentals.Enums.TableId.File)
                Case Fundamentals.Enums.Job.ShortCutDocumentActionDelete
                    Return DeleteShortcut(Me, Fundamentals.Enums.TableId.Document)
            End Select
            Return DialogResult.Cancel
        End Function

        Private Function CreateShortcut(targetType As Fundamentals.Enums.NodeType, tableId As Fundamentals.Enums.TableId, caption As String) As DialogResult
            Dim target As Fundamentals.Model.Nodes.NodeBase = Global.GartaNia.Client.Forms.TreeOrganization.NodeSelectForm.Prompt(Label.GetLabel(caption), Nothing, targetType)
            If target Is Nothing Then Return DialogResult.Cancel
            Dim shortcut As Fundamentals.Model.Shortcut.Shortcut = Fundamentals.Model.Shortcut.Shortcut.Create(Common.MyApplication.Provider)
            shortcut.NodeId = Id
            shortcut.NodeType = Type
            shortcut.TableId = tableId
            shortcut.RecordId = target.Id
            If shortcut.Exists() Then
                Common.MyApplication.MsgBox(Label.GetLabel("@general_shortcutexists"), MsgBoxStyle.Exclamation)
                Return DialogResult.Cancel
            End If
            If shortcut.Save() <= 0 Then Return DialogResult.Cancel
            ActionId = shortcut.ShortCutId
            DocumentAction.ShowResultOf(Me, Id, Type)
            Return DialogResult.OK
        End Function

        ''' <summary>Deletes the shortcut of the action (a shortcut job's, or a document job's on a shortcut's row).</summary>
        Friend Shared Function DeleteShortcut(action As ActionBase, tableId As Fundamentals.Enums.TableId) As DialogResult
            If Common.MyApplication.MsgBox(Label.GetLabel("@General_Delete") & ": " & action.Name, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                Return DialogResult.Cancel
            End If
            Dim shortCutId As Integer = If(action.CurrentShortcutId > 0, action.CurrentShortcutId, Fundamentals.Model.Shortcut.Shortcut.LoadShortCutId(Common.MyApplication.Provider, action.ParentId, action.ParentType, action.Id, tableId))
            If shortCutId <= 0 Then Return DialogResult.Cancel
            Fundamentals.Model.Shortcut.Shortcut.Delete(Common.MyApplication.Provider, shortCutId)
            action.ActionId = shortCutId
            DocumentAction.ShowResultOf(action, action.ParentId, action.ParentType)
            Return DialogResult.OK
        End Function
    End Class

    ''' <summary>The OU jobs.</summary>
    Partial Public Class OUAction
        Inherits ActionBase
    End Class

    ''' <summary>The document version jobs.</summary>
    Partial Public Class DocumentVersion
        Inherits ActionBase

        ''' <summary>Whether the document, or the file it lies in, is locked (its versions are then only shown).</summary>
        Public Property DocumentIsLocked As Boolean
        Public Property ParentFileIsLocked As Boolean
    End Class

End Namespace
