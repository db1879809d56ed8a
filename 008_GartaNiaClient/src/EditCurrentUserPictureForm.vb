' Hosts a LinkedPictureEditor loaded with the current user's picture from the users table.
' ValueIsChanged is set when the editor reports an edit and cleared once it saves. Escape and
' normal form closing both pass through CanClose, which can save the change, drop it, or keep the
' form open.
Imports GartaNia.Client.Common

Public Class EditCurrentUserPictureForm

#Region "Variables, Properties"
    Private Property ValueIsChanged As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New()
        InitializeComponent()
        Call SetLabels()
        Me.LinkedPictureEditor.LoadLinkedPicture(Fundamentals.Enums.TableId.UsersTable, MyApplication.Provider.UserId)
        Me.LinkedPictureEditor.EnableSaveAndCloseButtons()
    End Sub

#End Region

#Region "Functions, Subs"

#Region "Functions, Subs"

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim KeyE As New KeyEventArgs(keyData)
        If KeyE.KeyCode = Keys.Escape Then
            If CanClose() Then
                ' Cleared before Close so that the FormClosing check does not ask the user a
                ' second time.
                ValueIsChanged = False
                Me.Close()
            End If
        End If

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@General_ChangePicture")

    End Sub
#End Region

    ''' <summary>
    ''' Asks only when there are unsaved edits. Yes saves through the editor's own save handler
    ''' before closing, No drops the edits, and Cancel keeps the form open.
    ''' </summary>
    Private Function CanClose() As Boolean
        If ValueIsChanged = False Then
            Return True
        End If

        Dim DialogValue As DialogResult
        DialogValue = UserInterface.BaseClasses.GartaNiaObjectDocumentBase.GetAction("", "", Me)
        Select Case DialogValue
            Case DialogResult.Yes
                Me.LinkedPictureEditor.SaveButtonItem_Click(Nothing, Nothing)
                Return True

            Case DialogResult.No
                Return True

            Case DialogResult.Cancel
                Return False
        End Select
    End Function

#End Region

#Region "Handles"
    Private Sub LinkedPictureEditor_ControlClosed() Handles LinkedPictureEditor.ControlClosed
        Me.Close()
    End Sub

    Private Sub LinkedPictureEditor_ValueChanged() Handles LinkedPictureEditor.ValueChanged
        ValueIsChanged = True
    End Sub

    Private Sub LinkedPictureEditor_ValueSaved() Handles LinkedPictureEditor.ValueSaved
        ' Refreshes the explorer's current-user data, when the explorer exists, so that the new
        ' picture shows there.
        If Not My.Application.GartaNiaExplorer Is Nothing Then
            My.Application.GartaNiaExplorer.UpdateCurrentUserDataInBasicSettings()
        End If
        ValueIsChanged = False
        Me.Close()
    End Sub

    Private Sub EditCurrentUserPictureForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not CanClose() Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

#End Region

End Class
