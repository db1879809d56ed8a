' Shows a small form with one button per indexed record kind: documents, files, contacts, users,
' groups, document folders and archive cabinets. Each button's handler asks a Yes/No question with
' a localized text. Only a Yes answer calls DtSearchNoiseList.ReindexByTableId with the
' application's Provider and the TableId that matches the button. The handlers share no state and
' can run in any order or repeatedly. Each call is made directly on the form's thread, so the form
' waits for it to return.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.Enums
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.Common

Namespace UserInterface.Helper


''' <summary>
''' ReindexForm class, form for reindexing module tables
''' </summary>
Public Class ReindexForm
    Inherits GartaNiaBaseForm

#Region "Constructors"

    ''' <summary>
    ''' Captions are set only after InitializeComponent, because the designer code creates the
    ''' buttons that these lines write to.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = MyApplication.GetGartaNiaIcon

        'initialize labels
        Me.ReindexDocumentsButtonX.Text = Label.GetLabel("@ReindexForm_ReindexDocuments")
        Me.ReindexFilesButtonX.Text = Label.GetLabel("@ReindexForm_ReindexFiles")
        Me.ReindexContactsButtonX.Text = Label.GetLabel("@ReindexForm_ReindexContacts")
        Me.ReindexUsersButtonX.Text = Label.GetLabel("@ReindexForm_ReindexUsers")
        Me.ReindexGroupsButtonX.Text = Label.GetLabel("@ReindexForm_ReindexGroups")
        Me.ReindexFileFoldersButtonX.Text = Label.GetLabel("@ReindexForm_ReindexDocumentFolders")
        ' The archive cabinet caption comes from a General key rather than a ReindexForm key, so
        ' it shares its text with other screens using that key.
        Me.ReindexOuFoldersButtonX.Text = Label.GetLabel("@General_ReindexArchiveCabinets")
        ' The window title is localized last and is independent of the button captions.
        Me.Text = Label.GetLabel("@ReindexForm_ReindexForm")

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' reindex documents
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexDocumentsButtonX_Click(sender As Object, e As EventArgs) Handles ReindexDocumentsButtonX.Click
        ' The message box has no title, and any answer other than Yes leaves the index untouched.
        If MsgBox(Label.GetLabel("@ReindexForm_ConfirmReindexDocuments"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            ' TableId.Document tells ReindexByTableId which table to rebuild; every handler makes
            ' this same call with a different TableId.
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.Document)
        End If

    End Sub

    ''' <summary>
    ''' reindex contacts
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexContactsButtonX_Click(sender As Object, e As EventArgs) Handles ReindexContactsButtonX.Click
        If MsgBox(Label.GetLabel("@ReindexForm_ConfirmReindexContacts"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            ' Rebuilds the contact table index.
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.Contact)
        End If
    End Sub

    ''' <summary>
    ''' reindex files
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexFilesButtonX_Click(sender As Object, e As EventArgs) Handles ReindexFilesButtonX.Click
        ' The confirmation key is looked up exactly as spelled here, so the label store needs an
        ' entry under this spelling.
        If MsgBox(Label.GetLabel("@ReindexForm_ConfrimReindexFiles"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.File)
        End If
    End Sub

    ''' <summary>
    ''' reindex groups
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexGroupsButtonX_Click(sender As Object, e As EventArgs) Handles ReindexGroupsButtonX.Click
        If MsgBox(Label.GetLabel("@ReindexForm_ConfirmReindexGroups"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            ' Groups map to TableId.UserGroup, not to a separate group id.
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.UserGroup)
        End If
    End Sub

    ''' <summary>
    ''' reindex users
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexUsersButtonX_Click(sender As Object, e As EventArgs) Handles ReindexUsersButtonX.Click
        If MsgBox(Label.GetLabel("@ReindexForm_ConfirmReindexUsers"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            ' Rebuilds the user table index.
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.User)
        End If
    End Sub

    ''' <summary>
    ''' reindex folders
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexFileFoldersButtonX_Click(sender As Object, e As EventArgs) Handles ReindexFileFoldersButtonX.Click
        ' Although the caption speaks of document folders, the call below uses TableId.Folder.
        If MsgBox(Label.GetLabel("@ReindexForm_ConfirmReindexFileFolders"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.Folder)
        End If
    End Sub

    ''' <summary>
    ''' close form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        ' Closing the form does not stop or undo a reindex, since each call has already returned
        ' before another click can be handled.
        Me.Close()
    End Sub

    Private Sub ReindexForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the size to zero hides the button from view without disabling or removing it, so
        ' its Click handler stays connected.
        Me.CloseButton.Size = New System.Drawing.Size(0, 0)
    End Sub

    ''' <summary>
    ''' reindex archive cabinet folders
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ReindexOuFoldersButtonX_Click(sender As Object, e As EventArgs) Handles ReindexOuFoldersButtonX.Click
        ' This prompt also uses a General label key, matching the caption set in the constructor.
        If MsgBox(Label.GetLabel("@General_ConfirmArchiveAC"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
            ' Archive cabinets are reindexed through TableId.OrganizationUnit.
            Fundamentals.Model.dtSearch.DtSearchNoiseList.ReindexByTableId(My.MyApplication.Provider, TableId.OrganizationUnit)
        End If
    End Sub


#End Region

End Class
End Namespace
