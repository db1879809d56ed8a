' A dialog that lets the current user pick a new home directory, then checks it and saves it. The
' constructor shows the current directory, and an optional error message, and keeps Save off until
' the user types. Save checks the folder and its two working subfolders, stores the path through
' User, reloads it, clears the user cache and closes. Closing by any route goes through
' FormClosing, which asks about unsaved edits.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports Gartania.Functions
Imports Gartania.Functions.File
Imports GartaNia.Client.Common

Public Class EditCurrentUserHDForm


    ''' <summary>
    ''' Set by any edit of the new-directory box and cleared only after a successful save. CanClose
    ''' reads it to decide whether to prompt.
    ''' </summary>
    Private _ValueIsChanged As Boolean = False
#Region "Constructor"
    ''' <summary>
    ''' With no message, the error label is hidden and its height is taken off the form so no blank
    ''' band remains.
    ''' </summary>
    Sub New(Optional ByVal hdErrorMessage As String = "")

        ' This call is required by the designer.
        InitializeComponent()
        If String.IsNullOrEmpty(hdErrorMessage) Then
            Me.HDErrorLabel.Visible = False
            Me.Height = Me.Height - Me.HDErrorLabel.Height
        Else
            Me.HDErrorLabel.Visible = True
            Me.HDErrorLabel.Text = hdErrorMessage
        End If
        SetLabels()
        ' An empty stored home directory is shown as the default path, with its environment
        ' variable left unexpanded.
        If String.IsNullOrEmpty(MyApplication.Provider.CurrentUser.HomeDirectory) Then
            Me.OldHDTextBox.Text = "%LOCALAPPDATA%\Gartania\HD"
        Else
            Me.OldHDTextBox.Text = MyApplication.Provider.CurrentUser.HomeDirectory
        End If
        Me.SaveButtonItem.Enabled = False

    End Sub
#End Region
#Region "Properties"
    Private Property ValueIsChanged As Boolean
        Get
            Return _ValueIsChanged
        End Get
        Set(value As Boolean)
            _ValueIsChanged = value
        End Set
    End Property
