' Dialog for editing an external-program activity: a grid of commands bound through BindingSource,
' a choice between the current user and another user with a user name and password, and the
' activity's log entry definitions. Data must be set before the form loads, because Load reads its
' log entries into the editor; closing with OK writes the edited entries back into Data. Add, edit
' and delete change ExternalExecutionList and then reset the binding so the grid redraws. Password
' hands out an encrypted string and accepts one, using a TripleDES round trip in which both
' directions derive the same key.
Option Strict On
Option Explicit On

Imports DevComponents.DotNetBar
Imports System.Text
Imports System.Security.Cryptography
Imports GartaNia.Fundamentals
Imports GartaNia.Client
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Workflow.ActivitiesV1
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Model.HotKeys

Namespace UITypeEditors.ActivityDesigner
''' <summary>
''' The Add, Edit and Delete buttons take shortcuts from HotKeysManager through IHotKeysDefinable.
''' </summary>
Public Class ExternalProgram
    Inherits AtomicActivityPropertiesBaseForm
    Implements IHotKeysDefinable
    ''' <summary>
    ''' Both EncryptPassword and DecryptPassword hash this constant to get their key, so changing it
    ''' makes previously stored passwords undecryptable.
    ''' </summary>
    Private Const Key As String = "<encryption-key>"

#Region " Private Fields "

    ''' <summary>
    ''' These backing fields are excluded from XML serialization, the property grid and
    ''' designer-generated code.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _ExternalExecutionList As ExternalExecutionList

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _UserName As String

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _Password As String

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Private _UseCurrentUser As Boolean
    ''' <summary>
    ''' Must be non-null before Load runs, since Load and FormClosed both read
    ''' Data.ActivityLogEntries.
    ''' </summary>
    Private _Data As ExternalProgramActivityData
#End Region

