' Small controls that the client's forms place and that no file of the sources holds, written from
' their callers in this part (designer files and the forms' code), only the members they use.

Namespace Controls

    ''' <summary>
    ''' A radio button of the client's dialogs: a DotNetBar check box in radio style that also
    ''' carries the value it stands for (Value) and the designer's settings.
    ''' </summary>
    Public Class RadioButton
        Inherits DevComponents.DotNetBar.Controls.CheckBoxX

        Public Sub New()
            CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        End Sub

        ''' <summary>The value the option stands for (e.g. the kind of search it selects).</summary>
        Public Property Value As Integer
        Public Property EnabledItem As Boolean = True
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
    End Class

    ''' <summary>
    ''' A date (and time) field of the client's forms: a date picker that may be empty. Date and
    ''' Value are the same value; an empty field reads DateTimeHelper's MinDate (the checkbox of the
    ''' picker shows whether a date is set).
    ''' </summary>
    Public Class DateTimePickerControl
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _Picker As New System.Windows.Forms.DateTimePicker() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ShowCheckBox = True, .Checked = False}
        Private _IsEmpty As Boolean = True

        Public Sub New()
            Controls.Add(_Picker)
            Height = _Picker.Height
            AddHandler _Picker.ValueChanged, AddressOf Picker_ValueChanged
        End Sub

        Public Property AppointmentTitleTemplate As String = String.Empty
        Public Property ButtonAddAsAppointmentVisible As Boolean
        Public Property ButtonPosition As Global.GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition
        Public Property CanGenerateEvents As Boolean = True
        Public Property FieldName As String = String.Empty
        Public Property FormDesign As Object
        Public Property FormFieldId As Integer
        Public Property FreeTextEntryMode As Boolean
        Public Property IsCalendarShown As Boolean
        Public Property IsMirrorField As Boolean
        Public Property MirrorredFieldSource As Global.GartaNia.Fundamentals.Model.Designer.MirrorExistingField.SourceParentField
        Public Property ParentObject As Object
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property Placeholder As String = String.Empty
        Public Property XamlDateTimePicker As Object

        ''' <summary>True while no date is set.</summary>
        Public Property IsEmpty As Boolean
            Get
                Return _IsEmpty
            End Get
            Set(value As Boolean)
                _IsEmpty = value
                _Picker.Checked = Not value
            End Set
        End Property

        Public Property ShowCheckBox As Boolean
            Get
                Return _Picker.ShowCheckBox
            End Get
            Set(value As Boolean)
                _Picker.ShowCheckBox = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Not _Picker.Enabled
            End Get
            Set(value As Boolean)
                _Picker.Enabled = Not value
            End Set
        End Property

        Public Property MaxDate As Date
            Get
                Return _Picker.MaxDate
            End Get
            Set(value As Date)
                _Picker.MaxDate = value
            End Set
        End Property

        ''' <summary>The date set, or MinDate when the field is empty.</summary>
        Public Property [Date] As Date
            Get
                If _IsEmpty Then Return Global.GartaNia.Functions.DateTimeHelper.MinDate()
                Return _Picker.Value
            End Get
            Set(value As Date)
                If value <= Global.GartaNia.Functions.DateTimeHelper.MinDate() OrElse value < _Picker.MinDate Then
                    IsEmpty = True
                Else
                    _Picker.Value = If(value > _Picker.MaxDate, _Picker.MaxDate, value)
                    IsEmpty = False
                End If
            End Set
        End Property

        Public Property Value As Date
            Get
                Return [Date]
            End Get
            Set(value As Date)
                [Date] = value
            End Set
        End Property

        Private Sub Picker_ValueChanged(sender As Object, e As EventArgs)
            _IsEmpty = _Picker.ShowCheckBox AndAlso Not _Picker.Checked
        End Sub
    End Class

End Namespace

