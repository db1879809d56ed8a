' The jobs the main window's ribbon buttons, context menus and grid start on documents and in files
' (GartaNiaExplorer.OrganizationCreate/.CheckInCheckOut/.BaseClassEvents/.DocumentActions/.RecycleBinAndViews.vb and the context menu runtime), written from those callers:
' each runs through the model's own calls of 009 (documents created from uploaded files, checked out,
' checked in, their versions, deleted and restored) and shows its result in the tree and the explorer
' it was started from.
Imports System.Windows.Forms

Namespace ActionModel

    Partial Public Class DocumentAction

        ''' <summary>
        ''' Runs the job when it is one of the document jobs below (result is then its outcome);
        ''' False for the jobs of the document's properties form.
        ''' </summary>
        Private Function RunDocumentJob(ByRef result As DialogResult) As Boolean
            Select Case Job
                Case Fundamentals.Enums.Job.CreateDocumentConfirm
                    result = CreateFromLocalFiles()
                Case Fundamentals.Enums.Job.DocumentCreateScratch, Fundamentals.Enums.Job.RegisterDocumentToFileFromGallery
                    result = CreateRegistration()
                Case Fundamentals.Enums.Job.CreateDocumentFromTemplate, Fundamentals.Enums.Job.CreateNewTemplateDocument
                    result = CreateFromTemplate()
                Case Fundamentals.Enums.Job.OU_Document_ShowActiveVersion, Fundamentals.Enums.Job.OU_Document_ShowSpecDocumentVersion
                    result = OpenActiveVersion()
                Case Fundamentals.Enums.Job.OU_Document_CheckOut
                    result = CheckOut()
                Case Fundamentals.Enums.Job.DocumentCheckIn
                    result = CheckIn()
                Case Fundamentals.Enums.Job.DocumentCancelCheckOut, Fundamentals.Enums.Job.DocumentCancelCheckOutForceful
                    result = UndoCheckOut()
                Case Fundamentals.Enums.Job.DocumentActionDelete
                    ' On a shortcut's row (IsShortcut, as the main window hands it on) the shortcut is deleted, the document stays.
                    result = If(IsShortcut, ShortCutAction.DeleteShortcut(Me, Fundamentals.Enums.TableId.Document), DeleteToRecycleBin())
                Case Fundamentals.Enums.Job.RESTORE_DOCUMENT
                    result = RestoreFromRecycleBin()
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Shared ReadOnly Property Provider As Fundamentals.Model.Provider
            Get
                Return Common.MyApplication.Provider
            End Get
        End Property

        Private ReadOnly Property OwnerForm As Form
            Get
                Return If(TryCast(Owner, Form), Form.ActiveForm)
            End Get
        End Property

        ''' <summary>The document Id, as the caller handed it over or loaded from the server.</summary>
        Private Function LoadDocument() As Fundamentals.Model.Document
            If Me.Document Is Nothing Then Me.Document = Fundamentals.Model.Document.LoadById(Provider, Id)
            Return Me.Document
        End Function

        ''' <summary>Shows the job's result: the children of the node nodeId/nodeType in the tree, and the explorer's rows.</summary>
        Private Sub ShowResult(nodeId As Integer, nodeType As Fundamentals.Enums.NodeType)
            ShowResultOf(Me, nodeId, nodeType)
        End Sub

        ''' <summary>Shows the result of the action's job: the children of the node nodeId/nodeType in its tree, and its explorer's rows.</summary>
        Friend Shared Sub ShowResultOf(action As ActionBase, nodeId As Integer, nodeType As Fundamentals.Enums.NodeType)
            ActionTree.RefreshChildren(action.Tree, nodeId, nodeType)
            Dim ouExplorer As UserInterface.OU.OUTreeExplorer = TryCast(action.Explorer, UserInterface.OU.OUTreeExplorer)
            If ouExplorer IsNot Nothing Then ouExplorer.RefreshGrid(True, True, keepSelection:=True)
        End Sub

        ''' <summary>
        ''' Job.CreateDocumentConfirm in the file or folder Id/Type: the local files the user picks
        ''' each become a document there, after the user has confirmed its properties (the new
        ''' document's form); each file is uploaded and the document made from it as published.
        ''' </summary>
        Private Function CreateFromLocalFiles() As DialogResult
            Using dialog As New OpenFileDialog() With {.Multiselect = True, .Title = Label.GetLabel("@General_SelectFiles")}
                If dialog.ShowDialog(OwnerForm) <> DialogResult.OK Then Return DialogResult.Cancel
                Return CreateFromFiles(dialog.FileNames)
            End Using
        End Function

        ''' <summary>
        ''' Each of the local files becomes a document in the file or folder Id/Type, after the user
        ''' has confirmed its properties; OK when any was made (the last one's id in ActionId).
        ''' </summary>
        Friend Function CreateFromFiles(fileNames As IEnumerable(Of String)) As DialogResult
            Dim result As DialogResult = DialogResult.Cancel
            For Each fileName As String In fileNames
                Dim document As Fundamentals.Model.Document = NewDocument(IO.Path.GetFileNameWithoutExtension(fileName), IO.Path.GetExtension(fileName))
                If CommonDocumentAction.Document_Edit(document, OwnerForm, 0, True, False, Nothing, False, False) <> DialogResult.OK Then Continue For
                Dim feedBack As String = String.Empty
                Dim created As Fundamentals.Model.Document = Fundamentals.Model.Document.CreateDocumentFromUploadedFile(document, fileName, Provider, Fundamentals.Enums.CreateDocumentPrerequisites.CreateSingleDocument,
                    Globalization.CultureInfo.CurrentUICulture.Name, Fundamentals.Enums.CreateDocumentType.Publish, False, False, 0, 0, False, feedBack,
                    Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, Nothing, Nothing, notDeleteSourceFile:=True)
                If created Is Nothing Then Continue For
                ActionId = created.Id
                result = DialogResult.OK
            Next
            If result = DialogResult.OK Then ShowResult(Id, Type)
            Return result
        End Function

        ''' <summary>
        ''' Job.CreateDocumentFromTemplate (or CreateNewTemplateDocument, a template of the file
        ''' type's gallery) in the file or folder Id/Type: the template ActionId, or the one the user
        ''' picks where none is given, becomes a new document with the properties the user confirms
        ''' in the new document's form; its content is fetched to the check-out folder and opened.
        ''' </summary>
        Private Function CreateFromTemplate() As DialogResult
            Dim templateId As Integer = ActionId
            If templateId <= 0 Then
                Using picker As New UserInterface.Workflow.TemplateSelectForm()
                    If picker.ShowDialog(OwnerForm) <> DialogResult.OK OrElse picker.LoadedItem Is Nothing Then Return DialogResult.Cancel
                    templateId = picker.LoadedItem.ValueMember
                End Using
            End If
            Dim template As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Provider, templateId)
            If template Is Nothing Then Return DialogResult.Cancel
            Dim document As Fundamentals.Model.Document = NewDocument(template.Title, template.Extension)
            document.DocumentTypeId = template.DocumentTypeId
            document.TemplateId = template.Id
            If CommonDocumentAction.Document_Edit(document, OwnerForm, 0, True, False, Nothing, False, False) <> DialogResult.OK Then Return DialogResult.Cancel
            Dim created As Fundamentals.Model.Document = Fundamentals.Model.Document.CreateDocumentFromTemplate(document, Nothing, Nothing, Nothing, Provider, 0, Fundamentals.Enums.TableId.None,
                Globalization.CultureInfo.CurrentUICulture.Name, String.Empty, Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy)
            If created Is Nothing Then Return DialogResult.Cancel
            ActionId = created.Id
            ShowResult(Id, Type)
            If IO.File.Exists(created.CheckOutPath) Then OpenWithProgram(created.CheckOutPath)
            Return DialogResult.OK
        End Function

        ''' <summary>A new document of the default document type in the file or folder Id/Type.</summary>
        Private Function NewDocument(title As String, extension As String) As Fundamentals.Model.Document
            Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.Create(Provider)
            document.ParentId = Id
            document.ParentType = Type
            document.FileId = If(Type = Fundamentals.Enums.NodeType.FileFolder, Fundamentals.Model.FileFolder.LoadById(Provider, Id).FileId, Id)
            document.Title = title
            document.Extension = extension
            document.DocumentTypeId = CommonFunctions.DocumentType_GetDefaultDocumentTypeId()
            Return document
        End Function

        ''' <summary>
        ''' Job.DocumentCreateScratch (the document registration button) in the file or folder
        ''' Id/Type: a document of the default document type, without content, with the properties
        ''' the user gives it in the new document's form.
        ''' </summary>
        Private Function CreateRegistration() As DialogResult
            Dim document As Fundamentals.Model.Document = NewDocument(String.Empty, String.Empty)
            ' A type of the file type's gallery (RegisterDocumentToFileFromGallery) comes in ActionId.
            If Job = Fundamentals.Enums.Job.RegisterDocumentToFileFromGallery Then document.DocumentTypeId = ActionId
            If CommonDocumentAction.Document_Edit(document, OwnerForm, 0, True, False, Nothing, False, False) <> DialogResult.OK Then Return DialogResult.Cancel
            If document.Save(False, False, False) = -1 Then Return DialogResult.Cancel
            ActionId = document.Id
            ShowResult(Id, Type)
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' Job.OU_Document_ShowActiveVersion: the active version of the document is fetched to the
        ''' user's read-only folder and opened with the program the system uses for it.
        ''' </summary>
        Private Function OpenActiveVersion() As DialogResult
            Dim document As Fundamentals.Model.Document = LoadDocument()
            If Not SkipPermissionCheck AndAlso CanViewDocument(document) <> ReasonForbiddenShow.None Then
                Common.MyApplication.MsgBox(Label.GetLabel("@Document_NoPermissionToView"), MsgBoxStyle.Exclamation)
                Return DialogResult.Cancel
            End If
            Dim reason As CommonDocumentAction.CantShowDocumentReason
            If Not CommonDocumentAction.ShowActiveVersion(document, Provider, True, True, Nothing, True, reason, False, True, False, Fundamentals.Model.Document.PathType.ReadOnlyPublished) Then
                Common.MyApplication.MsgBox(Label.GetLabel("@Document_NeitherDraftNorPublishedVersionAvail"), MsgBoxStyle.Exclamation)
                Return DialogResult.Cancel
            End If
            OpenWithProgram(document.CheckOutPath)
            ActionId = document.Id
            Return DialogResult.OK
        End Function

        ''' <summary>Opens path with the program the system uses for it; where there is none, the user is told.</summary>
        Private Shared Sub OpenWithProgram(path As String)
            Try
                Dim manager As New ProcessManager(path, New ProcessDocumentStrategy())
                manager.Start()
            Catch ex As Exception When TypeOf ex Is System.ComponentModel.Win32Exception OrElse TypeOf ex Is InvalidOperationException
                Common.MyApplication.MsgBox(ex.Message & Environment.NewLine & path, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Job.OU_Document_CheckOut: the document is checked out to the user and its latest version
        ''' fetched to the user's check-out folder, where it is opened for editing.
        ''' </summary>
        Private Function CheckOut() As DialogResult
            Dim document As Fundamentals.Model.Document = LoadDocument()
            If document Is Nothing Then Return DialogResult.Cancel
            document.CheckOut(Globalization.CultureInfo.CurrentUICulture.Name, My.Application.LicenseLic, Nothing)
            If document.CheckOutToId <> Provider.UserId Then Return DialogResult.Cancel
            ActionId = document.Id
            Dim ouExplorer As UserInterface.OU.OUTreeExplorer = TryCast(Explorer, UserInterface.OU.OUTreeExplorer)
            Dim row As UserInterface.OU.OUItem = If(ouExplorer Is Nothing, Nothing, ouExplorer.SelectedItem)
            ShowResult(ParentId, ParentType)
            ' The row checked out from holds the check-out too: the main window sets its ribbon from it after the job.
            Dim reloaded As UserInterface.OU.OUItem = If(ouExplorer Is Nothing, Nothing, ouExplorer.SelectedItem)
            If row IsNot Nothing AndAlso reloaded IsNot Nothing AndAlso row.Id = document.Id AndAlso reloaded.Id = document.Id Then
                row.CheckedOutTo = reloaded.CheckedOutTo
                row.CheckedOutToId = reloaded.CheckedOutToId
            End If
            If IO.File.Exists(document.CheckOutPath) Then OpenWithProgram(document.CheckOutPath)
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' Job.DocumentCheckIn: a document the user has checked out is checked in through the
        ''' main window's check-in dialog (its check-out file becomes the new version); one checked
        ''' out by another user is not, and the user is told who has it.
        ''' </summary>
        Private Function CheckIn() As DialogResult
            Dim document As Fundamentals.Model.Document = LoadDocument()
            If document Is Nothing Then Return DialogResult.Cancel
            If document.CheckOutToId <> Provider.UserId Then
                Dim holder As Fundamentals.Model.Users.User = If(document.CheckOutToId > 0, Fundamentals.Model.Users.User.LoadById(Provider, document.CheckOutToId), Nothing)
                Common.MyApplication.MsgBox(Label.GetLabel("@Document_CheckedOutWantToSeeReadOnlyVersion", If(holder Is Nothing, String.Empty, holder.DisplayName)),
                                            MsgBoxStyle.Exclamation, Label.GetLabel("@Document_TheDocumentIsCheckedOut"))
                Return DialogResult.Cancel
            End If
            If String.IsNullOrEmpty(document.CheckOutPath) Then
                document.CheckOutPath = IO.Path.Combine(document.HomeDirectoryPath(Fundamentals.Model.Document.PathType.CheckOut),
                                                        document(Fundamentals.Model.Document.PathType.CheckOut, document.LatestVersion.Version, My.Application.LicenseLic))
            End If
            My.Application.GartaNiaExplorer.ShowCheckInDialog(document)
            Dim reloaded As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Provider, document.Id)
            If reloaded Is Nothing OrElse reloaded.CheckOutToId = Provider.UserId Then Return DialogResult.Cancel
            ActionId = document.Id
            ShowResult(ParentId, ParentType)
            Return DialogResult.OK
        End Function

        ''' <summary>
        ''' Job.DocumentCancelCheckOut (or ...Forceful, of another user's check-out): the check-out
        ''' is undone after the user has confirmed it; the version stays as it was.
        ''' </summary>
        Private Function UndoCheckOut() As DialogResult
            Dim document As Fundamentals.Model.Document = LoadDocument()
            If document Is Nothing Then Return DialogResult.Cancel
            Dim provider As Fundamentals.Model.Providers.WebService.Provider = Common.MyApplication.Provider.Clone()
            Dim result As DialogResult
            Using form As New Client.Forms.CheckInUndoCheckOut(document, Job, provider, False, False)
                result = form.ShowDialog(OwnerForm)
                If Not String.IsNullOrEmpty(form.FeedBackMessage) Then Common.MyApplication.MsgBox(form.FeedBackMessage, MsgBoxStyle.Exclamation)
            End Using
            If provider IsNot Nothing Then provider.Dispose()
            If result <> DialogResult.OK Then Return result
            ActionId = document.Id
            ShowResult(ParentId, ParentType)
            Return result
        End Function

        ''' <summary>
        ''' Job.DocumentActionDelete: after the user has confirmed it, the document goes to the
        ''' recycle bin (it can be restored from there, or with the restore key in this session).
        ''' </summary>
        Private Function DeleteToRecycleBin() As DialogResult
            Dim document As Fundamentals.Model.Document = LoadDocument()
            If document Is Nothing Then Return DialogResult.Cancel
            If Common.MyApplication.MsgBox(Label.GetLabel("@Document_DeleteConfirmation", document.Title), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Label.GetLabel("@General_Delete")) <> MsgBoxResult.Yes Then
                Return DialogResult.Cancel
            End If
            document.Delete()
            MixedObjectsAction.DocumentDeleteManager.Add(document.Id, document.ParentId, CInt(document.ParentType))
            ActionId = document.Id
            ShowResult(ParentId, ParentType)
            Return DialogResult.OK
        End Function

        ''' <summary>Job.RESTORE_DOCUMENT: the deleted document goes back to where it was deleted from.</summary>
        Private Function RestoreFromRecycleBin() As DialogResult
            If Not Fundamentals.Model.Document.RestoreDocument(Provider, Id) Then Return DialogResult.Cancel
            ActionId = Id
            MixedObjectsAction.ShowNotifyAboutRestoreEx(Label.GetLabel("@General_XDocumentsRestored", "1"), Nothing)
            ShowResult(ParentId, ParentType)
            Return DialogResult.OK
        End Function
    End Class

    Partial Public Class DocumentVersion

        ''' <summary>Job.DocumentVersions: the version history of the document Id in its own window.</summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            If Job <> Fundamentals.Enums.Job.DocumentVersions Then Return DialogResult.Cancel
            Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(Common.MyApplication.Provider, Id)
            If document Is Nothing Then Return DialogResult.Cancel
            Using form As New Client.Forms.DocumentVersionsForm(document, Fundamentals.Model.DocumentVersion.LoadAll(Common.MyApplication.Provider, Id))
                Return form.ShowDialog(TryCast(Owner, Form))
            End Using
        End Function
    End Class

End Namespace

Namespace Global.GartaNia.Client.Forms
    ''' <summary>
    ''' The version history of a document: each version with its number, when and by whom it was
    ''' made and its comment, the newest first; the active version is marked.
    ''' </summary>
    Public Class DocumentVersionsForm
        Inherits Form

        Private ReadOnly _List As New ListView() With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

        Public Sub New(document As Fundamentals.Model.Document, versions As IEnumerable(Of Fundamentals.Model.DocumentVersion))
            Text = Label.GetLabel("@General_Versions") & " - " & document.Title
            Size = New Drawing.Size(560, 320)
            StartPosition = FormStartPosition.CenterParent
            ShowInTaskbar = False
            _List.Columns.Add(Label.GetLabel("@General_Version"), 80)
            _List.Columns.Add(Label.GetLabel("@General_Created"), 140)
            _List.Columns.Add(Label.GetLabel("@General_CreatedBy"), 100)
            _List.Columns.Add(Label.GetLabel("@General_Comment"), 220)
            For Each version As Fundamentals.Model.DocumentVersion In If(versions, Enumerable.Empty(Of Fundamentals.Model.DocumentVersion)()).OrderByDescending(Function(v) v.MajorVersion).ThenByDescending(Function(v) v.MinorVersion)
                Dim item As New ListViewItem(String.Format("{0}.{1}{2}", version.MajorVersion, version.MinorVersion, If(version.Active, " *", String.Empty)))
                item.SubItems.Add(version.Created.ToLocalTime().ToString("g"))
                item.SubItems.Add(version.CreatedByName)
                item.SubItems.Add(version.Description)
                _List.Items.Add(item)
            Next
            Dim closeButton As New Button() With {.Dock = DockStyle.Bottom, .Text = Label.GetLabel("@General_Close"), .DialogResult = DialogResult.OK}
            Controls.Add(_List)
            Controls.Add(closeButton)
            AcceptButton = closeButton
            CancelButton = closeButton
        End Sub
    End Class
End Namespace
