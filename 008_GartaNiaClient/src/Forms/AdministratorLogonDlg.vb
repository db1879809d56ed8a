' Modal dialog that sets a first administrator password, checks an entered one, or changes it,
' depending on AdministrationDialogMode. Setting that property decides which text boxes are
' visible, clears them and rewrites the prompt, so it must run only after the controls exist.
' Every edit in any of the three boxes runs one shared TextChanged handler, which stores
' EncryptToMD5 results in AdministrationPassword and OldAdministrationPassword. The OK handler
' checks only the plain text, then either closes with DialogResult.OK or keeps the dialog open.
' The Change button switches an InputPassword dialog into ChangePassword mode in place.
Namespace Forms
Public Class AdministratorLogonDlg
    Private InputPasswordLabelText As String
    Private OldPasswordLabelText As String
    Private RepeatPasswordLabelText As String
    Private NewPasswordLabelText As String

    Private _PasswordInDB As String

    Private Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Chains to the private constructor first because the AdministrationDialogMode setter touches
    ''' InputPasswordTextBox and the other controls, which only exist after InitializeComponent.
    ''' Outside code can create the dialog only through this constructor.
    ''' </summary>
    Public Sub New(ByVal mode As AdministrationLogonDlgModes, ByVal passwordInDB As String)
        MyClass.New()

        AdministrationDialogMode = mode
        _PasswordInDB = passwordInDB
    End Sub

    Private _AdministrationDialogMode As AdministrationLogonDlgModes

    ''' <summary>
    ''' Each mode sets the visibility of every label and box pair, clears all three boxes and
    ''' replaces CommentLabel.Text, so assigning the same mode again still wipes typed input.
    ''' ChangePwd_Button is enabled only in InputPassword mode, so the change flow can only be
    ''' reached from a logon prompt.
    ''' </summary>
    Public Property AdministrationDialogMode() As AdministrationLogonDlgModes
        Get
            Return _AdministrationDialogMode
        End Get
        Set(ByVal value As AdministrationLogonDlgModes)
            _AdministrationDialogMode = value
            Select Case value
                Case AdministrationLogonDlgModes.RunAtFirstTime
                    InputPasswordLabel.Visible = True
                    InputPasswordTextBox.Visible = True

                    RepeatPasswordLabel.Visible = True
                    RepeatPasswordTextBox.Visible = True

                    NewPasswordLabel.Visible = False
                    NewPasswordTextBox.Visible = False

                    ChangePwd_Button.Enabled = False

                    InputPasswordTextBox.Clear()
                    RepeatPasswordTextBox.Clear()
                    NewPasswordTextBox.Clear()

                    CommentLabel.Text = "You entered administration mode at first time. Please, set password."

                Case AdministrationLogonDlgModes.InputPassword
                    InputPasswordLabel.Visible = True
                    InputPasswordTextBox.Visible = True

                    RepeatPasswordLabel.Visible = False
                    RepeatPasswordTextBox.Visible = False

                    NewPasswordLabel.Visible = False
                    NewPasswordTextBox.Visible = False

                    ChangePwd_Button.Enabled = True

                    InputPasswordTextBox.Clear()
                    RepeatPasswordTextBox.Clear()
                    NewPasswordTextBox.Clear()

                    CommentLabel.Text = "You entered administration mode. Please, input password."

                ' In this mode InputPasswordTextBox holds the old password and
                ' RepeatPasswordTextBox confirms the new one.
                Case AdministrationLogonDlgModes.ChangePassword
                    InputPasswordLabel.Visible = True
                    InputPasswordTextBox.Visible = True

                    RepeatPasswordLabel.Visible = True
                    RepeatPasswordTextBox.Visible = True

                    NewPasswordLabel.Visible = True
                    NewPasswordTextBox.Visible = True

                    ChangePwd_Button.Enabled = False

                    InputPasswordTextBox.Clear()
                    RepeatPasswordTextBox.Clear()
                    NewPasswordTextBox.Clear()

                    CommentLabel.Text = "Input old password, then input and repeat new password"
            End Select
        End Set
    End Property

    Private _AdministrationPassword As String

    Public ReadOnly Property AdministrationPassword() As String
        Get
            Return _AdministrationPassword
        End Get
    End Property

    Private _OldAdministrationPassword As String

    Public ReadOnly Property OldAdministrationPassword() As String
        Get
            Return _OldAdministrationPassword
        End Get
    End Property

    ''' <summary>
    ''' Any failed check shows a message and returns without setting DialogResult, so the dialog
    ''' stays open for another try. The values that the two read-only properties return are set in
    ''' InputPasswordTextBox_TextChanged, not here.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim InputPassword As String = String.Empty
        Dim RepeatedPassword As String = String.Empty
        Dim NewPassword As String = String.Empty
        Dim OldPassword As String = String.Empty

        'Проверяем, то, что нужно проверить
        InputPassword = InputPasswordTextBox.Text
        RepeatedPassword = RepeatPasswordTextBox.Text


        Select Case _AdministrationDialogMode
            Case AdministrationLogonDlgModes.ChangePassword
                Dim OldPasswordTmp = InputPasswordTextBox.Text
                Dim RepeatedPasswordTmp = RepeatPasswordTextBox.Text
                Dim NewPasswordTmp = NewPasswordTextBox.Text

                ' Example: old 'a', new 'b' and repeat '' fails here, while old 'a', new 'b' and
                ' repeat 'c' passes this check but fails the equality test below.
                If String.IsNullOrEmpty(OldPasswordTmp) OrElse String.IsNullOrEmpty(RepeatedPasswordTmp) OrElse
                       String.IsNullOrEmpty(NewPasswordTmp) Then
                    MsgBox("All fields must be filled!", MsgBoxStyle.OkOnly, Nothing)
                    Return
                End If

                ' Compares the new password with its confirmation as typed, using String.Equals,
                ' which is ordinal and case-sensitive.
                If Not RepeatedPasswordTmp.Equals(NewPasswordTmp) Then
                    MsgBox("Password and confirmed password must be equal!", MsgBoxStyle.OkOnly, Nothing)
                    Return
                End If

                Dim OldPasswordHashed As String = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)

                RepeatedPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(RepeatPasswordTextBox.Text)
                NewPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(NewPasswordTextBox.Text)


            Case AdministrationLogonDlgModes.InputPassword
                'Если пароль не введен, то форму не покидаем, ждем следующего ввода
                If String.IsNullOrEmpty(InputPassword) Then
                    MsgBox("Please enter the password!", MsgBoxStyle.OkOnly, Nothing)
                    Return
                End If

                'Хэшируем пароль
                InputPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)
                NewPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(RepeatPasswordTextBox.Text)


            Case AdministrationLogonDlgModes.RunAtFirstTime
                'Если пароль не введен, то форму не покидаем, ждем следующего ввода
                If String.IsNullOrEmpty(InputPassword) OrElse String.IsNullOrEmpty(RepeatedPassword) Then
                    MsgBox("Please enter the password!", MsgBoxStyle.OkOnly, Nothing)
                    Return
                End If

                If Not InputPassword.Equals(RepeatedPassword) Then
                    MsgBox("Password and confirmed password must be equal!", MsgBoxStyle.OkOnly, Nothing)
                    Return
                End If

                'Хэшируем пароль
                InputPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)
                RepeatedPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(RepeatPasswordTextBox.Text)
        End Select

        ' Reached only after the active mode's checks pass, or for a mode value outside the three
        ' cases, which the Select skips.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Call Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel does not reset AdministrationPassword or OldAdministrationPassword, so they keep
    ''' whatever the last edit stored.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' One handler serves all three boxes and recomputes from their current text on every change.
    ''' After an edit that fails the mode's condition, the properties keep the value from the last
    ''' edit that met it.
    ''' </summary>
    Private Sub InputPasswordTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputPasswordTextBox.TextChanged, RepeatPasswordTextBox.TextChanged, NewPasswordTextBox.TextChanged
        Dim InputPassword As String = String.Empty
        Dim RepeatedPassword As String = String.Empty
        Dim OldPassword As String = String.Empty
        Dim NewPassword As String = String.Empty

        Select Case _AdministrationDialogMode
            Case AdministrationLogonDlgModes.RunAtFirstTime
                InputPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)
                RepeatedPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(RepeatPasswordTextBox.Text)

                ' When the two hashes differ, nothing is stored, so a value saved from an earlier
                ' matching pair survives further typing.
                If InputPassword.Equals(RepeatedPassword) Then
                    _AdministrationPassword = InputPassword
                    _OldAdministrationPassword = String.Empty
                    Exit Sub
                End If

            ' Stores the hash of whatever is in the box, with no condition, and empties the
            ' old-password property.
            Case AdministrationLogonDlgModes.InputPassword
                InputPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)

                _AdministrationPassword = InputPassword
                _OldAdministrationPassword = String.Empty
                Exit Sub

            Case AdministrationLogonDlgModes.ChangePassword
                OldPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(InputPasswordTextBox.Text)
                RepeatedPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(RepeatPasswordTextBox.Text)
                NewPassword = Gartania.StringHelperFunctions.String.EncryptToMD5(NewPasswordTextBox.Text)

                ' The empty check applies to the hash of the repeated password, not to the typed
                ' text. When this test fails, both properties keep their previous values.
                If RepeatedPassword.Equals(NewPassword) AndAlso Not String.IsNullOrEmpty(RepeatedPassword) Then
                    _AdministrationPassword = RepeatedPassword
                    _OldAdministrationPassword = OldPassword
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Focus moves first, then the mode setter reveals the new-password fields. Because the setter
    ''' assigns the new mode before clearing the boxes, any TextChanged raised by those clears runs
    ''' the ChangePassword branch.
    ''' </summary>
    Private Sub ChangePwd_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangePwd_Button.Click
        InputPasswordTextBox.Select()
        AdministrationDialogMode = AdministrationLogonDlgModes.ChangePassword
    End Sub

    ''' <summary>
    ''' Puts the cursor in the first password box when the dialog loads; that box is visible in all
    ''' three modes.
    ''' </summary>
    Private Sub AdministratorLogonDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InputPasswordTextBox.Select()
    End Sub
End Class
End Namespace
