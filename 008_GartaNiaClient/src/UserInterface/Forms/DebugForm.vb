' Reads service trace records from a local private MSMQ queue and shows each one as a row in a
' list view. Load opens or creates the queue, empties it and starts the timer. Each timer tick
' drains every waiting message, parses its body as XML through ServiceTrace, and appends a row
' with the job, lengths, network time and parameters. A mark toggle paints new rows yellow, and
' hovering over the list sums the yellow rows into a stats tooltip. Closing the form stops the
' timer before it releases the queue.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports System.Messaging
Imports DevComponents.DotNetBar
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Model.GartaNiaDebug

Namespace UserInterface.Forms
Public Class DebugForm
    ''' <summary>
    ''' Shared by Load, the timer tick and FormClosing; if Load fails to open the queue, the tick
    ''' tries again by constructing it, without creating it.
    ''' </summary>
    Private Queue As MessageQueue
    Private StatsTooltip As SuperTooltip
    ''' <summary>
    ''' While true, rows added by the tick are painted yellow, and that colour is the only mark the
    ''' hover stats and the unmark reset look for.
    ''' </summary>
    Private IsMarkSet As Boolean = False

    Private Sub DebugForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Try
                ' If this check or the create fails, the inner catch reports the error and exits,
                ' so the timer enable at the end of Load is skipped.
                If Not MessageQueue.Exists(".\Private$\GartaNiaDebug") Then
                    Queue = MessageQueue.Create(".\Private$\GartaNiaDebug")
                Else
                    Queue = New MessageQueue(".\Private$\GartaNiaDebug")
                End If
            Catch ex As Exception
                MsgBox("Debug form cannot be used! Either MSMQ is not instealled or GartaNiaDebug entry cannot be created! " & ex.ToString, MsgBoxStyle.Critical)
                ServiceTraceTimer.Enabled = False
                Exit Sub
            End Try

            ' Purging drops traces left from earlier sessions. If it fails, the outer catch
            ' swallows the error and the timer still starts.
            Queue.Purge()
        Catch ex As Exception
        End Try

        ServiceTraceTimer.Enabled = True

    End Sub

    Private Sub ServiceTraceTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServiceTraceTimer.Tick

        Try
            Dim ServiceTrace As GartaNia.Fundamentals.Model.GartaNiaDebug.ServiceTrace
            Dim objFoundItem As ListViewItem


            If Queue Is Nothing Then
                Queue = New MessageQueue(".\Private$\GartaNiaDebug")
            End If

            If Not Queue Is Nothing Then
                Dim bContinue As Boolean = True
                Dim lMsg As Message

                While bContinue
                    ' Receive without a timeout blocks until a message arrives, so checking for
                    ' waiting messages first keeps the UI thread from hanging on an empty queue.
                    If Queue.GetAllMessages.Length > 0 Then
                        lMsg = Queue.Receive

                        If lMsg Is Nothing = True Then
                            bContinue = False
                        Else
                            ' Once the subitems are cleared, the six placeholders become indices 0
                            ' to 5, which are filled below; index 0 is the row's main text.
                            objFoundItem = New ListViewItem
                            objFoundItem.SubItems.Clear()
                            objFoundItem.SubItems.Add("Job")
                            objFoundItem.SubItems.Add("Length")
                            objFoundItem.SubItems.Add("ServiceLength")
                            objFoundItem.SubItems.Add("ServerLength")
                            objFoundItem.SubItems.Add("Network")
                            objFoundItem.SubItems.Add("Params")

                            Dim lLen As Integer = CInt(lMsg.BodyStream.Length)
                            ' The VB array bound is the upper index, so lLen - 1 gives a buffer of
                            ' exactly lLen bytes and no trailing zero reaches ByteArrayToString.
                            Dim lBuffer(lLen - 1) As Byte
                            lMsg.BodyStream.Read(lBuffer, 0, lLen)

                            Dim lXML As String = Gartania.StringHelperFunctions.String.ByteArrayToString(lBuffer)

                            ServiceTrace = New GartaNia.Fundamentals.Model.GartaNiaDebug.ServiceTrace
                            ' The XML text is handed to ServiceTrace, and the row's columns are
                            ' read back from its properties.
                            ServiceTrace.Xml = lXML

                            objFoundItem.SubItems(0).Text = ServiceTrace.JobString
                            objFoundItem.SubItems(1).Text = ServiceTrace.PackageLength.ToString
                            objFoundItem.SubItems(2).Text = ServiceTrace.ServiceLength.ToString
                            objFoundItem.SubItems(3).Text = ServiceTrace.ServerLength.ToString
                            ' Network time is the service time minus the server time, for example
                            ' 120 - 80 = 40.
                            objFoundItem.SubItems(4).Text = (ServiceTrace.ServiceLength - ServiceTrace.ServerLength).ToString
                            objFoundItem.SubItems(5).Text = ServiceTrace.Params

                            If IsMarkSet Then
                                objFoundItem.BackColor = Color.Yellow
                            End If

                            MessageListBox.Items.Add(objFoundItem)
                            ' Selecting the newest row scrolls it into view and raises
                            ' SelectedIndexChanged, which puts its parameters into ParamsTextBox.
                            MessageListBox.Items(MessageListBox.Items.Count - 1).Selected = True
                            MessageListBox.Items(MessageListBox.Items.Count - 1).EnsureVisible()
                        End If
                    Else
                        bContinue = False
                    End If
                End While
            End If
        Catch ex As Exception
            ' The timer keeps running after a failure, so every failing tick adds another error
            ' row. These rows are never yellow and never enter the stats.
            ErrorMessageTextBox.Text = ex.ToString

            Dim objFoundItem As New ListViewItem
            objFoundItem.SubItems.Clear()
            objFoundItem.SubItems.Add("Job")
            objFoundItem.SubItems.Add("Length")
            objFoundItem.SubItems.Add("ServiceLength")
            objFoundItem.SubItems.Add("ServerLength")
            objFoundItem.SubItems.Add("Network")
            objFoundItem.SubItems.Add("Params")

            objFoundItem.SubItems(0).Text = "En error occured! Maybe MSMQ is not installed or entry doesn't exist!"

            MessageListBox.Items.Add(objFoundItem)
        End Try

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        MessageListBox.Items.Clear()
    End Sub

    ''' <summary>
    ''' Totals columns 1 to 4 over the yellow rows only. For example, two marked rows with lengths
    ''' 100 and 250 give WS calls 2 and a package size of 350.
    ''' </summary>
    Private Sub MessageListBox_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageListBox.MouseHover

        Dim l_Text As String = String.Empty
        Dim l_WSCalls As Integer = 0
        Dim lServiceLength As Long
        Dim lServerLength As Long
        Dim lNetwork As Long
        Dim lPackageSize As Long

        For iIndex As Integer = 0 To MessageListBox.Items.Count - 1
            If MessageListBox.Items(iIndex).BackColor = Color.Yellow Then
                lPackageSize += CLng(MessageListBox.Items(iIndex).SubItems(1).Text)
                lServiceLength += CLng(MessageListBox.Items(iIndex).SubItems(2).Text)
                lServerLength += CLng(MessageListBox.Items(iIndex).SubItems(3).Text)
                lNetwork += CLng(MessageListBox.Items(iIndex).SubItems(4).Text)
                l_WSCalls += 1
            End If
        Next

        l_Text += "WS calls: " & l_WSCalls & vbCrLf
        l_Text += "Packages size: " & lPackageSize & vbCrLf
        l_Text += "Service duration: " & lServiceLength & vbCrLf
        l_Text += "Server duration: " & lServerLength & vbCrLf
        l_Text += "Network: " & lNetwork


        ' The tooltip object is created once and reused, but its settings are replaced on each
        ' hover so the body holds the current totals. Nothing is shown when no row is marked.
        If l_WSCalls > 0 Then
            If StatsTooltip Is Nothing Then
                StatsTooltip = New SuperTooltip
                StatsTooltip.MinimumTooltipSize = New System.Drawing.Size(200, 24)
            End If
            StatsTooltip.TooltipDuration = 20
            StatsTooltip.DefaultTooltipSettings = New DevComponents.DotNetBar.SuperTooltipInfo()
            StatsTooltip.DefaultTooltipSettings.FooterVisible = True
            StatsTooltip.DefaultTooltipSettings.HeaderText = "Stats"
            StatsTooltip.DefaultTooltipSettings.BodyText = l_Text
            StatsTooltip.PositionBelowControl = False
            StatsTooltip.SetSuperTooltip(MessageListBox, StatsTooltip.DefaultTooltipSettings)
            If StatsTooltip.DefaultTooltipSettings.BodyText.Length > 0 Then
                StatsTooltip.CheckTooltipPosition = False
                StatsTooltip.ShowTooltip(MessageListBox)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Column 5 holds the raw Params text, which the narrow list column cannot show in full.
    ''' </summary>
    Private Sub MessageListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageListBox.SelectedIndexChanged
        If MessageListBox.SelectedItems.Count > 0 Then
            ParamsTextBox.Text = MessageListBox.SelectedItems(0).SubItems(5).Text
        Else
            ParamsTextBox.Text = ""
        End If

    End Sub

    Private Sub MarkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkButton.Click


        ' Marking affects only rows added later. Unmarking paints every row white, which clears
        ' all marks, so the next stats start from zero.
        IsMarkSet = Not IsMarkSet

        If IsMarkSet Then
            MarkButton.Text = "Unmark"
        Else
            MarkButton.Text = "Mark"

            For Each lvItem As ListViewItem In MessageListBox.Items
                lvItem.BackColor = Color.White
            Next
        End If

    End Sub

    Private Sub DebugForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    Private Sub DebugForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is disabled first so that a tick cannot recreate the queue after it has been
        ' disposed.
        ServiceTraceTimer.Enabled = False
        If Queue IsNot Nothing Then
            Queue.Close()
            Queue.Dispose()
            Queue = Nothing
        End If
    End Sub
End Class
End Namespace