#Region " Public Properties "

    ''' <summary>
    ''' The designer layout is kept for design mode; at run time the command panel is moved and
    ''' resized.
    ''' </summary>
    Public Sub New(ByVal version As Fundamentals.Model.Workflow.WorkflowVersion)
        MyBase.New(version)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not DesignMode Then
            CommandListGroupPanel.Location = New System.Drawing.Point(9, 85)
            CommandListGroupPanel.Height = 280
        End If
    End Sub

    ''' <summary>
    ''' Assigning the list also rebinds BindingSource, so the grid follows whichever list instance
    ''' is current.
    ''' </summary>
    Public Property ExternalExecutionList() As ExternalExecutionList
        Get
            Return _ExternalExecutionList
        End Get
        Set(ByVal value As ExternalExecutionList)
            _ExternalExecutionList = value
            BindingSource.DataSource = _ExternalExecutionList
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the text box each time, so it returns what the user typed rather than the
    ''' value last assigned.
    ''' </summary>
    Public Property UserName() As String
        Get
            _UserName = UserNameTextBoxX.Text
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
            UserNameTextBoxX.Text = _UserName
        End Set
    End Property

    ''' <summary>
    ''' The getter encrypts the text box contents and returns an empty string when the box is empty;
    ''' callers therefore receive ciphertext, while the form shows plaintext.
    ''' </summary>
    Public Property Password() As String
        Get
            If Not String.IsNullOrEmpty(PasswordTextBoxX.Text) Then
                _Password = EncryptPassword(PasswordTextBoxX.Text)
            Else
                _Password = String.Empty
            End If

            Return _Password
        End Get
        Set(ByVal value As String)
            ' An empty or null value leaves both the field and the text box untouched; a non-empty
            ' value must be ciphertext produced by EncryptPassword, or decryption throws.
            If Not String.IsNullOrEmpty(value) Then
                _Password = DecryptPassword(value)
                PasswordTextBoxX.Text = _Password
            End If
        End Set
    End Property

    Public Property UseCurrentUser() As Boolean
        Get
            _UseCurrentUser = True
            Return _UseCurrentUser
        End Get
        Set(ByVal value As Boolean)
            ' The two check boxes are kept as opposites; SpecialCheckBoxX's CheckedChanged handler
            ' then enables or disables the credential boxes.
            _UseCurrentUser = value
            CurrentCheckBoxX.Checked = _UseCurrentUser
            SpecialCheckBoxX.Checked = Not _UseCurrentUser
        End Set
    End Property

    Public Property Data() As ExternalProgramActivityData
        Get
            Return _Data
        End Get
        Set(ByVal value As ExternalProgramActivityData)
            _Data = value
        End Set
    End Property

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Order matters: the list is created first so the grid always has a binding, labels are
    ''' localized, log entries are loaded, and finally shortcuts are attached.
    ''' </summary>
    Private Sub ExternalProgram_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ExternalExecutionList Is Nothing Then
            ExternalExecutionList = New ExternalExecutionList
        End If

        SetLabels()

        ' This throws if Data was not set before the form was shown.
        LogEntryDefinitionsEditor.SetValues(Me.TableId, Me.Data.ActivityLogEntries, WorkflowVersion)

        SetHotKeys()
    End Sub

    ''' <summary>
    ''' User name and password can only be edited when another user is selected.
    ''' </summary>
    Private Sub CheckBoxXSpecial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpecialCheckBoxX.CheckedChanged
        UserNameTextBoxX.Enabled = SpecialCheckBoxX.Checked
        PasswordTextBoxX.Enabled = SpecialCheckBoxX.Checked
    End Sub

    ''' <summary>
    ''' The new item is added only when the dialog returns OK; on cancel it is discarded and the
    ''' list stays unchanged.
    ''' </summary>
    Private Sub AddItem()
        Dim externalExecutionItem As ExternalExecutionItem = New ExternalExecutionItem

        Dim form As ExecutionItemForm = New ExecutionItemForm()
        form.ExecutionItem = externalExecutionItem
        form.WorkflowVersion = Me.WorkflowVersion
        form.TableId = TableId

        If form.ShowDialog() = DialogResult.OK Then
            ExternalExecutionList.Add(externalExecutionItem)
            BindingSource.ResetBindings(False)
        End If
        form.Dispose()
    End Sub

    Private Sub ButtonItemAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButtonItem.Click
        AddItem()
    End Sub

    ''' <summary>
    ''' Position is -1 when the grid has no rows, so edit does nothing on an empty list.
    ''' </summary>
    Private Sub EditItem()
        If BindingSource.Position >= 0 Then
            Dim executionItem As ExternalExecutionItem = CType(BindingSource.Current, ExternalExecutionItem)
            Dim form As ExecutionItemForm = New ExecutionItemForm()
            ' The dialog edits a clone, so cancelling leaves the original item unchanged.
            form.ExecutionItem = CType(executionItem.Clone(), ExternalExecutionItem)
            form.TableId = TableId
            form.WorkflowVersion = Me.WorkflowVersion

            If form.ShowDialog() = DialogResult.OK Then
                ' On OK the original is replaced at the same index, so the command order is kept;
                ' the edited clone takes its place in the list.
                Dim index As Integer = ExternalExecutionList.IndexOf(executionItem)
                ExternalExecutionList.Remove(executionItem)
                ExternalExecutionList.Insert(index, form.ExecutionItem)
                BindingSource.ResetBindings(False)
            End If
            form.Dispose()
        End If
    End Sub

    Private Sub ButtonItemEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditButtonItem.Click
        EditItem()
    End Sub

    ''' <summary>
    ''' Deletion needs a selected row and a Yes to the confirmation box shown over the parent form.
    ''' </summary>
    Private Sub DeleteItem()
        If BindingSource.Position >= 0 Then
            If MyApplication.MsgBox(Label.GetLabel("@General_ConfirmDeleteCommand"), MsgBoxStyle.YesNo, Label.GetLabel("@General_ConfirmCommandDelete"), ControlsHelper.GetParentForm(Me), String.Empty) = MsgBoxResult.Yes Then
                ExternalExecutionList.Remove(CType(BindingSource.Current, ExternalExecutionItem))
                BindingSource.ResetBindings(False)
            End If
        End If
    End Sub

    Private Sub ButtonItemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButtonItem.Click
        DeleteItem()
    End Sub

    ''' <summary>
    ''' The key is the 16-byte MD5 hash of the ASCII key string, used as two-key TripleDES in ECB
    ''' mode with the provider's default PKCS7 padding, so the output is padded to whole 8-byte
    ''' blocks: for example, a 5-character password becomes 8 bytes and therefore an 8-character
    ''' string.
    ''' </summary>
    Private Function EncryptPassword(ByVal password As String) As String
        Dim Bytes() As Byte = ConvertToBytes(password)
        Dim encryption As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim hash As New System.Security.Cryptography.MD5CryptoServiceProvider

        encryption.Key = hash.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(Key.ToCharArray()))
        encryption.Mode = System.Security.Cryptography.CipherMode.ECB


        'encrypt 
        Dim oEncrypter As ICryptoTransform = encryption.CreateEncryptor
        Dim Encryted() As Byte = oEncrypter.TransformFinalBlock(Bytes, 0, Bytes.Length)

        Return ConvertToString(Encryted)
    End Function

    ''' <summary>
    ''' Maps each character to one byte; Convert.ToByte(Char) throws OverflowException for any
    ''' character above 255.
    ''' </summary>
    Private Function ConvertToBytes(ByVal input As String) As Byte()
        Dim returnByteArray() As Byte = New Byte() {}
        ReDim Preserve returnByteArray(input.Length - 1)

        Dim counter As Integer
        For counter = 0 To input.Count - 1
            ' Bytes are placed one per character, so the array length equals the string length.
            returnByteArray.SetValue(Convert.ToByte(input.Chars(counter)), counter)
        Next

        Return returnByteArray
    End Function

    ''' <summary>
    ''' The inverse of ConvertToBytes: each byte becomes the character with the same code (0 to
    ''' 255), so ciphertext survives being held in a string and converted back.
    ''' </summary>
    Private Function ConvertToString(ByVal input() As Byte) As String
        Dim returnString As String = String.Empty
        Dim counter As Integer
        For counter = 0 To input.Count - 1
            returnString = returnString & Convert.ToChar(input(counter)).ToString()
        Next

        Return returnString
    End Function

    ''' <summary>
    ''' Uses the same key derivation and mode as EncryptPassword; the input length must be a
    ''' multiple of 8 with valid padding, or TransformFinalBlock throws a CryptographicException.
    ''' </summary>
    Private Function DecryptPassword(ByVal password As String) As String
        Dim Bytes() As Byte = ConvertToBytes(password)
        Dim encryption As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim hash As New System.Security.Cryptography.MD5CryptoServiceProvider

        encryption.Key = hash.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(Key.ToCharArray()))
        encryption.Mode = System.Security.Cryptography.CipherMode.ECB

        'decrypt 
        Dim orDecrypter As ICryptoTransform = encryption.CreateDecryptor
        ' Padding is removed here, so the result has the original password length.
        Dim Decrypted() As Byte = orDecrypter.TransformFinalBlock(Bytes, 0, Bytes.Length)

        Return ConvertToString(Decrypted)
    End Function

    ''' <summary>
    ''' All visible captions, column headers and tooltips come from Label resources, so none of the
    ''' designer text is shown at run time.
    ''' </summary>
    Private Sub SetLabels()

        Me.CurrentCheckBoxX.Text = Label.GetLabel("@User_CurrentUser")
        Me.SpecialCheckBoxX.Text = Label.GetLabel("@General_OtherUser")
        Me.UserNameLabelX.Text = Label.GetLabel("@General_Username")
        Me.PasswordLabelX.Text = Label.GetLabel("@Contract_Key")

        Me.AddButtonItem.Text = Label.GetLabel("@General_Add")
        Me.EditButtonItem.Text = Label.GetLabel("@General_Edit")
        Me.DeleteButtonItem.Text = Label.GetLabel("@General_Delete")

        Me.UserOptionsGroupPanel.Text = Label.GetLabel("@General_options")
        Me.CommandListGroupPanel.Text = Label.GetLabel("@General_Commands")

        Me.ColumnCommand.HeaderText = Label.GetLabel("@General_Command")
        Me.ColumnParameters.HeaderText = Label.GetLabel("@General_Parameters")

        Me.Text = Label.GetLabel("@General_ExternalProgramActivity")
        Me.AddButtonItem.Tooltip = Label.GetLabel("@General_Add")
        Me.DeleteButtonItem.Tooltip = Label.GetLabel("@General_Delete")
        Me.EditButtonItem.Tooltip = Label.GetLabel("@General_Edit")
    End Sub

    ''' <summary>
    ''' Log entries are copied back only on OK; any other result discards the editor's changes.
    ''' </summary>
    Private Sub ExternalProgram_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        If DialogResult = Windows.Forms.DialogResult.OK Then
            Me.Data.ActivityLogEntries = Me.LogEntryDefinitionsEditor.GetValues()
        End If

    End Sub

    ''' <summary>
    ''' Edit and Delete are enabled only while the binding has a current item.
    ''' </summary>
    Private Sub BindingSource_CurrentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingSource.CurrentChanged
        EditButtonItem.Enabled = BindingSource.Current IsNot Nothing
        DeleteButtonItem.Enabled = BindingSource.Current IsNot Nothing
    End Sub

    Private Sub CommandsDataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CommandsDataGridView.CellDoubleClick
        EditItem()
    End Sub

    ''' <summary>
    ''' Shortcuts are attached again whenever the command grid gains focus.
    ''' </summary>
    Private Sub PublisherListDataGridViewX_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandsDataGridView.GotFocus
        SetHotKeys()
    End Sub

    ''' <summary>
    ''' Clearing the shortcuts when the grid loses focus keeps Add, Edit and Delete keys from firing
    ''' while another control, such as the password box, has focus.
    ''' </summary>
    Private Sub PublisherListDataGridViewX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandsDataGridView.LostFocus
        AddButtonItem.Shortcuts.Clear()
        EditButtonItem.Shortcuts.Clear()
        DeleteButtonItem.Shortcuts.Clear()
    End Sub

    ''' <summary>
    ''' Called from Load and from the grid's GotFocus handler; each call assigns the configured keys
    ''' for adding, editing and deleting.
    ''' </summary>
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.SetShortCut(AddButtonItem, HotKey.HotKeyAction.AddNewItem)
        HotKeysManager.SetShortCut(EditButtonItem, HotKey.HotKeyAction.EditSelectedItem)
        HotKeysManager.SetShortCut(DeleteButtonItem, HotKey.HotKeyAction.Delete)
    End Sub

#End Region
End Class
End Namespace