Namespace Controls.DataGridColumns

    ''' <summary>
    ''' A grid column that shows a percentage (0 to 100) as a bar in ProgressBarColor with the
    ''' number written on it.
    ''' </summary>
    Public Class DataGridViewProgressColumn
        Inherits System.Windows.Forms.DataGridViewColumn

        Public Sub New()
            MyBase.New(New DataGridViewProgressCell())
        End Sub

        Public Property ProgressBarColor As Color = Color.Lime
    End Class

    ''' <summary>
    ''' The cell of a DataGridViewProgressColumn: its value is the percentage it draws.
    ''' </summary>
    Public Class DataGridViewProgressCell
        Inherits System.Windows.Forms.DataGridViewTextBoxCell

        Public Overrides ReadOnly Property ValueType As Type
            Get
                Return GetType(Integer)
            End Get
        End Property

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer,
                                      cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String,
                                      cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, String.Empty, errorText, cellStyle, advancedBorderStyle,
                         paintParts And Not DataGridViewPaintParts.ContentForeground)
            Dim percent As Double = 0
            If value IsNot Nothing AndAlso Not IsDBNull(value) Then Double.TryParse(value.ToString(), percent)
            percent = Math.Max(0, Math.Min(100, percent))
            Dim column As DataGridViewProgressColumn = TryCast(OwningColumn, DataGridViewProgressColumn)
            Dim barColor As Color = If(column IsNot Nothing, column.ProgressBarColor, Color.Lime)
            Dim inner As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, cellBounds.Width - 5, cellBounds.Height - 5)
            If inner.Width <= 0 OrElse inner.Height <= 0 Then Return
            Using brush As New SolidBrush(barColor)
                graphics.FillRectangle(brush, inner.X, inner.Y, CInt(inner.Width * percent / 100), inner.Height)
            End Using
            TextRenderer.DrawText(graphics, CInt(percent).ToString() & "%", cellStyle.Font, inner, cellStyle.ForeColor,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub
    End Class

End Namespace

Namespace UserInterface.Part

    ''' <summary>
    ''' The flat search button beside a search text box: a plain button that shows only its image.
    ''' </summary>
    Public Class CustomSearchButton
        Inherits System.Windows.Forms.Button

        Public Sub New()
            FlatStyle = System.Windows.Forms.FlatStyle.Flat
            FlatAppearance.BorderSize = 0
            TabStop = False
        End Sub
    End Class

End Namespace

