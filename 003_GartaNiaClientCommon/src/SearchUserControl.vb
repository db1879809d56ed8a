' Wraps a caption, a text box and a search button with drop-down sub-items into one control that
' passes user actions to its host as events. Typing in the box enables the search button only
' while the box holds text. Clicking that button, or pressing the key mapped to the QuickSearch
' hot-key action, raises SearchButtonClick. The sub-items raise FirstSubButtonClick or
' QuickSearchClick, and SetSearchButtonSubitemsType decides which of them are shown and what Tag
' they carry. On load, the button's tooltip is rewritten for the QuickSearch hot key.
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Client.UserInterface.Forms
Imports DevComponents.DotNetBar


Public Class SearchUserControl
    Implements Client.UserInterface.Forms.IHotKeysDefinable

    Public Event SearchButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event FirstSubButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event QuickSearchClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Property Label() As String
        Get
            Return Me.FileLocationTitleNumberSearchLabelX.Text
        End Get
        Set(value As String)
            Me.FileLocationTitleNumberSearchLabelX.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the text box's content, not the control's own caption.
    ''' </summary>
    Public Property Text() As String
        Get
            Return Me.FileLocationTitleNumberTextBoxX.Text
        End Get
        Set(value As String)
            Me.FileLocationTitleNumberTextBoxX.Text = value
        End Set
    End Property

    Private Sub FileLocationTitleNumberTextBoxX_TextChanged(sender As Object, e As System.EventArgs) Handles FileLocationTitleNumberTextBoxX.TextChanged

        ' An empty or cleared box disables the button. Setting Text from code also fires this
        ' handler, so it updates the button too.
        Me.FileLocationTitleNumberButtonX.Enabled = Not String.IsNullOrEmpty(Me.FileLocationTitleNumberTextBoxX.Text)

    End Sub

    Private Sub FileLocationTitleNumberButtonX_Click(sender As Object, e As System.EventArgs) Handles FileLocationTitleNumberButtonX.Click

        RaiseEvent SearchButtonClick(sender, e)

    End Sub

    ''' <summary>
    ''' The control and all three children share this handler, so the hot key works whichever of
    ''' them has focus.
    ''' </summary>
    Private Sub SearchUserControl_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown, FileLocationTitleNumberTextBoxX.KeyDown, FileLocationTitleNumberSearchLabelX.KeyDown, FileLocationTitleNumberButtonX.KeyDown


        Dim listAction As List(Of GartaNia.Fundamentals.Model.HotKeys.HotKey.HotKeyAction) = Fundamentals.Model.HotKeys.HotKey.GetListActionsByKeyEventArgs(e.KeyData)
        Dim defaultAction As GartaNia.Fundamentals.Model.HotKeys.HotKey.HotKeyAction

        If listAction IsNot Nothing AndAlso listAction.Count > 0 Then
            ' Only the first action mapped to the key is checked; any others are ignored.
            defaultAction = listAction(0)
            If (defaultAction = Fundamentals.Model.HotKeys.HotKey.HotKeyAction.QuickSearch) Then
                RaiseEvent SearchButtonClick(sender, e)
                ' Stops the key from also reaching the focused child, for example being typed into
                ' the box.
                e.SuppressKeyPress = True
                e.Handled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs before the focused child handles the key. Ctrl+A selects the whole box wherever focus
    ''' is, and Enter triggers the button's click. The key is then always passed on to normal
    ''' processing.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean

        Dim e As KeyEventArgs = New KeyEventArgs(keyData)
        If e.KeyCode = Keys.A AndAlso (e.Control) Then
            FileLocationTitleNumberTextBoxX.SelectAll()
        End If
        If e.KeyCode = Keys.Enter Then
            FileLocationTitleNumberButtonX.PerformClick()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Public Sub SetHotKeys() Implements Client.UserInterface.Forms.IHotKeysDefinable.SetHotKeys
        HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(FileLocationTitleNumberButtonX, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.QuickSearch)
    End Sub

    Private Sub SearchUserControl_Load(sender As Object, e As EventArgs) Handles Me.Load

        SetHotKeys()

    End Sub

    Public Enum SearchSubItemsType
        CaseTitleNumber = 1
        Account = 2
    End Enum

    ''' <summary>
    ''' Only hides buttons, never shows them again. Calling it with one type and then the other
    ''' leaves both typed buttons hidden. Values other than the two members change nothing.
    ''' </summary>
    Public Sub SetSearchButtonSubitemsType(type As SearchSubItemsType)
        If (type = SearchSubItemsType.CaseTitleNumber) Then
            Me.CaseTitleSearchButton.Tag = type
            Me.QuickSearchButton.Tag = type
            Me.AccountSearchButton.Visible = False
        End If

        If (type = SearchSubItemsType.Account) Then
            Me.QuickSearchButton.Tag = type
            Me.AccountSearchButton.Tag = type
            Me.CaseTitleSearchButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Sub-item captions are looked up by label key once, at construction.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CaseTitleSearchButton.Text = GartaNia.Client.Label.GetLabel("@CaseTitleNumb")
        Me.QuickSearchButton.Text = GartaNia.Client.Label.GetLabel("@FullSearch")
        Me.AccountSearchButton.Text = GartaNia.Client.Label.GetLabel("@General_Account")

    End Sub

    Private Sub CaseTitleSearchButton_Click(sender As Object, e As System.EventArgs) Handles CaseTitleSearchButton.Click
        ' If SetSearchButtonSubitemsType was never called, Tag is Nothing and converts to 0. Any
        ' sender other than a ButtonItem makes the cast throw.
        Dim itemType As SearchSubItemsType = CType(CType(sender, ButtonItem).Tag, SearchSubItemsType)

        RaiseEvent FirstSubButtonClick(sender, e)
    End Sub

    Private Sub AccountSearchButton_Click(sender As Object, e As System.EventArgs) Handles AccountSearchButton.Click
        Dim itemType As SearchSubItemsType = CType(CType(sender, ButtonItem).Tag, SearchSubItemsType)
        RaiseEvent FirstSubButtonClick(sender, e)
    End Sub

    Private Sub QuickSearchButton_Click(sender As Object, e As EventArgs) Handles QuickSearchButton.Click
        Dim itemType As SearchSubItemsType = CType(CType(sender, ButtonItem).Tag, SearchSubItemsType)
        ' This sub-item raises its own event, separate from the main button's SearchButtonClick.
        RaiseEvent QuickSearchClick(sender, e)
    End Sub
End Class
