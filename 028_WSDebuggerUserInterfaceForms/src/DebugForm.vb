' Shows a live list of service-call traces that other code posts as ASCII XML to the local private
' MSMQ queue Private$\GartaNiaDebug. On load the form opens or creates the queue, purges old
' messages and starts ServiceTraceTimer. Each tick drains the queue into MessageListBox, one row
' of eight columns per trace, with the trace's JobType in the row's Tag. The other handlers read
' those columns by fixed index to copy rows, sum marked rows in a hover tooltip, highlight
' matching jobs and export to Excel, so column order must stay the same everywhere.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.GartaNiaDebug
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data
Imports System.Text
Imports System.Messaging
Imports System.IO
Imports ReportBase
Imports System.Windows.Forms


Public Class DebugForm
    Inherits DevComponents.DotNetBar.Office2007Form
    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ' * *
    ' * * Fields
    ' * *
    ' * 

    Private Queue As MessageQueue
    ''' <summary>
    ''' Created on first hover with marked rows and reused after that, so its settings are reapplied
    ''' on each hover.
    ''' </summary>
    Private StatsToolTip As DevComponents.DotNetBar.SuperTooltip
    ''' <summary>
    ''' While True, ServiceTraceTimer_Tick paints new rows yellow; MouseHover totals only yellow
    ''' rows.
    ''' </summary>
    Private IsMarkSet As Boolean = False


    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ' * *
    ' * * Constructors
    ' * *
    ' * 
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ' - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 
    ' * *
    ' * * Event Handlers
    ' * *
    ' * 

    Private Sub DebugForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The outer Try swallows a failing Purge silently; the inner Try handles a queue that
        ' cannot be opened or created by warning and leaving polling off.
        Try
            ' Create the message queue if required and initialize path to queue 
            Try
                If (MessageQueue.Exists(".\Private$\GartaNiaDebug") = False) Then
                    Queue = MessageQueue.Create(".\Private$\GartaNiaDebug")
                Else
                    Queue = New MessageQueue(".\Private$\GartaNiaDebug")
                End If
            Catch ex As Exception
                MsgBox("Debug form cannot be used! Either MSMQ is not instealled or GartaNiaDebug entry cannot be created! " & ex.ToString, MsgBoxStyle.Critical)
                UpdateWatcherState(False)
                Return
            End Try
            ' Drops traces queued while the form was closed, so only calls made after opening are
            ' listed.
            Queue.Purge()
        Catch ex As Exception
        End Try


        ' Reached even when Purge threw, so polling still starts as long as Queue was assigned.
        UpdateWatcherState(True)

        ' The spinner holds a percent, so for example 85 becomes an Opacity of 0.85.
        Me.Opacity = CDbl(OpacityNumericUpDown.Value / 100)
    End Sub

    ''' <summary>
    ''' Starts or stops polling by toggling the timer, and shows the action the button will perform
    ''' next: blue Stop while running, red Run while stopped.
    ''' </summary>
    Public Sub UpdateWatcherState(ByVal enable As Boolean)
        Me.ServiceTraceTimer.Enabled = enable
        Me.StopRunButton.Text = (If(enable, "&Stop", "&Run"))

        If enable Then
            StopRunButton.TextColor = Color.Blue
        Else
            StopRunButton.TextColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' The timer's Enabled flag is the only record of whether polling is on; StopRunButton_Click
    ''' inverts it.
    ''' </summary>
    Public Function GetWatcherState() As Boolean
        Return Me.ServiceTraceTimer.Enabled
    End Function

    ''' <summary>
    ''' Drains every message currently in the queue into new rows, then selects and scrolls to the
    ''' newest one. Any exception ends the tick, shows the text in ErrorMessageTextBox and appends a
    ''' placeholder error row, so repeated failures add one row per tick.
    ''' </summary>
    Private Sub ServiceTraceTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ServiceTraceTimer.Tick
        Try
            ' Reset on each tick, so it only tracks packages handled within this tick.
            Dim prevItemFinish As DateTime = DateTime.MinValue
            If Queue Is Nothing Then
                Me.Queue = New MessageQueue(".\Private$\GartaNiaDebug")
            End If


            If Queue IsNot Nothing Then
                Dim isContinue As Boolean = True
                While (isContinue)
                    ' The snapshot is used only to see whether the queue is empty; messages are
                    ' then taken one by one with Receive, and the loop ends as soon as the
                    ' snapshot is empty.
                    Dim messages() As System.Messaging.Message = Queue.GetAllMessages
                    If messages.Length > 0 Then
                        Dim msg As System.Messaging.Message = Queue.Receive
                        If msg Is Nothing Then
                            isContinue = False
                        Else
                            Dim item As New ListViewItem
                            ' A new item starts with one subitem; clearing it and adding eight
                            ' placeholders makes indices 0 to 7 valid, and index 0 is the row's
                            ' own text.
                            item.SubItems.Clear()
                            item.SubItems.Add("Job")
                            item.SubItems.Add("Length")
                            item.SubItems.Add("ServiceLength")
                            item.SubItems.Add("ServerLength")
                            item.SubItems.Add("Network")
                            item.SubItems.Add("Request")
                            item.SubItems.Add("Responce")
                            item.SubItems.Add("ResponceLength")


                            ' Cast body and binary stream and read data into byte array.
                            Dim serviceTraceLen As Integer = CInt(msg.BodyStream.Length)
                            ' A zero-length body gives bytes(-1), an empty array, so Read and the
                            ' decoding still run.
                            Dim bytes(serviceTraceLen - 1) As Byte
                            msg.BodyStream.Read(bytes, 0, serviceTraceLen)
                            ' Decoded as ASCII, so any byte above 127 becomes "?" before the XML
                            ' is parsed by ServiceTrace.
                            Dim xml As String = ByteArrayToString(bytes)
                            Dim trace As ServiceTrace = New ServiceTrace
                            trace.Xml = xml

                            item.SubItems(0).Text = trace.JobString
                            item.SubItems(1).Text = trace.PackageLength.ToString()
                            item.SubItems(2).Text = trace.ServiceLength.ToString()
                            item.SubItems(3).Text = trace.ServerLength.ToString()
                            ' The Network column is service time minus server time: ServiceLength
                            ' 120 and ServerLength 80 give 40. MouseHover sums this column as the
                            ' network total.
                            item.SubItems(4).Text = (trace.ServiceLength - trace.ServerLength).ToString()
                            item.SubItems(5).Text = trace.Params
                            item.SubItems(6).Text = trace.ResponceString
                            item.SubItems(7).Text = trace.ResponceStringLength.ToString()
                            ' Stored for MessageListBox_SelectedIndexChanged, which reads it back
                            ' only when it is an Enums.Job value.
                            item.Tag = trace.JobType


                            Dim diffInSeconds As Integer
                            Try
                                ' The absolute number of seconds the package took; a failing
                                ' DateDiff is treated as 0.
                                diffInSeconds = CInt(Math.Abs(DateDiff(DateInterval.Second, trace.PackageFinish, trace.PackageStart)))
                            Catch ex As Exception
                                diffInSeconds = 0
                            End Try

                            ' Inserts a blank separator row when splitting is on, the list already
                            ' has rows, no earlier message has been handled in this tick, and the
                            ' seconds from prevItemFinish to this finish exceed the package's
                            ' duration. Because prevItemFinish is still MinValue in that case, the
                            ' difference is very large, so in effect the first message of each
                            ' tick gets a blank row above it.
                            If SplitBatchesCheckBox.Checked _
                                AndAlso MessageListBox.Items.Count > 0 _
                                AndAlso prevItemFinish = DateTime.MinValue _
                                AndAlso (DateDiff(DateInterval.Second, prevItemFinish, trace.PackageFinish) - diffInSeconds) > 0 Then
                                InsertEmptyRow()
                            End If
                            prevItemFinish = trace.PackageFinish

                            If IsMarkSet Then
                                item.BackColor = Color.Yellow
                            End If

                            MessageListBox.Items.Add(item)

                            ' Selecting the new row raises SelectedIndexChanged, which refreshes
                            ' the text boxes, the clipboard labels and the highlighting for it.
                            MessageListBox.Items(MessageListBox.Items.Count - 1).Selected = True
                            MessageListBox.Items(MessageListBox.Items.Count - 1).EnsureVisible()
                        End If
                    Else
                        isContinue = False
                    End If
                End While

            End If
        Catch ex As Exception
            ErrorMessageTextBox.Text = ex.ToString

            Dim item As New ListViewItem
            item.SubItems.Clear()
            item.SubItems.Add("Job")
            item.SubItems.Add("Length")
            item.SubItems.Add("ServiceLength")
            item.SubItems.Add("ServerLength")
            item.SubItems.Add("Network")
            item.SubItems.Add("Request")
            item.SubItems.Add("Responce")
            item.SubItems.Add("ResponceLength")
            ' Only column 0 carries text; the other columns keep their placeholder names, and the
            ' Nothing Tag means the row has no job type.
            item.SubItems(0).Text = "En error occured! Maybe MSMQ is not installed or entry doesn't exist!"
            item.Tag = Nothing
            MessageListBox.Items.Add(item)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a separator row with all eight columns blank, so index-based column reads still find
    ''' eight subitems.
    ''' </summary>
    Private Sub InsertEmptyRow()
        Dim item As New ListViewItem
        item.SubItems.Clear()
        item.SubItems.Add("Job")
        item.SubItems.Add("Length")
        item.SubItems.Add("ServiceLength")
        item.SubItems.Add("ServerLength")
        item.SubItems.Add("Network")
        item.SubItems.Add("Request")
        item.SubItems.Add("Responce")
        item.SubItems.Add("ResponceLength")
        item.SubItems(0).Text = ""
        item.SubItems(1).Text = ""
        item.SubItems(2).Text = ""
        item.SubItems(3).Text = ""
        item.SubItems(4).Text = ""
        item.SubItems(5).Text = ""
        item.SubItems(6).Text = ""
        item.SubItems(7).Text = ""
        MessageListBox.Items.Add(item)
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ClearButton.Click
        MessageListBox.Items.Clear()
    End Sub


    ''' <summary>
    ''' Sums package size, service, server and network columns over the rows painted yellow and
    ''' shows the totals in a tooltip. Nothing is shown when no row is yellow, and highlighting by
    ''' HighlightEqualJobsCheckBox repaints rows, which removes them from these totals.
    ''' </summary>
    Private Sub MessageListBox_MouseHover(ByVal sender As System.Object, ByVal e As EventArgs) Handles MessageListBox.MouseHover
        Dim infoText As String = String.Empty

        Dim countWSCalls As Integer = 0
        Dim totalServiceLength As Long
        Dim totalServerLength As Long
        Dim totalDuration As Long
        Dim totalPackageSize As Long


        For i As Integer = 0 To MessageListBox.Items.Count - 1
            If MessageListBox.Items(i).BackColor = Color.Yellow Then

                totalPackageSize += CLng(MessageListBox.Items(i).SubItems(1).Text)
                totalServiceLength += CLng(MessageListBox.Items(i).SubItems(2).Text)
                totalServerLength += CLng(MessageListBox.Items(i).SubItems(3).Text)
                totalDuration += CLng(MessageListBox.Items(i).SubItems(4).Text)
                countWSCalls += 1
            End If
        Next

        infoText = infoText & "WS calls: " & countWSCalls & vbCrLf
        infoText = infoText & "Packages size: " & totalPackageSize & vbCrLf
        infoText = infoText & "Service duration: " & totalServiceLength & vbCrLf
        infoText = infoText & "Server duration: " & totalServerLength & vbCrLf
        infoText = infoText & "Network: " & totalDuration

        If countWSCalls > 0 Then

            If StatsToolTip Is Nothing Then
                StatsToolTip = New DevComponents.DotNetBar.SuperTooltip()
                StatsToolTip.MinimumTooltipSize = New Size(200, 24)
            End If
            ' Settings are replaced on every hover, so the body always shows the current totals.
            StatsToolTip.TooltipDuration = 20
            StatsToolTip.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo()
            StatsToolTip.DefaultTooltipSettings.FooterVisible = True
            StatsToolTip.DefaultTooltipSettings.HeaderText = "Stats"

            StatsToolTip.DefaultTooltipSettings.BodyText = infoText
            StatsToolTip.PositionBelowControl = False
            StatsToolTip.SetSuperTooltip(MessageListBox, StatsToolTip.DefaultTooltipSettings)

            If StatsToolTip.DefaultTooltipSettings.BodyText.Length > 0 Then
                StatsToolTip.CheckTooltipPosition = False
                StatsToolTip.ShowTooltip(MessageListBox)
            End If
        End If
    End Sub

    Private Sub MessageListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MessageListBox.SelectedIndexChanged
        If MessageListBox.SelectedItems.Count > 0 Then
            ' The Request column fills ParamsTextBox and the Responce column fills
            ' ErrorMessageTextBox.
            ParamsTextBox.Text = MessageListBox.SelectedItems(0).SubItems(5).Text


            ErrorMessageTextBox.Text = MessageListBox.SelectedItems(0).SubItems(6).Text


            Dim rowStr As String = String.Empty
            Dim jobType As Integer = 0
            ' jobType stays 0 unless the Tag holds an Enums.Job, and 0 later clears
            ' ClipboardEnumLabel.
            If MessageListBox.SelectedItems(0).Tag IsNot Nothing _
                AndAlso TypeOf MessageListBox.SelectedItems(0).Tag Is Enums.Job Then
                Integer.TryParse(CStr(MessageListBox.SelectedItems(0).Tag), jobType)

            End If

            ' Joins columns 0 to 6 with a trailing "|" each; ResponceLength in column 7 is left
            ' out.
            For i As Integer = 0 To 6
                rowStr &= MessageListBox.SelectedItems(0).SubItems(i).Text & "|"
            Next

            If ClipboardCheckBox.Checked Then
                Clipboard.SetText(rowStr, TextDataFormat.Text)
                Dim len As Integer = 0

                ' The label previews at most 10 characters: a trimmed row of 25 characters gives
                ' len 10 and a "..." suffix, while one of 8 gives len 8 and no suffix.
                If Not String.IsNullOrEmpty(rowStr.Trim) Then
                    len = Math.Min(rowStr.Trim.Length, 10)
                End If


                Dim lenPostfix As String = String.Empty
                If len > 0 AndAlso len < rowStr.Trim.Length Then
                    lenPostfix = "..."
                End If

                If len > 0 Then
                    ClipboardLabel.Text = String.Format("{0} - ""{1}"" ", len, rowStr.Substring(0, len)) & lenPostfix
                Else
                    ClipboardLabel.Text = String.Empty
                End If

                ' Setting this label raises ClipboardEnumLabel_TextChanged, which enables the copy
                ' button only when the text is not empty.
                If jobType > 0 Then
                    ClipboardEnumLabel.Text = jobType.ToString()
                Else
                    ClipboardEnumLabel.Text = String.Empty
                End If

            End If


        Else
            ParamsTextBox.Text = ""
            ClipboardEnumLabel.Text = String.Empty
            ClipboardLabel.Text = String.Empty
        End If


        ' Rows whose Job and Request columns both match the selected row get a pale highlight;
        ' every other row is reset to the window color, which also clears yellow marks.
        If HighlightEqualJobsCheckBox.Checked _
            AndAlso MessageListBox.SelectedItems.Count > 0 Then
            ' Each channel of the system highlight color is averaged with 255 to pale it: an R, G,
            ' B of 0, 120, 215 gives 128, 188, 235, since CInt rounds .5 to the even number.
            Dim colorMark As Color = Color.FromArgb(CInt((SystemColors.Highlight.R + 255) / 2), CInt((SystemColors.Highlight.G + 255) / 2), CInt((SystemColors.Highlight.B + 255) / 2))
            MessageListBox.BeginUpdate()
            For Each item As ListViewItem In MessageListBox.Items()

                If MessageListBox.SelectedItems(0).SubItems(0).Text = item.SubItems(0).Text _
                    AndAlso MessageListBox.SelectedItems(0).SubItems(5).Text = item.SubItems(5).Text Then
                    item.BackColor = colorMark
                Else
                    item.BackColor = SystemColors.Window
                End If
            Next
            MessageListBox.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Toggles marking of new rows. Unmarking only recolors existing rows to white; it does not
    ''' change earlier rows while marking is on.
    ''' </summary>
    Private Sub MarkButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MarkButton.Click
        IsMarkSet = Not IsMarkSet
        If IsMarkSet Then
            MarkButton.Text = "Unmark"
        Else
            MarkButton.Text = "Mark"
            For Each item As ListViewItem In MessageListBox.Items()
                item.BackColor = Color.White
            Next
        End If
    End Sub


