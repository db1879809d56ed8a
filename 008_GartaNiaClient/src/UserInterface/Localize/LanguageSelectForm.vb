' A dialog that lets the user pick a language from the list held in the Language setting. The pick
' is stored both as that setting's system value and as the current user's language. The
' constructor fills the list box in the same order as LanguagesList, so a selected index maps
' straight to a Language. LanguageId is -1 while nothing is selected, and CheckButtons keeps OK
' disabled until a real choice exists. OK saves and closes with DialogResult OK. If saving throws,
' the exception is shown and the dialog closes with Cancel.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Localization
Imports DevComponents.DotNetBar

Namespace UserInterface.Localize
Public Class LanguageSelectForm
    ''' <summary>
    ''' A value of -1 is the "nothing selected" marker that CheckButtons tests.
    ''' </summary>
    Private _LanguageId As Integer
    Public Property LanguageId() As Integer
        Get
            Return _LanguageId
        End Get
        Set(ByVal value As Integer)
            _LanguageId = value
        End Set
    End Property
    ''' <summary>
    ''' The item order must match LanguageListBox.Items, because SelectedIndexChanged looks
    ''' languages up by index.
    ''' </summary>
    Private LanguagesList As GartaNiaObjectList(Of Language)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        RenderLabels()
        ' Add any initialization after the InitializeComponent() call.
        LanguagesList = Setting.GartaNiaObjectListValue(Of Language).ValueList(My.MyApplication.Provider, Setting.SettingEnum.Language)
        For Each languageItem As Language In LanguagesList
            Dim displayName As String = languageItem.LabeledDisplayName
            ' If the display name still starts with the "@Language_" key prefix, the Language
            ' value's own text is shown instead.
            If displayName.StartsWith("@Language_") Then displayName = languageItem.Language.ToString()
            LanguageListBox.Items.Add(displayName)
        Next
        ' Setting -1 before CheckButtons disables OK until the user makes a selection.
        LanguageId = -1
        CheckButtons()
    End Sub

    Private Sub RenderLabels()
        Text = Label.GetLabel("@General_Selectlanguage")
        LanguageLabel.Text = Label.GetLabel("@General_Selectlanguage")
        OKButton.Text = Label.GetLabel("@general_ok")
        CancelButton.Text = Label.GetLabel("@general_cancel")
    End Sub

    Private Sub LanguageListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageListBox.SelectedIndexChanged
        If LanguageListBox.SelectedItem IsNot Nothing Then
            ' This relies on the list box and LanguagesList sharing the same order and count.
            LanguageId = LanguagesList(LanguageListBox.SelectedIndex).Language
        Else
            LanguageId = -1
        End If
        CheckButtons()
    End Sub

    Private Sub CheckButtons()
        If LanguageId <> -1 Then
            OKButton.Enabled = True
        Else
            OKButton.Enabled = False
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Dim DefaultLanguage As Setting.Setting = GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.Language)
            ' The choice is written as the System-level value of the Language setting, then
            ' persisted by Save on the next line.
            CType(DefaultLanguage.Value, Setting.GartaNiaObjectListValue(Of Language)).Value(Setting.TypeSetting.System) = LanguageId
            DefaultLanguage.Value.Save()
            Users.User.UpdateUserLanguage(My.MyApplication.Provider, My.MyApplication.Provider.UserId, LanguageId)
            DialogResult = DialogResult.OK
        Catch ex As Exception
            Dim dialog As New Client.Forms.ExceptionMessage(ex)
            dialog.ShowDialog()
            DialogResult = DialogResult.Cancel
        End Try
        ' Reached after both success and failure, so the dialog always closes once OK is pressed.
        Close()
    End Sub
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
End Namespace
