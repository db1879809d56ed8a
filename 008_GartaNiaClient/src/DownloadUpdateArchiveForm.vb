' Downloads an update archive from a URL to a local file with a WebClient, shows progress, speed
' and time left, then extracts the archive and deletes it. Load hooks the WebClient events and a
' one-second system timer, then starts the asynchronous download. Progress events store byte
' counts. Each timer tick turns those counts into a per-second speed and an estimate of the time
' left. The progress handler formats the speed from the latest tick. Completion or cancellation
' sets DialogResult and closes the form. StopUpdatingUI kills the timer, and FormClosing also
' cancels any running download and unhooks the static timer event.
Imports System.ComponentModel
Imports System.Net

Public Class DownloadUpdateArchiveForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

#Region "   Constructor"
    ''' <summary>
    ''' link must parse as an absolute URI, because Load passes it to New Uri.
    ''' </summary>
    Public Sub New(link As String, filePath As String)
        InitializeComponent()
        Me.UpdateLink = link
        Me.LocalFilePath = filePath

        SetLabels()
    End Sub

#End Region

#Region "    Properties"

    Private Downloading As New WebClient
    Private Property UpdateLink As String
    Private Property LocalFilePath As String = ""
    ''' <summary>
    ''' Set True when the download succeeds. It is set back to False if the file is missing or
    ''' extraction throws, while DialogResult stays OK, so callers read this flag for the real
    ''' outcome.
    ''' </summary>
    Public Property DownloadFinished As Boolean = False
    ''' <summary>
    ''' Handle from SystemEvents.CreateTimer. StopUpdatingUI treats a positive value as a live
    ''' timer.
    ''' </summary>
    Private Property TimerID As IntPtr = Nothing
    Private Property StartTime As Long
    Private Property DownloadSize As Long = 0
    Private Property BytesReceived As Long = 0
    ''' <summary>
    ''' Byte count at the previous timer tick. Subtracting it from BytesReceived gives the bytes
    ''' received in one tick.
    ''' </summary>
    Private Property PrevBytesReceived As Long = 0
    ''' <summary>
    ''' Bytes received per one-second tick. The timer handler writes it and the progress handler
    ''' reads it.
    ''' </summary>
    Private Property DownloadSpeed As Integer = 0


#End Region

#Region "    Methods"

#Region "Labels"

    Private Sub SetLabels()
        Me.Text = Label.GetLabel("@General_DownloadingUpdate")
        ButtonCancel.Text = Label.GetLabel("@General_Cancel")

        ProgressLabel.Text = ""
        TimeLeftLabel.Text = ""
    End Sub

#End Region

