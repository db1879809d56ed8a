' Lists every enabled user with their home-directory type and path, and lets the user edit a
' user's fixed directory, edit the global pattern, or clear a fixed directory. On load the form
' localizes its captions, assigns hotkeys and fills the grid. Each action that can change data
' ends by calling UpdateGrid, which reloads all users from the provider and rebinds the grid, so
' the rows always reflect saved state rather than in-memory edits. SelectedUser maps the first
' selected grid row to its User through the binding source, and the toolbar's enabled state
' follows it.
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Users.UserExtensions
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.Label
Imports GartaNia.Fundamentals.Model

Public Class HDManagerForm
    Inherits UserInterface.BaseClasses.GartaNiaBaseForm
    Implements IHotKeysDefinable


    Public Sub New()
        InitializeComponent()
        Icon = Common.MyApplication.GetGartaNiaIcon
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row is selected; callers check for this before acting on the user.
    ''' </summary>
    Private ReadOnly Property SelectedUser As User
        Get
            If UserListDataGridView.SelectedRows.Count = 0 Then
                Return Nothing
            End If
            ' The grid row index is used directly as the binding source position, because the grid
            ' is bound to UserListBindingSource.
            Return DirectCast(UserListBindingSource(UserListDataGridView.SelectedRows(0).Index), User)
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt from scratch on every UpdateGrid call and used as the binding source's data.
    ''' </summary>
    Private _UserList As GartaNiaObjectList(Of User)

    Private Sub HDManagerForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = GetLabel("@General_HDManager")

        UpdateColumnsAndLabels()

        SetHotKeys()

        UpdateGrid()
    End Sub

    Private Sub UpdateColumnsAndLabels()
        UserListDataGridView.Columns("UserName").HeaderText = GetLabel("@Contacts_ContactName")
        UserListDataGridView.Columns("Account").HeaderText = GetLabel("@General_Account")
        UserListDataGridView.Columns("HDType").HeaderText = GetLabel("@General_HDType")
        UserListDataGridView.Columns("Homedirectory").HeaderText = GetLabel("@General_HomeDirectory")

        EditButtonItem.Text = GetLabel("@General_EditFixed")
        EditGlobalButtonItem.Text = GetLabel("@General_EditGlobalSetting")
        RefreshButtonItem.Text = GetLabel("@General_Refresh")
        ClearButtonItem.Text = GetLabel("@General_ClearFixed")
        CloseButtonItem.Text = GetLabel("@General_Close")

        EditButtonItem.Tooltip = GetLabel("@General_EditFixed")

        HelpButtonItem.Text = GetLabel("@General_Help")
        HelpButtonItem.ButtonDescription = GetLabel("@General_HDManagerHelp")

        ' The global pattern caption is built here and rebuilt after the global setting is edited.
        UpdateGlobalSrttingLabel()

        MainDotNetBar.Update()
    End Sub

    Private Sub UpdateGlobalSrttingLabel()

        ' The setting's value is cast to StringValue and its string entry is read; the pattern is
        ' shown as it is, without being applied to any user.
        Dim Pattern As String = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.HomeDirectoryPattern).Value, StringValue).Value(TypeSetting.StringValue)

        GlobalSettingLabelX.Text = GetLabel("@General_HDGlobalSettingPattern") & " " & Pattern
    End Sub

    Private Sub UpdateGrid()

        Dim userList = User.LoadAll(Common.MyApplication.Provider)

        ' Disabled users are filtered out. The query runs lazily and is materialized by AddRange
        ' below.
        Dim onlyActiveUsers = From p In userList Where p.Disabled = False

        _UserList = New GartaNiaObjectList(Of User)
        _UserList.AddRange(onlyActiveUsers)

        ' Replacing the data source creates a new list each time, so the grid's selection is
        ' reset.
        UserListBindingSource.DataSource = _UserList
    End Sub

    Private Sub CloseButtonItem_Click(sender As Object, e As EventArgs) Handles CloseButtonItem.Click
        Close()
    End Sub

    Private Sub UserListDataGridView_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles UserListDataGridView.CellFormatting
        ' Only the HDType column is reformatted: its raw enum value is replaced with a localized
        ' display string.
        If UserListDataGridView.Columns(e.ColumnIndex).Name = "HDType" Then
            Dim user = DirectCast(UserListBindingSource(e.RowIndex), User)
            e.Value = EnumValueToLabel.EnumValueToString(user.HDType)
        End If
    End Sub

    Private Sub EditButtonItem_Click(sender As Object, e As EventArgs) Handles EditButtonItem.Click
        Dim editForm As New HDEditForm
        ' Edit is enabled only while a row is selected, so a user is normally assigned here.
        editForm.User = SelectedUser
        editForm.ShowDialog()

        UpdateGrid()
    End Sub

    Private Sub UserListDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles UserListDataGridView.SelectionChanged
        RefreshBarItemsState()
    End Sub

    Private Sub RefreshBarItemsState()
        ' Edit starts disabled and is enabled only when a user is selected. Clear is updated only
        ' in that case and keeps its previous state otherwise.
        EditButtonItem.Enabled = False

        If SelectedUser IsNot Nothing Then
            EditButtonItem.Enabled = True
            ' Clear is offered only for users whose home directory type is Fixed.
            ClearButtonItem.Enabled = (SelectedUser.HDType = HomeDirectoryType.Fixed)
        End If
    End Sub

    Private Sub EditGlobalButtonItem_Click(sender As Object, e As EventArgs) Handles EditGlobalButtonItem.Click
        ' No user is assigned, which separates the global edit from the per-user edit.
        Dim editForm As New HDEditForm
        editForm.ShowDialog()

        UpdateGrid()
        UpdateGlobalSrttingLabel()
    End Sub

    Private Sub ClearButtonItem_Click(sender As Object, e As EventArgs) Handles ClearButtonItem.Click
        ' Clear may still be enabled with no selection, so this guard stops the handler from
        ' running then.
        If SelectedUser Is Nothing Then Exit Sub

        If MsgBox(GetLabel("@General_ConfirmHDFixedDelete"), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

            ' An empty string stands for "no fixed directory". The user is saved at once and the
            ' grid is then reloaded from storage.
            SelectedUser.HomeDirFixed = ""
            SelectedUser.Save(CallerSource.User, UserSaveSourceCaller.AdjustingNode)

            UpdateGrid()
        End If
    End Sub

    Private Sub HDManagerForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub RefreshButtonItem_Click(sender As Object, e As EventArgs) Handles RefreshButtonItem.Click
        UpdateGrid()
    End Sub

    Private Sub HelpButtonItem_Click(sender As Object, e As EventArgs) Handles HelpButtonItem.Click
        CommonFunctions.ShowHelp("HDManager")
    End Sub

#Region "IHot..."
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCutAndRewriteToolTip(EditGlobalButtonItem, HotKey.HotKeyAction.EditGlobalSetting)
        HotKeysManager.SetShortCutAndRewriteToolTip(ClearButtonItem, HotKey.HotKeyAction.ClearFixed)
        HotKeysManager.SetShortCutAndRewriteToolTip(HelpButtonItem, HotKey.HotKeyAction.Help)
        HotKeysManager.SetShortCutForCloseButton(CloseButtonItem)
        HotKeysManager.SetShortCutForRefreshButton(RefreshButtonItem)
    End Sub
#End Region
End Class
