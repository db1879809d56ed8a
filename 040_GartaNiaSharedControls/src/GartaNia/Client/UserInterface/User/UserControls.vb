Namespace Global.GartaNia.Client.UserInterface.User
    ''' <summary>
    ''' Picks one GartaNia user: a caption, a read-only box with the user's name, a browse button
    ''' that lists the users (only those with a primary e-mail address when
    ''' UserShouldHavePrimaryEmail) and, when RemoveButtonVisible, a button that clears the choice.
    ''' The remaining properties are the form designer's settings, kept for the callers.
    ''' </summary>
    Public Class UserPickerControl
        Inherits System.Windows.Forms.UserControl

        Public Enum OpenSources
            None = 0
        End Enum

        Public Event ValueChanged As EventHandler

        Private ReadOnly _CaptionLabel As New System.Windows.Forms.Label() With {.AutoSize = True, .Dock = System.Windows.Forms.DockStyle.Left, .Visible = False}
        Private ReadOnly _NameTextBox As New System.Windows.Forms.TextBox() With {.ReadOnly = True, .Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _BrowseButton As New System.Windows.Forms.Button() With {.Text = "...", .Width = 25, .Dock = System.Windows.Forms.DockStyle.Right}
        Private ReadOnly _RemoveButton As New System.Windows.Forms.Button() With {.Text = "X", .Width = 25, .Dock = System.Windows.Forms.DockStyle.Right, .Visible = False}
        Private _SelectedUser As Fundamentals.Model.Users.User

        Public Sub New()
            Controls.Add(_NameTextBox)
            Controls.Add(_RemoveButton)
            Controls.Add(_BrowseButton)
            Controls.Add(_CaptionLabel)
            AddHandler _BrowseButton.Click, AddressOf BrowseButton_Click
            AddHandler _RemoveButton.Click, Sub(sender As Object, e As EventArgs) Clear()
        End Sub

        Public Shadows Property CanRaiseEvents As Boolean = True
        Public Property CopyDocumentPartsToParent As Fundamentals.Model.Setting.SettingDropDownItemNew
        Public Property CurrentUserAllowed As Boolean
        Public Property CustomData As String = String.Empty
        Public Property GartaNiaObject As Object
        Public Property GroupList As Object
        Public Property IsMirrorField As Boolean
        Public Property IsSearchFilterControl As Boolean
        Public Property MaxUsers As Integer = 1
        Public Property MinUsers As Integer
        Public Property Multiline As Boolean
        Public Property OneUserOnly As Boolean
        Public Property OpenSource As OpenSources
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property PropertyButtonBehaviour As Fundamentals.Enums.Designer.Picker.SearchMethod
        Public Property RelatedTo As Object
        Public Property UserGroupIdString As String = String.Empty
        Public Property UserMapXml As String = "<dictionary />"
        Public Property UserShouldHavePrimaryEmail As Boolean

        Public Property Caption As String
            Get
                Return _CaptionLabel.Text
            End Get
            Set(value As String)
                _CaptionLabel.Text = value
            End Set
        End Property

        Public Property ShowCaption As Boolean
            Get
                Return _CaptionLabel.Visible
            End Get
            Set(value As Boolean)
                _CaptionLabel.Visible = value
            End Set
        End Property

        Public Property RemoveButtonVisible As Boolean
            Get
                Return _RemoveButton.Visible
            End Get
            Set(value As Boolean)
                _RemoveButton.Visible = value
            End Set
        End Property

        Public ReadOnly Property SelectedUser As Fundamentals.Model.Users.User
            Get
                Return _SelectedUser
            End Get
        End Property

        ''' <summary>
        ''' 0 when no user is chosen. Setting an id loads that user; 0 or an unknown id clears.
        ''' </summary>
        Public Property UserId As Integer
            Get
                Return If(_SelectedUser Is Nothing, 0, _SelectedUser.UserId)
            End Get
            Set(value As Integer)
                Dim user As Fundamentals.Model.Users.User = Nothing
                If value > 0 AndAlso Global.GartaNia.SharedControls.My.Application.Provider IsNot Nothing Then
                    user = Fundamentals.Model.Users.User.LoadById(Global.GartaNia.SharedControls.My.Application.Provider, value)
                End If
                SetUser(user)
            End Set
        End Property

        Public ReadOnly Property UserDisplayName As String
            Get
                Return If(_SelectedUser Is Nothing, String.Empty, _SelectedUser.DisplayName)
            End Get
        End Property

        Public Sub Clear()
            SetUser(Nothing)
        End Sub

        Private Sub SetUser(user As Fundamentals.Model.Users.User)
            Dim changed As Boolean = Not Object.Equals(UserIdOf(user), UserIdOf(_SelectedUser))
            _SelectedUser = user
            _NameTextBox.Text = UserDisplayName
            If changed AndAlso CanRaiseEvents Then
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Private Shared Function UserIdOf(user As Fundamentals.Model.Users.User) As Integer
            Return If(user Is Nothing, 0, user.UserId)
        End Function

        Private Sub BrowseButton_Click(sender As Object, e As EventArgs)
            Dim provider = Global.GartaNia.SharedControls.My.Application.Provider
            If provider Is Nothing Then
                Return
            End If
            Dim users As New List(Of Fundamentals.Model.Users.User)
            For Each user As Fundamentals.Model.Users.User In Fundamentals.Model.Users.User.LoadAll(provider)
                If Not UserShouldHavePrimaryEmail OrElse user.PrimaryEmailAddress IsNot Nothing Then
                    users.Add(user)
                End If
            Next
            Using listForm As New System.Windows.Forms.Form() With {.Text = Caption, .Width = 320, .Height = 400, .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent, .ShowInTaskbar = False}
                Dim userList As New System.Windows.Forms.ListBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .DisplayMember = "DisplayName"}
                userList.Items.AddRange(users.ToArray())
                Dim okButton As New System.Windows.Forms.Button() With {.Text = "OK", .Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
                listForm.Controls.Add(userList)
                listForm.Controls.Add(okButton)
                listForm.AcceptButton = okButton
                AddHandler userList.DoubleClick, Sub(s As Object, args As EventArgs) listForm.DialogResult = System.Windows.Forms.DialogResult.OK
                If listForm.ShowDialog(FindForm()) = System.Windows.Forms.DialogResult.OK AndAlso userList.SelectedItem IsNot Nothing Then
                    SetUser(DirectCast(userList.SelectedItem, Fundamentals.Model.Users.User))
                End If
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Shows one user group (its id and name) with a caption. The group is set by the caller
    ''' through UserGroupId and UserGroupDisplayName; Clear empties it. ValueChanged follows
    ''' every change of the group id.
    ''' </summary>
    Public Class UserGroupControl
        Inherits System.Windows.Forms.UserControl

        Public Event ValueChanged As EventHandler

        Private ReadOnly _CaptionLabel As New System.Windows.Forms.Label() With {.AutoSize = True, .Dock = System.Windows.Forms.DockStyle.Left, .Visible = False}
        Private ReadOnly _NameTextBox As New System.Windows.Forms.TextBox() With {.ReadOnly = True, .Dock = System.Windows.Forms.DockStyle.Fill}
        Private _UserGroupId As Integer
        Private _UserGroupDisplayName As String = String.Empty

        Public Sub New()
            Controls.Add(_NameTextBox)
            Controls.Add(_CaptionLabel)
        End Sub

        Public Property CopyDocumentPartsToParent As Fundamentals.Model.Setting.SettingDropDownItemNew
        Public Property Field As Object
        Public Property GroupMapXml As String = "<dictionary />"
        Public Property IsMirrorField As Boolean
        Public Property MaxGroups As Integer = 1
        Public Property MinGroups As Integer
        Public Property Multiline As Boolean
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property PropertyButtonBehaviour As Fundamentals.Enums.Designer.Picker.SearchMethod
        Public Property ShowEmail As Boolean
        Public Property TypeOpenParentForm As Global.GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode
        Public Property UserGroups As Object

        Public Property Caption As String
            Get
                Return _CaptionLabel.Text
            End Get
            Set(value As String)
                _CaptionLabel.Text = value
            End Set
        End Property

        Public Property ShowCaption As Boolean
            Get
                Return _CaptionLabel.Visible
            End Get
            Set(value As Boolean)
                _CaptionLabel.Visible = value
            End Set
        End Property

        Public Property UserGroupId As Integer
            Get
                Return _UserGroupId
            End Get
            Set(value As Integer)
                Dim changed As Boolean = value <> _UserGroupId
                _UserGroupId = value
                If changed Then
                    RaiseEvent ValueChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public Property UserGroupDisplayName As String
            Get
                Return _UserGroupDisplayName
            End Get
            Set(value As String)
                _UserGroupDisplayName = If(value, String.Empty)
                _NameTextBox.Text = _UserGroupDisplayName
            End Set
        End Property

        Public Sub Clear()
            UserGroupDisplayName = String.Empty
            UserGroupId = 0
        End Sub
    End Class
End Namespace
