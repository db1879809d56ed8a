' Lets the signed-in user edit and save their email addresses in a dialog. The constructor reloads
' the addresses from storage into the current user and hands them to the list control. Edits set a
' changed flag and enable Save. Closing by button, Escape or window close goes through CanClose,
' which asks what to do with unsaved changes. A successful save writes an update log entry, stores
' the list under that entry and refreshes the explorer's settings panel.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.Common

Public Class EditCurrentUserEmailsForm

#Region " Private and public vars "

    Private Property ValueIsChanged As Boolean = False

    Private _ReadOnly As Boolean = False
    ''' <summary>
    ''' The setter forwards to the list control only when the value actually changes.
    ''' </summary>
    Public Property [ReadOnly] As Boolean
        Get
            Return _ReadOnly
        End Get
        Set(value As Boolean)
            If _ReadOnly <> value Then
                _ReadOnly = value
                EmailAddressList1.ReadOnly = _ReadOnly
            End If
        End Set
    End Property


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetLabels()

        ' Replaces any in-memory addresses with a fresh load; a missing result becomes an empty
        ' list, so the list control always gets a list.
        CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses = Users.EmailAddress.LoadByParent(
            CType(MyApplication.Provider, Provider), TableId.Users, CType(MyApplication.Provider, Provider).CurrentUser.UserId, False)

        If CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses Is Nothing Then
            CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses = New GartaNiaObjectList(Of Users.EmailAddress)
        End If

        EmailAddressList1.EmailAddresses = CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses

    End Sub

#End Region

#Region " Keys "

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim e As New KeyEventArgs(keyData)
        ' Escape goes through Close, so the unsaved-changes prompt still applies; the key is still
        ' passed on to the base class.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

#Region " Private and public methods "

    Private Sub SetLabels()
        Text = Label.GetLabel("@General_EditEmails")

        CancelButtonItem.Text = Label.GetLabel("@General_Close")
        SaveButtonItem.Text = Label.GetLabel("@General_Save")
    End Sub

    Private Function CanClose() As Boolean
        If Not ValueIsChanged Then Return True

        'value is changed
        Dim Result As DialogResult = BaseClasses.GartaNiaObjectDocumentBase.GetAction("", "", Me)
        ' Cancel keeps the form open; Yes saves and allows closing only if the save cleared the
        ' flag; No discards changes. Any other result keeps the form open.
        Select Case Result
            Case DialogResult.Cancel
                Return False
            Case DialogResult.Yes
                'Save
                SaveButtonItem_Click(Nothing, Nothing)
                Return Not ValueIsChanged
            Case DialogResult.No
                Return True
        End Select
        Return False

    End Function

#End Region

    Private Sub CancelButtonItem_Click(sender As Object, e As EventArgs) Handles CancelButtonItem.Click
        Me.Close()
    End Sub

    Private Sub SaveButtonItem_Click(sender As Object, e As EventArgs) Handles SaveButtonItem.Click
        ErrorProvider1.Clear()

        EmailAddressList1.EndEdit()

        ' With invalid addresses the form stays open and the changed flag stays set.
        If Not EmailAddressList1.AllEmailsAreValid Then Return

        CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses = EmailAddressList1.EmailAddresses

        'Save contact data
        Dim LogId As Integer = Log.LogEntry.Log(CType(MyApplication.Provider, Provider), CType(MyApplication.Provider, Provider).CurrentUser.UserId,
                                                    TableId.Users, CType(MyApplication.Provider, Provider).CurrentUser.UserId, Log.LogEntry.ActionType.Update, "", "", 0)
        MyApplication.Provider.EmailAddress.SaveList(TableId.Users, CType(MyApplication.Provider, Provider).CurrentUser.UserId,
                                                     CType(MyApplication.Provider, Provider).CurrentUser.EmailAddresses, LogId, 0)

        'UPDATE DATA ON exploer forms
        If My.Application.GartaNiaExplorer IsNot Nothing Then
            My.Application.GartaNiaExplorer.UpdateCurrentUserDataInBasicSettings()
        End If
        ' The flag is cleared before Close so the closing handler lets the form close without
        ' prompting.
        ValueIsChanged = False
        Me.Close()
    End Sub

    Private Sub EmailAddressList1_ControlSizeChanged(newSize As Size) Handles EmailAddressList1.ControlSizeChanged
        ' The form height follows the list plus a fixed 75 pixels, e.g. a 200-pixel list gives a
        ' 275-pixel form.
        Height = newSize.Height + 75
    End Sub

    Private Sub EmailAddressList1_ValueChanged() Handles EmailAddressList1.ValueChanged
        ' In read-only mode edits are ignored, so Save stays disabled.
        If [ReadOnly] Then Return

        SaveButtonItem.Enabled = True
        ValueIsChanged = True
    End Sub

    Private Sub EditCurrentUserEmailsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form starts unchanged, so Save is enabled only by later edits.
        SaveButtonItem.Enabled = False
        ValueIsChanged = False
    End Sub

    Private Sub EditCurrentUserPictureForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If Not CanClose() Then
            e.Cancel = True
        End If
    End Sub


End Class
