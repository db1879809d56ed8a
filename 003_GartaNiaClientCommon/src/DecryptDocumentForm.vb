' Shows a modal password prompt for one protected PDF and tries to decrypt it through the Aspose
' helper's Pdf.DecryptDocument. Callers build the form with the document name and path, then call
' ConfirmByConditions, which first tries a password saved for CurrentSenderEmailAddress and opens
' the dialog only when that is skipped or fails. Afterwards callers read DecryptedPath,
' ErrorString and ImportAsPasswordProtected. A password that works from the dialog is stored per
' sender in the shared manager, so later PDFs from the same sender can be decrypted without
' asking.
Imports GartaNia.Client.Label
Imports DevComponents.DotNetBar
Imports GartaNia.Client.MyApplication
Imports Gartania.AsposeFunctions

Partial Public Class DecryptDocumentForm
    Inherits Office2007Form
    ''' <summary>
    ''' Shared by every instance; callers set it before ConfirmByConditions, and an empty value
    ''' turns off both the saved-password lookup and the saving in OkButton_Click.
    ''' </summary>
    Public Shared CurrentSenderEmailAddress As String = ""
    Public Shared SavedPassowrdForPDFDecryption As DecryptedPDFSavedPasswordManager = New DecryptedPDFSavedPasswordManager()

