' Provides a dialog form that files an office document into the archive at a location the user
' picks in a file-location tree, with document properties taken from DocumentInfoControl. On save,
' SaveDocument asks the host for a saved copy through SaveOfficeDocumentDelegate, can convert it
' to PDF, copies it into the user's read-only home folder and passes it to ArchivingAction.Archive
' together with the selected node. Tree selection is stored in SelectedNode, which
' DocumentInfoControl, UpdateButtons and the save path all read. IsLoaded keeps button updates off
' until the Shown handler has filled the tree. Bar buttons create or edit OU folders, files and
' file folders in place and refresh the tree through callbacks, and NewCaseDialogIsOpened blocks
' Save and Cancel while a new-file design is still open.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Common.Archiving
Imports GartaNia.Client.ClientServices.WinFormsClientControls
Imports Gartania.AsposeFunctions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Client.Common.Data
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.Actionmodel
Imports GartaNia.Client.Common.DocumentControls
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Model.Users
Imports System.Security
Imports System.Security.AccessControl
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.UserInterface.Forms
Imports System.IO
Imports GartaNia.Client.App
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Functions
Imports System.Runtime.InteropServices
Imports Document2PDFConvertor
Imports Document = GartaNia.Fundamentals.Model.Document

''' <summary>
''' Callers set SaveOfficeDocumentDelegate and SaveAsPDF, and in PDF mode the original parent id and
''' type, before showing the form, because Load and Shown read those values once to build labels and
''' choose the tree root.
''' </summary>
Public Class ImportOfficeDocument
    Inherits GartaNiaBaseOfficeForm
    Implements IHotKeysDefinable

#Region "Declarations"

    ''' <summary>
    ''' Signature of the host callback that writes the office document to disk and returns the
    ''' written path; SaveDocument calls it with 0 and treats an empty result as a failed save.
    ''' </summary>
    Public Delegate Function SaveOfficeDocument(ByVal documentId As Integer) As String
    ''' <summary>
    ''' Must be assigned before the first save, because SaveDocument invokes it directly the first
    ''' time through; later attempts skip it once the file has been copied.
    ''' </summary>
    Public SaveOfficeDocumentDelegate As SaveOfficeDocument

#Region "Shared Properties"

    ''' <summary>
    ''' Lock object guarding _License; the constructor assigns it.
    ''' </summary>
    Private Shared ObjectAtLock As Object

    ''' <summary>
    ''' Shared license cache, emptied by ClearLicenseCash.
    ''' </summary>
    Private Shared _License As Fundamentals.Model.License.License

    ''' <summary>
    ''' Sets the cached license to Nothing inside the shared lock, so the cache stays empty until
    ''' something assigns it again.
    ''' </summary>
    Public Shared Sub ClearLicenseCash()
        SyncLock ObjectAtLock
            _License = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' Set only after the source file has been copied into the home directory. A later SaveDocument
    ''' call then skips saving, converting and copying and archives the existing copy at
    ''' DocumentPathInHomeDir.
    ''' </summary>
    Private DocumentCopiedToHomeDir As Boolean = False

    ''' <summary>
    ''' Path of that copy. SaveDocument starts from this value, so a retry after a failed archive
    ''' reuses the same copied file.
    ''' </summary>
    Private _DocumentPathInHomeDir As String = String.Empty
    Public Property DocumentPathInHomeDir() As String
        Get
            Return _DocumentPathInHomeDir
        End Get
        Set(ByVal value As String)
            _DocumentPathInHomeDir = value
        End Set
    End Property

    Private _RunningProcess As RunningProcess
    ''' <summary>
    ''' Created on first use with the searching label; the search handlers and the Shown handler all
    ''' drive this one progress display.
    ''' </summary>
    Public ReadOnly Property RunningProcess() As RunningProcess
        Get
            If _RunningProcess Is Nothing Then
                _RunningProcess = New RunningProcess(GartaNia.Client.Label.GetLabel("@Search_Searching"))
            End If
            Return _RunningProcess
        End Get
    End Property

    Private _IsLoaded As Boolean = False
    ''' <summary>
    ''' False until the Shown handler has filled the tree; UpdateButtons returns at once while it is
    ''' False, so the buttons keep their designer state during loading.
    ''' </summary>
    Private Property IsLoaded() As Boolean
        Get
            Return _IsLoaded
        End Get
        Set(ByVal value As Boolean)
            _IsLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Path of the file to archive: first the path returned by the delegate, then the PDF path when
    ''' conversion succeeds.
    ''' </summary>
    Private _SourcePath As String = ""

    Public Property SourcePath() As String
        Get
            Return _SourcePath
        End Get
        Set(ByVal value As String)
            _SourcePath = value
        End Set
    End Property

    Private _Document As Document
    ''' <summary>
    ''' Reading the property never returns Nothing, because the first read creates a document from
    ''' the application provider. Both the lazy creation and the setter record debug tracking.
    ''' </summary>
    Public Property Document() As Document
        Get
            If _Document Is Nothing Then
                ' Created with MyApplication.Provider, so the provider must exist by the first
                ' read; the constructor makes sure of that.
                _Document = Document.Create(MyApplication.Provider)
                Debug_TrackInfoAboutDocument(_Document, "ImportOfficeDocument (lazy creation on Get)")
            End If

            Return _Document
        End Get
        Set(ByVal value As Document)
            _Document = value
            Debug_TrackInfoAboutDocument(_Document, "DocumentInfoControl (Set)")
        End Set
    End Property

    ''' <summary>
    ''' Only passes through to the check box, so visibility lives in the control itself.
    ''' </summary>
    Public Property DeleteSourceVisible() As Boolean
        Get
            Return DeleteSourceCheckBox.Visible
        End Get
        Set(ByVal value As Boolean)
            DeleteSourceCheckBox.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Only passes through to the check box; the value is not copied anywhere else in this form.
    ''' </summary>
    Public Property DeleteSource() As Boolean
        Get
            Return DeleteSourceCheckBox.Checked
        End Get
        Set(ByVal value As Boolean)
            DeleteSourceCheckBox.Checked = value
        End Set
    End Property

    Private _KeepEditing As Boolean
    ''' <summary>
    ''' Passed to ArchivingAction.Archive. Save_Button_Click sets it True for the save-and-continue
    ''' button, and the save-and-exit button leaves it at its current value.
    ''' </summary>
    Public Property KeepEditing() As Boolean
        Get
            Return _KeepEditing
        End Get
        Set(ByVal value As Boolean)
            _KeepEditing = value
        End Set
    End Property


    Private _SaveAsPDF As Boolean
    ''' <summary>
    ''' Read by RenderLabels and FillAddinTree at load and again by SaveDocument and the Shown
    ''' handler, so it must be set before the form is shown.
    ''' </summary>
    Public Property SaveAsPDF() As Boolean
        Get
            Return _SaveAsPDF
        End Get
        Set(ByVal value As Boolean)
            _SaveAsPDF = value
        End Set
    End Property

    Private _SaveAsPDF_ConvertActiveSheet As Boolean
    ''' <summary>
    ''' Copied into the converter descriptor's ConvertActiveSheet when the PDF is produced.
    ''' </summary>
    Public Property SaveAsPDF_ConvertActiveSheet() As Boolean
        Get
            Return _SaveAsPDF_ConvertActiveSheet
        End Get
        Set(ByVal value As Boolean)
            _SaveAsPDF_ConvertActiveSheet = value
        End Set
    End Property


    Private _OriginalDocumentParentID As Integer
    ''' <summary>
    ''' Used only in PDF mode, where FillAddinTree roots the tree at this parent.
    ''' </summary>
    Public Property OriginalDocumentParentID() As Integer
        Get
            Return _OriginalDocumentParentID
        End Get
        Set(ByVal value As Integer)
            _OriginalDocumentParentID = value
        End Set
    End Property

    Private _OriginalDocumentParentType As Fundamentals.Enums.NodeType
    ''' <summary>
    ''' Paired with OriginalDocumentParentID to root the tree in PDF mode.
    ''' </summary>
    Public Property OriginalDocumentParentType() As Fundamentals.Enums.NodeType
        Get
            Return _OriginalDocumentParentType
        End Get
        Set(ByVal value As Fundamentals.Enums.NodeType)
            _OriginalDocumentParentType = value
        End Set
    End Property

    Private _SelectedNode As NodeBase
    ''' <summary>
    ''' The setter forwards the node to DocumentInfoControl so its fields follow the tree; the save
    ''' path reads this property, not the tree's own selection.
    ''' </summary>
    Private Property SelectedNode() As NodeBase
        Get
            Return _SelectedNode
        End Get
        Set(ByVal value As NodeBase)
            _SelectedNode = value
            If Me.DocumentInfoControl IsNot Nothing Then
                Me.DocumentInfoControl.SelectedNode = _SelectedNode
            End If
        End Set
    End Property

    Private _FileType As Fundamentals.Model.FileType
    ''' <summary>
    ''' Default indexed property that caches one FileType. It reloads only when the requested id
    ''' differs: FileType(5) twice loads once, then FileType(7) loads again and replaces the cached
    ''' type.
    ''' </summary>
    Default Public Property FileType(ByVal fileTypeId As Integer) As Fundamentals.Model.FileType
        Get
            If (_FileType Is Nothing) OrElse (_FileType.FileTypeId <> fileTypeId) Then
                ' The load replaces the single cached type, so alternating ids reload every time.
                _FileType = Fundamentals.Model.FileType.LoadById(MyApplication.Provider, fileTypeId)
            End If
            Return _FileType
        End Get
        Set(ByVal value As Fundamentals.Model.FileType)
            _FileType = value
        End Set
    End Property

    Private _Form As Fundamentals.Model.MetaForms.Form
    ''' <summary>
    ''' Caches one meta form and reloads it from MetaFormCache when its FormId differs from the
    ''' DesignId of the requested file type, which itself goes through the FileType cache.
    ''' </summary>
    Public Property Form(ByVal fileTypeId As Integer) As Fundamentals.Model.MetaForms.Form
        Get
            ' Reading FileType twice here costs one load at most, since the second read hits the
            ' cache.
            If _Form Is Nothing OrElse _Form.FormId <> FileType(fileTypeId).DesignId Then
                _Form = MetaFormCache.MetaForm(MyBase.Provider, FileType(fileTypeId).DesignId)
            End If
            Return _Form
        End Get
        Set(ByVal value As Fundamentals.Model.MetaForms.Form)
            _Form = value
        End Set
    End Property

    ''' <summary>
    ''' Read once at load: True disables the delete-source check box. Must be set before the form
    ''' loads.
    ''' </summary>
    Public IsDocumentFromGartania As Boolean = False

    ''' <summary>
    ''' Shows or hides Save_Button, the only way to reach KeepEditing = True.
    ''' </summary>
    Public Property KeepEditingAllowed() As Boolean
        Get
            Return Save_Button.Visible
        End Get
        Set(ByVal value As Boolean)
            Save_Button.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Updates the model and the info control together, so both show the same title and extension.
    ''' </summary>
    Public Sub SetDocumentTitleAndExtension(ByVal title As String, ByVal extension As String)
        Me.Document.Title = title
        Me.Document.Extension = extension
        Me.DocumentInfoControl.SetDocumentTitleAndExtension(title, extension)
    End Sub

    ''' <summary>
    ''' Copies the info control's values into Document and sets the parent and file link from
    ''' SelectedNode. Save_Button_Click calls it before validating, and every value change calls it
    ''' too.
    ''' </summary>
    Private Sub FillDocumentPropertiesFromControls()
        With Me.Document
            .Title = Me.DocumentInfoControl.Title
            .Description = Me.DocumentInfoControl.Description
            .DocumentTypeId = Me.DocumentInfoControl.DocumentTypeId

            ' CustomData and the mail list come only from the control's own document, when it has
            ' one.
            If Me.DocumentInfoControl.Document IsNot Nothing Then
                .CustomData = Me.DocumentInfoControl.Document.CustomData
                .DocumentMailList = Me.DocumentInfoControl.Document.DocumentMailList
            End If
            If SelectedNode IsNot Nothing Then
                .ParentId = SelectedNode.Id
                ' Documents under a permanent case documents node are stored with parent type
                ' File.
                If SelectedNode.NodeType = Fundamentals.Enums.NodeType.PermanentCaseDocuments Then
                    .ParentType = Fundamentals.Enums.NodeType.File
                Else
                    .ParentType = SelectedNode.NodeType
                End If
            End If

            ' For a File node the document belongs to that file, for a FileFolder node to the
            ' folder's owning file; other node kinds leave FileId unchanged.
            If TypeOf SelectedNode Is Nodes.File Then
                .FileId = DirectCast(SelectedNode, Nodes.File).Id
            ElseIf TypeOf SelectedNode Is Nodes.FileFolder Then
                .FileId = DirectCast(SelectedNode, Nodes.FileFolder).FileID
            End If
            ' Public access follows the owning file whenever one is linked.
            If .File IsNot Nothing Then
                .PublicAccess = .File.PublicAccess
            End If

        End With
    End Sub

    ''' <summary>
    ''' Builds the design from the cached _Form, not from designId, so Form(fileTypeId) must be read
    ''' first; callers do this when they evaluate Form(...).FormId for the argument.
    ''' </summary>
    Private Function GetDesign(ByVal designId As Integer, ByVal file As Fundamentals.Model.File, Optional ByVal typeOpenForm As Client.Userinterface.Designer.NewModelFormDesignBase.OpenFormMode = Designer.NewModelFormDesignBase.OpenFormMode.AllowExtending) As Client.Userinterface.Designer.FileFormDesign
        Dim design As Designer.FileFormDesign = ActionModel.FileAction.GetDesign(Me._Form, file, typeOpenForm)
        ' File numbers are not reloaded after the design saves.
        design.ReloadFileNumberAfterSave = False
        Return design
    End Function

#End Region


#End Region

#Region " Control Events "

    ''' <summary>
    ''' Applies localized texts. SaveAsPDF switches the main button to PDF text and icon, so the
    ''' flag must be set before Load calls this.
    ''' </summary>
    Private Sub RenderLabels()
        TitleNumberSearchUserControl.Label = GartaNia.Client.Label.GetLabel("@SearchCase")
        ContactSearchUserControl.Label = GartaNia.Client.Label.GetLabel("@ImportOfficeDoc_SearchContact")
        Me.Text = GartaNia.Client.Label.GetLabel("@General_ImportMSOfficeDocument")
        Save_Button.Text = GartaNia.Client.Label.GetLabel("@General_SaveAndContinueEditing")
        If Me.SaveAsPDF Then
            SaveAndClose_Button.Text = GartaNia.Client.Label.GetLabel("@General_SaveAsPDF")
            SaveAndClose_Button.Image = My.Resources.Resources.DocumentPdf_16x16
        Else
            SaveAndClose_Button.Text = GartaNia.Client.Label.GetLabel("@General_SaveAndExit")
        End If
        Cancel_Button.Text = GartaNia.Client.Label.GetLabel("@general_cancel")
        DeleteSourceCheckBox.Text = GartaNia.Client.Label.GetLabel("@General_DeleteSource")
    End Sub


    ''' <summary>
    ''' Enables both save buttons only when the info control accepts its values and
    ''' ValidateSelectedNode accepts the node. Errors are logged, not shown.
    ''' </summary>
    Private Sub UpdateButtons()
        Try
            Dim saveButtonsEnabled As Boolean = True
            If Not Me.IsLoaded Then
                Exit Sub
            End If
            ' Both checks run even when the first fails; either one alone disables saving.
            If Not Me.DocumentInfoControl.CheckButtons() Then
                saveButtonsEnabled = False
            End If
            If Not ValidateSelectedNode() Then
                saveButtonsEnabled = False
            End If
            Me.Save_Button.Enabled = saveButtonsEnabled
            Me.SaveAndClose_Button.Enabled = saveButtonsEnabled
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Lock state of the target: a File's own lock, or for a FileFolder the lock of its parent
    ''' file; any other node counts as unlocked.
    ''' </summary>
    Private Function IsFileLocked() As Boolean
        If TypeOf SelectedNode Is Nodes.File Then
            Return (DirectCast(SelectedNode, Nodes.File)).Locked
        ElseIf TypeOf SelectedNode Is Nodes.FileFolder Then
            Return (DirectCast(SelectedNode, Nodes.FileFolder)).ParentFileIsLocked
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when the file, or the folder's owning file, has a nonzero PACReferenceId;
    ''' Save_Button_Click refuses such targets.
    ''' </summary>
    Private Function IsPACfile() As Boolean
        If TypeOf SelectedNode Is Nodes.File Then
            Return (DirectCast(SelectedNode, Nodes.File)).PACReferenceId <> 0
        ElseIf TypeOf SelectedNode Is Nodes.FileFolder Then
            Return (DirectCast(SelectedNode, Nodes.FileFolder)).PACReferenceId <> 0
        End If
        Return False
    End Function


    ' Always call UpdateButtons after this function;
    ' otherwise we have incorrect status of buttons
    Private Function ValidateSelectedNode() As Boolean
        ' Accepts only unlocked regular file folders and unlocked files outside the general
        ' archive. OU nodes, OU folders and any other kind fall through to False.
        If SelectedNode Is Nothing Then Return False
        If SelectedNode.LockedOrParentFileLocked Then Return False
        If TypeOf SelectedNode Is Nodes.FileFolder Then
            ' Media and email folders are rejected as save targets.
            If CType(SelectedNode, Nodes.FileFolder).FolderType <> Fundamentals.Model.FileFolder.FolderTypes.Regular Then
                Return False
            Else
                Return True
            End If
        Else
            If TypeOf SelectedNode Is Nodes.File AndAlso Not CType(SelectedNode, Nodes.File).IsGeneralArchive Then Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Searches by account first and falls back to a contact search when the account search returns
    ''' 0. AfterNodeSelect is detached during the search, so rebuilding the tree does not change
    ''' SelectedNode or the buttons midway, and Finally always reattaches it.
    ''' </summary>
    Private Sub ContactSearchUserControl_SearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.SearchButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                ' Both searches read the same trimmed text and may add to the shared
                ' warningMessage.
                Dim result As Integer = FileLocationTreeView.SearchByAccountForAB(ContactSearchUserControl.Text.Trim(), warningMessage)
                If result = 0 Then '0 means no results found
                    FileLocationTreeView.SearchByContact(ContactSearchUserControl.Text.Trim(), warningMessage)
                End If
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            ' On failure the searched-projects node is emptied. Errors whose text contains
            ' "severe" in any case get a server-busy message; others are only logged.
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, GetLabel("@general_gartania"))
            End If
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            ' Warnings gathered by the search appear only after progress has ended and layout
            ' resumed.
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Contact-only search without the account step, using the same detach, progress and cleanup
    ''' pattern.
    ''' </summary>
    Private Sub ContactSearchUserControl_FirstSubButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.FirstSubButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                FileLocationTreeView.SearchByContact(ContactSearchUserControl.Text.Trim(), warningMessage)
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, GetLabel("@general_gartania"))
            End If
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' The quick-search click runs the same contact search as the first sub-button.
    ''' </summary>
    Private Sub ContactSearchUserControl_QuickSearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContactSearchUserControl.QuickSearchClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                FileLocationTreeView.SearchByContact(ContactSearchUserControl.Text.Trim(), warningMessage)
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            SearchedProjectsNode.Nodes.Clear()
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, GetLabel("@general_gartania"))
            End If
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Searches by number and falls back to free text when the number search returns 0. Unlike the
    ''' contact searches, any failure here shows the full exception text.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_SearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.SearchButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                ' A nonzero result, even for a partial match, skips the free-text search.
                Dim result As Integer = FileLocationTreeView.SearchByNumber(TitleNumberSearchUserControl.Text.Trim(), warningMessage)
                If result = 0 Then '0 means no results found
                    FileLocationTreeView.SearchByFreeText(TitleNumberSearchUserControl.Text.Trim(), warningMessage)
                End If
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, GetLabel("@general_gartania"))
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Number search only, with no free-text fallback.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_FirstButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.FirstSubButtonClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                FileLocationTreeView.SearchByNumber(TitleNumberSearchUserControl.Text.Trim(), warningMessage)
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, GetLabel("@general_gartania"))
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

    ''' <summary>
    ''' Free-text search only.
    ''' </summary>
    Private Sub TitleNumberSearchUserControl_QuickSearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TitleNumberSearchUserControl.QuickSearchClick
        RemoveHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        RunningProcess.StartProgress()
        Dim warningMessage As String = ""
        Try
            With Me.FileLocationTreeView
                .SuspendLayout()

                FileLocationTreeView.SearchByFreeText(TitleNumberSearchUserControl.Text.Trim(), warningMessage)
            End With
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            SearchedProjectsNode.Nodes.Clear()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, GetLabel("@general_gartania"))
        Finally
            With Me.FileLocationTreeView
                .ResumeLayout()
            End With
            RunningProcess.EndIfProgressRunning()
            If Not String.IsNullOrEmpty(warningMessage) Then
                MsgBox(warningMessage)
            End If
            AddHandler FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        End Try
    End Sub

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Set by GetTotalContainersWidth; until then bar resizes leave the search layout alone.
    ''' </summary>
    Private ReadyToSetSearchControlContainerWidth As Boolean = False

    ''' <summary>
    ''' Natural width of the search control, captured at load before any resizing, so it can be
    ''' restored when the bar grows again.
    ''' </summary>
    Private TitleNumberSearchUserControlWidth As Integer = 0
    Private ContactSearchUserControlWidth As Integer = 0
    ''' <summary>
    ''' Sum of the bar's control containers plus 5 pixels each, computed at load.
    ''' </summary>
    Private TotalContainersWidth As Integer
    ''' <summary>
    ''' Makes sure a provider exists and is shared with settings and web requests, clears metadata
    ''' caches before settings are read, resets cached permissions, applies the style and scales for
    ''' DPI.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ObjectAtLock = New Object()

        ' A missing provider is recreated and handed to Settings.SharedProvider so both use the
        ' same instance.
        If MyApplication.Provider Is Nothing Then
            MyApplication.RecreateProvider()
            Settings.SharedProvider = MyApplication.Provider
        End If

        If WebService.WSRequest.Provider Is Nothing Then
            WebService.WSRequest.Provider = MyApplication.Provider
        End If

        Me.Icon = MyApplication.GetGartaNiaIcon()

        ' clear cache before reading settings
        GartaNia.Functions.MetaFormCache.ClearCache()
        GartaNia.Functions.CustomFieldsCache.ClearCache()
        GartaNia.Functions.OrganizationalUnit_CheckDocumentName_Cache.ClearCache()


        ' Cached file and OU permissions are reset before the tree is loaded.
        CommonFunctions.ResetFilePermission()
        CommonFunctions.ResetOuPermission()

        StyleManager.ChangeStyle(eStyle.Office2010Black)

        'Check for customized style color
        If Not MyApplication.ApplicationUserPreferences.IsColorEmpty Then
            StyleManager.ColorTint = MyApplication.ApplicationUserPreferences.StyleColor
        End If

        ' Scaling runs after InitializeComponent, so the designer controls already exist.
        ScaleForm(Me)

    End Sub

#End Region

#Region " Filelocation tree "

    ''' <summary>
    ''' Built in code at load rather than by the designer; SearchedProjectsNode and
    ''' SearchedContactsNode are its two top-level nodes.
    ''' </summary>
    Private WithEvents FileLocationTreeView As UI.GartaniaTreeView.FileLocationTreeView
    Private WithEvents SearchedProjectsNode As Node
    Private WithEvents SearchedContactsNode As Node

    ''' <summary>
    ''' Builds the tree, places it in the first column of CentralPanel and wires its selection
    ''' events. Load calls it before FillAddinTree and before any search, which all use it.
    ''' </summary>
    Private Sub CreateFileLocationTreeView()
        Me.FileLocationTreeView = New UI.GartaniaTreeView.FileLocationTreeView
        Me.SearchedContactsNode = New DevComponents.AdvTree.Node
        Me.SearchedProjectsNode = New DevComponents.AdvTree.Node
        CType(Me.FileLocationTreeView, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'FileLocationTreeView
        '
        Me.CentralPanel.Controls.Add(Me.FileLocationTreeView, 0, 0)

        '
        'SearchedContactsNode
        '
        Me.SearchedContactsNode.Name = "SearchedContactsNode"

        '
        'SearchedProjectsNode
        '
        Me.SearchedProjectsNode.Name = "SearchedProjectsNode"

        ' 
        ' FileLocationTreeView
        ' 
        Me.FileLocationTreeView.AreEventsAllowed = True
        Me.FileLocationTreeView.BackColor = System.Drawing.SystemColors.Window
        Me.FileLocationTreeView.BackgroundStyle.Class = "TreeBorderKey"
        Me.FileLocationTreeView.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileLocationTreeView.CrumbBar = Nothing
        Me.FileLocationTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileLocationTreeView.DragDropEnabled = False
        Me.FileLocationTreeView.DragDropNodeCopyEnabled = False
        Me.FileLocationTreeView.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.FileLocationTreeView.ExpandWidth = 14
        Me.FileLocationTreeView.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileLocationTreeView.FormattingEnabled = True
        Me.FileLocationTreeView.HideSelection = True
        Me.FileLocationTreeView.Indent = 7
        Me.FileLocationTreeView.IsDailyMailAllowed = False
        Me.FileLocationTreeView.IsStylesSupported = True
        Me.FileLocationTreeView.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.FileLocationTreeView.Location = New System.Drawing.Point(5, 2)
        Me.FileLocationTreeView.Margin = New System.Windows.Forms.Padding(5, 2, 2, 2)
        Me.FileLocationTreeView.Name = "FileLocationTreeView"
        Me.FileLocationTreeView.NodeIsFound = False
        Me.FileLocationTreeView.NodeIsSearchResult = False
        ' The two search nodes are added here; the Shown handler hides both before filling the
        ' tree.
        Me.FileLocationTreeView.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.SearchedProjectsNode, Me.SearchedContactsNode})
        Me.FileLocationTreeView.ParentId = 0
        Me.FileLocationTreeView.ParentType = Fundamentals.Enums.NodeType.None
        Me.FileLocationTreeView.PathSeparator = ";"
        Me.FileLocationTreeView.SearchText = Nothing
        Me.FileLocationTreeView.SelectionBox = False
        Me.FileLocationTreeView.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.FullRowSelect
        Me.FileLocationTreeView.ShowCheckBoxes = True
        Me.FileLocationTreeView.ShowFileShortCuts = False
        Me.FileLocationTreeView.Size = New System.Drawing.Size(515, 396)
        Me.FileLocationTreeView.SkipVirtualRootNode = False
        Me.FileLocationTreeView.SupportOutlookScroll = False
        Me.FileLocationTreeView.TabIndex = 3
        CType(Me.FileLocationTreeView, System.ComponentModel.ISupportInitialize).EndInit()
        ' These two lines override the values set inside the initialization block, so the tree
        ' ends with shortcuts shown and check boxes hidden.
        Me.FileLocationTreeView.ShowFileShortCuts = True
        Me.FileLocationTreeView.ShowCheckBoxes = False
        ' SelectionChanged and AfterNodeSelect both reach the same handler; the search handlers
        ' detach only AfterNodeSelect.
        AddHandler Me.FileLocationTreeView.AfterNodeSelect, AddressOf FileLocationTreeView_AfterNodeSelect
        AddHandler Me.FileLocationTreeView.SelectionChanged, AddressOf FileLocationTreeView_SelectionChanged
    End Sub

    ''' <summary>
    ''' Chooses the tree's parent before reloading it. In normal mode, when the setting is on and
    ''' the shared information file holds a positive file id, that file becomes the parent;
    ''' otherwise ParentId stays 0 with type None. In PDF mode the parent is the original document's
    ''' location. Failures are logged, and a "severe" error also shows a server-busy message.
    ''' </summary>
    Private Sub FillAddinTree()
        Try
            Dim currentFileId As Integer = 0
            Dim currentFileType As Fundamentals.Enums.NodeType = Fundamentals.Enums.NodeType.None
            Dim currentActivityId As String = String.Empty
            Dim currentActivityType As String = String.Empty
            If Not SaveAsPDF Then
                If Fundamentals.Model.Setting.Values.GetSettingUseSelectedFileAsLocationForArchiving() Then
                    Dim info As Functions.SharedInformation.SharedGartaniaInformation = Functions.SharedInformation.SharedGartaniaInformation.ReadFromFile(Fundamentals.Model.Providers.Offline.OfflineStorage.GartaniaSharedInformationPath)
                    ' A stored id of 0 or less keeps the default root.
                    If info.SelectedFileId > 0 Then
                        currentFileId = info.SelectedFileId
                        currentFileType = Fundamentals.Enums.NodeType.File
                    End If
                End If
                Me.FileLocationTreeView.ParentId = currentFileId
                Me.FileLocationTreeView.ParentType = currentFileType
            Else
                Me.FileLocationTreeView.ParentId = Me.OriginalDocumentParentID
                Me.FileLocationTreeView.ParentType = Me.OriginalDocumentParentType
            End If

            ' Reloads the whole tree with the parent just set, so the order of these assignments
            ' matters.
            Me.FileLocationTreeView.RefreshWholeTree()

        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            If ex.ToString.ToLower.Contains("severe") Then
                MsgBox(GetLabel("@General_ServerBusy"), MsgBoxStyle.Information, GetLabel("@general_gartania"))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the tree selection into SelectedNode, which also updates DocumentInfoControl, then
    ''' refreshes button and ribbon states. Sender and args are not read, so other methods call it
    ''' with Nothing to resync.
    ''' </summary>
    Private Sub FileLocationTreeView_AfterNodeSelect(ByVal sender As System.Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs)
        If FileLocationTreeView.SelectedNodeBase IsNot Nothing Then
            SelectedNode = FileLocationTreeView.SelectedNodeBase
        Else
            SelectedNode = Nothing
        End If

        UpdateButtons()
        CheckRibbonButtons()
    End Sub

    ''' <summary>
    ''' Routes selection changes through the same path as node selection.
    ''' </summary>
    Private Sub FileLocationTreeView_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)
    End Sub

#End Region

#Region " Document Explorer "

    ''' <summary>
    ''' Shows the contents of the selected location; Load links it to the tree through the crumb bar
    ''' and the AfterNodeSelect handler.
    ''' </summary>
    Friend WithEvents DocumentExplorer As Client.UserInterface.OU.DocumentExplorer

    ''' <summary>
    ''' Placed in the second column of CentralPanel beside the tree.
    ''' </summary>
    Private Sub CreateDocumentExplorer()
        Me.DocumentExplorer = New Client.UserInterface.OU.DocumentExplorer()
        Me.CentralPanel.Controls.Add(Me.DocumentExplorer, 1, 0)
        ' 
        ' MainDocumentExplorer
        ' 
        Me.DocumentExplorer.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.DocumentExplorer.CanGenerateEvent = True
        Me.DocumentExplorer.FileStatusId = 0
        Me.DocumentExplorer.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.DocumentExplorer.IsClickedOnFreeSpace = False
        Me.DocumentExplorer.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Regular
        Me.DocumentExplorer.IsOpenedFromFavouriteTab = False
        Me.DocumentExplorer.LastRow = -1
        Me.DocumentExplorer.Location = New System.Drawing.Point(522, 0)
        Me.DocumentExplorer.Margin = New System.Windows.Forms.Padding(0)
        Me.DocumentExplorer.Name = "MainDocumentExplorer"
        Me.DocumentExplorer.NodeName = Nothing
        Me.DocumentExplorer.NodeTitle = Nothing
        Me.DocumentExplorer.OUItemList = Nothing
        Me.DocumentExplorer.ParentNodeType = Fundamentals.Enums.NodeType.None
        Me.DocumentExplorer.PathHintEnabled = False
        Me.DocumentExplorer.Size = New System.Drawing.Size(523, 400)
        Me.DocumentExplorer.TabIndex = 4
        Me.DocumentExplorer.TreeType = Fundamentals.Enums.TreeType.Normal

    End Sub
