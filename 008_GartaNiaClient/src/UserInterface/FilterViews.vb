' The filter panels beside the digital post, signing and external publishing explorers, written
' from their callers in this part, only the members they use. Each builds the search query of its
' explorer from date ranges and options, and raises SearchClicked with it.

Namespace UserInterface

    ''' <summary>
    ''' A from-to date range of a filter panel; an unchecked date sets no bound.
    ''' </summary>
    Public Class FilterDateRange
        Public ReadOnly FromPicker As New System.Windows.Forms.DateTimePicker() With {.ShowCheckBox = True, .Checked = False, .Format = System.Windows.Forms.DateTimePickerFormat.Short, .Dock = System.Windows.Forms.DockStyle.Fill}
        Public ReadOnly ToPicker As New System.Windows.Forms.DateTimePicker() With {.ShowCheckBox = True, .Checked = False, .Format = System.Windows.Forms.DateTimePickerFormat.Short, .Dock = System.Windows.Forms.DockStyle.Fill}

        ''' <summary>True when either bound is set.</summary>
        Public ReadOnly Property IsDefined As Boolean
            Get
                Return FromPicker.Checked OrElse ToPicker.Checked
            End Get
        End Property

        ''' <summary>The start of the first day (MIN_DATE: no bound).</summary>
        Public Property DateFrom As Date
            Get
                If Not FromPicker.Checked Then Return Global.GartaNia.Fundamentals.General.MIN_DATE
                Return FromPicker.Value.Date
            End Get
            Set(value As Date)
                SetPicker(FromPicker, value)
            End Set
        End Property

        ''' <summary>The end of the last day (MAX_DATE: no bound).</summary>
        Public Property DateTo As Date
            Get
                If Not ToPicker.Checked Then Return Global.GartaNia.Fundamentals.General.MAX_DATE
                Return ToPicker.Value.Date.AddDays(1).AddSeconds(-1)
            End Get
            Set(value As Date)
                SetPicker(ToPicker, value)
            End Set
        End Property

        Private Shared Sub SetPicker(picker As System.Windows.Forms.DateTimePicker, value As Date)
            If value <= Global.GartaNia.Fundamentals.General.MIN_DATE OrElse value >= Global.GartaNia.Fundamentals.General.MAX_DATE OrElse
                value < picker.MinDate OrElse value > picker.MaxDate Then
                picker.Checked = False
            Else
                picker.Value = value
                picker.Checked = True
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Base of the filter panels: rows of labelled fields and a Search button. The panel's
    ''' stored preferences are shown when it first loads (IsLoaded after that).
    ''' </summary>
    Public MustInherit Class FilterViewBase
        Inherits System.Windows.Forms.UserControl

        ''' <summary>The value of a user field that is not used.</summary>
        Protected Const NoUser As Integer = -6

        Private ReadOnly _Layout As New System.Windows.Forms.TableLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Top, .ColumnCount = 2, .AutoSize = True}
        Protected ReadOnly SearchButton As New System.Windows.Forms.Button() With {.Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_Search"), .AutoSize = True}
        Protected ReadOnly OnlyMineCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@General_OnlyMine")}
        Private _IsLoaded As Boolean

        Protected Sub New()
            _Layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            _Layout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100))
            Controls.Add(_Layout)
            AddHandler SearchButton.Click, Sub(sender As Object, e As EventArgs) OnSearchClicked()
        End Sub

        ''' <summary>True once the panel has loaded its preferences.</summary>
        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return _IsLoaded
            End Get
        End Property

        Protected Shared ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property

        ''' <summary>The user the search is limited to (NoUser: all users).</summary>
        Protected Property SearchUserId As Integer
            Get
                If OnlyMineCheckBox.Checked AndAlso Provider IsNot Nothing Then Return Provider.UserId
                Return NoUser
            End Get
            Set(value As Integer)
                OnlyMineCheckBox.Checked = value > 0
            End Set
        End Property

        Protected Sub AddRow(labelAlias As String, control As System.Windows.Forms.Control)
            Dim row As Integer = _Layout.RowCount
            If labelAlias IsNot Nothing Then
                _Layout.Controls.Add(New System.Windows.Forms.Label() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel(labelAlias)}, 0, row)
            End If
            _Layout.Controls.Add(control, 1, row)
            _Layout.RowCount = row + 1
        End Sub

        ''' <summary>Adds the two rows (from, to) of a date range.</summary>
        Protected Function AddDateRange(fromLabelAlias As String, toLabelAlias As String) As FilterDateRange
            Dim range As New FilterDateRange()
            AddRow(fromLabelAlias, range.FromPicker)
            AddRow(toLabelAlias, range.ToPicker)
            Return range
        End Function

        ''' <summary>Adds the Search button below the fields (after the derived panel's rows).</summary>
        Protected Sub AddSearchButton()
            AddRow(Nothing, SearchButton)
        End Sub

        ''' <summary>Shows the stored preferences of the panel.</summary>
        Protected Overridable Sub LoadPreferences()
        End Sub

        ''' <summary>Stores the panel's settings as the user's preferences.</summary>
        Public Overridable Sub SavePreferences()
        End Sub

        Protected MustOverride Sub OnSearchClicked()

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If Not DesignMode AndAlso Provider IsNot Nothing Then LoadPreferences()
            _IsLoaded = True
        End Sub
    End Class

End Namespace

Namespace UserInterface.DigitalPost

    ''' <summary>
    ''' The filter of the digital post explorer: when shipments were started and delivered, and
    ''' only the user's own.
    ''' </summary>
    Public Class FilterView
        Inherits FilterViewBase

        Public Event SearchClicked(sender As Object, e As DigitalPostExplorerRefreshArgs)

        Private ReadOnly _Started As FilterDateRange
        Private ReadOnly _Delivery As FilterDateRange
        Private _Preferences As Global.GartaNia.Fundamentals.Model.Preferences.DigitalPostSearchPreferences
        Private _ShipmentStatusId As Integer = -2

        Public Sub New()
            _Started = AddDateRange("@DigitalPost_StartedFrom", "@DigitalPost_StartedTo")
            _Delivery = AddDateRange("@DigitalPost_DeliveryFrom", "@DigitalPost_DeliveryTo")
            AddRow(Nothing, OnlyMineCheckBox)
            AddSearchButton()
        End Sub

        ''' <summary>The query of the panel's settings.</summary>
        Public Function GetDigitalPostExplorerRefreshArgs() As DigitalPostExplorerRefreshArgs
            If Provider Is Nothing Then Return Nothing
            Dim query As Global.GartaNia.Fundamentals.Model.DigitalPost.SearchQuery = Global.GartaNia.Fundamentals.Model.DigitalPost.SearchQuery.Create(Provider)
            query.StartedDateFrom = _Started.DateFrom
            query.StartedDateTo = _Started.DateTo
            query.DeliveryDateFrom = _Delivery.DateFrom
            query.DeliveryDateTo = _Delivery.DateTo
            query.UserId = SearchUserId
            query.ShipmentStatusId = _ShipmentStatusId
            Return New DigitalPostExplorerRefreshArgs(query)
        End Function

        Protected Overrides Sub LoadPreferences()
            _Preferences = Global.GartaNia.Fundamentals.Model.Preferences.DigitalPostSearchPreferences.LoadByUserId(Provider, Provider.UserId)
            If _Preferences Is Nothing Then Return
            _Started.DateFrom = _Preferences.StartedDateFrom
            _Started.DateTo = _Preferences.StartedDateTo
            _Delivery.DateFrom = _Preferences.DeliveryDateFrom
            _Delivery.DateTo = _Preferences.DeliveryDateTo
            SearchUserId = _Preferences.SearchUserId
            _ShipmentStatusId = _Preferences.ShipmentStatusId
        End Sub

        Public Overrides Sub SavePreferences()
            If Provider Is Nothing OrElse Not IsLoaded Then Return
            If _Preferences Is Nothing Then _Preferences = Global.GartaNia.Fundamentals.Model.Preferences.DigitalPostSearchPreferences.Create(Provider)
            _Preferences.StartedDateFrom = _Started.DateFrom
            _Preferences.StartedDateTo = _Started.DateTo
            _Preferences.DeliveryDateFrom = _Delivery.DateFrom
            _Preferences.DeliveryDateTo = _Delivery.DateTo
            _Preferences.SearchUserId = SearchUserId
            _Preferences.ShipmentStatusId = _ShipmentStatusId
            _Preferences.Save()
        End Sub

        Protected Overrides Sub OnSearchClicked()
            Dim args As DigitalPostExplorerRefreshArgs = GetDigitalPostExplorerRefreshArgs()
            If args IsNot Nothing Then RaiseEvent SearchClicked(Me, args)
        End Sub
    End Class