Namespace UserInterface.User

    ''' <summary>
    ''' Edits a list of e-mail addresses: one row per address (a text box and a "primary" radio
    ''' button) and an empty row to add a new one. The control grows with its rows and tells its
    ''' new size by ControlSizeChanged; every edit raises ValueChanged.
    ''' </summary>
    Public Class EmailAddressListImproved
        Inherits System.Windows.Forms.UserControl

        Public Event ValueChanged()
        Public Event ControlSizeChanged(newSize As Size)

        Private Const RowHeight As Integer = 28
        Private ReadOnly _Rows As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .FlowDirection = System.Windows.Forms.FlowDirection.TopDown, .WrapContents = False}
        Private ReadOnly _ErrorProvider As New System.Windows.Forms.ErrorProvider()
        Private _EmailAddresses As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.EmailAddress)
        Private _ReadOnly As Boolean
        Private _Filling As Boolean

        Public Sub New()
            Controls.Add(_Rows)
        End Sub

        Public Property ParentTabControlPanel As System.Windows.Forms.Control

        ''' <summary>The e-mail address types of users (loaded on first use); a new address gets the first.</summary>
        Public Property EmailAddressTypes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)
            Get
                If _EmailAddressTypes Is Nothing AndAlso Global.GartaNia.Client.Common.MyApplication.Provider IsNot Nothing Then
                    _EmailAddressTypes = Global.GartaNia.Fundamentals.Model.AddressBook.EmailAddressType.LoadByTableId(Global.GartaNia.Client.Common.MyApplication.Provider, Global.GartaNia.Fundamentals.Enums.TableId.Users)
                End If
                Return _EmailAddressTypes
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.AddressBook.EmailAddressType))
                _EmailAddressTypes = value
            End Set
        End Property
        Private _EmailAddressTypes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.AddressBook.EmailAddressType)

        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
                For Each row As System.Windows.Forms.Control In _Rows.Controls
                    For Each c As System.Windows.Forms.Control In row.Controls
                        If TypeOf c Is System.Windows.Forms.TextBox Then
                            CType(c, System.Windows.Forms.TextBox).ReadOnly = value
                        Else
                            c.Enabled = Not value
                        End If
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' The addresses shown; reading returns the list with the edits of the rows (an emptied
        ''' row drops its address, the new row adds one).
        ''' </summary>
        Public Property EmailAddresses As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.EmailAddress)
            Get
                EndEdit()
                Return _EmailAddresses
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.EmailAddress))
                _EmailAddresses = If(value, New Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.Users.EmailAddress))
                FillRows()
            End Set
        End Property

        ''' <summary>True when every non-empty row holds a valid address; invalid rows are marked.</summary>
        Public ReadOnly Property AllEmailsAreValid As Boolean
            Get
                Dim valid As Boolean = True
                For Each row As System.Windows.Forms.Control In _Rows.Controls
                    Dim box As System.Windows.Forms.TextBox = row.Controls.OfType(Of System.Windows.Forms.TextBox)().First()
                    If box.Text.Trim().Length > 0 AndAlso Not Global.GartaNia.Fundamentals.Constants.Web.ValidateEmail(box.Text) Then
                        _ErrorProvider.SetError(box, Global.GartaNia.Fundamentals.Label.GetLabel("@General_InvalidEmailAddress"))
                        valid = False
                    Else
                        _ErrorProvider.SetError(box, String.Empty)
                    End If
                Next
                Return valid
            End Get
        End Property

        ''' <summary>Takes the texts of the rows into EmailAddresses.</summary>
        Public Sub EndEdit()
            If _EmailAddresses Is Nothing OrElse _Filling Then Return
            Dim kept As New List(Of Global.GartaNia.Fundamentals.Model.Users.EmailAddress)
            For Each row As System.Windows.Forms.Control In _Rows.Controls
                Dim box As System.Windows.Forms.TextBox = row.Controls.OfType(Of System.Windows.Forms.TextBox)().First()
                Dim primary As System.Windows.Forms.RadioButton = row.Controls.OfType(Of System.Windows.Forms.RadioButton)().First()
                Dim text As String = box.Text.Trim()
                If text.Length = 0 Then Continue For
                Dim address As Global.GartaNia.Fundamentals.Model.Users.EmailAddress = TryCast(row.Tag, Global.GartaNia.Fundamentals.Model.Users.EmailAddress)
                If address Is Nothing Then
                    address = Global.GartaNia.Fundamentals.Model.Users.EmailAddress.Create(Global.GartaNia.Client.Common.MyApplication.Provider)
                    If EmailAddressTypes IsNot Nothing AndAlso EmailAddressTypes.Count > 0 Then address.EmailAddressTypeId = EmailAddressTypes(0).EmailAddressTypeId
                    row.Tag = address
                End If
                address.Address = text
                address.Primary = primary.Checked
                kept.Add(address)
            Next
            _EmailAddresses.Clear()
            For Each address As Global.GartaNia.Fundamentals.Model.Users.EmailAddress In kept
                _EmailAddresses.Add(address)
            Next
        End Sub

        Private Sub FillRows()
            _Filling = True
            Try
                _Rows.Controls.Clear()
                For Each address As Global.GartaNia.Fundamentals.Model.Users.EmailAddress In _EmailAddresses
                    AddRow(address)
                Next
                AddRow(Nothing)
            Finally
                _Filling = False
            End Try
            UpdateHeight()
        End Sub

        Private Sub AddRow(address As Global.GartaNia.Fundamentals.Model.Users.EmailAddress)
            Dim row As New System.Windows.Forms.Panel() With {.Height = RowHeight, .Width = Math.Max(100, Width - 6), .Tag = address, .Margin = New System.Windows.Forms.Padding(0)}
            Dim box As New System.Windows.Forms.TextBox() With {.Left = 0, .Top = 2, .Width = row.Width - 30, .ReadOnly = _ReadOnly,
                .Text = If(address Is Nothing, String.Empty, address.Address)}
            Dim primary As New System.Windows.Forms.RadioButton() With {.Left = row.Width - 24, .Top = 4, .Width = 20, .Enabled = Not _ReadOnly,
                .Checked = address IsNot Nothing AndAlso address.Primary}
            row.Controls.Add(box)
            row.Controls.Add(primary)
            AddHandler box.TextChanged, AddressOf Row_TextChanged
            AddHandler primary.Click, AddressOf Primary_Click
            _Rows.Controls.Add(row)
        End Sub

        Private Sub Primary_Click(sender As Object, e As EventArgs)
            For Each row As System.Windows.Forms.Control In _Rows.Controls
                Dim primary As System.Windows.Forms.RadioButton = row.Controls.OfType(Of System.Windows.Forms.RadioButton)().First()
                primary.Checked = primary Is sender
            Next
            If Not _Filling Then RaiseEvent ValueChanged()
        End Sub

        Private Sub Row_TextChanged(sender As Object, e As EventArgs)
            If _Filling Then Return
            Dim lastRow As System.Windows.Forms.Control = _Rows.Controls(_Rows.Controls.Count - 1)
            If lastRow.Controls.OfType(Of System.Windows.Forms.TextBox)().First() Is sender AndAlso CType(sender, System.Windows.Forms.TextBox).Text.Length > 0 Then
                AddRow(Nothing)
                UpdateHeight()
            End If
            RaiseEvent ValueChanged()
        End Sub

        Private Sub UpdateHeight()
            Dim newHeight As Integer = Math.Max(MinimumSize.Height, _Rows.Controls.Count * RowHeight + 4)
            If MaximumSize.Height > 0 Then newHeight = Math.Min(newHeight, MaximumSize.Height)
            If newHeight <> Height Then
                Height = newHeight
            End If
            RaiseEvent ControlSizeChanged(Size)
        End Sub
    End Class

