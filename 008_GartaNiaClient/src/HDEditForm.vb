' Edits a home-directory path: the global home directory list setting, or that user's fixed home
' directory when a User is assigned. Load picks the mode by whether User is Nothing and fills the
' text box from the matching source. Save writes the text back to that same source and closes the
' form. The TextChanged check enables or disables Save, and Ctrl+S goes through the Save handler
' only while Save is enabled. User must be set before the form loads for user mode to apply.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses

Public Class HDEditForm
    Inherits GartaNiaBaseForm

    Private _user As Users.User
    Public Property User() As Users.User
        Get
            Return _user
        End Get
        Set(value As Users.User)
            _user = value
        End Set
    End Property

    Private Sub HDGlobalSettingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.Text = Label.GetLabel("@General_HDGlobalSetting")

        'Translate controls manually

        SettingLabelX.Text = Label.GetLabel("@General_HomeDirectoryList")
        AttentionLabelX.Text = Label.GetLabel("@General_AccountTag")

        'Translate buttons
        CloseButtonItem.Text = Label.GetLabel("@General_Close")
        SaveButtonItem.Text = Label.GetLabel("@General_Save")

        'Translate tooltips
        CloseButtonItem.Tooltip = Label.GetLabel("@General_Cancel")
        SaveButtonItem.Tooltip = Label.GetLabel("@General_Save")


        HDFolderBrowserDialog.Description = Label.GetLabel("@General_SelectGlobalHDFolder")

        'Set global/user setting.
        Dim fullPaths As String = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.GetHomeDirList).Value, GartaNia.Fundamentals.Model.Setting.StringValue).Value(TypeSetting.StringValue)
        SettingTextBoxX.Text = fullPaths

        ' User mode overrides the global labels, title and text set above, so this block must stay
        ' after them.
        If Not Me.User Is Nothing Then
            AttentionLabelX.Visible = False
            SettingLabelX.Text = Label.GetLabel("@General_FixedHomeDirectory")
            Me.Text = Label.GetLabel("@General_FixedHomeDirectory")
            SettingTextBoxX.Text = User.HomeDirFixed
            HDFolderBrowserDialog.Description = Label.GetLabel("@General_SelectFixedHDFolder")
        End If

    End Sub


    Private Sub CloseButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButtonItem.Click

        Me.Close()

    End Sub

    Private Sub SaveButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButtonItem.Click

        If Me.User Is Nothing Then
            ' Global mode: the text is stored into the shared setting object and then persisted
            ' with its own Save.
            Dim globalSetting As GartaNia.Fundamentals.Model.Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.GetHomeDirList)
            globalSetting.Value.SetValueString(TypeSetting.StringValue) = SettingTextBoxX.Text
            globalSetting.Value.Save()
        Else '-- user specific folder
            Me.User.HomeDirFixed = SettingTextBoxX.Text
            Me.User.Save(CallerSource.GUI, UserSaveSourceCaller.GuiSource)
        End If

        Me.Close()

    End Sub

    Private Sub HDGlobalSettingForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        'Process key events
        If e.Control And e.KeyCode = Keys.S AndAlso SaveButtonItem.Enabled Then
            SaveButtonItem_Click(SaveButtonItem, EventArgs.Empty)
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub BrowseButtonX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButtonX.Click

        'Selects the home directory folder
        HDFolderBrowserDialog.SelectedPath = SettingTextBoxX.Text

        If HDFolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            SettingTextBoxX.Text = HDFolderBrowserDialog.SelectedPath
        End If

    End Sub

    Private Sub SettingTextBoxX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SettingTextBoxX.TextChanged

        ' Backslashes and colons become underscores before the file-name check, so separators and
        ' a drive colon pass while anything else CheckFileName rejects disables Save; for example
        ' "C:\Home" is checked as "C__Home".
        If Not StringHelperFunctions.String.CheckFileName(SettingTextBoxX.Text.Replace("\", "_").Replace(":", "_")) Then
            PathErrorProvider.SetError(SettingTextBoxX, Label.GetLabel("@HDEditForm_ProhibitedSymbols"))
            SaveButtonItem.Enabled = False
        Else
            PathErrorProvider.SetError(SettingTextBoxX, String.Empty)
            SaveButtonItem.Enabled = True
        End If

    End Sub

End Class
