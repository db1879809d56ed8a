' The client's actions (new file, new file folder, edit document), icons, web-service request holder,
' exception window and import limits that no file of the sources holds (the action runner and
' ActionBase are in 040, whose ExecuteSql dialog names Action.OpenerType). Written from their callers
' in 003 (and 008, 015 where they share them): only the members they use.

Namespace Global.GartaNia.Client.ActionModel
    ''' <summary>
    ''' The file jobs: NewFile asks for the file type (NewFileDialog), opens the new file's form
    ''' under the node Id/Type and leaves the saved file's id in ActionId; FileAction (and
    ''' DialogProperties) opens the form of the file Id (its properties: its title, number and
    ''' description); Open opens the file Id/Type in the main window's tree, its items listed.
    ''' </summary>
    Partial Public Class FileAction
        Inherits ActionBase

        ''' <summary>The form of file built from the file type's design form.</summary>
        Public Shared Function GetDesign(form As Global.GartaNia.Fundamentals.Model.MetaForms.Form, file As Global.GartaNia.Fundamentals.Model.File, typeOpenForm As Global.GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode, Optional title As String = "") As Global.GartaNia.Client.UserInterface.Designer.FileFormDesign
            Return New Global.GartaNia.Client.UserInterface.Designer.FileFormDesign(form, file, typeOpenForm, title)
        End Function

        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            If IsOfflineJob Then Return ExecuteOfflineJob()
            If Job = Global.GartaNia.Fundamentals.Enums.Job.FileAction OrElse Job = Global.GartaNia.Fundamentals.Enums.Job.DialogProperties Then Return EditProperties()
            If Job = Global.GartaNia.Fundamentals.Enums.Job.Open Then Return If(CBool(Global.GartaNia.Client.Common.MyApplication.ExplorerManager.LocateItem(Type, Id)), System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Cancel)
            If Job <> Global.GartaNia.Fundamentals.Enums.Job.NewFile AndAlso Job <> Global.GartaNia.Fundamentals.Enums.Job.FileCreate Then Return System.Windows.Forms.DialogResult.Cancel
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            Using dialog As New Global.GartaNia.Client.UI.Forms.File.NewFileDialog(Id, Type)
                If dialog.ShowDialog(System.Windows.Forms.Form.ActiveForm) <> System.Windows.Forms.DialogResult.OK OrElse dialog.SelectedFileTypeId = 0 Then
                    Return System.Windows.Forms.DialogResult.Cancel
                End If
                Dim file As Global.GartaNia.Fundamentals.Model.File = Global.GartaNia.Fundamentals.Model.File.Create(provider)
                file.NodeType = Type
                file.RefNodeId = Id
                file.TypeId = dialog.SelectedFileTypeId
                Dim fileType As Global.GartaNia.Fundamentals.Model.FileType = Global.GartaNia.Fundamentals.Model.FileType.LoadById(provider, dialog.SelectedFileTypeId)
                Dim form As Global.GartaNia.Fundamentals.Model.MetaForms.Form = Nothing
                If fileType IsNot Nothing Then form = Global.GartaNia.Functions.MetaFormCache.MetaForm(provider, fileType.DesignId)
                Dim design As Global.GartaNia.Client.UserInterface.Designer.FileFormDesign = GetDesign(form, file, Global.GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.NewModelWithPrefixInTitleAndLocalNum)
                Dim result As System.Windows.Forms.DialogResult = Global.GartaNia.Client.CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, Global.GartaNia.Client.Label.GetLabel("@General_File"))
                If result = System.Windows.Forms.DialogResult.OK Then
                    ActionId = design.File.Id
                    ActionTree.RefreshChildren(Tree, Id, Type)
                End If
                Return result
            End Using
        End Function

        ''' <summary>The form of the file Id on its file type's design form; saved, its node shows the new title.</summary>
        Private Function EditProperties() As System.Windows.Forms.DialogResult
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            Dim file As Global.GartaNia.Fundamentals.Model.File = If(CurrentFile, Global.GartaNia.Fundamentals.Model.File.LoadById(provider, Id))
            If file Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            Dim fileType As Global.GartaNia.Fundamentals.Model.FileType = Global.GartaNia.Fundamentals.Model.FileType.LoadById(provider, file.TypeId)
            Dim form As Global.GartaNia.Fundamentals.Model.MetaForms.Form = If(fileType Is Nothing, Nothing, Global.GartaNia.Functions.MetaFormCache.MetaForm(provider, fileType.DesignId))
            Using design As Global.GartaNia.Client.UserInterface.Designer.FileFormDesign = GetDesign(form, file, Global.GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.Edit)
                Dim result As System.Windows.Forms.DialogResult = Global.GartaNia.Client.CommonFunctions.OpenGartaniaObjectDocument(design.Key, design, Global.GartaNia.Client.Label.GetLabel("@General_File"))
                If result = System.Windows.Forms.DialogResult.OK Then
                    ActionId = file.Id
                    ActionTree.RefreshParentOf(Tree, file.Id, Global.GartaNia.Fundamentals.Enums.NodeType.File)
                End If
                Return result
            End Using
        End Function
    End Class

    ''' <summary>
    ''' The file folder jobs: NewFileFolder opens a new folder's form under the node Id/Type and
    ''' leaves the saved folder in CurrentFileFolder (and its id in ActionId); FileFolderAction opens
    ''' the form of the folder Id (its properties: its name and description).
    ''' </summary>
    Partial Public Class FileFolderAction
        Inherits ActionBase

        Public Property CurrentFileFolder As Global.GartaNia.Fundamentals.Model.FileFolder

        Protected Overrides Function ExecuteJob() As System.Windows.Forms.DialogResult
            Dim folder As Global.GartaNia.Fundamentals.Model.FileFolder
            If Job = Global.GartaNia.Fundamentals.Enums.Job.FileFolderAction Then
                folder = Global.GartaNia.Fundamentals.Model.FileFolder.LoadById(Global.GartaNia.Client.Common.MyApplication.Provider, Id)
                If folder Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            ElseIf Job = Global.GartaNia.Fundamentals.Enums.Job.NewFileFolder OrElse Job = Global.GartaNia.Fundamentals.Enums.Job.FileFolderCreate Then
                folder = Global.GartaNia.Fundamentals.Model.FileFolder.Create(Global.GartaNia.Client.Common.MyApplication.Provider)
                folder.ParentId = Id
                folder.ParentType = Type
            Else
                Return System.Windows.Forms.DialogResult.Cancel
            End If
            Using editField As New Global.GartaNia.Client.UserInterface.FileFolder.FileFolderEditField(folder, Nothing)
                Dim result As System.Windows.Forms.DialogResult = Global.GartaNia.Client.CommonFunctions.OpenGartaniaObjectDocument("FileFolder_New", editField, Global.GartaNia.Client.Label.GetLabel("@FileFolder"))
                If result = System.Windows.Forms.DialogResult.OK Then
                    CurrentFileFolder = editField.FileFolder
                    ActionId = editField.FileFolder.Id
                    ActionTree.RefreshChildren(Tree, folder.ParentId, folder.ParentType)
                End If
                Return result
            End Using
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client
    ''' <summary>The document jobs of the client that the wizards call.</summary>
    Partial Public NotInheritable Class CommonDocumentAction
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Opens the form of document (its document type's design form) modally over owner, after
        ''' waiting officeDocumentSleep milliseconds (so that an Office window can let go first).
        ''' OK when the user saved; the document then holds the entered values and, with
        ''' saveToDatabase, is saved. actionType tells what was done.
        ''' </summary>
        Public Shared Function Document_Edit(document As Global.GartaNia.Fundamentals.Model.Document, owner As System.Windows.Forms.Form, officeDocumentSleep As Integer, isModal As Boolean, hidePermissions As Boolean, parentNode As Object,
                                             saveToDatabase As Boolean, isNewVersion As Boolean, Optional ByRef actionType As ActionModel.Action.ActionType = ActionModel.Action.ActionType.None,
                                             Optional openFormMode As UserInterface.Designer.NewModelFormDesignBase.OpenFormMode = UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.Edit,
                                             Optional useSaveLabel As Boolean = False, Optional isCheckIn As Boolean = False, Optional callback As Object = Nothing, Optional isFromWorkflow As Boolean = False) As System.Windows.Forms.DialogResult
            If document Is Nothing Then Return System.Windows.Forms.DialogResult.Cancel
            If officeDocumentSleep > 0 Then System.Threading.Thread.Sleep(officeDocumentSleep)
            Dim form As Global.GartaNia.Fundamentals.Model.MetaForms.Form = Nothing
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            Dim documentType As Global.GartaNia.Fundamentals.Model.DocumentType = Global.GartaNia.Fundamentals.Model.DocumentType.LoadById(provider, document.DocumentTypeId)
            If documentType IsNot Nothing Then form = Global.GartaNia.Functions.MetaFormCache.MetaForm(provider, documentType.DesignId)
            Using design As New UserInterface.Designer.DocumentFormDesign(document, form, saveToDatabase) With {.UseSaveLabelForCreateButton = useSaveLabel, .TypeOpenForm = openFormMode}
                Dim result As System.Windows.Forms.DialogResult = CommonFunctions.OpenGartaniaObjectDocument("Document_" & document.Id.ToString(), design, Label.GetLabel("@General_Document"), owner)
                actionType = If(result = System.Windows.Forms.DialogResult.OK, ActionModel.Action.ActionType.Edit, ActionModel.Action.ActionType.None)
                Return result
            End Using
        End Function

        ''' <summary>
        ''' When titles must be unique in a file (uniqueTitlesSetting UniqueDocumentTitles_MustBeUnique,
        ''' or ..._MustBeUniqueTitlesAndExtensionCombined for documents of the same extension), adds
        ''' " (2)", " (3)", ... to the title of document until no other document of its file has it.
        ''' </summary>
        Public Shared Sub CheckAndChangeNameIfNeeded(document As Global.GartaNia.Fundamentals.Model.Document, uniqueTitlesSetting As Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
            If document Is Nothing Then Return
            Dim withExtension As Boolean = (uniqueTitlesSetting = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined)
            If uniqueTitlesSetting <> Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_MustBeUnique AndAlso Not withExtension Then Return
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing OrElse document.FileId <= 0 Then Return
            Dim titles As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(provider, document.FileId, Global.GartaNia.Fundamentals.Enums.NodeType.File, Global.GartaNia.Fundamentals.Enums.NodeType.Document, showDocuments:=True)
                Dim documentNode As Global.GartaNia.Fundamentals.Model.Nodes.Document = TryCast(node, Global.GartaNia.Fundamentals.Model.Nodes.Document)
                If documentNode Is Nothing OrElse documentNode.Id = document.Id Then Continue For
                If withExtension AndAlso Not String.Equals(documentNode.Extension, document.Extension, StringComparison.OrdinalIgnoreCase) Then Continue For
                titles.Add(documentNode.Name)
            Next
            Dim baseTitle As String = document.Title
            Dim number As Integer = 2
            While titles.Contains(document.Title)
                document.Title = String.Format("{0} ({1})", baseTitle, number)
                number += 1
            End While
        End Sub
    End Class

    Namespace WebService
        ''' <summary>The provider the client's web-service requests go through.</summary>
        Public NotInheritable Class WSRequest
            Private Sub New()
            End Sub

            Public Shared Property Provider As Global.GartaNia.Fundamentals.Model.Provider
        End Class
    End Namespace

    Namespace Forms
        ''' <summary>The picture an error window shows beside its message.</summary>
        Public Enum ExceptionMessageDialogImage
            [Error]
            FatalError
            Information
            InformationDialogImage
            ProgramExceptionDialogImage
            SecurityExceptionDialogImage
            [Stop]
            UserExceptionDialogImage
            Waring_All
            Warning
            WebServerOfflineDialogImage
        End Enum

        ''' <summary>
        ''' Shows an error: its message, the matching system picture, and its details (the full
        ''' exception text) below.
        ''' </summary>
        Partial Public Class ExceptionMessage
            Inherits System.Windows.Forms.Form

            Public Sub New(ex As Exception, Optional dialogImage As ExceptionMessageDialogImage = ExceptionMessageDialogImage.Error)
                Me.New(If(ex Is Nothing, String.Empty, ex.Message), If(ex Is Nothing, String.Empty, ex.ToString()), dialogImage)
            End Sub

            Public Sub New(message As String, Optional details As String = "", Optional dialogImage As ExceptionMessageDialogImage = ExceptionMessageDialogImage.Error)
                Text = Label.GetLabel("@General_GartaNia")
                Size = New System.Drawing.Size(520, 320)
                StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
                Me.DialogImage = dialogImage
                Dim detailsBox As New System.Windows.Forms.TextBox() With {.Multiline = True, .ReadOnly = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both, .Dock = System.Windows.Forms.DockStyle.Fill, .Text = details}
                Dim picture As New System.Windows.Forms.PictureBox() With {.Dock = System.Windows.Forms.DockStyle.Left, .Width = 48, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage, .Image = SystemPicture(dialogImage).ToBitmap()}
                Dim messageLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Text = message}
                Dim top As New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 56}
                top.Controls.Add(messageLabel)
                top.Controls.Add(picture)
                Dim closeButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Label.GetLabel("@General_Close"), .DialogResult = System.Windows.Forms.DialogResult.OK}
                Controls.Add(detailsBox)
                Controls.Add(top)
                Controls.Add(closeButton)
                AcceptButton = closeButton
                Me.Message = message
            End Sub

            Public ReadOnly Property Message As String
            Public ReadOnly Property DialogImage As ExceptionMessageDialogImage

            Private Shared Function SystemPicture(dialogImage As ExceptionMessageDialogImage) As System.Drawing.Icon
                Select Case dialogImage
                    Case ExceptionMessageDialogImage.Information, ExceptionMessageDialogImage.InformationDialogImage
                        Return System.Drawing.SystemIcons.Information
                    Case ExceptionMessageDialogImage.Warning, ExceptionMessageDialogImage.Waring_All, ExceptionMessageDialogImage.WebServerOfflineDialogImage, ExceptionMessageDialogImage.UserExceptionDialogImage
                        Return System.Drawing.SystemIcons.Warning
                    Case ExceptionMessageDialogImage.SecurityExceptionDialogImage
                        Return System.Drawing.SystemIcons.Shield
                    Case Else
                        Return System.Drawing.SystemIcons.Error
                End Select
            End Function
        End Class
    End Namespace
End Namespace

Namespace Global.GartaNia.Client.Icons
    ''' <summary>What a document's picture shows: its image, extension, size and marks.</summary>
    Partial Public Class DocumentImageParams
        Public Property ImageEnum As Global.GartaNia.Fundamentals.Enums.Images
        Public Property Extension As String = String.Empty
        Public Property ImageResolution As Global.GartaNia.Fundamentals.Enums.ImageResolution = Global.GartaNia.Fundamentals.Enums.ImageResolution.r16x16
        Public Property IsShortcut As Boolean
        Public Property IsLocked As Boolean
        Public Property IsConfidential As Boolean
        Public Property CertifiedBySigning As Boolean
        Public Property ConvertToBlackAndWhite As Boolean
    End Class

    ''' <summary>The pictures of documents.</summary>
    Partial Public NotInheritable Class DocumentImages
        Private Sub New()
        End Sub

        ''' <summary>The document's picture of the given size; grey when ConvertToBlackAndWhite.</summary>
        Public Shared Function GetBitmapForDocument(parameters As DocumentImageParams) As System.Drawing.Bitmap
            Dim bitmap As System.Drawing.Bitmap = Global.GartaNia.Client.Images.GetBitmap(parameters.ImageEnum, parameters.Extension, parameters.ImageResolution)
            If parameters.ConvertToBlackAndWhite Then
                For x As Integer = 0 To bitmap.Width - 1
                    For y As Integer = 0 To bitmap.Height - 1
                        Dim c As System.Drawing.Color = bitmap.GetPixel(x, y)
                        Dim grey As Integer = CInt(c.R * 0.3 + c.G * 0.59 + c.B * 0.11)
                        bitmap.SetPixel(x, y, System.Drawing.Color.FromArgb(c.A, grey, grey, grey))
                    Next
                Next
            End If
            Return bitmap
        End Function

        ''' <summary>As GetBitmapForDocument(parameters); the picture follows parameters, which the caller took from source.</summary>
        Public Shared Function GetBitmapForDocument(parameters As DocumentImageParams, source As Object) As System.Drawing.Bitmap
            Return GetBitmapForDocument(parameters)
        End Function
    End Class
End Namespace

Namespace Global.GartaNia.Client.UserInterface.Import
    ''' <summary>The limit on the number of documents the import puts into one location.</summary>
    Partial Public NotInheritable Class ImportWizard

        ''' <summary>The most documents one file or folder may hold after an import.</summary>
        Public Const MaxCountOfDocumentsInLocation As Integer = 10000

        ''' <summary>The number of documents directly in location.</summary>
        Public Shared Function GetExistedDocumentsCount(location As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase) As Integer
            If location Is Nothing OrElse Global.GartaNia.Client.Common.MyApplication.Provider Is Nothing Then Return 0
            Dim count As Integer = 0
            For Each node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In Global.GartaNia.Fundamentals.Model.Nodes.NodeBase.LoadTreeLevel(Global.GartaNia.Client.Common.MyApplication.Provider, location.Id, location.NodeType, Global.GartaNia.Fundamentals.Enums.NodeType.Document, showDocuments:=True)
                If TypeOf node Is Global.GartaNia.Fundamentals.Model.Nodes.Document Then count += 1
            Next
            Return count
        End Function

        Public Shared Sub ShowMessageAboutMaxDocumentRestriction(owner As System.Windows.Forms.IWin32Window)
            Global.GartaNia.Client.Common.MyApplication.MsgBox(Global.GartaNia.Client.Label.GetLabel("@Import_MaxDocumentsInLocation", MaxCountOfDocumentsInLocation.ToString()), MsgBoxStyle.Exclamation, Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), owner)
        End Sub
    End Class
End Namespace
