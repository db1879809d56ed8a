' The filter of the document mail list explorer (mail list type, time period, search text) and
' its event arguments, written from their callers in this part, only the members they use.

Namespace UserInterface.MailList

    ''' <summary>
    ''' What the mail list explorer lists: the documents of a mail list type (-1: none selected)
    ''' in a time period, optionally narrowed by a search text.
    ''' </summary>
    Public Class MailListSearchFilter

        ''' <summary>The filter the user's mail list search preferences describe (none: no type).</summary>
        Public Sub New(preferences As Global.GartaNia.Fundamentals.Model.Preferences.SearchMailListUserPreferences, searchAfterApply As Boolean)
            Me.SearchAfterApply = searchAfterApply
            If preferences Is Nothing Then
                MailListTypeId = -1
                Return
            End If
            MailListTypeId = preferences.MailListTypeId
            CustomTimePeriod = preferences.CustomTimePeriod
            If CustomTimePeriod Is Nothing Then
                CustomTimePeriod = New Global.GartaNia.Fundamentals.Model.CustomTimePeriod(Global.GartaNia.Client.Common.MyApplication.Provider, preferences.DateFrom, preferences.DateTo)
            End If
            MailListTypeName = Global.GartaNia.Functions.MailListTypeCashe.Instance.GetMailListTypeNameById(MailListTypeId)
        End Sub

        Public Sub New(customTimePeriod As Global.GartaNia.Fundamentals.Model.CustomTimePeriod, mailListTypeId As Integer, mailListTypeName As String)
            Me.CustomTimePeriod = customTimePeriod
            Me.MailListTypeId = mailListTypeId
            Me.MailListTypeName = mailListTypeName
        End Sub

        ''' <summary>A filter for the documents of the type in the period that match searchValue.</summary>
        Public Sub New(customTimePeriod As Global.GartaNia.Fundamentals.Model.CustomTimePeriod, mailListTypeId As Integer, searchValue As String, searchAfterApply As Boolean)
            Me.New(customTimePeriod, mailListTypeId, Global.GartaNia.Functions.MailListTypeCashe.Instance.GetMailListTypeNameById(mailListTypeId))
            Me.SearchValue = searchValue
            Me.SearchAfterApply = searchAfterApply
        End Sub

        Public Property MailListTypeId As Integer
        Public Property MailListTypeName As String
        Public Property CustomTimePeriod As Global.GartaNia.Fundamentals.Model.CustomTimePeriod
        Public Property SearchValue As String = String.Empty
        ''' <summary>True: the filter starts a search once it is shown in the filter panel.</summary>
        Public Property SearchAfterApply As Boolean

        Public ReadOnly Property DateFrom As Date
            Get
                If CustomTimePeriod Is Nothing Then Return Date.MinValue
                Return CustomTimePeriod.FixedDateFrom
            End Get
        End Property

        Public ReadOnly Property DateTo As Date
            Get
                If CustomTimePeriod Is Nothing Then Return Date.MaxValue
                Return CustomTimePeriod.FixedDateTo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The filter the mail list filter panel asks to search with.
    ''' </summary>
    Public Class MailListFilterChangedEventArgs
        Inherits EventArgs

        Public Sub New(searchFilter As MailListSearchFilter)
            Me.SearchFilter = searchFilter
        End Sub

        Public ReadOnly Property SearchFilter As MailListSearchFilter
    End Class

    ''' <summary>
    ''' The filter panel of the document mail list explorer: the mail list type, the period (from
    ''' and to) and a search text, with a Search button that raises StartSearch. A filter set before
    ''' the panel is loaded (NeedSetFilterAfterLoadForm) is shown when it loads.
    ''' </summary>
    Public Class DocumentMailListSearchFilter
        Inherits System.Windows.Forms.UserControl

        Public Event StartSearch(sender As Object, e As MailListFilterChangedEventArgs)

        Private ReadOnly _Layout As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Top, .ColumnCount = 2, .AutoSize = True}
        Private ReadOnly _CaptionLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .AutoSize = True}
        Private ReadOnly _TypeComboBox As New System.Windows.Forms.ComboBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList}
        Private ReadOnly _FromPicker As New System.Windows.Forms.DateTimePicker() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Format = System.Windows.Forms.DateTimePickerFormat.Short}
        Private ReadOnly _ToPicker As New System.Windows.Forms.DateTimePicker() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Format = System.Windows.Forms.DateTimePickerFormat.Short}
        Private ReadOnly _SearchTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _SearchButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Search"), .AutoSize = True}
        Private _MailListTypes As Global.GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Global.GartaNia.Fundamentals.Model.MailList.MailListType)
        Private _DistributableTypeIds As HashSet(Of Integer)

        Public Sub New()
            AddRow("@MailList_Type", _TypeComboBox)
            AddRow("@General_From", _FromPicker)
            AddRow("@General_To", _ToPicker)
            AddRow("@General_Search", _SearchTextBox)
            _Layout.Controls.Add(_SearchButton, 1, _Layout.RowCount)
            Controls.Add(_Layout)
            Controls.Add(_CaptionLabel)
            _FromPicker.Value = Date.Today
            _ToPicker.Value = Date.Today
            AddHandler _SearchButton.Click, Sub(sender As Object, e As EventArgs) OnStartSearch(Nothing)
            AddHandler _SearchTextBox.KeyDown,
                Sub(sender As Object, e As System.Windows.Forms.KeyEventArgs)
                    If e.KeyCode = System.Windows.Forms.Keys.Enter Then OnStartSearch(Nothing)
                End Sub
        End Sub

        Private Sub AddRow(labelAlias As String, control As System.Windows.Forms.Control)
            Dim row As Integer = _Layout.RowCount
            _Layout.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel(labelAlias)}, 0, row)
            _Layout.Controls.Add(control, 1, row)
            _Layout.RowCount = row + 1
        End Sub

        Public Property Caption As String
            Get
                Return _CaptionLabel.Text
            End Get
            Set(value As String)
                _CaptionLabel.Text = value
                _CaptionLabel.Visible = Not String.IsNullOrEmpty(value)
            End Set
        End Property

        ''' <summary>The period shown (its dates are the from and to of the panel).</summary>
        Public Property CustomTimePeriod As Global.GartaNia.Fundamentals.Model.CustomTimePeriod

        ''' <summary>True: the to date may lie in the future.</summary>
        Public Property SupportFutureDiapasons As Boolean = True

        ''' <summary>A filter to show once the panel is loaded.</summary>
        Public Property NeedSetFilterAfterLoadForm As MailListSearchFilter

        ''' <summary>True once the panel has been loaded (shown the first time).</summary>
        Public ReadOnly Property WasLoaded As Boolean
            Get
                Return _WasLoaded
            End Get
        End Property
        Private _WasLoaded As Boolean

        Public Property StartDate As Date
            Get
                Return _FromPicker.Value.Date
            End Get
            Set(value As Date)
                _FromPicker.Value = ClampDate(value)
            End Set
        End Property

        Public Property EndDate As Date
            Get
                Return _ToPicker.Value.Date
            End Get
            Set(value As Date)
                _ToPicker.Value = ClampDate(value)
            End Set
        End Property

        Private Function ClampDate(value As Date) As Date
            If value < _FromPicker.MinDate Then Return _FromPicker.MinDate
            If value > _FromPicker.MaxDate Then Return _FromPicker.MaxDate
            Return value
        End Function

        ''' <summary>True when the user may distribute the documents of the selected mail list type.</summary>
        Public ReadOnly Property MailListDistributePermission As Boolean
            Get
                Dim typeId As Integer = GetSelectedMailListTypeId()
                If typeId <= 0 Then Return False
                If _DistributableTypeIds Is Nothing Then
                    _DistributableTypeIds = New HashSet(Of Integer)
                    Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
                    If provider Is Nothing Then Return False
                    For Each type As Global.GartaNia.Fundamentals.Model.MailList.MailListType In Global.GartaNia.Fundamentals.Model.MailList.MailListType.LoadAll(provider, Global.GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.Distribute)
                        _DistributableTypeIds.Add(type.MailListTypeId)
                    Next
                End If
                Return _DistributableTypeIds.Contains(typeId)
            End Get
        End Property

        ''' <summary>Fills the type list with the mail list types the user may read.</summary>
        Public Sub FillMailListTypesComboBox(sender As Object, e As EventArgs)
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selectedId As Integer = GetSelectedMailListTypeId()
            _MailListTypes = Global.GartaNia.Fundamentals.Model.MailList.MailListType.LoadAll(provider, Global.GartaNia.Fundamentals.Model.MailList.MailListType.CheckPermission.Read)
            _DistributableTypeIds = Nothing
            _TypeComboBox.Items.Clear()
            For Each type As Global.GartaNia.Fundamentals.Model.MailList.MailListType In _MailListTypes
                _TypeComboBox.Items.Add(type.Name)
            Next
            If selectedId > 0 Then
                SetMailListTypeToComboBox(selectedId)
            ElseIf _MailListTypes.Count = 1 Then
                _TypeComboBox.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>The id of the selected mail list type (-1: none); name receives its name.</summary>
        Public Function GetSelectedMailListTypeId(Optional ByRef name As String = Nothing) As Integer
            If _MailListTypes Is Nothing OrElse _TypeComboBox.SelectedIndex < 0 OrElse _TypeComboBox.SelectedIndex >= _MailListTypes.Count Then Return -1
            Dim type As Global.GartaNia.Fundamentals.Model.MailList.MailListType = _MailListTypes(_TypeComboBox.SelectedIndex)
            name = type.Name
            Return type.MailListTypeId
        End Function

        ''' <summary>Selects the mail list type (an unknown id: none).</summary>
        Public Sub SetMailListTypeToComboBox(mailListTypeId As Integer)
            If _MailListTypes Is Nothing Then FillMailListTypesComboBox(Nothing, Nothing)
            If _MailListTypes Is Nothing Then Return
            _TypeComboBox.SelectedIndex = -1
            For index As Integer = 0 To _MailListTypes.Count - 1
                If _MailListTypes(index).MailListTypeId = mailListTypeId Then
                    _TypeComboBox.SelectedIndex = index
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' The filter the controls show (Nothing before the types are filled, unless
        ''' evenWithoutTypes).
        ''' </summary>
        Public Function GetMailListFilterChangedEventArgsFromControls(Optional evenWithoutTypes As Boolean = False) As MailListFilterChangedEventArgs
            If _MailListTypes Is Nothing AndAlso Not evenWithoutTypes Then Return Nothing
            Dim name As String = String.Empty
            Dim typeId As Integer = GetSelectedMailListTypeId(name)
            Dim toDate As Date = EndDate
            If Not SupportFutureDiapasons AndAlso toDate > Date.Today Then toDate = Date.Today
            CustomTimePeriod = New Global.GartaNia.Fundamentals.Model.CustomTimePeriod(Global.GartaNia.Client.Common.MyApplication.Provider, StartDate, toDate)
            Dim filter As New MailListSearchFilter(CustomTimePeriod, typeId, name) With {.SearchValue = _SearchTextBox.Text.Trim()}
            Return New MailListFilterChangedEventArgs(filter)
        End Function

        ''' <summary>Shows a filter: its type, period and search text.</summary>
        Public Sub SetFilterControlsByValues(filter As MailListSearchFilter)
            If filter Is Nothing Then Return
            SetFilterControlsByValues(filter.CustomTimePeriod, filter.MailListTypeId)
            _SearchTextBox.Text = If(filter.SearchValue, String.Empty)
        End Sub

        Public Sub SetFilterControlsByValues(period As Global.GartaNia.Fundamentals.Model.CustomTimePeriod, mailListTypeId As Integer)
            If period IsNot Nothing Then
                CustomTimePeriod = period
                StartDate = period.FixedDateFrom
                EndDate = period.FixedDateTo
            End If
            SetMailListTypeToComboBox(mailListTypeId)
        End Sub

        ''' <summary>Raises StartSearch with e, or with the filter of the controls when e is Nothing.</summary>
        Public Sub OnStartSearch(e As MailListFilterChangedEventArgs)
            If e Is Nothing Then e = GetMailListFilterChangedEventArgsFromControls(True)
            RaiseEvent StartSearch(Me, e)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If _MailListTypes Is Nothing AndAlso Not DesignMode Then FillMailListTypesComboBox(Nothing, Nothing)
            _WasLoaded = True
            Dim pending As MailListSearchFilter = NeedSetFilterAfterLoadForm
            If pending IsNot Nothing Then
                SetFilterControlsByValues(pending)
                If pending.SearchAfterApply AndAlso GetSelectedMailListTypeId() > 0 Then OnStartSearch(Nothing)
            End If
        End Sub
    End Class

End Namespace
