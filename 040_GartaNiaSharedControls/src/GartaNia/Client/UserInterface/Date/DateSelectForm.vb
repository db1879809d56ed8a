Namespace Global.GartaNia.Client.UserInterface.Date
    ''' <summary>
    ''' Picks a date as a predetermined date (PredeterminedDate) and its value: a number of days for
    ''' XDaysAgo and XDaysFromNow, an exact date (stored as a UTC OLE Automation date, as
    ''' GartaNiaDate reads it) for ExactDate, "0" otherwise. HidePickerOption leaves out the exact
    ''' date and its date picker. Opened on a condition's ComboItem, it returns the choice as
    ''' LoadedItem: a Date item whose TypeMember is the type and ValueMember the days or the exact
    ''' date (whole OLE Automation days), as ComboItem.ToCodeString writes them.
    ''' </summary>
    Public Class DateSelectForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _TypeComboBox As New System.Windows.Forms.ComboBox() With {.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DaysUpDown As New System.Windows.Forms.NumericUpDown() With {.Minimum = 0, .Maximum = 36500, .Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _DatePicker As New System.Windows.Forms.DateTimePicker() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _OkButton As New System.Windows.Forms.Button() With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private ReadOnly _CancelButton As New System.Windows.Forms.Button() With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}
        Private _HidePickerOption As Boolean

        Public Sub New()
            Text = Fundamentals.Label.GetLabel("@general_date")
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            ClientSize = New System.Drawing.Size(280, 130)
            Controls.Add(_DatePicker)
            Controls.Add(_DaysUpDown)
            Controls.Add(_TypeComboBox)
            Controls.Add(_CancelButton)
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            CancelButton = _CancelButton
            AddHandler _TypeComboBox.SelectedIndexChanged, Sub(sender As Object, e As EventArgs) UpdateValueControls()
            FillTypes()
        End Sub

        Public Sub New(selectedItem As Global.GartaNia.SharedControls.ComboItem, allowPicker As Boolean)
            Me.New()
            HidePickerOption = Not allowPicker
            If selectedItem IsNot Nothing AndAlso selectedItem.BaseFieldType = Fundamentals.Enums.Designer.BaseFieldType.Date AndAlso selectedItem.TypeMember >= 0 Then
                Dim value As Double = selectedItem.ValueMember
                If selectedItem.TypeMember = Fundamentals.Enums.PredeterminedDate.ExactDate Then
                    value = Date.FromOADate(selectedItem.ValueMember).ToUniversalTime().ToOADate()
                End If
                SetDate(selectedItem.TypeMember, value.ToString(Globalization.CultureInfo.InvariantCulture))
            End If
        End Sub

        Public ReadOnly Property LoadedItem As Global.GartaNia.SharedControls.ComboItem
            Get
                Dim type As Fundamentals.Enums.PredeterminedDate = SelectedType
                Dim valueMember As Integer = 0
                Dim displayText As String = type.ToString()
                Select Case type
                    Case Fundamentals.Enums.PredeterminedDate.XDaysAgo, Fundamentals.Enums.PredeterminedDate.XDaysFromNow
                        valueMember = CInt(_DaysUpDown.Value)
                        displayText = String.Format("{0} {1}", type, valueMember)
                    Case Fundamentals.Enums.PredeterminedDate.ExactDate
                        valueMember = CInt(_DatePicker.Value.Date.ToOADate())
                        displayText = _DatePicker.Value.Date.ToShortDateString()
                End Select
                Return New Global.GartaNia.SharedControls.ComboItem(valueMember, displayText, Nothing, CInt(type), Fundamentals.Enums.Designer.BaseFieldType.Date)
            End Get
        End Property

        Public Property HidePickerOption As Boolean
            Get
                Return _HidePickerOption
            End Get
            Set(value As Boolean)
                _HidePickerOption = value
                FillTypes()
            End Set
        End Property

        ''' <summary>The chosen PredeterminedDate as its number.</summary>
        Public ReadOnly Property DateType As Integer
            Get
                Return CInt(SelectedType)
            End Get
        End Property

        Public ReadOnly Property DateValue As String
            Get
                Select Case SelectedType
                    Case Fundamentals.Enums.PredeterminedDate.XDaysAgo, Fundamentals.Enums.PredeterminedDate.XDaysFromNow
                        Return CInt(_DaysUpDown.Value).ToString(Globalization.CultureInfo.InvariantCulture)
                    Case Fundamentals.Enums.PredeterminedDate.ExactDate
                        Return _DatePicker.Value.Date.ToUniversalTime().ToOADate().ToString(Globalization.CultureInfo.InvariantCulture)
                    Case Else
                        Return "0"
                End Select
            End Get
        End Property

        Public Sub SetDate(dateType As Integer, value As String)
            For index As Integer = 0 To _TypeComboBox.Items.Count - 1
                If CInt(_TypeComboBox.Items(index)) = dateType Then
                    _TypeComboBox.SelectedIndex = index
                End If
            Next
            Dim number As Double
            If Double.TryParse(value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then
                If dateType = Fundamentals.Enums.PredeterminedDate.ExactDate Then
                    _DatePicker.Value = Date.FromOADate(number).ToLocalTime()
                Else
                    _DaysUpDown.Value = Math.Max(_DaysUpDown.Minimum, Math.Min(_DaysUpDown.Maximum, CDec(number)))
                End If
            End If
        End Sub

        Private ReadOnly Property SelectedType As Fundamentals.Enums.PredeterminedDate
            Get
                If _TypeComboBox.SelectedItem Is Nothing Then
                    Return Fundamentals.Enums.PredeterminedDate.Today
                End If
                Return CType(_TypeComboBox.SelectedItem, Fundamentals.Enums.PredeterminedDate)
            End Get
        End Property

        ''' <summary>One entry per value; names that share a value appear once.</summary>
        Private Sub FillTypes()
            Dim selected As Object = _TypeComboBox.SelectedItem
            _TypeComboBox.Items.Clear()
            For Each value As Fundamentals.Enums.PredeterminedDate In [Enum].GetValues(GetType(Fundamentals.Enums.PredeterminedDate)).Cast(Of Fundamentals.Enums.PredeterminedDate)().Distinct()
                If _HidePickerOption AndAlso value = Fundamentals.Enums.PredeterminedDate.ExactDate Then
                    Continue For
                End If
                _TypeComboBox.Items.Add(value)
            Next
            If selected IsNot Nothing AndAlso _TypeComboBox.Items.Contains(selected) Then
                _TypeComboBox.SelectedItem = selected
            ElseIf _TypeComboBox.Items.Count > 0 Then
                _TypeComboBox.SelectedIndex = 0
            End If
            UpdateValueControls()
        End Sub

        Private Sub UpdateValueControls()
            Dim type As Fundamentals.Enums.PredeterminedDate = SelectedType
            _DaysUpDown.Visible = (type = Fundamentals.Enums.PredeterminedDate.XDaysAgo OrElse type = Fundamentals.Enums.PredeterminedDate.XDaysFromNow)
            _DatePicker.Visible = (type = Fundamentals.Enums.PredeterminedDate.ExactDate)
        End Sub
    End Class
End Namespace