#End Region

#Region " Bar Buttons "

    ''' <summary>
    ''' Bar buttons created in code by CreateBarButtons; their click handlers are wired through
    ''' WithEvents.
    ''' </summary>
    Private WithEvents NewOuFolderBarButton As ButtonWithContextMenuSubItems
    Private WithEvents NewFileBarButton As ButtonWithContextMenuSubItems
    Private WithEvents NewFolderBarButton As ButtonWithContextMenuSubItems
    Private WithEvents NewFileFolderButton As ToolStripMenuItem
    Private WithEvents NewMediaFolderButton As ToolStripMenuItem
    Private WithEvents NewEmailFolderButton As ToolStripMenuItem
    Private WithEvents PropertiesBarButton As ButtonWithContextMenuSubItems


    ''' <summary>
    ''' Creates the bar buttons and puts them into their containers. Load runs it before SetHotKeys,
    ''' which assigns shortcuts to these instances.
    ''' </summary>
    Private Sub CreateBarButtons()
        Me.NewOuFolderBarButton = New ButtonWithContextMenuSubItems
        Me.NewOuFolderBarButton.Text = GartaNia.Client.Label.GetLabel("@OUFolder_New")
        Me.NewOuFolderBarButton.Tooltip = GartaNia.Client.Label.GetLabel("@Help_NewArchiveCabinet")
        Me.NewOuFolderBarButton.Image = My.Resources.Cabinet_16x16
        Me.NewOuFolderContainer.Control = Me.NewOuFolderBarButton

        Me.NewFileBarButton = New ButtonWithContextMenuSubItems
        Me.NewFileBarButton.Text = GartaNia.Client.Label.GetLabel("@File_New")
        Me.NewFileBarButton.Tooltip = GartaNia.Client.Label.GetLabel("@Help_NewFile")
        Me.NewFileBarButton.Image = My.Resources.FolderClosed_16x16
        Me.NewFileContainer.Control = Me.NewFileBarButton

        '
        'NewFolderBarButton
        '
        Me.NewFolderBarButton = New ButtonWithContextMenuSubItems
        Me.NewFolderBarButton.Text = GartaNia.Client.Label.GetLabel("@general_newfolder")
        Me.NewFolderBarButton.Image = My.Resources.FolderWithDoc_16x16
        Me.NewFolderContainer.Control = Me.NewFolderBarButton
        Me.NewFolderBarButton.MinimumSize = New System.Drawing.Size(Me.NewFolderBarButton.Size.Width + 15, Me.NewFolderBarButton.Size.Height)

        ' The three sub-items share one click handler, which tells them apart by sender.
        Me.NewFileFolderButton = Me.NewFolderBarButton.AddSubItem(GartaNia.Client.Label.GetLabel("@File_NewFolder"), My.Resources.FolderWithDoc_16x16)
        Me.NewMediaFolderButton = Me.NewFolderBarButton.AddSubItem(GartaNia.Client.Label.GetLabel("@General_NewMediaFolder"), GartaNia.Client.Images.GetBitmap(Fundamentals.Enums.Images.MediaImage))
        Me.NewEmailFolderButton = Me.NewFolderBarButton.AddSubItem(GartaNia.Client.Label.GetLabel("@emailfolder_new"), My.Resources.email_folder_16x16)

        Me.PropertiesBarButton = New ButtonWithContextMenuSubItems()
        Me.PropertiesBarButton.Text = GartaNia.Client.Label.GetLabel("@General_Properties")
        Me.PropertiesBarButton.Tooltip = GartaNia.Client.Label.GetLabel("@Help_Edit")
        Me.PropertiesBarButton.Image = My.Resources.Properties_16x16
        PropertiesContainer.Control = Me.PropertiesBarButton
    End Sub



    ''' <summary>
    ''' True between opening a new-file design and its RefreshTreeNode_FileCreated callback; Save
    ''' and Cancel refuse to act while it is set.
    ''' </summary>
    Private NewCaseDialogIsOpened As Boolean = False

