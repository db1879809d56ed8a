' The date-range filter of the studio's instance filter (InstanceFilterControl), written from its
' callers: a from and a to date, each of which may be left empty, read as a CustomTimePeriod.
Namespace Global.GartaNia.Client.UserInterface.Forms.ExternalPublish

    Public Class DateFilterControl
        Inherits UserControl

        Public Event ValueChanged(sender As DateFilterControl)

        Private ReadOnly FromDateTimePicker As New DateTimePicker With {.ShowCheckBox = True, .Format = DateTimePickerFormat.Short, .Checked = False}
        Private ReadOnly ToDateTimePicker As New DateTimePicker With {.ShowCheckBox = True, .Format = DateTimePickerFormat.Short, .Checked = False}
        Private _NoEvent As Boolean

        Public Sub New()
            Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 2, .BackColor = Color.Transparent}
            layout.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            layout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            layout.Controls.Add(New System.Windows.Forms.Label With {.Text = Fundamentals.Label.GetLabel("@General_From"), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
            layout.Controls.Add(FromDateTimePicker, 1, 0)
            layout.Controls.Add(New System.Windows.Forms.Label With {.Text = Fundamentals.Label.GetLabel("@General_To"), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
            layout.Controls.Add(ToDateTimePicker, 1, 1)
            FromDateTimePicker.Dock = DockStyle.Fill
            ToDateTimePicker.Dock = DockStyle.Fill
            Controls.Add(layout)
            AddHandler FromDateTimePicker.ValueChanged, AddressOf Picker_ValueChanged
            AddHandler ToDateTimePicker.ValueChanged, AddressOf Picker_ValueChanged
        End Sub

        Private Sub Picker_ValueChanged(sender As Object, e As EventArgs)
            If Not _NoEvent Then RaiseEvent ValueChanged(Me)
        End Sub

        Public ReadOnly Property IsFromDateEmpty As Boolean
            Get
                Return Not FromDateTimePicker.Checked
            End Get
        End Property

        Public ReadOnly Property IsToDateEmpty As Boolean
            Get
                Return Not ToDateTimePicker.Checked
            End Get
        End Property

        Public ReadOnly Property FromDate As Date
            Get
                Return FromDateTimePicker.Value.Date
            End Get
        End Property

        Public ReadOnly Property ToDate As Date
            Get
                Return ToDateTimePicker.Value.Date
            End Get
        End Property

        ''' <summary>The chosen range; an empty side is the period's open bound.</summary>
        Public ReadOnly Property CustomTimePeriod As Fundamentals.Model.CustomTimePeriod
            Get
                If _CustomTimePeriod Is Nothing Then
                    _CustomTimePeriod = New Fundamentals.Model.CustomTimePeriod(Fundamentals.Model.Provider.SharedOnlineProvider)
                End If
                _CustomTimePeriod.FixedDateFrom = If(IsFromDateEmpty, Fundamentals.Model.CustomTimePeriod.DateMinValue, FromDate)
                _CustomTimePeriod.FixedDateTo = If(IsToDateEmpty, Fundamentals.Model.CustomTimePeriod.DateMaxValue, ToDate)
                Return _CustomTimePeriod
            End Get
        End Property
        Private _CustomTimePeriod As Fundamentals.Model.CustomTimePeriod

        Public Sub SetFromDateWithNoEvent(value As Date)
            SetWithNoEvent(FromDateTimePicker, value, Fundamentals.Model.CustomTimePeriod.DateMinValue)
        End Sub

        Public Sub SetToDateWithNoEvent(value As Date)
            SetWithNoEvent(ToDateTimePicker, value, Fundamentals.Model.CustomTimePeriod.DateMaxValue)
        End Sub

        Private Sub SetWithNoEvent(picker As DateTimePicker, value As Date, emptyValue As Date)
            _NoEvent = True
            Try
                Dim isEmpty As Boolean = (value.Date = emptyValue.Date) OrElse value < picker.MinDate OrElse value > picker.MaxDate
                If Not isEmpty Then picker.Value = value
                picker.Checked = Not isEmpty
            Finally
                _NoEvent = False
            End Try
        End Sub

        ''' <summary>Shows the range of period (without raising ValueChanged).</summary>
        Public Sub SelectDateInterval(period As Fundamentals.Model.CustomTimePeriod)
            If period Is Nothing Then
                Clear()
                Return
            End If
            SetFromDateWithNoEvent(period.DateFrom)
            SetToDateWithNoEvent(period.DateTo)
        End Sub

        ''' <summary>Empties both dates.</summary>
        Public Sub Clear()
            _NoEvent = True
            Try
                FromDateTimePicker.Checked = False
                ToDateTimePicker.Checked = False
            Finally
                _NoEvent = False
            End Try
        End Sub

    End Class

End Namespace
