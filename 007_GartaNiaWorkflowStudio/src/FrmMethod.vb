' Dialog for entering or editing a workflow method's name and body, data-bound to a
' WorkflowVersionMethod through WorkflowVersionMethodBindingSource. The edit constructor flags the
' method IsEdited so the uniqueness check skips it, and FormClosed clears that flag again. OK
' first commits pending bindings, then runs ValidateAll, and only on success marks the method
' IsChanged and closes with DialogResult.OK. ValidateAll also runs on load and whenever either
' text box validates, reporting problems through ErrorProvider.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Workflow
Imports System.Text.RegularExpressions

Public Class FrmMethod

#Region " Properties "

    Public Property Method() As WorkflowVersionMethod

    Public Property WorkflowVersion() As WorkflowVersion

    Public Property MethodName As String
        Get
            Return MethodNameTextBox.Text
        End Get

        Set(ByVal Value As String)
            MethodNameTextBox.Text = Value
        End Set
    End Property

#End Region

#Region " Construction & Initialization "

    Public Sub New()
        InitializeComponent()

        MethodNameTextBox.MaxLength = 200
    End Sub

    Public Sub New(ByVal workflowVersionMethod As WorkflowVersionMethod, ByVal workflowVersion As WorkflowVersion)
        Me.New()

        Me.WorkflowVersion = workflowVersion

        ' Set before binding so CheckIsNameUnique ignores this method, letting it keep its own
        ' name; FrmMethod_FormClosed resets the flag on every close.
        workflowVersionMethod.IsEdited = True
        Me.Method = workflowVersionMethod
        WorkflowVersionMethodBindingSource.DataSource = Method

        SetLabels(False)
    End Sub

    Public Sub New(ByVal workflowVersion As WorkflowVersion)
        Me.New()

        Me.WorkflowVersion = workflowVersion

        Me.Method = WorkflowVersionMethod.Create(My.MyApplication.Provider)

        WorkflowVersionMethodBindingSource.DataSource = Me.Method

        SetLabels(True)
    End Sub

    ''' <summary>
    ''' The title depends on isNewObject; the remaining captions are identical in both modes.
    ''' </summary>
    Private Sub SetLabels(ByVal isNewObject As Boolean)

        If isNewObject Then
            Me.Text = GartaNia.Fundamentals.Label.GetLabel("@General_NewMethod", My.MyApplication.Provider)
        Else
            Me.Text = GartaNia.Fundamentals.Label.GetLabel("@General_EditMethod", My.MyApplication.Provider)
        End If

        NameLabel.Text = GartaNia.Fundamentals.Label.GetLabel("@Document_StatusName", My.MyApplication.Provider)

        OkButton.Text = GartaNia.Fundamentals.Label.GetLabel("@General_OK", My.MyApplication.Provider)
        CloseButton.Text = GartaNia.Fundamentals.Label.GetLabel("@General_Cancel", My.MyApplication.Provider)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Checks name emptiness, length, format, then uniqueness, stopping at the first name error,
    ''' but always checks the body as well, so both text boxes can show errors at once.
    ''' </summary>
    Private Function ValidateAll() As Boolean
        ErrorProvider.Clear()

        Dim valid As Boolean = True

        ' Writing the trimmed value back means the user sees exactly the text that was checked.
        MethodName = MethodName.Trim

        If String.IsNullOrEmpty(MethodName) Then
            valid = False
            ErrorProvider.SetError(MethodNameTextBox, GartaNia.Fundamentals.Label.GetLabel("@Workflow_NameMustBeFilled", My.MyApplication.Provider))
        Else
            If MethodNameTextBox.Text.Length > 255 Then
                valid = False
                ErrorProvider.SetError(MethodNameTextBox, GartaNia.Fundamentals.Label.GetLabel("@General_EnteredNameTooLong", My.MyApplication.Provider))
            Else
                ' The pattern is unanchored, so a name passes only when one match spans the whole
                ' string. With "a1b", "a" plus "1b" gives a match of length 3, which is accepted;
                ' "1ab" only yields "ab" (length 2 of 3), which is rejected; "a" alone fails
                ' because two characters are required.
                Dim methodNameRegex As New Regex("(\p{L}|_){1,255}(\p{L}|\d|_){1,255}") 'must begin from letter or underscore, must contain at least 2 characters
                Dim methodNameMatch As Boolean = False

                Dim methodNameMatches As MatchCollection = methodNameRegex.Matches(MethodName)

                If Not methodNameMatches Is Nothing AndAlso methodNameMatches.Count <> 0 Then
                    For Each match As Match In methodNameMatches
                        If match.Value.Length = MethodName.Length Then
                            methodNameMatch = True
                        End If
                    Next
                End If

                If Not methodNameMatch Then
                    ErrorProvider.SetError(MethodNameTextBox, "Please enter correct name (only letters, digits and _ allowed; can not begin from digit; can not contain only '_')")
                    valid = False
                Else
                    ' Uniqueness is only checked once the format is valid.
                    If Not CheckIsNameUnique() Then
                        ErrorProvider.SetError(MethodNameTextBox, "Method with given name already exists")
                        valid = False
                    End If
                End If
            End If
        End If

        ' Also trimmed in place; a body made only of whitespace becomes empty and is rejected.
        MethodTextBox.Text = MethodTextBox.Text.Trim

        If String.IsNullOrEmpty(MethodTextBox.Text) Then
            valid = False
            ErrorProvider.SetError(MethodTextBox, GartaNia.Fundamentals.Label.GetLabel("@Workflow_MethodBodyMustBeFilled", My.MyApplication.Provider))
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Returns False when another method has the same name (compared with =) or a property reports
    ''' IsNameEqualTo; entries with IsEdited set are skipped. With no WorkflowVersion, every name
    ''' counts as unique.
    ''' </summary>
    Private Function CheckIsNameUnique() As Boolean
        If WorkflowVersion Is Nothing Then
            Return True
        End If

        If Not WorkflowVersion.WorkflowVersionMethods Is Nothing Then
            For Each versionMethod As WorkflowVersionMethod In WorkflowVersion.WorkflowVersionMethods
                If versionMethod.MethodName = MethodName AndAlso Not versionMethod.IsEdited Then
                    Return False
                End If
            Next
        End If

        If Not WorkflowVersion.WorkflowVersionProperties Is Nothing Then
            For Each versionProperty As WorkflowVersionProperty In WorkflowVersion.WorkflowVersionProperties
                If versionProperty.IsNameEqualTo(MethodName) AndAlso Not versionProperty.IsEdited Then
                    Return False
                End If
            Next
        End If

        Return True
    End Function

#End Region

#Region " Events "

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click

        ' Pushes pending text-box values into Method before validation reads and trims them.
        WorkflowVersionMethodBindingSource.EndEdit()

        ' On failure the dialog stays open with the errors displayed.
        If ValidateAll() Then
            Method.IsChanged = True

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            Me.Close()
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseButton.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    ''' <summary>
    ''' Both text boxes share this handler; e.Cancel is never set, so focus can leave a field even
    ''' while it is invalid.
    ''' </summary>
    Private Sub MethodNameTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MethodTextBox.Validating, MethodNameTextBox.Validating
        ValidateAll()
    End Sub

    Private Sub FrmMethod_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs after both OK and Cancel, so a method is only excluded from uniqueness checks while
        ' its dialog is open.
        Method.IsEdited = False
    End Sub

    Private Sub FrmMethod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows errors immediately, e.g. a new method opens with its empty name and body already
        ' marked.
        ValidateAll()
    End Sub

#End Region

End Class