#Region " New OU Folder "

    ''' <summary>
    ''' Creates an OU folder under the selected node. OUId comes from the node itself for an OU or
    ''' from its OUID for an OU folder; other kinds leave it unset. After an OK result the tree
    ''' level is refreshed and the new folder selected by id.
    ''' </summary>
    Private Sub NewOuFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewOuFolderBarButton.Click
        Dim parent As Node = Me.FileLocationTreeView.SelectedNode

        If parent IsNot Nothing Then
            Dim newOuFolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.Create(MyApplication.Provider)
            ' The null check is on the tree's node, but the new folder reads SelectedNode, which
            ' AfterNodeSelect keeps in step with it.
            newOuFolder.ParentId = Me.SelectedNode.Id
            If TypeOf Me.SelectedNode Is Nodes.OU Then
                newOuFolder.OUId = DirectCast(Me.SelectedNode, Nodes.OU).Id
            ElseIf TypeOf Me.SelectedNode Is Nodes.OUFolder Then
                newOuFolder.OUId = DirectCast(Me.SelectedNode, Nodes.OUFolder).OUID
            End If
            newOuFolder.ParentType = Me.SelectedNode.NodeType

            Dim editField As New Client.UserInterface.OUFolder.OUFolderEditField(newOuFolder)

            ' A GUID in the key gives each edit dialog its own key.
            Dim fullKey As String = "OUFolder_" + System.Guid.NewGuid().ToString()
            Dim result As System.Windows.Forms.DialogResult = CommonFunctions.OpenGartaniaObjectDocument(fullKey, editField, GetLabel("@OUFolder"), Nothing)
            If (result = System.Windows.Forms.DialogResult.OK) Then
                ' When RemoveDummyNode reports a positive count, the level is loaded and inserted
                ' here; otherwise the node is flagged for reload and its existing children are
                ' rebuilt.
                If Me.FileLocationTreeView.RemoveDummyNode(parent.Nodes) > 0 Then
                    Dim insertedNode As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase) = GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, Me.SelectedNode.Id, Me.SelectedNode.NodeType, Me.SelectedNode.NodeType, GartaNia.Fundamentals.Enums.TreeType.CaseFileFolderArchive, 0, 0, Fundamentals.Enums.NodeType.None, False, "", -2, 0, Fundamentals.Enums.NodeType.None, 0, False, False, False, False, False, False, False, "")
                    Me.FileLocationTreeView.RemoveDummyNode(parent.Nodes)

                    For Each item As Fundamentals.Model.Nodes.NodeBase In insertedNode
                        item.NodeKind = Me.SelectedNode.NodeKind
                        Me.FileLocationTreeView.InsertChildNode(parent, item, True, False)
                    Next
                ElseIf parent.Tag IsNot Nothing AndAlso TypeOf parent.Tag Is Nodes.NodeBase Then
                    CType(parent.Tag, Nodes.NodeBase).IsNeedLoadTreeLevel = True
                    Me.FileLocationTreeView.UpdateChildNodes(parent, True)
                End If
                ' Selects the child whose OU folder id matches the saved one; with no match the
                ' selection stays as it was.
                For Each childNode As Node In parent.Nodes
                    If TypeOf childNode.Tag Is Nodes.OUFolder AndAlso DirectCast(childNode.Tag, Nodes.OUFolder).Id = editField.OUFolder.OUFolderId Then
                        Me.FileLocationTreeView.SelectedNode = childNode
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region " New File "

    ''' <summary>
    ''' Asks for a file type and opens the file design for the selected location. The design runs on
    ''' its own: RefreshTreeNode_FileCreated runs once it is saved, and NewCaseDialogIsOpened blocks
    ''' Save and Cancel until then. A type id of 0 opens nothing.
    ''' </summary>
    Private Sub NewFileButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFileBarButton.Click
        If Me.FileLocationTreeView.SelectedNode IsNot Nothing Then
            Dim dlg As New UI.Forms.File.NewFileDialog(SelectedNode.Id, SelectedNode.NodeType)
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Dim fileTypeId As Integer = dlg.SelectedFileTypeId
                Dim selectedContractId As Integer = dlg.SelectedContractId
                If fileTypeId <> 0 Then
                    Dim file As Fundamentals.Model.File = Fundamentals.Model.File.Create(MyBase.Provider)
                    file.NodeType = Me.SelectedNode.NodeType
                    file.RefNodeId = Me.SelectedNode.Id
                    file.TypeId = fileTypeId
                    ' Reading Form(fileTypeId).FormId also fills the cache that GetDesign reads.
                    Dim design As Designer.FileFormDesign = GetDesign(Form(fileTypeId).FormId, file, Designer.NewModelFormDesignBase.OpenFormMode.AllowExtending)

                    Dim parent As Node = Me.FileLocationTreeView.SelectedNode
                    ' The parent tree node and the callback are passed along so the callback knows
                    ' which node to refresh.
                    MyApplication.OpenGartaniaObjectDocument(design.Key, design, "", Nothing, ActionModel.Action.OpenerType.User, Nothing, Nothing, False, Nothing, parent, AddressOf RefreshTreeNode_FileCreated)
                    ' The selection is put back on the parent after opening the design.
                    Me.FileLocationTreeView.SelectedNode = parent
                    NewCaseDialogIsOpened = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callback after a new file is saved. It clears the open-dialog flag, refreshes the parent
    ''' level, selects the new file by id and resyncs SelectedNode and buttons. A missing
    ''' parentTreeNode falls back to the current tree selection.
    ''' </summary>
    Public Sub RefreshTreeNode_FileCreated(ByVal file As Fundamentals.Model.File, ByVal parentTreeNode As DevComponents.AdvTree.Node)
        NewCaseDialogIsOpened = False
        Dim parent As Node = If(parentTreeNode Is Nothing, Me.FileLocationTreeView.SelectedNode, parentTreeNode)
        If parent IsNot Nothing Then
            If Me.FileLocationTreeView.RemoveDummyNode(parent.Nodes) > 0 Then
                ' The level is loaded from the file's own reference node and node type.
                Dim insertedNode As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase) = GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, file.RefNodeId, file.NodeType, Me.SelectedNode.NodeType, GartaNia.Fundamentals.Enums.TreeType.CaseFileFolderArchive, 0, 0, Fundamentals.Enums.NodeType.None, False, "", -2, 0, Fundamentals.Enums.NodeType.None, 0, False, False, False, False, False, False, False, "")
                Me.FileLocationTreeView.RemoveDummyNode(parent.Nodes)

                For Each item As Fundamentals.Model.Nodes.NodeBase In insertedNode
                    item.NodeKind = Me.SelectedNode.NodeKind
                    Me.FileLocationTreeView.InsertChildNode(parent, item, True, False)
                Next
            ElseIf parent.Tag IsNot Nothing AndAlso TypeOf parent.Tag Is Nodes.NodeBase Then
                CType(parent.Tag, Nodes.NodeBase).IsNeedLoadTreeLevel = True
                Me.FileLocationTreeView.UpdateChildNodes(parent, True)
            End If
            For Each childNode As Node In parent.Nodes
                If TypeOf childNode.Tag Is Nodes.File AndAlso DirectCast(childNode.Tag, Nodes.File).Id = file.Id Then
                    Me.FileLocationTreeView.SelectedNode = childNode
                End If
            Next
            ' Called even when no child matched, so buttons reflect the current selection.
            FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Callback after a file is edited: reloads the file node, carries over kind, parent, tooltip
    ''' and color, and collapses the node and clears its children so they load again on expand.
    ''' </summary>
    Public Sub RefreshTreeNode_FileUpdated(ByVal file As Fundamentals.Model.File, ByVal parentTreeNode As DevComponents.AdvTree.Node)
        If parentTreeNode IsNot Nothing Then
            Dim currentFile As Nodes.File = TryCast(parentTreeNode.Tag, Nodes.File)
            If currentFile IsNot Nothing Then
                Dim newFile As Nodes.File = Fundamentals.Model.File.LoadNodeById(MyApplication.Provider, currentFile.Id)
                If newFile IsNot Nothing Then
                    newFile.NodeKind = currentFile.NodeKind
                    newFile.Parent = currentFile.Parent
                    newFile.ParentNodeType = currentFile.ParentNodeType
                    newFile.ToolTip = currentFile.ToolTip
                    ' A special color is kept only when the reloaded file is not locked.
                    If currentFile.HasSpecialOutlookColor AndAlso Not newFile.Locked Then
                        newFile.Color = currentFile.Color
                        newFile.IsOverrideColor = True
                    End If
                    newFile.Expanded = False
                    newFile.IsNeedLoadTreeLevel = True

                    parentTreeNode.Expanded = False
                    parentTreeNode.Nodes.Clear()
                    Me.FileLocationTreeView.UpdateNode(parentTreeNode, newFile)
                End If
                ' Runs even when the reload returned Nothing, so the buttons follow the current
                ' selection.
                FileLocationTreeView_AfterNodeSelect(Nothing, Nothing)
            End If
        End If

    End Sub

#End Region

#Region " New File Folder "

    ''' <summary>
    ''' Shared handler for regular, media and email folders; the sender picks FolderType. The new
    ''' folder takes its file id and status from the selected folder or file, and
    ''' FileFolderAssigneResponsible is applied before the dialog opens.
    ''' </summary>
    Private Sub NewFileFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewFileFolderButton.Click, NewEmailFolderButton.Click, NewMediaFolderButton.Click
        If Me.FileLocationTreeView.SelectedNode IsNot Nothing AndAlso Me.FileLocationTreeView.SelectedNode.Tag IsNot Nothing AndAlso SelectedNode IsNot Nothing Then
            Dim newFileFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.Create(MyApplication.Provider)
            Fundamentals.Model.FileFolder.FileFolderAssigneResponsible(MyApplication.Provider, newFileFolder)
            Dim selectedTreeNode As Node = Me.FileLocationTreeView.SelectedNode
            newFileFolder.ParentId = SelectedNode.Id
            If TypeOf SelectedNode Is Nodes.FileFolder Then
                newFileFolder.FileId = DirectCast(SelectedNode, Nodes.FileFolder).FileID
                newFileFolder.FileStatusId = DirectCast(SelectedNode, Nodes.FileFolder).FileStatusId
            ElseIf TypeOf SelectedNode Is Nodes.File Then
                newFileFolder.FileId = DirectCast(SelectedNode, Nodes.File).Id
                newFileFolder.FileStatusId = DirectCast(SelectedNode, Nodes.File).Status
            End If
            newFileFolder.ParentType = SelectedNode.NodeType
            If sender Is NewMediaFolderButton Then
                newFileFolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media
            ElseIf sender Is NewEmailFolderButton Then
                newFileFolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Email
            Else
                newFileFolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Regular
            End If

            ' Defaults to Cancel, so the tree changes only when the dialog returns OK.
            Dim res As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Using fileFolderEditField As New Client.UserInterface.FileFolder.FileFolderEditField(newFileFolder, Me.FileLocationTreeView)

                fileFolderEditField.FileFolder = newFileFolder
                fileFolderEditField.IsOpenedFromOfficeAddIn = True
                Dim fullKey As String = "FileFolder_" + System.Guid.NewGuid.ToString
                res = CommonFunctions.OpenGartaniaObjectDocument(fullKey, fileFolderEditField, GetLabel("@FileFolder"))
                ' Read back before disposal, so the id match below uses the object the edit field
                ' holds.
                newFileFolder = fileFolderEditField.FileFolder
            End Using

            If res = System.Windows.Forms.DialogResult.OK Then
                Dim folderNode As Nodes.FileFolder

                ' Same two-way refresh as for OU folders: load the level when RemoveDummyNode
                ' reports a positive count, otherwise insert a single node.
                If Me.FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes) > 0 Then
                    Dim insertedNode As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase) = GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(MyApplication.Provider, SelectedNode.Id, SelectedNode.NodeType, SelectedNode.NodeType, GartaNia.Fundamentals.Enums.TreeType.CaseFileFolderArchive, 0, 0, Fundamentals.Enums.NodeType.None, False, "", -2, 0, Fundamentals.Enums.NodeType.None, 0, False, False, False, False, False, False, False, "")
                    Me.FileLocationTreeView.RemoveDummyNode(selectedTreeNode.Nodes)

                    For Each item As Fundamentals.Model.Nodes.NodeBase In insertedNode
                        item.NodeKind = Me.SelectedNode.NodeKind
                        Me.FileLocationTreeView.InsertChildNode(selectedTreeNode, item, True, False)
                    Next
                Else
                    ' The node is built from the saved folder and inserted directly, without
                    ' reloading the level.
                    folderNode = Nodes.FileFolder.Create(newFileFolder)
                    'If the parent's file was from General archive - create new node
                    'as from general archive too.
                    If TypeOf SelectedNode Is Nodes.FileFolder AndAlso DirectCast(SelectedNode, Nodes.FileFolder).IsParentFileGeneralArchive Then
                        folderNode.IsParentFileGeneralArchive = True
                    ElseIf TypeOf SelectedNode Is Nodes.File AndAlso DirectCast(SelectedNode, Nodes.File).IsGeneralArchive Then
                        folderNode.IsParentFileGeneralArchive = True
                    End If
                    Me.FileLocationTreeView.InsertChildNode(selectedTreeNode, folderNode, True, False)
                End If
                For Each childNode As Node In selectedTreeNode.Nodes
                    If TypeOf childNode.Tag Is Nodes.FileFolder AndAlso DirectCast(childNode.Tag, Nodes.FileFolder).Id = newFileFolder.Id Then
                        Me.FileLocationTreeView.SelectedNode = childNode
                        ' Stops at the first matching child.
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Opens properties for the selected file, file folder or OU folder; any other node kind does
    ''' nothing.
    ''' </summary>
    Private Sub PropertiesButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesBarButton.Click
        If Me.FileLocationTreeView.SelectedNode IsNot Nothing AndAlso Me.FileLocationTreeView.SelectedNode.Tag IsNot Nothing Then
            Dim selectedItem As Nodes.NodeBase = DirectCast(Me.FileLocationTreeView.SelectedNode.Tag, Nodes.NodeBase)

            If TypeOf selectedItem Is Nodes.File Then
                EditFile()
            ElseIf TypeOf selectedItem Is Nodes.FileFolder Then
                EditFolder()
            ElseIf TypeOf selectedItem Is Nodes.OUFolder Then
                EditOUFolder()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reloads the folder by id and opens it read-only unless the user may create documents in it.
    ''' On OK the tree node is replaced with one built from the saved folder.
    ''' </summary>
    Private Sub EditFolder()
        Dim folderToEdit As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(MyBase.Provider, DirectCast(Me.FileLocationTreeView.SelectedNode.Tag, Nodes.NodeBase).Id)
        If folderToEdit IsNot Nothing Then
            Using fileFolderEditField = New Client.UserInterface.FileFolder.FileFolderEditField(folderToEdit, Me.FileLocationTreeView)
                fileFolderEditField.IsOpenedFromOfficeAddIn = True
                fileFolderEditField.FileFolder = folderToEdit
                fileFolderEditField.IsReadOnly = Not CommonFunctions.FileFolderPermission(folderToEdit.Id).HasPermission(Fundamentals.Enums.Function.Document_Create)
                Dim fullKey As String = "FileFolder_" + Guid.NewGuid().ToString
                If CommonFunctions.OpenGartaniaObjectDocument(fullKey, fileFolderEditField, GetLabel("@FileFolder")) = System.Windows.Forms.DialogResult.OK Then
                    Dim treeNode As Nodes.FileFolder = CType(fileFolderEditField.FileFolder.ToNodeBase(), Nodes.FileFolder)
                    Me.FileLocationTreeView.UpdateNode(Me.FileLocationTreeView.SelectedNode, treeNode)
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Opens the file design under a key built from the file id; RefreshTreeNode_FileUpdated
    ''' updates the tree node later. The tree selection is cleared right after the design opens.
    ''' </summary>
    Private Sub EditFile()
        Dim project As Nodes.File = TryCast(Me.FileLocationTreeView.SelectedNode.Tag, Nodes.File)
        If project IsNot Nothing Then
            Dim file As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(MyBase.Provider, project.Id)
            If file IsNot Nothing Then
                Dim design As Designer.FileFormDesign
                ' Reading Form(...) for the file's type also fills the cache that GetDesign reads.
                design = GetDesign(Form(file.FileType.FileTypeId).FormId, file)
                MyApplication.OpenGartaniaObjectDocument("Project_" & file.Id.ToString, design, "", Nothing, ActionModel.Action.OpenerType.User, Nothing, Nothing, False, Nothing, Me.FileLocationTreeView.SelectedNode, AddressOf RefreshTreeNode_FileUpdated)
                Me.FileLocationTreeView.SelectedNode = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens read-only unless the user has OUFolder_Edit on the folder; on OK the tree node is
    ''' replaced with one built from the saved folder.
    ''' </summary>
    Private Sub EditOUFolder()
        Dim uOFolder As Fundamentals.Model.OUFolder = Fundamentals.Model.OUFolder.LoadById(MyBase.Provider, DirectCast(Me.FileLocationTreeView.SelectedNode.Tag, Nodes.NodeBase).Id)
        If uOFolder IsNot Nothing Then
            Dim ouFolderEditField = New Client.UserInterface.OUFolder.OUFolderEditField(uOFolder)
            ouFolderEditField.IsReadOnly = Not CommonFunctions.OuFolderPermission(uOFolder.OUFolderId).HasPermission(Fundamentals.Enums.Function.OUFolder_Edit)
            Dim fullKey As String = "FileFolder_" + Guid.NewGuid().ToString
            If CommonFunctions.OpenGartaniaObjectDocument(fullKey, ouFolderEditField, GetLabel("@OUFolder")) = System.Windows.Forms.DialogResult.OK Then
                Dim treeNode = Nodes.OUFolder.Create(ouFolderEditField.OUFolder)
                Me.FileLocationTreeView.UpdateNode(Me.FileLocationTreeView.SelectedNode, treeNode)
            End If
        End If
    End Sub

