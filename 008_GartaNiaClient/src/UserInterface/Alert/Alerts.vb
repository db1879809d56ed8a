' The alert views of the main window (the alert list, the desktop alert items and the notification
' popup), written from their callers in this part; alerts are loaded through the provider.
Namespace UserInterface.Alert

    ''' <summary>
    ''' One desktop alert: a single alert, or a group item that stands for all alerts of one event type.
    ''' </summary>
    Public Class AlertDesktopItem

        Private ReadOnly _Alert As Fundamentals.Model.Alert.Alert
        Private ReadOnly _EventType As Fundamentals.Enums.AlertEventType

        Public Sub New(alert As Fundamentals.Model.Alert.Alert)
            _Alert = alert
            _EventType = alert.EventType
            AlertDesktopItemImage = alert.Image
            ChildItemsCount = alert.ChildItemsCount
            FirstChildAlertId = alert.FirstChildAlertId
        End Sub

        Private Sub New(eventType As Fundamentals.Enums.AlertEventType)
            _EventType = eventType
        End Sub

        ''' <summary>A group item for the alerts of eventType.</summary>
        Public Shared Function CreatedGroupItem(eventType As Fundamentals.Enums.AlertEventType) As AlertDesktopItem
            Return New AlertDesktopItem(eventType)
        End Function

        Public ReadOnly Property IsAlertGroupItem As Boolean
            Get
                Return _Alert Is Nothing
            End Get
        End Property

        Public Property AlertDesktopItemImage As Fundamentals.Enums.Images
        Public Property ChildItemsCount As Integer
        Public Property FirstChildAlertId As Integer

        ''' <summary>The id of the alert; 0 for a group item.</summary>
        Public ReadOnly Property AlertDesktopItemId As Integer
            Get
                Return If(_Alert Is Nothing, 0, _Alert.AlertId)
            End Get
        End Property

        Public ReadOnly Property HeaderText As String
            Get
                If _Alert Is Nothing Then Return _EventType.ToString()
                Return _Alert.AlertMessageHeader
            End Get
        End Property

        Public ReadOnly Property AlertDesktopItemMessage As String
            Get
                If _Alert Is Nothing Then Return String.Format("{0} ({1})", _EventType.ToString(), ChildItemsCount)
                Return _Alert.AlertMessage
            End Get
        End Property

        Public ReadOnly Property AlertImage As Image
            Get
                Return Global.GartaNia.Client.Images.GetBitmap(AlertDesktopItemImage)
            End Get
        End Property

        Public Function GetEventType() As Fundamentals.Enums.AlertEventType
            Return _EventType
        End Function

        Public Function GetAlert() As Fundamentals.Model.Alert.Alert
            Return _Alert
        End Function

        Public Function IsFollowAllowed() As Boolean
            Return _Alert IsNot Nothing AndAlso _Alert.IsFollowAllowed()
        End Function
    End Class

    ''' <summary>
    ''' Lists the user's alerts (of the alert node selected in the task tree).
    ''' </summary>
    Public Class AlertExplorer
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.Alert.Alert)

        Private _ShowOnlyPinnedAlerts As Boolean

        ''' <summary>The task tree whose alert node the explorer lists.</summary>
        Public Property TaskListTree As UI.GartaniaTreeView.TaskListTree

        Public Sub New(taskListTree As UI.GartaniaTreeView.TaskListTree)
            Me.TaskListTree = taskListTree
            AddColumn("AlertMessage", "@General_Message", True)
            AddColumn("Occurred", "@General_Date")
        End Sub

        ''' <summary>Loads the active alerts again.</summary>
        Public Sub RefreshList()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return
            Dim selectedId As Integer = If(SelectedItem Is Nothing, 0, SelectedItem.AlertId)
            Dim alerts As IEnumerable(Of Fundamentals.Model.Alert.Alert) = provider.Alert.LoadActive(False, False)
            If _ShowOnlyPinnedAlerts Then alerts = alerts.Where(Function(a) a.Pinned)
            SetItems(alerts)
            If selectedId > 0 Then SelectWhere(Function(a) a.AlertId = selectedId)
        End Sub

        Public Sub UpdateExplorerTypeAfterTreeSelectionChanged()
            If TaskListTree IsNot Nothing Then _ShowOnlyPinnedAlerts = TaskListTree.ShowOnlyPinnedAlerts
            RefreshList()
        End Sub

        Public Sub UpdateExplorerAfterShowOnlyPinnedAlertsValueChanged(showOnlyPinnedAlerts As Boolean)
            _ShowOnlyPinnedAlerts = showOnlyPinnedAlerts
            RefreshList()
        End Sub

        ''' <summary>Selects the alert; False when the list does not hold it.</summary>
        Public Function SelectItem(alertId As Integer, nodeType As Fundamentals.Enums.NodeType) As Boolean
            Return SelectWhere(Function(a) a.AlertId = alertId)
        End Function

        Public Function GetSelectedAlert() As Fundamentals.Model.Alert.Alert
            Return SelectedItem
        End Function

        ''' <summary>Deletes the selected alerts and lists the rest.</summary>
        Public Sub DeleteSelectedAlert()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            For Each alert As Fundamentals.Model.Alert.Alert In SelectedItems
                provider.Alert.Delete(alert.AlertId)
            Next
            RefreshList()
        End Sub
    End Class

    ''' <summary>
    ''' The popup content that lists the new alerts; OpenTaskTab asks the main window to show them all.
    ''' </summary>
    Public Class AlertNotificationContainer
        Inherits UserControl

        Public Event OpenTaskTab As EventHandler
        Public Event ClosePopup As EventHandler
        Public Event ControlSizeChanged As EventHandler

        Private ReadOnly _List As New FlowLayoutPanel() With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Private ReadOnly _OpenAllLink As New LinkLabel() With {.Dock = DockStyle.Bottom, .Height = 22}

        Public Sub New()
            Size = New Size(320, 120)
            Controls.Add(_List)
            Controls.Add(_OpenAllLink)
            _OpenAllLink.Text = Client.Label.GetLabel("@Alert_ShowAll")
            AddHandler _OpenAllLink.LinkClicked, Sub(sender As Object, e As LinkLabelLinkClickedEventArgs)
                                                     RaiseEvent OpenTaskTab(Me, EventArgs.Empty)
                                                     RaiseEvent ClosePopup(Me, EventArgs.Empty)
                                                 End Sub
        End Sub

        ''' <summary>Lists the new alerts again and fits the height to them.</summary>
        Public Sub RefreshNotifications()
            _List.Controls.Clear()
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider IsNot Nothing Then
                For Each alert As Fundamentals.Model.Alert.Alert In provider.Alert.LoadNew()
                    Dim label As New System.Windows.Forms.Label() With {.AutoSize = False, .Width = Width - 8, .Height = 20, .Text = alert.AlertMessage, .Tag = alert}
                    AddHandler label.Click, Sub(sender As Object, e As EventArgs)
                                                RaiseEvent OpenTaskTab(Me, EventArgs.Empty)
                                                RaiseEvent ClosePopup(Me, EventArgs.Empty)
                                            End Sub
                    _List.Controls.Add(label)
                Next
            End If
            Dim newHeight As Integer = Math.Min(400, Math.Max(60, _List.Controls.Count * 22 + _OpenAllLink.Height + 8))
            If newHeight <> Height Then
                Height = newHeight
                RaiseEvent ControlSizeChanged(Me, EventArgs.Empty)
            End If
        End Sub
    End Class

End Namespace