End Namespace

Namespace Designer.BuildInControls

    ''' <summary>
    ''' Enters a new password twice. The new password must meet the password policy (length and
    ''' the complexity settings) and both entries must match; ValueChanged follows every edit and
    ''' PasswordRestrictionsAllValidated tells whether all checks pass.
    ''' </summary>
    Public Class PasswordControl
        Inherits System.Windows.Forms.UserControl

        Public Event ValueChanged()

        ''' <summary>The shortest password the policy accepts.</summary>
        Private Const MinimumLength As Integer = 8

        Private ReadOnly _NewLabel As New System.Windows.Forms.Label() With {.Left = 0, .Top = 6, .Width = 130, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_NewPassword")}
        Private ReadOnly _RepeatLabel As New System.Windows.Forms.Label() With {.Left = 0, .Top = 36, .Width = 130, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_RepeatPassword")}
        Private ReadOnly _NewTextBox As New System.Windows.Forms.TextBox() With {.Left = 134, .Top = 3, .Width = 200, .UseSystemPasswordChar = True}
        Private ReadOnly _RepeatTextBox As New System.Windows.Forms.TextBox() With {.Left = 134, .Top = 33, .Width = 200, .UseSystemPasswordChar = True}
        Private ReadOnly _TemporaryCheckBox As New System.Windows.Forms.CheckBox() With {.Left = 134, .Top = 62, .Width = 200, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_TemporaryPassword")}
        Private _Password As String

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {_NewLabel, _NewTextBox, _RepeatLabel, _RepeatTextBox, _TemporaryCheckBox})
            AddHandler _NewTextBox.TextChanged, AddressOf Password_TextChanged
            AddHandler _RepeatTextBox.TextChanged, AddressOf Password_TextChanged
            AddHandler _TemporaryCheckBox.CheckedChanged, AddressOf Temporary_CheckedChanged
        End Sub

        Public Property IgnoreTemporaryPassword As Boolean
        Public Property IsOpenedFromChangePasswordForm As Boolean
        Public Property LeftPanelShift As Integer
        Public Property MaskMarksNumber As Integer = 8
        Public Property ParentTabControlPanel As System.Windows.Forms.Control
        Public Property LocalProvider As Global.GartaNia.Fundamentals.Model.Provider
        Public Property PasswordIsTemporaryWasChanged As Boolean

        ''' <summary>True once the user has typed a new password.</summary>
        Public Property WasChanged As Boolean

        Public Property [ReadOnly] As Boolean
            Get
                Return _NewTextBox.ReadOnly
            End Get
            Set(value As Boolean)
                _NewTextBox.ReadOnly = value
                _RepeatTextBox.ReadOnly = value
                _TemporaryCheckBox.Enabled = Not value
            End Set
        End Property

        ''' <summary>The new password (Nothing until one is typed).</summary>
        Public Property Password As String
            Get
                Return _Password
            End Get
            Set(value As String)
                _Password = value
                _NewTextBox.Text = If(value, String.Empty)
                _RepeatTextBox.Text = If(value, String.Empty)
                WasChanged = False
            End Set
        End Property

        Public Property PasswordIsTemporary As Boolean
            Get
                Return _TemporaryCheckBox.Checked
            End Get
            Set(value As Boolean)
                _TemporaryCheckBox.Checked = value
            End Set
        End Property

        Public Sub ShowTemporaryPasswordCheckbox(show As Boolean)
            _TemporaryCheckBox.Visible = show
        End Sub

        ''' <summary>
        ''' True when the new password meets every rule of the policy: the minimum length, and
        ''' mixed case, digits and symbols where the settings ask for them.
        ''' </summary>
        Public ReadOnly Property PasswordRestrictionsAllValidated As Boolean
            Get
                Dim text As String = _NewTextBox.Text
                If text.Length < MinimumLength Then Return False
                If Global.GartaNia.Fundamentals.Model.Setting.Values.GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase() = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes AndAlso
                    Not (text.Any(AddressOf Char.IsLower) AndAlso text.Any(AddressOf Char.IsUpper)) Then Return False
                If Global.GartaNia.Fundamentals.Model.Setting.Values.GetSettingPasswordPolicyComplexity_RequireNumbers() = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes AndAlso
                    Not text.Any(AddressOf Char.IsDigit) Then Return False
                If Global.GartaNia.Fundamentals.Model.Setting.Values.GetSettingPasswordPolicyComplexity_RequireSimbols() = Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.Yes AndAlso
                    Not text.Any(Function(c) Not Char.IsLetterOrDigit(c)) Then Return False
                Return _NewTextBox.Text = _RepeatTextBox.Text
            End Get
        End Property

        ''' <summary>
        ''' True when both entries match (and, unless emptyAllowed, a password was typed).
        ''' </summary>
        Public Function ValidatePassword(emptyAllowed As Boolean) As Boolean
            If _NewTextBox.Text <> _RepeatTextBox.Text Then Return False
            If _NewTextBox.Text.Length = 0 Then Return emptyAllowed OrElse Not WasChanged
            Return True
        End Function

        ''' <summary>
        ''' False when the policy's minimum age forbids a change yet; numberOfDays then holds the
        ''' minimum age in days.
        ''' </summary>
        Public Function AllowToChangePassword(ByRef numberOfDays As Integer, provider As Global.GartaNia.Fundamentals.Model.Provider) As Boolean
            Select Case Global.GartaNia.Fundamentals.Model.Setting.Values.GetSettingPasswordPolicyHistoryOrder_MinimumAge()
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.SecurityPasswordHistoryMinAge_1
                    numberOfDays = 1
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.SecurityPasswordHistoryMinAge_5
                    numberOfDays = 5
                Case Global.GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.SecurityPasswordHistoryMinAge_30
                    numberOfDays = 30
                Case Else
                    numberOfDays = 0
            End Select
            If numberOfDays = 0 OrElse provider Is Nothing OrElse provider.CurrentUser Is Nothing Then Return True
            Dim lastChanged As Date = provider.CurrentUser.PasswordLastChanged
            If lastChanged = Date.MinValue Then Return True
            Return (Date.Now - lastChanged).TotalDays >= numberOfDays
        End Function

        ''' <summary>
        ''' False when the password stands among the user's earlier passwords that the policy's
        ''' history check covers.
        ''' </summary>
        Public Function AllowPasswordByHistory(password As String) As Boolean
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = If(LocalProvider, Global.GartaNia.Client.Common.MyApplication.Provider)
            If provider Is Nothing OrElse String.IsNullOrEmpty(password) Then Return True
            If provider.User.PasswordHistory_AlreadyUsed(provider.UserId, password, 0) Then
                MsgBox(Global.GartaNia.Fundamentals.Label.GetLabel("@General_PasswordWasUsedBefore"), MsgBoxStyle.Exclamation)
                Return False
            End If
            Return True
        End Function

        Private Sub Password_TextChanged(sender As Object, e As EventArgs)
            WasChanged = True
            _Password = _NewTextBox.Text
            RaiseEvent ValueChanged()
        End Sub

        Private Sub Temporary_CheckedChanged(sender As Object, e As EventArgs)
            PasswordIsTemporaryWasChanged = True
            RaiseEvent ValueChanged()
        End Sub
    End Class

    ''' <summary>
    ''' Shows and edits the picture linked to a record (e.g. a user's photo): load a picture from a
    ''' file, remove it, save it (with its thumbnail) or close. ValueChanged follows every edit,
    ''' ValueSaved a save, ControlClosed the close button.
    ''' </summary>
    Public Class LinkedPicture
        Inherits System.Windows.Forms.UserControl

        Public Event ValueChanged()
        Public Event ValueSaved()
        Public Event ControlClosed()

        Private ReadOnly _PictureBox As New System.Windows.Forms.PictureBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom}
        Private ReadOnly _Bar As New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 32, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
        Private ReadOnly _CloseButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Close"), .Visible = False}
        Private ReadOnly _SaveButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Save"), .Visible = False}
        Private ReadOnly _RemoveButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Remove")}
        Private ReadOnly _LoadButton As New System.Windows.Forms.Button() With {.Text = "..."}
        Private _Picture As Global.GartaNia.Fundamentals.Model.LinkedPicture
        Private _TableId As Global.GartaNia.Fundamentals.Enums.TableId
        Private _RecordId As Integer
        Private _ReadOnly As Boolean

        Public Sub New()
            _Bar.Controls.AddRange(New System.Windows.Forms.Control() {_CloseButton, _SaveButton, _RemoveButton, _LoadButton})
            Controls.Add(_PictureBox)
            Controls.Add(_Bar)
            AddHandler _LoadButton.Click, AddressOf LoadButton_Click
            AddHandler _RemoveButton.Click, AddressOf RemoveButton_Click
            AddHandler _SaveButton.Click, AddressOf SaveButtonItem_Click
            AddHandler _CloseButton.Click, Sub(sender As Object, e As EventArgs) RaiseEvent ControlClosed()
        End Sub

        Public Property ParentTabControlPanel As System.Windows.Forms.Control

        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
                _LoadButton.Enabled = Not value
                _RemoveButton.Enabled = Not value
                _SaveButton.Enabled = Not value
            End Set
        End Property

        ''' <summary>Loads the picture linked to the record (none: an empty picture).</summary>
        Public Sub LoadLinkedPicture(tableId As Global.GartaNia.Fundamentals.Enums.TableId, recordId As Integer)
            _TableId = tableId
            _RecordId = recordId
            _Picture = Global.GartaNia.Fundamentals.Model.LinkedPicture.LoadByRecordId(Global.GartaNia.Client.Common.MyApplication.Provider, tableId, recordId)
            If _Picture IsNot Nothing AndAlso _Picture.OriginalPicture IsNot Nothing AndAlso _Picture.OriginalPicture.Length > 0 Then
                _PictureBox.Image = Global.GartaNia.Fundamentals.Model.LinkedPicture.BytesToImage(_Picture.OriginalPicture)
            Else
                _PictureBox.Image = Nothing
            End If
        End Sub

        ''' <summary>Shows the save and close buttons (the control stands alone in a form).</summary>
        Public Sub EnableSaveAndCloseButtons()
            _SaveButton.Visible = True
            _CloseButton.Visible = True
        End Sub

        ''' <summary>
        ''' Saves the shown picture with its thumbnail; an emptied picture removes the record's link.
        ''' </summary>
        Public Sub SaveButtonItem_Click(sender As Object, e As EventArgs)
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If _PictureBox.Image Is Nothing Then
                Global.GartaNia.Fundamentals.Model.LinkedPicture.DeleteByRecordId(provider, _TableId, _RecordId)
            Else
                If _Picture Is Nothing Then
                    _Picture = Global.GartaNia.Fundamentals.Model.LinkedPicture.Create(provider)
                    _Picture.TableId = _TableId
                    _Picture.RecordId = _RecordId
                End If
                _Picture.OriginalPicture = Global.GartaNia.Fundamentals.Model.LinkedPicture.ImageToBytes(_PictureBox.Image)
                _Picture.ThumbArea = New Rectangle(Point.Empty, _PictureBox.Image.Size)
                _Picture.UpdateThumbnail()
                _Picture.Save()
                _Picture.SaveThumb()
            End If
            RaiseEvent ValueSaved()
        End Sub

        Private Sub LoadButton_Click(sender As Object, e As EventArgs)
            Using dialog As New System.Windows.Forms.OpenFileDialog() With {.Filter = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif"}
                If dialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                Using stream As New IO.FileStream(dialog.FileName, IO.FileMode.Open, IO.FileAccess.Read)
                    _PictureBox.Image = New Bitmap(Image.FromStream(stream))
                End Using
            End Using
            RaiseEvent ValueChanged()
        End Sub

        Private Sub RemoveButton_Click(sender As Object, e As EventArgs)
            If _PictureBox.Image Is Nothing Then Return
            _PictureBox.Image = Nothing
            RaiseEvent ValueChanged()
        End Sub
    End Class

End Namespace

Namespace NodeWrapper

    ''' <summary>
    ''' An object of the tree as a new object's parent: its id and node type.
    ''' </summary>
    Public Interface INodeWrapper
        ReadOnly Property Id As Integer
        ReadOnly Property Type As Global.GartaNia.Fundamentals.Enums.NodeType
    End Interface

    ''' <summary>
    ''' A tree node (NodeBase) as a parent.
    ''' </summary>
    Public Class NodeBaseNodeWrapper
        Implements INodeWrapper

        Private ReadOnly _Node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase

        Public Sub New(node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)
            If node Is Nothing Then Throw New ArgumentNullException(NameOf(node))
            _Node = node
        End Sub

        Public ReadOnly Property Id As Integer Implements INodeWrapper.Id
            Get
                Return _Node.Id
            End Get
        End Property

        Public ReadOnly Property Type As Global.GartaNia.Fundamentals.Enums.NodeType Implements INodeWrapper.Type
            Get
                Return _Node.NodeType
            End Get
        End Property
    End Class

End Namespace
