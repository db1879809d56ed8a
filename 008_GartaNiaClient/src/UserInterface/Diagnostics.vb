' Shows a diagnostics window that loads a snapshot from the application's provider, rates four
' service sources with flag icons and lists the events of the selected source with their messages.
' The loaded snapshot is kept in one private field, which the service list, event list, export and
' public property all read. Loading must succeed when the form opens, or the form closes. Picking
' a service refills the event list, picking an event fills the message box, and the forward and
' back buttons step through whichever list has focus. Event columns sort as text through a nested
' comparer whose direction is shared and flips on each header click.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Functions = GartaNia.Fundamentals.Functions

Namespace UserInterface
Public Class Diagnostics


#Region " ListViewItemComparer "

    ''' <summary>
    ''' Orders ListView rows by the text of one sub-item, for use as EventsListView's sorter.
    ''' Because it compares text, dates and numbers sort by their string form, not by their value.
    ''' </summary>
    Private Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' Index into SubItems. Index 0 is the row's own text, which here is the event type column.
        ''' </summary>
        Private col As Integer

        ''' <summary>
        ''' Shared, so every comparer instance uses the same direction. The column click handler
        ''' flips it before creating a new comparer.
        ''' </summary>
        Public Shared Ascending As Boolean = True

        Public Sub New()
            col = 0
        End Sub

        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        ''' <summary>
        ''' Swapping x and y reverses the String.Compare result, which gives descending order
        ''' without a separate negation step.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim returnVal As Integer = 0

            If Ascending Then
                returnVal = [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)
            Else
                returnVal = [String].Compare(DirectCast(y, ListViewItem).SubItems(col).Text, DirectCast(x, ListViewItem).SubItems(col).Text)
            End If

            Return returnVal
        End Function
    End Class