#Region "Properties"
    Private Property DocumentName() As String
    Private Property PathToDocument() As String

    ''' <summary>
    ''' When not null or empty after form is closed, pdf was successfully decrypted
    ''' </summary>
    Public Property DecryptedPath() As String

    Private _ErrorString As String = String.Empty
    Public Property ErrorString() As String
        Get
            ' Normalising null to empty lets DecryptDocument call Contains on the value without a
            ' null check.
            If _ErrorString Is Nothing Then _ErrorString = String.Empty
            Return _ErrorString
        End Get
        Set(ByVal value As String)
            _ErrorString = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the password
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return PasswordTextBox.Text
        End Get
    End Property

    Public ReadOnly Property ImportAsPasswordProtected As Boolean
        Get
            Return ImportAsPasswordProtectedCheckBox.Checked
        End Get
    End Property

    Private Property IsLoaded() As Boolean = False

#End Region

#Region "Constructors"
    ''' <summary>
    ''' Only reachable through the public constructor, so the controls always exist before they are
    ''' touched there.
    ''' </summary>
    Private Sub New()
        'The InitializeComponent() needs to be called before using any methods of the form
        InitializeComponent()
        Me.Icon = MyApplication.GetGartaNiaIcon
        Me.TopMost = True
    End Sub

    Public Sub New(ByVal documentName As String, ByVal pathToDocument As String, ByVal importAsPasswordProtectedAllowed As Boolean)
        Me.New()
        Me.DocumentName = documentName
        Me.PathToDocument = pathToDocument
        If Not importAsPasswordProtectedAllowed Then
            ImportAsPasswordProtectedCheckBox.Visible = False
            ' Hiding the checkbox alone would leave a gap, so the form shrinks by the checkbox
            ' height plus a 10 pixel margin.
            Me.Height = Me.Height - (ImportAsPasswordProtectedCheckBox.Height + 10)
        End If
    End Sub

#End Region


    Private Sub DecryptDocumentForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' An OK result keeps whatever DecryptDocument wrote, so the generic invalid-password text
        ' replaces it only when the user closed the form without a decrypted file.
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK AndAlso String.IsNullOrEmpty(Me.DecryptedPath) Then
            Me.ErrorString = GetLabel("@General_PasswordNotValid")
        End If
    End Sub

    Private Sub Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetLabels()
        IsLoaded = True
    End Sub

    Private Sub DecryptDocumentForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Me.Activate()
            PasswordTextBox.Focus()
        End If
    End Sub

#Region "Controls logic"
    ''' <summary>
    ''' Initialised when the instance is created but only applied in SetLabels on Load, so a caller
    ''' can change it between construction and showing.
    ''' </summary>
    Public CheckBoxText As String = GetLabel("@NoPasswordEncryptPDF")

    Private Sub ImportAsPasswordProtectedCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportAsPasswordProtectedCheckBox.CheckedChanged
        If PasswordTextBox.ErrorProvider IsNot Nothing Then PasswordTextBox.ErrorProvider.Clear()
        EnterPasswordLabel.Enabled = Not ImportAsPasswordProtectedCheckBox.Checked
        PasswordTextBox.Enabled = Not ImportAsPasswordProtectedCheckBox.Checked
    End Sub

    Private Sub PasswordTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasswordTextBox.TextChanged
        If PasswordTextBox.ErrorProvider IsNot Nothing Then PasswordTextBox.ErrorProvider.Clear()
    End Sub

#End Region


    ''' <summary>
    ''' Returns OK without showing anything when the saved password decrypts the file. When it
    ''' fails, the dialog opens with that password already typed and the error marker set on the
    ''' text box.
    ''' </summary>
    Public Function ConfirmByConditions(ByVal importAllPDFAsPwdProtected As Boolean) As DialogResult

        Dim decryptPasswordString As String = ""
        If CurrentSenderEmailAddress <> "" Then
            decryptPasswordString = SavedPassowrdForPDFDecryption.GetSavedPasswordForPdfDecryption(CurrentSenderEmailAddress)
        End If

        ' The ElseIf below repeats the empty-password test that this condition already covers.
        If (importAllPDFAsPwdProtected OrElse decryptPasswordString = "") Then
            Return Me.ShowDialog()
        ElseIf decryptPasswordString = "" Then
            Return Me.ShowDialog()
        Else
            PasswordTextBox.Text = decryptPasswordString

            If DecryptDocument() Then
                Return System.Windows.Forms.DialogResult.OK
            Else
                Return Me.ShowDialog()
            End If
        End If

    End Function

    ''' <summary>
    ''' Decrypts the document, if the password is valid. Closes the form of the DialogResult is pwd correct or ImportAsPasswordProtectedCheckBox.checked =true
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        If DecryptDocument() Then
            ' The password is remembered only when it actually produced a decrypted file, not when
            ' the user chose to import the PDF as protected.
            If CurrentSenderEmailAddress <> "" AndAlso Not ImportAsPasswordProtected AndAlso Not String.IsNullOrEmpty(Me.DecryptedPath) Then
                SavedPassowrdForPDFDecryption.SetSavedPasswordForPdfDecryption(CurrentSenderEmailAddress, Password)
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub SetLabels()
        Me.TitleText = GetLabel("@Function_DecryptDocuments")
        Me.Text = GetLabel("@Function_DecryptDocuments")

        InfoLabel.Text = GetLabel("@General_DocumentIsPasswordProtected", New String() {Gartania.StringHelperFunctions.String.CutLongText(DocumentName, 50, "...")})
        EnterPasswordLabel.Text = GetLabel("@General_EnterPassword")

        ImportAsPasswordProtectedCheckBox.Text = CheckBoxText

        OkButton.Text = GetLabel("@General_Ok")
        OkButton.Tooltip = GetLabel("@General_Ok")
    End Sub

    ''' <summary>
    ''' Returns True when the form may close: import-as-protected chosen, decryption succeeded, or
    ''' decryption failed for a reason other than a wrong password. Only a wrong password returns
    ''' False, which keeps the dialog open.
    ''' </summary>
    Private Function DecryptDocument() As Boolean
        If PasswordTextBox.ErrorProvider IsNot Nothing Then PasswordTextBox.ErrorProvider.Clear()
        'Does not ask password for all other encrypted PDF Or document is not encrypted. Pdf will be disposited in encrypted pdf placeholder
        If ImportAsPasswordProtected Then
            Return True
        End If

        Dim decryptSucceeded As Boolean = False
        ' Callers treat an empty returned path as failure, and the branches below read ErrorString
        ' to tell a wrong password from other errors.
        Me.DecryptedPath = Gartania.AsposeFunctions.Pdf.DecryptDocument(Me.PathToDocument, Me.Password, Me.ErrorString)
        If Not String.IsNullOrEmpty(Me.DecryptedPath) Then
            decryptSucceeded = True
        ElseIf Me.ErrorString.Contains("InvalidPasswordException") Then
            Me.ErrorString = GetLabel("@General_PasswordNotValid")
            If PasswordTextBox.ErrorProvider IsNot Nothing Then PasswordTextBox.ErrorProvider.SetError(PasswordTextBox, Me.ErrorString)
            decryptSucceeded = False
        Else
            ' For example, a damaged file yields True with an empty DecryptedPath and this
            ' prefixed message. Because OK is then set, FormClosed does not overwrite it.
            Me.ErrorString = GetLabel("@General_UnableDecryptPDFAttachment") & " " & Me.ErrorString
            decryptSucceeded = True
        End If
        Return decryptSucceeded
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim e As New KeyEventArgs(keyData)
        ' Escape closes the form without setting DialogResult, so FormClosed records the
        ' invalid-password message. The key is still passed on to the base handler.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
