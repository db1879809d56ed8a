' The digital post views of the main window (the shipment explorer, its search argument and the
' shipment form), written from their callers in this part; shipments and their messages are loaded
' and saved through the provider.
Namespace UserInterface.DigitalPost

    ''' <summary>
    ''' The search the filter view asks the digital post explorer to run.
    ''' </summary>
    Public Class DigitalPostExplorerRefreshArgs
        Inherits EventArgs

        Public Sub New(searchQuery As Fundamentals.Model.DigitalPost.SearchQuery)
            Me.SearchQuery = searchQuery
        End Sub

        Public ReadOnly Property SearchQuery As Fundamentals.Model.DigitalPost.SearchQuery
    End Class

    ''' <summary>
    ''' Lists the shipments found by the filter view's search and the messages of the selected
    ''' shipment; its context menus ask the main window (through the events) to act on them.
    ''' </summary>
    Public Class DigitalPostExplorer
        Inherits BaseClasses.ExplorerBase

        Public Event CreateNewShipment As EventHandler
        Public Event ShowShipmentProperties As EventHandler
        Public Event StartShipment As EventHandler
        Public Event CancelShipment As EventHandler
        Public Event CompleteShipment As EventHandler
        Public Event PrintAll As EventHandler
        Public Event PrintUndelivered As EventHandler
        Public Event RetryFailed As EventHandler
        Public Event RetrySelected As EventHandler
        Public Event ShowReceiptData As EventHandler
        Public Event ShowReportCompleted As EventHandler
        Public Event ShowReportErrors As EventHandler
        Public Event ShowReportPrinted As EventHandler
        Public Event RefreshShipment As EventHandler
        Public Event RefreshMessage As EventHandler
        Public Event SelectionDblClicked As EventHandler

        Private ReadOnly _Split As New SplitContainer() With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        Private ReadOnly _Shipments As New BaseClasses.ItemGridExplorer(Of Fundamentals.Model.DigitalPost.Shipment)() With {.Dock = DockStyle.Fill}
        Private ReadOnly _Messages As New BaseClasses.ItemGridExplorer(Of Fundamentals.Model.DigitalPost.Message)() With {.Dock = DockStyle.Fill}
        Private _RefreshArgs As DigitalPostExplorerRefreshArgs
        Private _FilterViewShown As Boolean = True

        Public Sub New()
            AddTextColumn(_Shipments.MainGrid, "DocumentTitle", "@General_Title")
            AddTextColumn(_Shipments.MainGrid, "MessageTitle", "@DigitalPost_MessageTitle")
            AddTextColumn(_Shipments.MainGrid, "Status", "@General_Status")
            AddTextColumn(_Shipments.MainGrid, "Created", "@General_Created")
            AddTextColumn(_Messages.MainGrid, "ContactDisplayName", "@General_Recipient")
            AddTextColumn(_Messages.MainGrid, "Status", "@General_Status")
            _Split.Panel1.Controls.Add(_Shipments)
            _Split.Panel2.Controls.Add(_Messages)
            Controls.Add(_Split)

            _Shipments.MainGrid.ContextMenuStrip = BuildMenu(
                {"@DigitalPost_NewShipment", "@General_Properties", "@DigitalPost_Start", "@DigitalPost_Cancel", "@DigitalPost_Complete",
                 "@DigitalPost_PrintAll", "@DigitalPost_PrintUndelivered", "@DigitalPost_RetryFailed", "@DigitalPost_ReportCompleted",
                 "@DigitalPost_ReportErrors", "@DigitalPost_ReportPrinted", "@General_Refresh"},
                {Sub() RaiseEvent CreateNewShipment(Me, EventArgs.Empty), Sub() RaiseEvent ShowShipmentProperties(Me, EventArgs.Empty),
                 Sub() RaiseEvent StartShipment(Me, EventArgs.Empty), Sub() RaiseEvent CancelShipment(Me, EventArgs.Empty),
                 Sub() RaiseEvent CompleteShipment(Me, EventArgs.Empty), Sub() RaiseEvent PrintAll(Me, EventArgs.Empty),
                 Sub() RaiseEvent PrintUndelivered(Me, EventArgs.Empty), Sub() RaiseEvent RetryFailed(Me, EventArgs.Empty),
                 Sub() RaiseEvent ShowReportCompleted(Me, EventArgs.Empty), Sub() RaiseEvent ShowReportErrors(Me, EventArgs.Empty),
                 Sub() RaiseEvent ShowReportPrinted(Me, EventArgs.Empty), Sub() RaiseEvent RefreshShipment(Me, EventArgs.Empty)})
            _Messages.MainGrid.ContextMenuStrip = BuildMenu(
                {"@DigitalPost_RetrySelected", "@DigitalPost_ReceiptData", "@General_Refresh"},
                {Sub() RaiseEvent RetrySelected(Me, EventArgs.Empty), Sub() RaiseEvent ShowReceiptData(Me, EventArgs.Empty),
                 Sub() RaiseEvent RefreshMessage(Me, EventArgs.Empty)})

            AddHandler _Shipments.MainGrid.SelectionChanged, Sub(sender As Object, e As EventArgs) RefreshMessageList()
            AddHandler _Shipments.MainGrid.CellDoubleClick, Sub(sender As Object, e As DataGridViewCellEventArgs) If e.RowIndex >= 0 Then RaiseEvent SelectionDblClicked(Me, EventArgs.Empty)
        End Sub

        Private Shared Sub AddTextColumn(grid As DataGridView, dataPropertyName As String, headerLabel As String)
            grid.Columns.Add(New DataGridViewTextBoxColumn() With {.DataPropertyName = dataPropertyName, .HeaderText = Client.Label.GetLabel(headerLabel), .Width = 150})
        End Sub

        Private Shared Function BuildMenu(labels As String(), actions As Action()) As ContextMenuStrip
            Dim menu As New ContextMenuStrip()
            For i As Integer = 0 To labels.Length - 1
                Dim action As Action = actions(i)
                menu.Items.Add(Client.Label.GetLabel(labels(i)), Nothing, Sub(sender As Object, e As EventArgs) action())
            Next
            Return menu
        End Function

        ''' <summary>The filter view whose search the explorer runs.</summary>
        Public Property DigitalPostFilterView As FilterView

        Public ReadOnly Property SelectedShipment As Fundamentals.Model.DigitalPost.Shipment
            Get
                Return _Shipments.SelectedItem
            End Get
        End Property

        Public ReadOnly Property SelectedMessages As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DigitalPost.Message)
            Get
                Dim result As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DigitalPost.Message)
                For Each message As Fundamentals.Model.DigitalPost.Message In _Messages.SelectedItems
                    result.Add(message)
                Next
                Return result
            End Get
        End Property

        Public Overrides ReadOnly Property SelectedObject As Object
            Get
                Return SelectedShipment
            End Get
        End Property

        Public Sub SetDigitalPostExplorerRefreshArgs(args As DigitalPostExplorerRefreshArgs)
            _RefreshArgs = args
        End Sub

        ''' <summary>Runs the search of args and lists the shipments found.</summary>
        Public Sub UpdateDigitalPostTreeExplorer(args As DigitalPostExplorerRefreshArgs)
            SetDigitalPostExplorerRefreshArgs(args)
            RefreshShipmentList()
        End Sub

        ''' <summary>Lists the shipments of the last search again (keeping the selection).</summary>
        Public Sub RefreshShipmentList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing OrElse _RefreshArgs Is Nothing OrElse _RefreshArgs.SearchQuery Is Nothing Then Return
            Dim selectedId As Integer = If(SelectedShipment Is Nothing, 0, SelectedShipment.Id)
            _Shipments.SetItems(Fundamentals.Model.DigitalPost.Shipment.LoadBySearchQuery(provider, _RefreshArgs.SearchQuery))
            If selectedId > 0 Then _Shipments.SelectWhere(Function(s) s.Id = selectedId)
            RefreshMessageList()
        End Sub

        ''' <summary>Lists the messages of the selected shipment.</summary>
        Public Sub RefreshMessageList()
            Dim shipment As Fundamentals.Model.DigitalPost.Shipment = SelectedShipment
            If shipment Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then
                _Messages.SetItems(Nothing)
            Else
                _Messages.SetItems(Fundamentals.Model.DigitalPost.Message.LoadAllByShipmentId(Common.MyApplication.Provider, shipment.Id))
            End If
        End Sub

        ''' <summary>Loads the shipment (or message) again and shows it in its row.</summary>
        Public Overloads Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType)
            RefreshItem(id, nodeType, False)
        End Sub

        Public Overrides Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, selectItem As Boolean)
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            If nodeType = Fundamentals.Enums.NodeType.Shipment Then
                Dim index As Integer = _Shipments.Items.FindIndex(Function(s) s.Id = id)
                Dim shipment As Fundamentals.Model.DigitalPost.Shipment = Fundamentals.Model.DigitalPost.Shipment.LoadById(provider, id)
                If index >= 0 AndAlso shipment IsNot Nothing Then
                    _Shipments.Items(index) = shipment
                    _Shipments.ItemsBindingSource.ResetItem(index)
                End If
                If selectItem Then Me.SelectItem(id, nodeType)
                RefreshMessageList()
            Else
                RefreshMessageList()
            End If
        End Sub

        Public Function SelectItem(id As Integer, nodeType As Fundamentals.Enums.NodeType) As Boolean
            Return _Shipments.SelectWhere(Function(s) s.Id = id)
        End Function

        ''' <summary>Selects the shipment, adding it to the list when the search did not find it.</summary>
        Public Sub SelectShipment(id As Integer)
            If SelectItem(id, Fundamentals.Enums.NodeType.Shipment) Then Return
            Dim shipment As Fundamentals.Model.DigitalPost.Shipment = Fundamentals.Model.DigitalPost.Shipment.LoadById(Common.MyApplication.Provider, id)
            If shipment Is Nothing Then Return
            Dim items As New List(Of Fundamentals.Model.DigitalPost.Shipment)(_Shipments.Items) From {shipment}
            _Shipments.SetItems(items)
            SelectItem(id, Fundamentals.Enums.NodeType.Shipment)
        End Sub

        Public Sub ShowDigitalPostTreeExplorer()
            _Split.Visible = True
        End Sub

        ''' <summary>Shows the filter view (in the main window's panel) beside the explorer.</summary>
        Public Sub ShowFilterViewAdv()
            _FilterViewShown = True
            If DigitalPostFilterView IsNot Nothing Then DigitalPostFilterView.Visible = True
        End Sub

        Public Overrides Sub FocusGrid()
            _Shipments.FocusGrid()
        End Sub
    End Class

    ''' <summary>
    ''' Creates or edits a shipment (its message title and folder name) and saves it.
    ''' </summary>
    Public Class ShipmentForm
        Inherits BaseClasses.GartaNiaBaseForm

        Public Enum ActionType
            Add
            Edit
        End Enum

        ''' <summary>Raised when the form has closed, with the form (its shipment is then saved or not).</summary>
        Public Shadows Event FormClosed(sender As ShipmentForm)

        Private ReadOnly _Shipment As Fundamentals.Model.DigitalPost.Shipment
        Private ReadOnly _Action As ActionType
        Private ReadOnly _MessageTitle As New TextBox() With {.Dock = DockStyle.Top}
        Private ReadOnly _FolderName As New TextBox() With {.Dock = DockStyle.Top}

        Public Sub New(action As ActionType, Optional shipment As Fundamentals.Model.DigitalPost.Shipment = Nothing)
            _Action = action
            _Shipment = If(shipment, Fundamentals.Model.DigitalPost.Shipment.Create(Common.MyApplication.Provider))
            Size = New Size(480, 200)
            StartPosition = FormStartPosition.CenterParent
            Text = Client.Label.GetLabel(If(action = ActionType.Add, "@DigitalPost_NewShipment", "@DigitalPost_EditShipment"))
            _MessageTitle.Text = _Shipment.MessageTitle
            _FolderName.Text = _Shipment.FolderName
            Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
            Dim cancelButton As New Button() With {.Text = Client.Label.GetLabel("@General_Cancel"), .DialogResult = DialogResult.Cancel}
            Dim okButton As New Button() With {.Text = Client.Label.GetLabel("@General_OK")}
            AddHandler okButton.Click, AddressOf SaveShipment
            buttons.Controls.Add(cancelButton)
            buttons.Controls.Add(okButton)
            Controls.Add(_FolderName)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@DigitalPost_FolderName")})
            Controls.Add(_MessageTitle)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@DigitalPost_MessageTitle")})
            Controls.Add(buttons)
            AcceptButton = okButton
            Me.CancelButton = cancelButton
        End Sub

        ''' <summary>The shipment the form creates or edits (Id is 0 until it is saved).</summary>
        Public Function GetShipment() As Fundamentals.Model.DigitalPost.Shipment
            Return _Shipment
        End Function

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            RaiseEvent FormClosed(Me)
        End Sub

        Private Sub SaveShipment(sender As Object, e As EventArgs)
            _Shipment.MessageTitle = _MessageTitle.Text
            _Shipment.FolderName = _FolderName.Text
            _Shipment.Save(False)
            DialogResult = DialogResult.OK
            Close()
        End Sub
    End Class

End Namespace
