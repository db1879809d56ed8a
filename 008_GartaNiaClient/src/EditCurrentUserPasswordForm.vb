' Lets the signed-in user change their own password. The form first checks whether a change is
' allowed yet, and closes at once if it is not. Saving then runs its checks in a fixed order: the
' password history rule, then the current password, then that a new value is present, then that
' the two entries match. Only after all of these does it store the new password and rebuild the
' session with it. The Shown event sets IsShown, which decides which message box reports a refused
' change.
Imports GartaNia.Client.Common

Public Class EditCurrentUserPasswordForm

#Region "Variables, Properties"
    Private Property IsLoaded As Boolean = False
    Private Property IsShown As Boolean = False
#End Region

#Region "Constructor"

    Public Sub New()
        InitializeComponent()
        ' Set before SetLabels so the embedded control already works in change-password mode when
        ' the form builds its captions.
        PasswordControl1.IsOpenedFromChangePasswordForm = True
        Call SetLabels()
        ' Stays disabled until PasswordControl1_ValueChanged reports that every password
        ' restriction is met.
        SaveButtonItem.Enabled = False
    End Sub
#End Region

#Region "Functions, Subs"

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim KeyE As New KeyEventArgs(keyData)
        ' Escape closes the form without saving, but the key is still passed on to the base
        ' handler, and its result is returned.
        If KeyE.KeyCode = Keys.Escape Then
            'cancel edited passwords
            Me.Close()
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@General_ChangePassword")
        Me.CancelButtonItem.Text = Label.GetLabel("@General_Close")
        Me.SaveButtonItem.Text = Label.GetLabel("@General_Save")
        OldPasswordLabel.Text = Label.GetLabel("@General_CurrentPassword")
    End Sub


    Private Sub CancelButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False when the control refuses a change yet, and reports the NumberOfDays it filled
    ''' in through the message text.
    ''' </summary>
    Function AllowToPasswordChange() As Boolean
        Dim NumberOfDays As Integer = 0
        If PasswordControl1.AllowToChangePassword(NumberOfDays, MyApplication.Provider) = False Then

            ' Before Shown has fired, for example during Load, the form's own box is not used and
            ' the application-level box shows the message.
            If IsShown Then
                MyBase.MsgBox(String.Format(Label.GetLabel("@EditCurrentUserPasswordForm_ChangePassword"), NumberOfDays), MsgBoxStyle.OkOnly, Nothing)
            Else
                MyApplication.MsgBox(String.Format(Label.GetLabel("@EditCurrentUserPasswordForm_ChangePassword"), NumberOfDays), MsgBoxStyle.OkOnly, Nothing, Nothing, "")
            End If


            Return False
        End If
        Return True
    End Function
#End Region


#Region "TrySavePassword"
    Private Sub SaveButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButtonItem.Click
        ErrorProvider1.Clear()
        Dim TestUser As GartaNia.Fundamentals.Model.Users.User
        Try
            ' A failed lookup or any exception counts as a wrong current password, because
            ' TestUser ends up Nothing.
            TestUser = Fundamentals.Model.Users.User.LoadByPassword(MyApplication.Provider, MyApplication.Provider.CurrentUser.Account, OldPasswordTextBox.Text, "", True, False, "", "", False, False)
        Catch ex As Exception
            TestUser = Nothing
        End Try

        ' The history check runs before the current password is verified, and it gives the
        ' provider to the control if it has none yet.
        If Fundamentals.Model.Setting.Values.GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes <> Fundamentals.Enums.PasswordPolicyHistoryOrder_CheckHistoryTimes.UserIsNotAllowedToReuseCurrentAndSpecifiedPreviousPasswords Then
            If PasswordControl1.LocalProvider Is Nothing Then
                PasswordControl1.LocalProvider = MyApplication.Provider
            End If
            ' Stops with no ErrorProvider mark, so any notice comes from the control itself.
            If Not PasswordControl1.AllowPasswordByHistory(PasswordControl1.Password) Then Exit Sub
        End If

        If TestUser Is Nothing Then
            ErrorProvider1.SetError(OldPasswordTextBox, Label.GetLabel("@Contract_NotValidKeyPleaseRetypeKey"))
            Exit Sub
        End If

        If PasswordControl1.WasChanged Then
            If String.IsNullOrEmpty(PasswordControl1.Password) Then
                ErrorProvider1.SetError(PasswordControl1, Label.GetLabel("@General_NewPasswordMustBeSet"))
                Exit Sub
            End If
        End If

        ' False means the two entries differ, so the error is marked on the control.
        If Not PasswordControl1.ValidatePassword(False) Then
            ErrorProvider1.SetError(PasswordControl1, Label.GetLabel("@general_passwordsdoesnotmatch"))
            Exit Sub
        End If

        If PasswordControl1.WasChanged Then
            If PasswordControl1.Password IsNot Nothing Then
                Fundamentals.Model.Users.User.SetPassword(MyApplication.Provider, MyApplication.Provider.UserId, PasswordControl1.Password, True)

                If MyApplication.GetLoggedUser Is Nothing = False Then

                    ' Rebuilds the providers with the new password so that the ongoing session
                    ' uses the changed credentials.
                    My.Application.RecreateProvidersForUser(MyApplication.GetLoggedUser, MyApplication.GetLoggedUser.Account, PasswordControl1.Password, Nothing)
                End If
            End If


        End If
        ' Reached also when nothing was changed, so Save then just closes the form.
        Me.Close()
    End Sub

    Private Sub PasswordControl1_ValueChanged() Handles PasswordControl1.ValueChanged

        SaveButtonItem.Enabled = PasswordControl1.PasswordRestrictionsAllValidated

    End Sub

    Private Sub EditCurrentUserPasswordForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Close is requested here, but the rest of the handler still runs.
        If AllowToPasswordChange() = False Then
            Me.Close()
        End If

        PasswordControl1.ShowTemporaryPasswordCheckbox(False)
        IsLoaded = True
    End Sub

    Private Sub EditCurrentUserPasswordForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsShown = True
    End Sub
#End Region

End Class