#End Region

    ''' <summary>
    ''' Empty handler; clicking the services panel does nothing.
    ''' </summary>
    Private Sub ServicesTabControlPanel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ServicesTabControlPanel.Click

    End Sub

#Region " Constructor "

    Public Sub New()
        InitializeComponent()

        ' The order of these adds fixes the image indices used later: 0 green flag, 1 yellow flag,
        ' 2 red flag, 3 info, 4 warning, 5 exit icon. SetServiceStatus and LoadEventEntries pick
        ' icons by these numbers, so inserting or reordering an image here changes which icon each
        ' row shows.
        SmallImages.Images.Add(My.Resources.GreenFlag_16x16)
        SmallImages.Images.Add(My.Resources.YellowFlag_16x16)
        SmallImages.Images.Add(My.Resources.RedFlag_16x16)
        SmallImages.Images.Add(My.Resources.Info_16x16)
        SmallImages.Images.Add(My.Resources.warning)
        SmallImages.Images.Add(My.Resources.Exit2_16x16)
        ServicesListView.SmallImageList = SmallImages
        EventsListView.SmallImageList = SmallImages

        ' Set the correct column headers
        ServicesListView.Columns(0).Text = Label.GetLabel("@Diagnostics_Service")

        EventsListView.Columns(0).Text = Label.GetLabel("@Diagnostics_EventType")
        EventsListView.Columns(1).Text = Label.GetLabel("@Diagnostics_EventName")
        EventsListView.Columns(2).Text = Label.GetLabel("@Diagnostics_EventSource")
        EventsListView.Columns(3).Text = Label.GetLabel("@general_created")
        EventsListView.Columns(4).Text = Label.GetLabel("@Diagnostics_LastFound")
        EventsListView.Columns(5).Text = Label.GetLabel("@General_ErrorMessage")

        ' The title is the localized word followed by whatever application name the helper
        ' returns, joined directly with no separator added here.
        Me.Text = Label.GetLabel("@General_Diagnostics") & Fundamentals.Functions.ApplicationNames.GetFormTitleApplicationName()
        FirstDiagnosticsTabItem.Text = Label.GetLabel("@Diagnostics_Versions")
        ApplicationsLabel.Text = Label.GetLabel("@Diagnostics_Applications")
        FilesLabel.Text = Label.GetLabel("@Diagnostics_Files")
        ' Assumes the designer created four groups and at least four items. Only items 0 and 3 are
        ' relabelled here; items 1 and 2 keep their designer text.
        ApplicationsListView.Groups(0).Header = Label.GetLabel("@Diagnostics_Client")
        ApplicationsListView.Groups(1).Header = Label.GetLabel("@Diagnostics_Server")
        ApplicationsListView.Groups(2).Header = Label.GetLabel("@document_documentstore")
        ApplicationsListView.Groups(3).Header = Label.GetLabel("@Diagnostics_Database")
        ApplicationsListView.Items(0).Text = Label.GetLabel("@Diagnostics_Client")
        ApplicationsListView.Items(3).Text = Label.GetLabel("@Diagnostics_Database")

        FilesListView.Columns(0).Text = Label.GetLabel("@Diagnostics_FileName")
        FilesListView.Columns(1).Text = Label.GetLabel("@general_size")
        FilesListView.Columns(2).Text = Label.GetLabel("@general_version")
        FilesListView.Columns(3).Text = Label.GetLabel("@general_created")

        ServicesTabItem.Text = Label.GetLabel("@Diagnostics_Services")
        ServicesLabel.Text = Label.GetLabel("@Diagnostics_Services")
        EventsLabel.Text = Label.GetLabel("@Diagnostics_Events")
        ExceptionMessageLabel.Text = Label.GetLabel("@General_ErrorMessage")

        ' Localize the button items
        RefreshButtonItem.Text = Label.GetLabel("@general_refresh")
        RefreshButtonItem.Tooltip = Label.GetLabel("@General_Refresh")
        ExportButtonItem.Text = Label.GetLabel("@Diagnostics_Export")
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Holds the snapshot that every list, the export and the property read. It is replaced only by
    ''' a successful load, so a load that throws leaves the previous snapshot in place.
    ''' </summary>
    Private _Diagnostics As Fundamentals.Model.Diagnostics.Diagnostics
    Public ReadOnly Property DiagnosticsInformation() As Fundamentals.Model.Diagnostics.Diagnostics
        Get
            Return _Diagnostics
        End Get

    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Shows a progress indicator, then loads a snapshot and rebuilds the four service rows in the
    ''' fixed order Database, Activation, GartaNia, DocumentStore. Any exception is shown in a
    ''' dialog and not rethrown. The return value reports whether a snapshot is held, which can be
    ''' true after a failed refresh if an earlier load succeeded. If Load returns Nothing, the
    ''' service list is not cleared, so the old rows stay.
    ''' </summary>
    Private Function LoadDiagnosticsInformation() As Boolean
        Dim diagnosticProgress As App.RunningProcess = New App.RunningProcess(Label.GetLabel("@Diagnostics_PreparingDiagnostics"), Nothing, True)
        diagnosticProgress.StartProgress(False)
        Try

            ' Load diagnostics information
            _Diagnostics = Fundamentals.Model.Diagnostics.Diagnostics.Load(My.MyApplication.Provider)

            If _Diagnostics IsNot Nothing Then

                ' Load the services into the services listview
                ServicesListView.Items.Clear()
                ServicesListView.Items.Add(SetServiceStatus(Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType.Database))
                ServicesListView.Items.Add(SetServiceStatus(Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType.Activation))
                ServicesListView.Items.Add(SetServiceStatus(Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType.GartaNia))
                ServicesListView.Items.Add(SetServiceStatus(Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType.DocumentStore))
            End If
        Catch exception As Exception
            Dim mb As New Client.Forms.ExceptionMessage(exception)
            mb.ShowDialog()
        Finally
            ' EndProgress is called only when a progress form was actually created, so the Finally
            ' block does not act on a form that never opened.
            If diagnosticProgress.ProgressForm IsNot Nothing Then
                diagnosticProgress.EndProgress()
            End If
        End Try

        Return _Diagnostics IsNot Nothing
    End Function