End Namespace

Namespace UserInterface.Signing

    ''' <summary>
    ''' The filter of the envelope explorer: when envelopes were started and their deadline, their
    ''' status and only the user's own.
    ''' </summary>
    Public Class FilterView
        Inherits FilterViewBase

        ''' <summary>The status value that sets no status filter.</summary>
        Private Const AnyStatus As Integer = -2

        Public Event SearchClicked(sender As Object, e As EnvelopeExplorerRefreshArgs)

        Private ReadOnly _Started As FilterDateRange
        Private ReadOnly _Deadline As FilterDateRange
        Private ReadOnly _StatusComboBox As New System.Windows.Forms.ComboBox() With {.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Dock = System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _Statuses As New List(Of Integer)
        Private _Preferences As Global.GartaNia.Fundamentals.Model.Preferences.SigningEnvelopeSearchPreferences

        Public Sub New()
            _Started = AddDateRange("@Signing_StartedFrom", "@Signing_StartedTo")
            _Deadline = AddDateRange("@Signing_DeadlineFrom", "@Signing_DeadlineTo")
            _Statuses.Add(AnyStatus)
            _StatusComboBox.Items.Add(Global.GartaNia.Fundamentals.Label.GetLabel("@General_All"))
            For Each status As SigningEnums.EnvelopeStatus In [Enum].GetValues(GetType(SigningEnums.EnvelopeStatus))
                If status = SigningEnums.EnvelopeStatus.Unknown Then Continue For
                _Statuses.Add(CInt(status))
                _StatusComboBox.Items.Add(Global.GartaNia.Fundamentals.EnumValueToLabel.EnumValueToString(status))
            Next
            _StatusComboBox.SelectedIndex = 0
            AddRow("@General_Status", _StatusComboBox)
            AddRow(Nothing, OnlyMineCheckBox)
            AddSearchButton()
        End Sub

        Private Property EnvelopeStatusId As Integer
            Get
                If _StatusComboBox.SelectedIndex < 0 Then Return AnyStatus
                Return _Statuses(_StatusComboBox.SelectedIndex)
            End Get
            Set(value As Integer)
                Dim index As Integer = _Statuses.IndexOf(value)
                _StatusComboBox.SelectedIndex = If(index < 0, 0, index)
            End Set
        End Property

        ''' <summary>The query of the panel's settings.</summary>
        Public Function GetSearchQuery() As Global.GartaNia.Fundamentals.Model.Signing.SearchQuery
            If Provider Is Nothing Then Return Nothing
            Dim query As Global.GartaNia.Fundamentals.Model.Signing.SearchQuery = Global.GartaNia.Fundamentals.Model.Signing.SearchQuery.Create(Provider)
            query.StartedDateFrom = _Started.DateFrom
            query.StartedDateTo = _Started.DateTo
            query.DeadlineDateFrom = _Deadline.DateFrom
            query.DeadlineDateTo = _Deadline.DateTo
            query.UserId = SearchUserId
            query.EnvelopeStatusId = EnvelopeStatusId
            Return query
        End Function

        ''' <summary>True when any field of the panel limits the search.</summary>
        Public Function IsDefinedAnyFilter() As Boolean
            Return _Started.IsDefined OrElse _Deadline.IsDefined OrElse OnlyMineCheckBox.Checked OrElse EnvelopeStatusId <> AnyStatus
        End Function

        Protected Overrides Sub LoadPreferences()
            _Preferences = Global.GartaNia.Fundamentals.Model.Preferences.SigningEnvelopeSearchPreferences.LoadByUserId(Provider, Provider.UserId)
            If _Preferences Is Nothing Then Return
            _Started.DateFrom = _Preferences.StartedDateFrom
            _Started.DateTo = _Preferences.StartedDateTo
            _Deadline.DateFrom = _Preferences.DeadlineDateFrom
            _Deadline.DateTo = _Preferences.DeadlineDateTo
            SearchUserId = _Preferences.SearchUserId
            EnvelopeStatusId = _Preferences.EnvelopeStatusId
        End Sub

        Public Overrides Sub SavePreferences()
            If Provider Is Nothing OrElse Not IsLoaded Then Return
            If _Preferences Is Nothing Then _Preferences = Global.GartaNia.Fundamentals.Model.Preferences.SigningEnvelopeSearchPreferences.Create(Provider)
            _Preferences.StartedDateFrom = _Started.DateFrom
            _Preferences.StartedDateTo = _Started.DateTo
            _Preferences.DeadlineDateFrom = _Deadline.DateFrom
            _Preferences.DeadlineDateTo = _Deadline.DateTo
            _Preferences.SearchUserId = SearchUserId
            _Preferences.EnvelopeStatusId = EnvelopeStatusId
            _Preferences.Save()
        End Sub

        Protected Overrides Sub OnSearchClicked()
            Dim query As Global.GartaNia.Fundamentals.Model.Signing.SearchQuery = GetSearchQuery()
            If query IsNot Nothing Then RaiseEvent SearchClicked(Me, New EnvelopeExplorerRefreshArgs(query, Nothing, SourceOfFilter.Filter))
        End Sub
    End Class

End Namespace

Namespace UserInterface.Forms.ExternalPublish

    ''' <summary>
    ''' The filter of the externally published elements: when they were last published and last
    ''' edited, and only those whose published version differs from the current one.
    ''' </summary>
    Public Class FilterView
        Inherits FilterViewBase

        ''' <summary>The query the filter panel asks to search with.</summary>
        Public Class ExternalPublishViewFilterEventArgs
            Inherits EventArgs

            Public Sub New(searchQuery As Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery)
                Me.SearchQuery = searchQuery
            End Sub

            Public ReadOnly Property SearchQuery As Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery
        End Class

        Public Event SearchClicked(sender As Object, e As ExternalPublishViewFilterEventArgs)

        Private ReadOnly _LastPublished As FilterDateRange
        Private ReadOnly _LastEdited As FilterDateRange
        Private ReadOnly _MismatchedCheckBox As New System.Windows.Forms.CheckBox() With {.AutoSize = True, .Text = Global.GartaNia.Fundamentals.Label.GetLabel("@ExternalPublish_ShowOnlyMismatchedVersions")}

        Public Sub New()
            _LastPublished = AddDateRange("@ExternalPublish_LastPublishedFrom", "@ExternalPublish_LastPublishedTo")
            _LastEdited = AddDateRange("@ExternalPublish_LastEditedFrom", "@ExternalPublish_LastEditedTo")
            AddRow(Nothing, _MismatchedCheckBox)
            AddSearchButton()
        End Sub

        ''' <summary>The query of the panel's settings (Date.MinValue/MaxValue: no bound).</summary>
        Public Function GetSearchQuery() As Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery
            If Provider Is Nothing Then Return Nothing
            Dim query As Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery = Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery.Create(Provider)
            query.UserId = Provider.UserId
            query.LastPublishedStart = If(_LastPublished.FromPicker.Checked, _LastPublished.DateFrom, Date.MinValue)
            query.LastPublishedFinish = If(_LastPublished.ToPicker.Checked, _LastPublished.DateTo, Date.MaxValue)
            query.LastEditedStart = If(_LastEdited.FromPicker.Checked, _LastEdited.DateFrom, Date.MinValue)
            query.LastEditedFinish = If(_LastEdited.ToPicker.Checked, _LastEdited.DateTo, Date.MaxValue)
            query.ShowOnlyMismatchedVersions = _MismatchedCheckBox.Checked
            Return query
        End Function

        Protected Overrides Sub OnSearchClicked()
            Dim query As Global.GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery = GetSearchQuery()
            If query IsNot Nothing Then RaiseEvent SearchClicked(Me, New ExternalPublishViewFilterEventArgs(query))
        End Sub
    End Class

End Namespace
