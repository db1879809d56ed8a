' A search box user control: a label, a text box and a split button whose sub items are added at
' runtime with localized captions. The search button is enabled only while the text box has text.
' Enter or the QuickSearch hotkey raise SearchButtonClick, and the sub items raise
' FirstSubButtonClick or QuickSearchClick. The sub items exist only after Load has run with a
' shared provider set, so SetSearchButtonSubitemsType must be called after that.
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Model.HotKeys.HotKey

Public Class SearchControl : Implements GartaNia.Client.UserInterface.Forms.IHotKeysDefinable

    Public Event SearchButtonClick(sender As Object, e As EventArgs)
    Public Event FirstSubButtonClick(sender As Object, e As EventArgs)
    Public Event QuickSearchClick(sender As Object, e As EventArgs)

    Friend WithEvents CaseTitleSearchButton As ToolStripMenuItem
    Friend WithEvents AccountSearchButton As ToolStripMenuItem
    Friend WithEvents QuickSearchButton As ToolStripMenuItem

    Public Property Label As String
        Get
            Return SearchLabel.Text
        End Get
        Set(value As String)
            SearchLabel.Text = value
        End Set
    End Property

    Public Property Text As String
        Get
            Return SearchTextBox.Text
        End Get
        Set(value As String)
            SearchTextBox.Text = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SearchControl_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchLabel.KeyDown, SearchButton.KeyDown, SearchTextBox.KeyDown, Me.KeyDown
        ' Only the first action mapped to the pressed keys is used. Any action other than
        ' QuickSearch leaves the key unhandled.
        Dim lisKeys As List(Of HotKeyAction) = GetListActionsByKeyEventArgs(e.KeyData)
        Dim hkAction As HotKeyAction = Nothing

        If Not lisKeys Is Nothing AndAlso lisKeys.Count > 0 Then
            hkAction = lisKeys(0)

            Select Case hkAction
                Case HotKeyAction.QuickSearch
                    RaiseEvent SearchButtonClick(sender, e)
                    ' Suppressing the key press keeps the hotkey character from reaching the text
                    ' box.
                    e.SuppressKeyPress = True
                    e.Handled = True
            End Select
        End If

    End Sub

    Private Sub SearchControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Skipped in the designer and when no provider exists, because labels and hotkeys need the
        ' provider.
        If Not Me.DesignMode AndAlso Not Fundamentals.Model.Settings.SharedProvider Is Nothing Then
            AddSubItems()
            SetLabels()

            SetHotKeys()
        End If
    End Sub

    Private Sub SetLabels()
        If Not Me.DesignMode AndAlso Not Fundamentals.Model.Settings.SharedProvider Is Nothing Then
            ' Sets the text box through the Text property. The resulting TextChanged disables the
            ' search button until the user types.
            Me.Text = String.Empty
        End If
    End Sub

    Public Sub SetHotKeys() Implements Client.UserInterface.Forms.IHotKeysDefinable.SetHotKeys
        ' Only the tooltip shows the QuickSearch shortcut. The key itself is handled in
        ' SearchControl_KeyDown.
        Client.UserInterface.Forms.HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(SearchButton.MainButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.QuickSearch)
    End Sub

    Private Sub AddSubItems()
        ' Assigning these WithEvents fields attaches their Handles clauses below.
        Me.CaseTitleSearchButton = SearchButton.AddSubItem(GartaNia.Client.Label.GetLabel("@CaseTitleNumb"))
        Me.QuickSearchButton = SearchButton.AddSubItem(GartaNia.Client.Label.GetLabel("@FullSearch"))
        Me.AccountSearchButton = SearchButton.AddSubItem(GartaNia.Client.Label.GetLabel("@General_Account"))
    End Sub

    Private Sub SearchTextBox_TextChanged(sender As Object, e As EventArgs) Handles SearchTextBox.TextChanged
        SearchButton.Enabled = Not String.IsNullOrEmpty(SearchTextBox.Text)
    End Sub

    Private Sub SearchButton_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        RaiseEvent SearchButtonClick(sender, e)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Decodes keyData into key and modifiers, e.g. Keys.Control Or Keys.A gives KeyCode A with
        ' Control True.
        Dim e As New KeyEventArgs(keyData)
        If e.KeyCode = Keys.A AndAlso e.Control Then
            Me.SearchTextBox.SelectAll()
        End If

        If e.KeyCode = Keys.Enter Then
            Me.SearchButton.PerformClick()
        End If

        ' Keys are always passed on to the base, so neither shortcut consumes them here.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' CaseTitleNumber hides the account item, and Account hides the case title item. Other values
    ''' change nothing. Hidden items are never shown again, so a later call with the other type
    ''' leaves both hidden.
    ''' </summary>
    Public Sub SetSearchButtonSubitemsType(type As SearchUserControl.SearchSubItemsType)
        If type = SearchUserControl.SearchSubItemsType.CaseTitleNumber Then
            CaseTitleSearchButton.Tag = type
            QuickSearchButton.Tag = type
            AccountSearchButton.Visible = False
        End If

        If type = SearchUserControl.SearchSubItemsType.Account Then
            QuickSearchButton.Tag = type
            AccountSearchButton.Tag = type
            CaseTitleSearchButton.Visible = False
        End If
    End Sub

    Private Sub CaseTitleSearchButton_Click(sender As Object, e As EventArgs) Handles CaseTitleSearchButton.Click
        ' Shares FirstSubButtonClick with the account item, so handlers tell them apart by sender
        ' or its Tag.
        RaiseEvent FirstSubButtonClick(sender, e)
    End Sub

    Private Sub AccountSearchButton_Click(sender As Object, e As EventArgs) Handles AccountSearchButton.Click
        RaiseEvent FirstSubButtonClick(sender, e)
    End Sub

    Private Sub QuickSearchButton_Click(sender As Object, e As EventArgs) Handles QuickSearchButton.Click
        RaiseEvent QuickSearchClick(sender, e)
    End Sub
End Class