#Region "---You'll need the following code to convert the Message body back to the original data type---"


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Converts an array of 8-bit unsigned integers to its ASCII string equivalent.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Shared Function ByteArrayToString(ByVal bytes() As Byte) As String
        ' ASCII decoding, matching how ServiceTraceTimer_Tick reads message bodies.
        Dim eng As New ASCIIEncoding
        Return eng.GetString(bytes)
    End Function


#End Region

    ''' <summary>
    ''' Applies the same percent-to-opacity conversion as DebugForm_Load when the spinner is
    ''' clicked.
    ''' </summary>
    Private Sub OpacityNumericUpDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpacityNumericUpDown.Click
        Me.Opacity = CDbl(OpacityNumericUpDown.Value / 100)
    End Sub

    Private Sub CopyJobNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles CopyJobNameToolStripMenuItem.Click
        If MessageListBox.SelectedItems Is Nothing _
            OrElse MessageListBox.SelectedItems.Count = 0 Then
            Return
        End If

        ' Copies column 0, the job text, of the first selected row.
        Clipboard.SetText(MessageListBox.SelectedItems(0).SubItems(0).Text)
    End Sub

    Private Sub CopyAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles CopyAllToolStripMenuItem.Click
        If MessageListBox.SelectedItems Is Nothing _
            OrElse MessageListBox.SelectedItems.Count = 0 Then
            Return
        End If
        ' Builds one labeled line per column, in the same column order that ServiceTraceTimer_Tick
        ' fills.
        Dim rowString As StringBuilder = New StringBuilder

        Dim item As ListViewItem = MessageListBox.SelectedItems(0)
        rowString.Append("JobType: " & item.SubItems(0).Text & vbNewLine)
        rowString.Append("PackageLength: " & item.SubItems(1).Text & vbNewLine)
        rowString.Append("ServiceLength: " & item.SubItems(2).Text & vbNewLine)
        rowString.Append("ServerLength: " & item.SubItems(3).Text & vbNewLine)
        rowString.Append("Duration: " & item.SubItems(4).Text & vbNewLine)
        rowString.Append("Request: " & item.SubItems(5).Text & vbNewLine)
        rowString.Append("Responce: " & item.SubItems(6).Text & vbNewLine)
        rowString.Append("ResponceLength: " & item.SubItems(7).Text)
        item = Nothing
        Clipboard.SetText(rowString.ToString)

    End Sub

    ''' <summary>
    ''' Unchecking resets every row to the window color; checking reruns the selection handler so
    ''' the current selection is highlighted at once.
    ''' </summary>
    Private Sub HighlightEqualJobsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles HighlightEqualJobsCheckBox.CheckedChanged
        If Not HighlightEqualJobsCheckBox.Checked Then
            MessageListBox.BeginUpdate()
            For Each item As ListViewItem In MessageListBox.Items
                item.BackColor = SystemColors.Window
            Next
            MessageListBox.EndUpdate()
        Else
            MessageListBox_SelectedIndexChanged(MessageListBox, EventArgs.Empty)
        End If
    End Sub

    Private Sub OnTopCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles OnTopCheckBox.CheckedChanged
        ' Keeps the form above other windows while checked; Ctrl+S in DebugForm_KeyDown toggles
        ' this box.
        If DirectCast(sender, CheckBox).Checked Then
            Me.TopMost = True
        Else
            Me.TopMost = False
        End If

    End Sub

    ''' <summary>
    ''' Ctrl+H, Ctrl+S and Ctrl+P toggle the highlight, on-top and clipboard boxes, so their
    ''' CheckedChanged handlers run; Ctrl+M minimizes the form unless it is already minimized.
    ''' </summary>
    Private Sub DebugForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.H Then
            HighlightEqualJobsCheckBox.Checked = Not HighlightEqualJobsCheckBox.Checked
        End If

        If e.Control AndAlso e.KeyCode = Keys.S Then
            OnTopCheckBox.Checked = Not OnTopCheckBox.Checked
        End If

        If e.Control AndAlso e.KeyCode = Keys.P Then
            ClipboardCheckBox.Checked = Not ClipboardCheckBox.Checked
        End If
        If e.Control AndAlso e.KeyCode = Keys.M AndAlso Me.WindowState <> Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = Windows.Forms.FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the clipboard preview controls together. When shown, it reruns the selection
    ''' handler, which ignores sender and e, so the clipboard and labels match the current
    ''' selection.
    ''' </summary>
    Private Sub ClipboardCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles ClipboardCheckBox.CheckedChanged
        Dim isVisible As Boolean = ClipboardCheckBox.Checked

        ClipboardLabel.Visible = isVisible
        ClipboardEnumLabel.Visible = isVisible
        JobEnumCopyToClipboardButton.Visible = isVisible

        If isVisible Then
            MessageListBox_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub JobEnumCopyToClipboardButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles JobEnumCopyToClipboardButton.Click
        ' Copies the numeric job type shown in ClipboardEnumLabel.
        Clipboard.SetText(ClipboardEnumLabel.Text, TextDataFormat.Text)
    End Sub

    Private Sub ClipboardEnumLabel_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ClipboardEnumLabel.TextChanged
        ' Disables copying while no job type is shown.
        JobEnumCopyToClipboardButton.Enabled = ClipboardEnumLabel.Text.Length > 0
    End Sub

    Private Sub ToExcelButtonX_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ToExcelButtonX.Click
        ' Passes the list view itself to ReportBase.ExcelReport, which builds the report from its
        ' rows.
        Dim worker As New ReportBase.ExcelReport(MessageListBox)
        worker.GenerateExcelReport()
    End Sub

    Private Sub StopRunButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles StopRunButton.Click
        ' Switches polling on or off by inverting the current timer state.
        Me.UpdateWatcherState(Not GetWatcherState())
    End Sub
End Class