#Region " Set stuff "

    ''' <summary>
    ''' Builds one service row whose icon reflects that source's events. Any Error entry returns at
    ''' once with image 1 (yellow flag). Otherwise, at least one Information or Warning entry gives
    ''' image 0 (green flag), and no matching entries give image 2 (red flag). For example, events
    ''' Information, Error for Database return the yellow flag as soon as the Error entry is
    ''' reached. The text is looked up under the key "*" plus the enum name, such as "*Database".
    ''' The Tag holds the enum value that the selection handler reads back.
    ''' </summary>
    Private Function SetServiceStatus(ByVal serviceType As Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType) As ListViewItem
        Dim serviceFound As Boolean = False
        Dim NoErrorTyped As String = "*" & serviceType.ToString()

        If _Diagnostics IsNot Nothing Then
            For Each eventEntry As Fundamentals.Model.Diagnostics.EventEntry In _Diagnostics.Events
                If eventEntry.EventSource = serviceType Then
                    If eventEntry.EventType = Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Error Then
                        Dim tempItem As New ListViewItem(Label.GetLabel(NoErrorTyped), 1)
                        tempItem.Tag = serviceType
                        Return tempItem
                    Else
                        If Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Information = eventEntry.EventType OrElse Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Warning = eventEntry.EventType Then
                            serviceFound = True
                        End If

                    End If
                End If
            Next

            If serviceFound Then
                Dim tempItem As New ListViewItem(Label.GetLabel(NoErrorTyped), 0)
                tempItem.Tag = serviceType
                Return tempItem
            Else
                Dim tempItem As New ListViewItem(Label.GetLabel(NoErrorTyped), 2)
                tempItem.Tag = serviceType
                Return tempItem
            End If

        End If


    End Function

    ''' <summary>
    ''' Adds one row per event of the given source, with columns in the same order as the headers
    ''' set in the constructor: type, name, source, created, last found and message.
    ''' </summary>
    Private Function LoadEventEntries(ByVal serviceType As Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType) As ListView.ListViewItemCollection
        ' This is EventsListView's own item collection, so each Add below puts the row
        ' straight into the list. The return value is not needed for that.
        Dim lvic As ListView.ListViewItemCollection = EventsListView.Items

        If _Diagnostics IsNot Nothing Then
            For Each eventEntry As Fundamentals.Model.Diagnostics.EventEntry In _Diagnostics.Events
                If eventEntry.EventSource = serviceType Then
                    Dim imageIndex As Integer
                    ' Chooses image 3, 4 or 5 for Information, Warning or Error. Any other type
                    ' leaves imageIndex at its default of 0.
                    Select Case eventEntry.EventType
                        Case Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Information
                            imageIndex = 3
                        Case Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Warning
                            imageIndex = 4
                        Case Fundamentals.Model.Diagnostics.EventEntry.EventEntryType.Error
                            imageIndex = 5
                    End Select

                    Dim lvi As New ListViewItem(eventEntry.EventType.ToString(), imageIndex)
                    ' The row key is the entry id, and the Tag holds the whole entry, so the
                    ' selection handler can read its full Message.
                    lvi.Name = eventEntry.EventEntryId.ToString()
                    lvi.Tag = eventEntry
                    lvi.SubItems.Add(eventEntry.Name)
                    lvi.SubItems.Add(eventEntry.EventSource.ToString())
                    lvi.SubItems.Add(eventEntry.Created_LocalTime.ToString())
                    ' Created uses a property that is already local time, while LastFound is
                    ' converted here with ToLocalTime.
                    lvi.SubItems.Add(eventEntry.LastFound.ToLocalTime().ToString())
                    lvi.SubItems.Add(eventEntry.Message)

                    lvic.Add(lvi)

                End If
            Next

        End If

        Return lvic
    End Function

#End Region

    ''' <summary>
    ''' Moves the selection by increment and clamps it to the list ends. For example, with 4 items
    ''' and index 2 selected, +1 gives 3, which is at the end (3 &gt;= 4 - 1), so Forward is
    ''' disabled. Steps that stay inside the list enable both buttons. It does nothing
    ''' when no row is selected.
    ''' </summary>
    Private Sub ScrollDiagnosticsItem(ByRef diagnosticsListView As ListViewEx, ByVal increment As Integer)
        Dim noOfItems As Integer = diagnosticsListView.Items.Count
        If diagnosticsListView.SelectedIndices.Count > 0 Then

            ' SelectedIndices(0) is the lowest selected index. The step is taken from there, and
            ' the clamps below keep it inside 0 to Count - 1.
            Dim selectedIndex As Integer = diagnosticsListView.SelectedIndices(0) + increment
            If selectedIndex >= noOfItems - 1 Then
                selectedIndex = noOfItems - 1
                ForwardButtonItem.Enabled = False
                BackButtonItem.Enabled = True
            ElseIf selectedIndex <= 0 Then
                selectedIndex = 0
                BackButtonItem.Enabled = False
                ForwardButtonItem.Enabled = True
            Else
                BackButtonItem.Enabled = True
                ForwardButtonItem.Enabled = True

            End If

            diagnosticsListView.Items(selectedIndex).Selected = True
            diagnosticsListView.Items(selectedIndex).Focused = True
        End If
    End Sub

#End Region