#End Region
#Region "Privates"
    ''' <summary>
    ''' Escape closes through Close, so FormClosing still asks about unsaved edits. The key is
    ''' passed on to base handling either way.
    ''' </summary>
    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As Windows.Forms.Message,
                                                         ByVal keyData As System.Windows.Forms.Keys) As Boolean


        Dim e As New System.Windows.Forms.KeyEventArgs(keyData)

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@General_ChangeHomeDirectory")
        Me.CancelButtonItem.Text = Label.GetLabel("@General_Close")
        Me.SaveButtonItem.Text = Label.GetLabel("@General_Save")
        Me.OldHDLabel.Text = Label.GetLabel("@General_OldHomeDirectory")
        Me.NewHDLabel.Text = Label.GetLabel("@General_NewHomeDirectory")
    End Sub
    ''' <summary>
    ''' Returns True to let the form close. A dialog result other than Cancel, Yes or No falls
    ''' through the Select and returns the Boolean default False, which keeps the form open.
    ''' </summary>
    Private Function CanClose() As Boolean
        If Not Me.ValueIsChanged Then Return True


        Select Case GartaNiaObjectDocumentBase.GetAction("", "", Me)
            Case System.Windows.Forms.DialogResult.Cancel
                Return False
            Case System.Windows.Forms.DialogResult.Yes
                ' Yes runs the save handler, and the close goes ahead only if the save succeeded.
                SaveButtonItem_Click(Nothing, Nothing)
                Return Not Me.ValueIsChanged
            Case System.Windows.Forms.DialogResult.No
                Return True
        End Select
    End Function

    Private Sub CancelButtonItem_Click(sender As Object, e As EventArgs) Handles CancelButtonItem.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Each check stops at its first failure, shows the error on the text box and leaves
    ''' ValueIsChanged set, so choosing Yes in CanClose keeps the form open.
    ''' </summary>
    Private Sub SaveButtonItem_Click(sender As Object, e As EventArgs) Handles SaveButtonItem.Click
        ErrorProvider1.Clear()
        Dim HD As String = Me.NewHDTextBox.Text.Trim
        If String.IsNullOrEmpty(hd) Then
            ErrorProvider1.SetError(Me.NewHDTextBox, Label.GetLabel("@General_NewHomeDirectoryMustBeSet"))
            Exit Sub
        End If
        ' Environment variables in the entered path are expanded, with the anonymous-user flag
        ' passed in, before the folder is checked or created.
        If Not CheckExistsOrCreateFolder(GartaNia.Fundamentals.Model.Users.User.ParsePathWithEnvironmentVariables(HD, (MyApplication.Provider.CurrentUser.UserType = UserType.Anonymous))) Then
            ErrorProvider1.SetError(Me.NewHDTextBox, Label.GetLabel("@General_FolderDoesNotExist"))
            Exit Sub
        End If
        If Not MyApplication.ValidateCreate(hd, "") Then
            ErrorProvider1.SetError(Me.NewHDTextBox, Label.GetLabel("@General_UnableToCreateFilesInHomeDir", {hd}))
            Exit Sub
        End If
        ' Both subfolders are checked under the entered path. For example, D:\Data gives
        ' D:\Data\Gartania\Checked Out and D:\Data\Gartania\Read Only.
        If Not MyApplication.ValidateCreate(System.IO.Path.Combine(hd, "Gartania\Checked Out"), "") Then
            ErrorProvider1.SetError(Me.NewHDTextBox, Label.GetLabel("@General_UnableToCreateFilesInCheckOutFolderInHd", {System.IO.Path.Combine(hd, "Gartania\Checked Out")}))
            Exit Sub
        End If
        If Not MyApplication.ValidateCreate(System.IO.Path.Combine(hd, "Gartania\Read Only"), "") Then
            ErrorProvider1.SetError(Me.NewHDTextBox, Label.GetLabel("@General_UnableToCreateFilesInHomeDirReadonlyFolde", {System.IO.Path.Combine(hd, "Gartania\Read Only")}))
            Exit Sub
        End If
        User.SetHomeDirectory(MyApplication.Provider, MyApplication.Provider.UserId, hd)
        ' The user is reloaded so the in-memory value matches what was stored. If the reload
        ' returns Nothing, the trimmed text is used instead.
        Dim Us As User = User.LoadById(My.MyApplication.Provider, My.MyApplication.Provider.UserId, False, False)
        If Not Us Is Nothing Then
            MyApplication.Provider.CurrentUser.HomeDirectory = Us.HomeDirectory

        Else
            MyApplication.Provider.CurrentUser.HomeDirectory = Hd
        End If

        ' The flag is cleared before Close, so the FormClosing check sees no pending edit and
        ' closes without prompting.
        Gartania.CacheHelperFunctions.UserCache.Clear()
        Me.ValueIsChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any change counts as an edit, including text set by Browse or text deleted back to empty.
    ''' </summary>
    Private Sub NewHDTextBox_TextChanged(sender As Object, e As EventArgs) Handles NewHDTextBox.TextChanged
        Me.SaveButtonItem.Enabled = True
        Me.ValueIsChanged = True
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Using browseDlg As New System.Windows.Forms.FolderBrowserDialog
            Dim OkPressed As DialogResult
            OkPressed = browseDlg.ShowDialog(Me)
            If OkPressed = Windows.Forms.DialogResult.OK Then
                Me.NewHDTextBox.Text = browseDlg.SelectedPath
            End If
        End Using
    End Sub

#End Region

    Private Sub EditCurrentUserHDForm_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub

    ''' <summary>
    ''' Focus is set in Shown because the box must be visible to take it.
    ''' </summary>
    Private Sub EditCurrentUserHDForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.NewHDTextBox.Focus()
    End Sub

    ''' <summary>
    ''' Cancels the close whenever CanClose returns False.
    ''' </summary>
    Private Sub EditCurrentUserPictureForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If CanClose() Then Exit Sub
        e.Cancel = True
    End Sub
End Class