#Region "Downloading"

    ''' <summary>
    ''' Cancelling raises DownloadFileCompleted with Cancelled set, which the handler ignores.
    ''' SystemEvents is static, so its handler must be removed here or it keeps calling this closed
    ''' form.
    ''' </summary>
    Private Sub DownloadUpdateArchiveForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If Downloading.IsBusy Then
                Downloading.CancelAsync()
            End If
        Catch ex As Exception
        End Try

        StopUpdatingUI()
        RemoveHandler Microsoft.Win32.SystemEvents.TimerElapsed, AddressOf Downloading_UpdateRelatedData
    End Sub

    Private Sub DownloadUpdateArchiveForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Add handlers
        AddHandler Downloading.DownloadProgressChanged, AddressOf Downloading_DownloadProgressChanged
        AddHandler Downloading.DownloadFileCompleted, AddressOf Downloading_DownloadFileCompleted
        AddHandler Microsoft.Win32.SystemEvents.TimerElapsed, AddressOf Downloading_UpdateRelatedData

        ' A 1000 ms interval makes each tick's byte difference equal bytes per second.
        TimerID = Microsoft.Win32.SystemEvents.CreateTimer(1000)
        Downloading.DownloadFileAsync(New Uri(UpdateLink), LocalFilePath)
        StartTime = Now.Ticks
    End Sub

    Private Sub Downloading_DownloadFileCompleted(sender As Object, e As AsyncCompletedEventArgs)
        ' Cancel came from the Cancel button or from closing, and the form is already closing.
        If e.Cancelled Then
            Exit Sub
        End If

        If e.Error IsNot Nothing Then
            MsgBox(Label.GetLabel("@General_UnableDownloadUpdate"), MsgBoxStyle.Information, Label.GetLabel("@General_gartania"))
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
            Exit Sub
        End If

        DownloadFinished = True
        ButtonCancel.Enabled = False
        ProgressLabel.Text = "100%"
        TimeLeftLabel.Text = ""

        ' Runs synchronously on the UI thread, which is why it calls Refresh to repaint the
        ' labels.
        UnzipDownloadedArchive()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Downloading_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        ProgressBar.Value = e.ProgressPercentage
        DownloadSize = e.TotalBytesToReceive
        BytesReceived = e.BytesReceived

        ' Example: a speed of 2,500,000 gives 2,500,000/1,048,576 ≈ 2.38, which CInt shows as 2. A
        ' speed of 5,000 gives 4.88, shown as 5 in the kilobyte text. A speed of 512 takes the
        ' third branch and shows "0.500".
        If DownloadSpeed > 1048576 Then 'Mb
            ProgressLabel.Text = Label.GetLabel("@General_UpdateProgressMb", New String() {e.ProgressPercentage.ToString, CInt(DownloadSpeed / (1024 * 1024)).ToString}) 'hold on, can get down to kilobytes, pal'
        ElseIf DownloadSpeed > 1024 Then 'Kb
            ProgressLabel.Text = Label.GetLabel("@General_UpdateProgressKb", New String() {e.ProgressPercentage.ToString, CInt(DownloadSpeed / (1024)).ToString}) 'hold on, can get down to kilobytes, pal'
        ElseIf DownloadSpeed > 0.001 Then 'Kb
            ProgressLabel.Text = Label.GetLabel("@General_UpdateProgressKb", New String() {e.ProgressPercentage.ToString, (DownloadSpeed / 1024).ToString("F3", System.Globalization.CultureInfo.InvariantCulture)}) 'hold on, can get down to kilobytes, pal'
        Else
            ProgressLabel.Text = ""
        End If

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        StopUpdatingUI()

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Downloading_UpdateRelatedData(sender As Object, e As Microsoft.Win32.TimerElapsedEventArgs)
        ' Skips until a progress event has reported both sizes.
        If DownloadSize = 0 OrElse BytesReceived = 0 Then
            'Downloading has not been started yet or there is no feedback to read data
        ElseIf DownloadSize = BytesReceived Then
            ProgressLabel.Text = "100%"
            ' Keeps an unpacking message if one is already shown.
            If TimeLeftLabel.Text <> Label.GetLabel("@DNWE_Unpacking") Then
                TimeLeftLabel.Text = ""
            End If
        Else
            Try
                DownloadSpeed = BytesReceived - PrevBytesReceived
                PrevBytesReceived = BytesReceived

                Dim elapsedTime As TimeSpan = TimeSpan.FromTicks(Now.Ticks - StartTime)
                ' Assumes the average rate since the start holds. Example: 20 s elapsed with 5 MB
                ' of 20 MB received gives 20/5×15 = 60 s, which is Minutes=1 and Seconds=0, so the
                ' minutes-and-seconds text is used. Above 3 minutes the seconds are dropped.
                Dim timeLeft As TimeSpan = TimeSpan.FromSeconds(elapsedTime.TotalSeconds / BytesReceived * (DownloadSize - BytesReceived))
                If timeLeft.Hours > 0 Then
                    TimeLeftLabel.Text = Label.GetLabel("@General_XHoursYMinRemaining", New String() {timeLeft.Hours.ToString, timeLeft.Minutes.ToString})
                ElseIf timeLeft.Minutes > 0 Then
                    If timeLeft.Minutes > 3 Then
                        TimeLeftLabel.Text = Label.GetLabel("@General_XMinRemaining", New String() {timeLeft.Minutes.ToString})
                    Else
                        TimeLeftLabel.Text = Label.GetLabel("@General_XMinYSecRemaining", New String() {timeLeft.Minutes.ToString, timeLeft.Seconds.ToString})
                    End If
                Else
                    TimeLeftLabel.Text = Label.GetLabel("@General_LessThanOneMinuteRemain")
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "  Info!", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

#End Region

#Region "Unzip"
    Private Sub UnzipDownloadedArchive()
        TimeLeftLabel.Text = "" : Me.Refresh() '''will be changed to "unpacking update...

        If Not Functions.File.FileExists(LocalFilePath) Then
            MsgBox(Label.GetLabel("@General_UnableDownloadUpdate"), MsgBoxStyle.Information, Label.GetLabel("@General_gartania"))
            DownloadFinished = False
            Exit Sub
        End If

        TimeLeftLabel.Text = Label.GetLabel("@General_ExctractingFiles") : Me.Refresh()

        Try
            Functions.ZipForge.UnzipData(LocalFilePath, Nothing, "")
            ' The archive is deleted only after extraction succeeds. An exception from either call
            ' lands in the Catch.
            Functions.File.DeleteFile(LocalFilePath, "")
        Catch
            MsgBox(Label.GetLabel("@General_UnableUnzipUpdate"), MsgBoxStyle.Information, Label.GetLabel("@General_gartania"))
            DownloadFinished = False
            Exit Sub
        End Try

        ' The timer is stopped only on success. The failure paths leave that to FormClosing.
        StopUpdatingUI()
    End Sub

#End Region

    Private Sub StopUpdatingUI()
        Try
            ' TimerID starts as Nothing (zero), so nothing is killed before Load. Resetting it
            ' makes a second call, such as Cancel followed by FormClosing, do nothing.
            If TimerID.ToInt32() > 0 Then
                Microsoft.Win32.SystemEvents.KillTimer(TimerID)
                TimerID = Nothing
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