#Region " Event handlers "

    ''' <summary>
    ''' Closes the form when no snapshot could be loaded. The Enter call then runs while neither
    ''' list has focus, which disables both navigation buttons.
    ''' </summary>
    Private Sub Diagnostics_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not LoadDiagnosticsInformation() Then Me.Close()
        EventsListView_Enter(sender, e) 'forces the buttons to be updated

        'collapse cancel button (existence required for ESC key to work, but that's about it)
        CloseButton.Size = New Size(0, 0)
    End Sub

    ''' <summary>
    ''' The return value is ignored, so a failed refresh keeps the form open with its earlier data.
    ''' The events list is not cleared here; it refills only when a service is selected again.
    ''' </summary>
    Private Sub RefreshButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButtonItem.Click
        LoadDiagnosticsInformation()
        EventsListView_Enter(sender, e) 'forces the buttons to be updated
    End Sub

    ''' <summary>
    ''' Runs only when a row is selected, so clearing the services list during a refresh does
    ''' nothing here. The Tag cast relies on SetServiceStatus having stored the enum value.
    ''' </summary>
    Private Sub ServicesListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ServicesListView.SelectedIndexChanged
        If ServicesListView.SelectedItems.Count > 0 Then
            EventsListView.Items.Clear()
            ExceptionMessageTextBox.Clear()
            LoadEventEntries(CType(ServicesListView.SelectedItems(0).Tag, Fundamentals.Model.Diagnostics.Diagnostics.DiagnosticsSourceType))
        End If
    End Sub

    Private Sub EventsListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EventsListView.SelectedIndexChanged
        If EventsListView.SelectedItems.Count > 0 Then
            ' Reads the Message from the EventEntry stored in the Tag. The same text also appears
            ' in the last column, which may be too narrow to show it in full.
            ExceptionMessageTextBox.Text = CType(EventsListView.SelectedItems(0).Tag, Fundamentals.Model.Diagnostics.EventEntry).Message
        Else
            'clear text box
            ExceptionMessageTextBox.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Writes the current snapshot as XML to the chosen path. AddExtension appends .xml if the user
    ''' leaves it out, and OverwritePrompt asks before replacing a file. Save errors are shown in a
    ''' dialog, and the progress indicator closes in either case.
    ''' </summary>
    Private Sub ExportButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportButtonItem.Click
        Dim Dialog As New SaveFileDialog()
        Dialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        Dialog.AddExtension = True
        Dialog.Filter = "XML files (*.xml)|*.xml"
        Dialog.Title = Label.GetLabel("@Diagnostics_Export")
        Dialog.OverwritePrompt = True
        If (Dialog.ShowDialog()) = DialogResult.OK Then
            Dim generationProcess As App.RunningProcess = New App.RunningProcess(Label.GetLabel("@Diagnostics_ExportingDiagnostics"), Nothing, True)
            generationProcess.StartProgress(False)

            Try
                _Diagnostics.ToXmlDocument().Save(Dialog.FileName)
            Catch exception As Exception
                Dim mb As New Client.Forms.ExceptionMessage(exception)
                mb.ShowDialog()
            Finally
                If generationProcess.ProgressForm IsNot Nothing Then
                    generationProcess.EndProgress()
                End If
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Steps only the list that currently has focus; if neither list has focus, the click does
    ''' nothing.
    ''' </summary>
    Private Sub ForwardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardButtonItem.Click
        If ServicesListView.Focused Then
            ScrollDiagnosticsItem(ServicesListView, 1)
        ElseIf EventsListView.Focused Then
            ScrollDiagnosticsItem(EventsListView, 1)
        End If
    End Sub
    Private Sub BackButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButtonItem.Click
        If ServicesListView.Focused Then
            ScrollDiagnosticsItem(ServicesListView, -1)
        ElseIf EventsListView.Focused Then
            ScrollDiagnosticsItem(EventsListView, -1)
        End If
    End Sub

    ''' <summary>
    ''' Handles Enter for both lists. Both buttons are disabled when neither list has focus, or when
    ''' the focused list has fewer than two rows, because there is nothing to step to. For example,
    ''' a focused events list with one row disables both buttons.
    ''' </summary>
    Private Sub EventsListView_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles EventsListView.Enter, ServicesListView.Enter
        If (Not EventsListView.Focused AndAlso Not ServicesListView.Focused) OrElse _
            (EventsListView.Focused AndAlso EventsListView.Items.Count < 2) OrElse _
            (ServicesListView.Focused AndAlso ServicesListView.Items.Count < 2) _
            Then
            BackButtonItem.Enabled = False
            ForwardButtonItem.Enabled = False
        Else
            BackButtonItem.Enabled = True
            ForwardButtonItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Empty handler; mouse movement over the events list does nothing.
    ''' </summary>
    Private Sub EventsListView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles EventsListView.MouseMove
    End Sub

    ''' <summary>
    ''' The direction flips on every click, even on a different column. Since it starts True, the
    ''' first click sorts descending.
    ''' </summary>
    Private Sub EventsListView_ColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles EventsListView.ColumnClick
        ' Toggle the sort order and set comparer, then sort
        ListViewItemComparer.Ascending = Not ListViewItemComparer.Ascending
        ' Assigning a new sorter makes the ListView sort at once, using the column that was
        ' clicked.
        EventsListView.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    'not used (collapsed) but still required for ESC functionality
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Closing the form is the only thing this button does.
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