#End Region

#Region " HotKeys "
    ''' <summary>
    ''' Binds shortcuts to the create-file, create-folder and properties buttons. They must already
    ''' exist, so Load calls this after CreateBarButtons.
    ''' </summary>
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.NewFileBarButton, HotKeys.HotKey.HotKeyAction.CreateFile)
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.NewFileFolderButton, HotKeys.HotKey.HotKeyAction.CreateFolder)
        Client.UserInterface.Forms.HotKeysManager.SetShortCut(Me.PropertiesBarButton, HotKeys.HotKey.HotKeyAction.ShowProperties)
    End Sub
#End Region

#End Region

#Region " Document Properties "

    ''' <summary>
    ''' Each edit in the info control is copied into Document right away and the buttons are
    ''' rechecked.
    ''' </summary>
    Private Sub DocumentInfoControl_ValueChanged() Handles DocumentInfoControl.ValueChanged
        FillDocumentPropertiesFromControls()

        UpdateButtons()
    End Sub

    ''' <summary>
    ''' Archives the document and returns True on success. The first attempt has the delegate write
    ''' the file, can replace SourcePath with a PDF, sets dates, extension and version, and copies
    ''' the file under a GUID-prefixed name into the read-only home folder. Every attempt then
    ''' applies status, lock and name suggestion and calls ArchivingAction.Archive, whose non-empty
    ''' result is an error message. Any exception is logged and shown and gives False.
    ''' </summary>
    Private Function SaveDocument() As Boolean
        ' Read again after the copy step; a retry uses this first reading.
        Dim createDocumentType As Fundamentals.Enums.CreateDocumentType = Me.DocumentInfoControl.CreateDocumentType
        Dim success As Boolean = False

        ' On a retry this already points at the earlier copy, so archiving reuses it.
        Dim tmpDocumentPathInHomeDir As String = Me.DocumentPathInHomeDir

        Dim progress As New RunningProcess(GartaNia.Client.Label.GetLabel("@document_importing"))
        progress.ActiveForm = Me

        Dim convertedOfficeFile As String = String.Empty
        Dim convertedPdfPath As String = String.Empty
        Try
            'Save office document to file
            If Not DocumentCopiedToHomeDir Then
                ' Argument 0 goes to the host callback; an empty path ends the save with False
                ' before anything else changes.
                convertedOfficeFile = Me.SaveOfficeDocumentDelegate.Invoke(0)
                Me.SourcePath = convertedOfficeFile
                If String.IsNullOrEmpty(Me.SourcePath) Then
                    progress.EndIfProgressRunning()
                    Return False
                End If

                If SaveAsPDF Then
                    ' The PDF is written beside the source with only the extension changed, so
                    ' report.docx becomes report.pdf.
                    convertedPdfPath = Path.ChangeExtension(Me.SourcePath, ".pdf")

                    ' Standard quality, print areas respected and document properties left out;
                    ' only ConvertActiveSheet varies, taken from SaveAsPDF_ConvertActiveSheet.
                    Dim converter As New PdfOffice2007ClientConvertor(Me.SourcePath, convertedPdfPath)
                    converter.ExcelConvertorDescriptor.Quality = ExcelConvertorDescriptor.xlQuality.xlQualityStandard
                    converter.ExcelConvertorDescriptor.IgnorePrintAreas = False
                    converter.ExcelConvertorDescriptor.IncludeDocProperties = False
                    converter.ExcelConvertorDescriptor.ConvertActiveSheet = SaveAsPDF_ConvertActiveSheet
                    Dim ExceptionText As String = converter.Convert

                    ' Empty text means success. On failure the error is logged and shown, and
                    ' SourcePath keeps the office file, so the import goes on with that file.
                    If String.IsNullOrEmpty(ExceptionText) Then
                        SourcePath = convertedPdfPath
                    Else
                        progress.EndIfProgressRunning()
                        Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ExceptionText)
                        MsgBox(GartaNia.Client.Label.GetLabel("@General_ConversionFailed"))
                    End If

                End If

                With Me.Document
                    .Type = Fundamentals.Enums.DocumentType.File
                    ' Created and last-edited dates are read from the final source file according
                    ' to the named settings.
                    .Created_LocalTime = GartaNia.Functions.File.GetImportedFileDate(Me.SourcePath, Fundamentals.Model.Setting.SettingEnum.File_CreationDate)
                    .LastEdited_LocalTime = GartaNia.Functions.File.GetImportedFileDate(Me.SourcePath, Fundamentals.Model.Setting.SettingEnum.File_LastModifyDate)
                    ' The extension comes from the final source, so after a successful conversion
                    ' the document is stored with the PDF extension.
                    If Not String.IsNullOrEmpty(Me.SourcePath) Then
                        Dim importedExtension As String = GartaNia.Functions.File.GetExtension(Me.SourcePath)
                        If Not String.IsNullOrEmpty(importedExtension) Then
                            .Extension = importedExtension
                        End If
                    End If
                End With
                createDocumentType = Me.DocumentInfoControl.CreateDocumentType
                ' Drafts start at version 0.1; any other creation type starts at 1.0 and also gets
                ' a published date from the file.
                If createDocumentType = Fundamentals.Enums.CreateDocumentType.Draft Then
                    Me.Document.LatestVersion.MinorVersion = 1
                    Me.Document.LatestVersion.MajorVersion = 0
                Else
                    Me.Document.LatestVersion.MinorVersion = 0
                    Me.Document.LatestVersion.MajorVersion = 1
                    Me.Document.Published_LocalTime = GartaNia.Functions.File.GetImportedFileDate(Me.SourcePath, Fundamentals.Model.Setting.SettingEnum.Published_LastModifyDate)
                End If


                'Copy the file
                Dim homeDirectoryReadOnly As String = Global.GartaNia.Fundamentals.Functions.IO.Path.GartaNiaReadOnly(CType(MyApplication.Provider, Fundamentals.Model.Provider).CurrentUser)
                ' A GUID prefix keeps copies of same-named sources apart in the home folder.
                Dim filePartName As String = System.Guid.NewGuid().ToString() + "_" + Path.GetFileName(Me.SourcePath)
                tmpDocumentPathInHomeDir = Path.Combine(homeDirectoryReadOnly, filePartName)
                ' Names over 204 characters are cut from the end of the name part. The GUID at
                ' the start is kept, so uniqueness survives. Example: with ".docx" (5
                ' characters) the name part is cut to 204 - 5 = 199 characters, and adding
                ' the extension gives 204.
                If filePartName.Length > 204 Then
                    Dim nameOfFile As String = Path.GetFileNameWithoutExtension(tmpDocumentPathInHomeDir)
                    Dim extensionPart As String = Path.GetExtension(tmpDocumentPathInHomeDir)
                    nameOfFile = nameOfFile.Substring(0, 204 - extensionPart.Length)
                    tmpDocumentPathInHomeDir = Path.Combine(homeDirectoryReadOnly, (nameOfFile + extensionPart))
                End If

                ' Copy failures are rethrown as plain exceptions; the outer handler logs and shows
                ' them and returns False, with DocumentCopiedToHomeDir still False, so the next
                ' attempt starts over.
                Try
                    IO.File.Copy(Me.SourcePath, tmpDocumentPathInHomeDir)
                    ' The flag and the stored path are set only after a successful copy.
                    Me.DocumentCopiedToHomeDir = True
                    Me.DocumentPathInHomeDir = tmpDocumentPathInHomeDir
                Catch ex As IOException
                    Throw New Exception(ex.Message)
                Catch ex As Exception
                    ' ChrW(13) and ChrW(10) put the underlying message on its own line.
                    Throw New Exception(("Unable to copy file to HomeDirectory" + Global.Microsoft.VisualBasic.ChrW(13) + Global.Microsoft.VisualBasic.ChrW(10) + ex.Message))
                End Try
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Status comes from the control only when it is shown and has a selection;
            ' ApplyStatusSettings runs either way.
            If Not Me.DocumentInfoControl.SelectedDocumentStatus Is Nothing AndAlso Me.DocumentInfoControl.ShowDocumentStatus Then
                Me.Document.Status = Me.DocumentInfoControl.SelectedDocumentStatus.DocumentStatusId
            End If
            Fundamentals.Model.Document.ApplyStatusSettings(MyApplication.Provider, Me.Document)
            Me.Document.Locked = Me.DocumentInfoControl.Locked
            Dim suggestedName As String = String.Empty

            ' When the name check returns True, the title is replaced by the suggested name, so
            ' the archived title can differ from the typed one. SelectedNode is read directly;
            ' enabled save buttons imply one, since UpdateButtons requires ValidateSelectedNode.
            If Fundamentals.Model.OrganizationalUnit.CheckNameLikeInWindows(MyApplication.Provider, 0, Me.SelectedNode.Id, Fundamentals.Enums.NodeType.Document, Me.SelectedNode.NodeType, Me.Document.Title, Me.Document.Extension, suggestedName, Fundamentals.Enums.CheckNameActionType.NoErrorMessage) Then
                Me.Document.Title = suggestedName
            End If

            ' Archive gets the home-folder copy, the selected node, KeepEditing, the creation type
            ' and the comment; it returns an empty string on success and message text otherwise.
            Dim results As String = Archiving.ArchivingAction.Archive(Me.Document, tmpDocumentPathInHomeDir, Me.SelectedNode, Me, False, KeepEditing, createDocumentType, Me.DocumentInfoControl.Comment, progress, False)

            If Not String.IsNullOrEmpty(results) Then
                progress.EndIfProgressRunning()
                MsgBox(results, MsgBoxStyle.Exclamation)
                success = False
            Else
                success = True
                ' The chosen location is remembered only after a successful archive.
                SaveUserPreferences()
            End If

            ' Temporary office and PDF files are removed only in PDF mode and only after success;
            ' on a retry both paths are empty and nothing is deleted.
            If success And SaveAsPDF Then
                TryDeleteFile(convertedOfficeFile)
                TryDeleteFile(convertedPdfPath)
            End If

        Catch ex As Exception
            progress.EndIfProgressRunning()
            Fundamentals.Model.Log.LogException.LogFromOutlook(MyApplication.Provider, ex.ToString)
            MsgBox(ex.ToString)
        Finally
            ' The cursor and progress are reset on every path, including the early False.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            progress.EndIfProgressRunning()
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Stores the chosen location in the user's import preferences, plus the document type when the
    ''' CurrFolderOpt setting is true, and creates a record when none exists. Any error, including a
    ''' setting text that does not convert to Boolean, is logged and ignored.
    ''' </summary>
    Private Sub SaveUserPreferences()
        Try
            Dim uPref As ImportPreferences = Nothing
            uPref = GetCurrentUserImportPreferences()
            Dim id As Integer = 0
            If uPref IsNot Nothing Then
                id = uPref.Id
            Else
                uPref = ImportPreferences.Create(MyBase.Provider)
            End If
            ' Read directly; this runs only after a successful archive to a selected node.
            Dim selectedItem As Fundamentals.Model.Nodes.NodeBase = SelectedNode
            ' The setting's string value converts implicitly to Boolean, so text such as "True" or
            ' "False" decides whether the document type is stored.
            Dim allowLocationSelectionItem As Boolean = Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.CurrFolderOpt).Value.ValueString
            If id <> 0 Then
                uPref.Id = id
            End If

            uPref.LocationId = selectedItem.Id
            uPref.LocationType = selectedItem.NodeType
            If allowLocationSelectionItem Then
                uPref.DocumentTypeId = Me.DocumentInfoControl.DocumentTypeId
            End If

            ' The record is tied to the current user before saving.
            uPref.UserId = MyBase.Provider.UserId
            uPref.Save()
        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromWordAddIn(MyBase.Provider, ex.ToString, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the lookup throws or the cached preference is not an ImportPreferences,
    ''' and SaveUserPreferences then creates a new record.
    ''' </summary>
    Private Shared Function GetCurrentUserImportPreferences() As ImportPreferences
        Dim result As ImportPreferences
        Try
            result = DirectCast(PreferencesCache.GetPreferenceByType(Fundamentals.Model.Preferences.UserPreferencesEnum.ImportPreferences), ImportPreferences)
        Catch ex As Exception
            Return Nothing
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns True after showing the restriction message when the location already holds at least
    ''' the allowed maximum; with a maximum of 100, a location holding 100 documents is refused. No
    ''' selection means no restriction.
    ''' </summary>
    Public Function IsMoreThenRestrictedAmount() As Boolean
        If SelectedNode IsNot Nothing AndAlso Client.UserInterface.Import.ImportWizard.GetExistedDocumentsCount(SelectedNode) >= Client.UserInterface.Import.ImportWizard.MaxCountOfDocumentsInLocation Then
            Client.UserInterface.Import.ImportWizard.ShowMessageAboutMaxDocumentRestriction(Me)
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Shared by both save buttons; the sender decides KeepEditing. Checks run in order: open
    ''' new-file design, document limit, mandatory fields, locked target, public-access file.
    ''' Success closes with OK; failure sets No, which FormClosing cancels, so the form stays open
    ''' for another try.
    ''' </summary>
    Private Sub Save_Button_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Save_Button.Click, SaveAndClose_Button.Click
        If NewCaseDialogIsOpened Then
            MsgBox(GartaNia.Client.Label.GetLabel("@General_NewCaseDialogOpened", vbNewLine))
            Exit Sub
        End If
        'Check restriction by amount of files per OU
        If IsMoreThenRestrictedAmount() Then
            Exit Sub
        End If

        ' Fields are copied first, so the mandatory check sees the current values.
        FillDocumentPropertiesFromControls()
        If DocumentInfoControl.CheckMandatoryFields Then
            If IsFileLocked() Then
                MsgBox(GartaNia.Client.Label.GetLabel("@general_filelockedspecifyanother"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If IsPACfile() Then
                MsgBox(GartaNia.Client.Label.GetLabel("@PublicaAccess_CannotCreateDocumentInPACFile"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Properties edited and saved in the info control's own document are copied onto
            ' Document before archiving.
            If DocumentInfoControl.PropertiesOfDocumentWasEditedAndSaved AndAlso DocumentInfoControl.Document IsNot Nothing AndAlso Me.Document IsNot Nothing Then
                DocumentHelper.CopyDocumentProperties(DocumentInfoControl.Document, Me.Document, Nothing, False, True, True, False)
            End If

            If sender Is Save_Button Then
                KeepEditing = True
            End If

            ' SaveDocument reports its own errors, so this branch only sets the dialog result.
            If SaveDocument() Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.No
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refused while a new-file design is open, the same as saving.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        If NewCaseDialogIsOpened Then
            MsgBox(GartaNia.Client.Label.GetLabel("@General_NewCaseDialogOpened", vbNewLine))
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the form open after a failed save, which sets DialogResult to No; OK and Cancel close
    ''' normally.
    ''' </summary>
    Private Sub ImportOfficeDocument_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.No Then
            e.Cancel = True
        End If
    End Sub


#End Region

#Region " Form Load "

    ''' <summary>
    ''' Builds the code-created controls first, because SetHotKeys, the crumb bar link and the
    ''' search layout all use them. The search control widths are captured before layout changes
    ''' them, and the bar layout is computed from them.
    ''' </summary>
    Private Sub ImportOfficeDocument_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Application.EnableVisualStyles()
        Me.CreateBarButtons()
        Me.CreateFileLocationTreeView()
        Me.CreateDocumentExplorer()
        SetHotKeys()

        Me.RenderLabels()
        Me.FileControlContainerItem.Control = Me.TitleNumberSearchUserControl
        Me.ContactControlContainerItem.Control = Me.ContactSearchUserControl

        TitleNumberSearchUserControl.Focus()

        Me.TitleNumberSearchUserControl.SetSearchButtonSubitemsType(SearchUserControl.SearchSubItemsType.CaseTitleNumber)
        Me.ContactSearchUserControl.SetSearchButtonSubitemsType(SearchUserControl.SearchSubItemsType.Account)

        ' The explorer shares the tree's crumb bar and receives every AfterNodeSelect; the search
        ' handlers detach only the form's own handler, not this one.
        Me.FileLocationTreeView.CrumbBar = DocumentExplorer.CrumbBar
        AddHandler Me.FileLocationTreeView.AfterNodeSelect, AddressOf DocumentExplorer.AfterNodeSelect

        ' Natural widths are stored before SetDummySearchItemContainerWidth can shrink the
        ' controls.
        TitleNumberSearchUserControlWidth = TitleNumberSearchUserControl.Width
        ContactSearchUserControlWidth = ContactSearchUserControl.Width

        GetTotalContainersWidth()
        Me.SetDummySearchItemContainerWidth()
        ' IsDocumentFromGartania must be set before the form loads, as it is read only here.
        DeleteSourceCheckBox.Enabled = Not Me.IsDocumentFromGartania

    End Sub

    ''' <summary>
    ''' Adds up the bounds of every control container on the bar plus 5 pixels each (containers 100,
    ''' 120 and 80 wide give 315) and then allows the resize logic to run.
    ''' </summary>
    Private Sub GetTotalContainersWidth()

        ' Layout is recalculated first so the Bounds hold current widths.
        Bar.RecalcLayout()

        TotalContainersWidth = 0
        Dim item As BaseItem
        For Each item In Bar.Items
            If TypeOf item Is ControlContainerItem Then
                TotalContainersWidth += DirectCast(item, ControlContainerItem).Bounds.Width + 5
            End If
        Next

        ReadyToSetSearchControlContainerWidth = True
    End Sub

    ''' <summary>
    ''' Fits the search controls into the space the bar leaves. With a bar 1000 wide and a total of
    ''' 315, the free width is 1000 - 315 - 20 = 665. When both natural widths together are smaller,
    ''' the controls keep them and the dummy container takes the bar width minus the total, the
    ''' search container width and 16. Otherwise the dummy collapses and each control gets half the
    ''' free width.
    ''' </summary>
    Private Sub SetDummySearchItemContainerWidth()
        If ReadyToSetSearchControlContainerWidth AndAlso Bar.Width <> 1 Then
            SuspendLayout()
            SearchItemContainer.Visible = False
            Dim differenceBarAndOtherControls As Integer = Bar.Width - TotalContainersWidth - 20

            If differenceBarAndOtherControls > TitleNumberSearchUserControlWidth + ContactSearchUserControlWidth Then
                TitleNumberSearchUserControl.Width = TitleNumberSearchUserControlWidth
                ContactSearchUserControl.Width = ContactSearchUserControlWidth
                SearchItemContainer.Visible = True
                Bar.RecalcLayout()

                ' Layout is recalculated first so the search container's Bounds include the
                ' restored widths.
                DummyItemContainer.FixedSize = New Size(Bar.Width - TotalContainersWidth - SearchItemContainer.Bounds.Width - 16, 0)
            Else
                DummyItemContainer.FixedSize = New Size(0, 0)
                ' The division gives a Double that is rounded to Integer with banker's rounding:
                ' 300 gives 150 each, and 301 / 2 = 150.5 also becomes 150.
                TitleNumberSearchUserControl.Width = differenceBarAndOtherControls / 2
                ContactSearchUserControl.Width = differenceBarAndOtherControls / 2
                SearchItemContainer.Visible = True
            End If
            ResumeLayout()
        End If
    End Sub

    Private Sub Bar_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Bar.Resize
        SetDummySearchItemContainerWidth()
    End Sub

    ''' <summary>
    ''' Only clears IsLoaded, so button updates pause while the tree is filled.
    ''' </summary>
    Private Sub ResetForm()
        Me.IsLoaded = False
    End Sub

    ''' <summary>
    ''' Runs only when the user's home directory is missing. It creates that directory and its
    ''' read-only subfolder and grants the user's domain account full control, inherited by
    ''' subfolders and files. Existing directories are left as they are, and all errors are
    ''' swallowed.
    ''' </summary>
    Private Sub AssignPermissions()
        Try
            Dim currentUser As User = CType(MyApplication.Provider, Fundamentals.Model.Provider).CurrentUser

            If Not System.IO.Directory.Exists(currentUser.RealHomeDirectory) Then
                System.IO.Directory.CreateDirectory(currentUser.RealHomeDirectory)
                System.IO.Directory.CreateDirectory(Global.GartaNia.Fundamentals.Functions.IO.Path.GartaNiaReadOnly(currentUser))

                ' The account is written as domain, backslash, account name, so domain D with
                ' account A gives D\A.
                Dim rule As FileSystemAccessRule = New FileSystemAccessRule(CType(MyApplication.Provider, Fundamentals.Model.Provider).CurrentUser.Domain + "\" + CType(MyApplication.Provider, Fundamentals.Model.Provider).CurrentUser.Account, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

                Dim homeDirectory As New IO.DirectoryInfo(currentUser.RealHomeDirectory)
                Dim dSecurity As DirectorySecurity = homeDirectory.GetAccessControl()

                ' Add the FileSystemAccessRule to the security settings.
                dSecurity.AddAccessRule(rule)

                ' Set the new access settings.
                homeDirectory.SetAccessControl(dSecurity)

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared debug and screen-bounds providers when missing, prepares the home folder and
    ''' fills the tree with IsLoaded off. Finally turns IsLoaded on, so buttons reflect the loaded
    ''' tree even when filling throws. It then selects the destination folder and warns when no
    ''' document types are available.
    ''' </summary>
    Private Sub ImportOfficeDocument_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider Is Nothing Then
            Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New ClientServices.MsmqDebugMessageProvider()
        End If

        If FormState.ScreenBoundsProvider Is Nothing Then
            FormState.ScreenBoundsProvider = New ClientServices.WinFormsScreenBoundsProvider
        End If

        ' Progress starts before the permission and tree work, and every exit path below ends it.
        RunningProcess.StartProgress(GartaNia.Client.Label.GetLabel("@General_WizardIsLoading"))

        Me.AssignPermissions()
        Me.ResetForm()
        Try
            If TypeOf MyApplication.Provider Is Fundamentals.Model.Providers.WebService.Provider Then
                Fundamentals.Model.Providers.WebService.Provider.DebugMode = True
            End If
            With Me.FileLocationTreeView
                .SuspendLayout()
                ' The search result nodes stay hidden until a search fills them.
                SearchedProjectsNode.Visible = False
                SearchedContactsNode.Visible = False
                Me.FillAddinTree()
            End With
        Finally
            Me.FileLocationTreeView.ResumeLayout()
            Me.IsLoaded = True
            Me.UpdateButtons()
            CheckRibbonButtons()
        End Try
        Me.UpdateButtons()
        CheckRibbonButtons()
        Me.BringToFront()

        ' In PDF mode the tree root is relabelled as the original document's location.
        If SaveAsPDF AndAlso FileLocationTreeView.DestinationRootNode IsNot Nothing Then
            FileLocationTreeView.DestinationRootNode.Text = GartaNia.Client.Label.GetLabel("@General_LocationOfOriginalDocument")
        End If

        ' Selection happens after IsLoaded is True, so the resulting node events update the
        ' buttons.
        FileLocationTreeView.SelectDestinationFolder()

        Me.FileLocationTreeView.Focus()
        If Me.FileLocationTreeView.SelectedNode IsNot Nothing Then
            FileLocationTreeView.SelectedNode.EnsureVisible()
        End If

        ' Progress is ended before the warning appears.
        If Me.DocumentInfoControl.DocumentTypes.Count = 0 Then
            RunningProcess.EndIfProgressRunning()
            MsgBox(GartaNia.Client.Label.GetLabel("@General_NoDocTypesAvailable"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, GartaNia.Client.Label.GetLabel("@general_gartania"))
        End If

        RunningProcess.EndIfProgressRunning()
    End Sub
#End Region

    ''' <summary>
    ''' Scales combo boxes for DPI above 96 and recurses into every child; at 96 or below nothing
    ''' changes, not even in children. At 144 DPI the ratio is 1.5, so a combo box 120 wide becomes
    ''' 180 and an item height of 16 becomes 24.
    ''' </summary>
    Public Shared Sub ScaleForm(ByVal control As Control)
        ' This code block scales the form according to system DPI
        ' Control text and location will be automatically adjusted
        ' but individual control dimensions are specific and must be
        ' programmatically scaled on a per control basis
        ' - avoid using auto-size if possible because the
        '    behaviour is unpredictable when scaled
        Using grfx As Global.System.Drawing.Graphics = control.CreateGraphics()
            Dim xRatio As Single = 1
            If grfx.DpiX > 96 Then
                xRatio = grfx.DpiX / 96

                If control.Controls IsNot Nothing Then
                    For Each ctrl As Windows.Forms.Control In control.Controls
                        If TypeOf ctrl Is ComboBox Then
                            ctrl.Width = ctrl.Width * xRatio
                            ctrl.Height = ctrl.Height * xRatio
                            DirectCast(ctrl, ComboBox).ItemHeight = DirectCast(ctrl, ComboBox).ItemHeight * xRatio
                        End If
                        ' Recursion also runs for non-combo controls so nested combo boxes are
                        ' reached; each level measures its own DPI.
                        ScaleForm(ctrl)
                    Next
                End If
            End If
        End Using
    End Sub


#Region "TryDeleteFile"

    ''' <summary>
    ''' Deletes a temporary file with retries, then waits 300 ms and checks that it is gone. Blank
    ''' paths and missing files return at once. A failure, or a run slower than 1000 ms, builds a
    ''' log text with timing, attempt count and last error, but only failures are written. No error
    ''' reaches the caller.
    ''' </summary>
    Private Sub TryDeleteFile(ByVal filePath As String)
        If String.IsNullOrWhiteSpace(filePath) Then Return
        Try
            If Not IO.File.Exists(filePath) Then Return
            Dim resultOfDeleting As Boolean = False
            Dim latestError As String = String.Empty
            Dim countOfAttempts As Integer = 0

            ' try to delete a file - several times and after sleep between attempts
            Dim watch As Stopwatch = System.Diagnostics.Stopwatch.StartNew()
            ' The stopwatch times only this call, not the sleep and existence check that follow.
            resultOfDeleting = GartaNia.Functions.File.TryDeleteWithRetry(filePath, 5, 300, latestError, countOfAttempts)
            watch.Stop()
            If resultOfDeleting Then
                ' A reported success counts only if the file is really gone after the pause.
                Threading.Thread.Sleep(300) 'small sleep for better accuracy
                resultOfDeleting = (Not IO.File.Exists(filePath))
            End If

            If (Not resultOfDeleting OrElse watch.Elapsed.TotalMilliseconds > 1000) Then
                Dim logText As String = System.String.Format("TryDeleteWithRetry took {0} ms with ResultOfDeleting {1} with countOfAttempts {2} for file: {3}", CInt(watch.Elapsed.TotalMilliseconds).ToString(), resultOfDeleting.ToString(), countOfAttempts.ToString(), filePath)
                ' The last error is appended only when the call returned one.
                If Not String.IsNullOrWhiteSpace(latestError) Then
                    logText = logText & vbNewLine & "The latest error: " & latestError
                End If
                Try
                    If Not resultOfDeleting Then
                        Dim msgId As String = "13815402"
                        ' Written through MultipleLog with a fixed message id; any logging failure
                        ' is ignored.
                        Fundamentals.Model.Log.LogException.MultipleLog(MyApplication.Provider, msgId, logText, Fundamentals.Model.Log.ExceptionType.Client, False, 3)
                    End If
                Catch ex As Exception
                    ' no handling
                End Try
            End If

        Catch ex As Exception
            Fundamentals.Model.Log.LogException.LogFromWordAddIn(MyApplication.Provider, ex.ToString, True)
        End Try
    End Sub

#End Region


#Region "debug"
    ''' <summary>
    ''' Writes a tracking entry only when the debug marker file exists. It resets DebugGetString,
    ''' records the comment on the document and appends a banner plus the DebugGetString value to
    ''' the debug file. A null document is ignored, and so are all errors.
    ''' </summary>
    Friend Shared Sub Debug_TrackInfoAboutDocument(ByVal trackedDocument As Document, ByVal commentForDocument As String)
        Try
            If (trackedDocument Is Nothing) Then Return
            If (Not General.Debug_CheckExistsDebugFile("DEBUG_136796.txt")) Then Return

            trackedDocument.DebugGetString = String.Empty

            Dim sb As New Text.StringBuilder
            ' With no comment, a fixed banner naming this method is used and the document's
            ' comment is left unchanged.
            If Not String.IsNullOrEmpty(commentForDocument) Then
                sb.AppendLine(String.Format("~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ {0} ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~", commentForDocument))
                trackedDocument.Debug_CommentForDocument = commentForDocument
            Else
                sb.AppendLine("~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~ Debug_TrackInfoAboutDocument ~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~")
            End If
            sb.AppendLine(String.Format("DebugGetString: {0}", trackedDocument.DebugGetString))

            General.Debug_CheckExistsDebugFileAndTrackToIt(sb.ToString, "DEBUG_136796.txt")
        Catch ex As Exception
            'no handling
        End Try
    End Sub
#End Region


End Class
