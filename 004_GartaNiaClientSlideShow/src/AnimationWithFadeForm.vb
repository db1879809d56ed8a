' Runs a full-screen slideshow that fades each picture in and out over the form's background
' colour. A BackgroundWorker walks List from CurrentIndex. For each item it enables TimerFade and
' blocks on FinishEvent until the timer has driven m_Alpha to an end of its range. It then has the
' UI thread load and center the picture, fades back in and sleeps WorkingInterval. OnPaint draws
' CurrentImage and, while the worker runs, a BackColor rectangle with alpha m_Alpha on top of it.
' Stop sets m_Cancel and signals FinishEvent so the worker leaves its loop, and the navigation
' buttons render directly with no fade.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports GartaNia.Fundamentals

Public Class AnimationWithFadeForm
#Region "Private: members"
    Private ImageStream As MemoryStream = Nothing
    Private CurrentImage As Image = Nothing
    ''' <summary>
    ''' Alpha of the BackColor overlay painted over the image: 255 hides the image completely, 0
    ''' shows it fully.
    ''' </summary>
    Private m_Alpha As Integer = 255
    ''' <summary>
    ''' Direction the fade timer moves m_Alpha: In lowers it toward 0, Out raises it toward 255.
    ''' </summary>
    Private CurrentAction As Fade = Fade.In
    ''' <summary>
    ''' Signalled by the fade timer when a fade completes and by Stop; the worker waits on it after
    ''' each fade. Being auto-reset, each Set releases one WaitOne.
    ''' </summary>
    Private FinishEvent As New AutoResetEvent(False)
    ''' <summary>
    ''' Where OnPaint draws CurrentImage; recomputed on resize and on each render so the image stays
    ''' centered.
    ''' </summary>
    Private m_DisplayRectangle As Rectangle = New Rectangle

    ''' <summary>
    ''' Checked by the worker between phases; set by Stop and cleared by Start.
    ''' </summary>
    Private m_Cancel As Boolean = False

#End Region

#Region "Private: Methods"
    Private Sub TimerCallBack(ByVal state As Object)
        If CurrentAction = Fade.In AndAlso m_Alpha > 0 Then
            m_Alpha -= 5
        ElseIf CurrentAction = Fade.Out AndAlso m_Alpha < 255 Then
            m_Alpha += 5
        End If

        If m_Alpha <= 0 OrElse m_Alpha >= 255 Then
            FinishEvent.Set()
            TimerFade.Enabled = False
        End If

        Invalidate()
    End Sub

#End Region

#Region "Public: Constructors/Destructor"
    Public Sub New()
        InitializeComponent()
        Icon = My.Resources.GartaNia

        ' User painting with double buffering keeps the repeated Invalidate calls of a fade from
        ' flickering.
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

#End Region

#Region "Protected: Methods"
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' Borderless when maximized so the picture fills the whole screen.
        If WindowState = FormWindowState.Maximized Then
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Else
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        End If

        If CurrentImage IsNot Nothing Then
            ' Centering example: a 1600-wide image in a 1920-wide client gets x = (1920 - 1600) \
            ' 2 = 160.
            Dim x As Integer = (ClientSize.Width - CurrentImage.Width) \ 2
            Dim y As Integer = (ClientSize.Height - CurrentImage.Height) \ 2
            m_DisplayRectangle = New Rectangle(x, y, CurrentImage.Width, CurrentImage.Height)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        If CurrentImage IsNot Nothing Then
            e.Graphics.DrawImage(CurrentImage, m_DisplayRectangle, 0, 0, CurrentImage.Width, CurrentImage.Height, GraphicsUnit.Pixel)
            ' The overlay is drawn only while the worker runs, so manually navigated images appear
            ' with no fade.
            If BackgroundWorkerSlideShow.IsBusy = True Then
                Using fadeBrush As New SolidBrush(Color.FromArgb(m_Alpha, BackColor))
                    e.Graphics.FillRectangle(fadeBrush, Me.ClientRectangle)
                End Using
            End If
        End If
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
        If BackgroundWorkerSlideShow.IsBusy = True Then
            [Stop]()
            ' When the worker is past its fade-in wait, stepping back offsets the CurrentIndex +=
            ' 1 it performs before noticing m_Cancel.
            CurrentIndex -= 1
        End If
    End Sub

#End Region

#Region "Public: Properties"
    Private _List As List(Of SlideShowItem) = New List(Of SlideShowItem)
    Public Property List() As List(Of SlideShowItem)
        Get
            Return _List
        End Get
        Set(ByVal value As List(Of SlideShowItem))
            _List = value
        End Set
    End Property

    Private _Interval As Integer = 5000
    Public Property Interval() As Integer
        Get
            Return _Interval
        End Get
        Set(ByVal value As Integer)
            _Interval = value
        End Set
    End Property

    ''' <summary>
    ''' Pause after each fade-in; Stop zeroes this copy and leaves Interval intact for the next
    ''' Start.
    ''' </summary>
    Private _WorkingInterval As Integer
    Private Property WorkingInterval() As Integer
        Get
            Return _WorkingInterval
        End Get
        Set(ByVal value As Integer)
            _WorkingInterval = value
        End Set
    End Property

    ''' <summary>
    ''' Index of the slide being shown; the worker, OnClick and the navigation buttons all move it.
    ''' </summary>
    Private _CurrentIndex As Integer = 0
    Public Property CurrentIndex() As Integer
        Get
            Return _CurrentIndex
        End Get
        Set(ByVal value As Integer)
            _CurrentIndex = value
        End Set
    End Property

#End Region

#Region "Public: Methods"
    Public Sub Start()
        If BackgroundWorkerSlideShow.IsBusy Then [Stop]()

        ' The worker starts at CurrentIndex, so an index at or past the end of List makes it
        ' finish at once.
        WorkingInterval = Interval

        m_Cancel = False
        BackgroundWorkerSlideShow.RunWorkerAsync(List)

        Me.WindowState = FormWindowState.Maximized

        HandleTaskBar.HideTaskBar()

        Panel1.Visible = False

        StartButton.Image = My.Resources.Media_Pause_16x16

        Me.Focus()
    End Sub

    Public Sub [Stop]()
        If BackgroundWorkerSlideShow.IsBusy Then
            m_Cancel = True
            BackgroundWorkerSlideShow.CancelAsync()
            ' Releases a worker blocked on a fade so it can see m_Cancel instead of waiting for
            ' the timer.
            FinishEvent.Set()

            WorkingInterval = 0

            HandleTaskBar.ShowTaskBar()

            Me.Focus()
        Else
            ' With no slideshow running, Stop closes the form instead.
            Me.Close()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each pass covers the current image (Fade.Out), swaps it on the UI thread, uncovers the new
    ''' one (Fade.In) and holds it for WorkingInterval. On the first pass m_Alpha is already 255, so
    ''' Fade.Out ends on the first tick.
    ''' </summary>
    Private Sub backgroundWorkerSlideShow_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerSlideShow.DoWork
        Dim items As List(Of SlideShowItem) = CType(e.Argument, List(Of SlideShowItem))

        While CurrentIndex < items.Count
            If m_Cancel = True Then Exit While
            CurrentAction = Fade.Out

            ' UpdateTimerEnable goes through Invoke, which returns only once the timer is on, so
            ' the WaitOne below cannot start before the fade does.
            UpdateTimerEnable(True)

            FinishEvent.WaitOne()
            ' The image is swapped on the UI thread, so OnPaint never draws one that is being
            ' disposed.
            Invoke(New Action(Of Integer, List(Of SlideShowItem))(AddressOf RenderImage), CurrentIndex, items)


            If m_Cancel = True Then Exit While

            CurrentAction = Fade.In
            UpdateTimerEnable(True)

            FinishEvent.WaitOne()
            Thread.Sleep(WorkingInterval)

            CurrentIndex += 1
        End While
    End Sub

    Private Sub RenderImage(ByVal index As Integer, ByVal items As List(Of SlideShowItem))
        ' Out-of-range indexes leave the current image unchanged.
        If index >= items.Count OrElse index < 0 Then
            Return
        End If

        Dim path As String = items(index).Path

        If ImageStream IsNot Nothing Then
            ImageStream.Dispose()
            ImageStream = Nothing
        End If

        ' A missing file keeps the previous image on screen.
        If Not File.Exists(path) Then
            Return
        End If


        ' Bitmap.FromFile keeps the file open until the bitmap is disposed. End Using disposes
        ' this loaded bitmap, so only the image FitImage returns may be kept in CurrentImage.
        Using tempBitmap As Bitmap = CType(System.Drawing.Bitmap.FromFile(path), Bitmap)
            ' The previous image is disposed here, on the UI thread, so OnPaint never sees it
            ' mid-disposal.
            If CurrentImage IsNot Nothing Then
                CurrentImage.Dispose()
                CurrentImage = Nothing
            End If
            CurrentImage = tempBitmap
            Dim newSize As Size = ImageHelperFunctions.Image.GetSizeFilledInDesiredSize(CurrentImage.Width, CurrentImage.Height, Me.ClientSize.Width, Me.ClientSize.Height, False)

            ' newSize is computed from the loaded size and the client size; the fitted result is
            ' then centered as in OnResize.
            CurrentImage = Model.Imaging.FitImage(CType(CurrentImage, Bitmap), newSize, Model.Imaging.ImageFitOptions.GrowAndShrink)

            Dim x As Integer = (ClientSize.Width - CurrentImage.Width) \ 2
            Dim y As Integer = (ClientSize.Height - CurrentImage.Height) \ 2
            m_DisplayRectangle = New Rectangle(x, y, CurrentImage.Width, CurrentImage.Height)
        End Using
    End Sub

    ''' <summary>
    ''' Steps of 5 take 51 ticks to go from 255 to 0 or back. Reaching either end signals
    ''' FinishEvent and stops the timer so the worker moves on.
    ''' </summary>
    Private Sub timerFade_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFade.Tick
        'Keep the image alpha value between 0 and 255
        If CurrentAction = Fade.In AndAlso m_Alpha > 0 Then
            m_Alpha -= 5 'Fade in is from 255 -> 0
        ElseIf CurrentAction = Fade.Out AndAlso m_Alpha < 255 Then
            m_Alpha += 5 'Fade out is from 0 -> 255
        End If

        If m_Alpha <= 0 OrElse m_Alpha >= 255 Then
            'Stop the timer because we are done
            FinishEvent.Set()
            TimerFade.Enabled = False
        End If

        Me.Invalidate()
    End Sub

    Private Delegate Sub UpdateTimerEnableCallback(ByVal enabled As Boolean)
    ''' <summary>
    ''' TimerFade belongs to the UI thread, so calls from the worker are marshalled through Invoke
    ''' and re-enter this method.
    ''' </summary>
    Private Sub UpdateTimerEnable(ByVal enabled As Boolean)
        If Me.InvokeRequired Then
            Dim d As New UpdateTimerEnableCallback(AddressOf UpdateTimerEnable)
            Me.Invoke(d, enabled)
            Return
        End If

        TimerFade.Enabled = enabled
    End Sub

    Private Sub AnimationWithFadeForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The taskbar is restored whenever the form closes, whichever path closes it.
        HandleTaskBar.ShowTaskBar()
    End Sub

    Private Sub AnimationWithFadeForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Escape Then
            [Stop]()
            Me.Close()
        End If
    End Sub

    Private Sub AnimationWithFadeForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        WindowState = FormWindowState.Maximized
        ' The slideshow starts automatically once the form is first shown.
        Start()
    End Sub

    Private Sub BackgroundWorkerSlideShow_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerSlideShow.RunWorkerCompleted
        ' Raised on the UI thread when the worker finishes or is cancelled; restores the controls
        ' that Start hid.
        Panel1.Visible = True
        StartButton.Image = My.Resources.Media_Play_16x16

        HandleTaskBar.ShowTaskBar()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Navigation renders synchronously on the UI thread and repaints at once.
        If CurrentIndex < List.Count - 1 Then
            CurrentIndex += 1
            RenderImage(CurrentIndex, List)
            Me.Invalidate()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevButton.Click
        If CurrentIndex > 0 Then
            CurrentIndex -= 1
            RenderImage(CurrentIndex, List)
            Me.Invalidate()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastButton.Click
        ' On an empty list this sets CurrentIndex to -1, which RenderImage ignores.
        If CurrentIndex <> List.Count - 1 Then
            CurrentIndex = List.Count - 1
            RenderImage(CurrentIndex, List)
            Me.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstButton.Click
        If CurrentIndex <> 0 Then
            CurrentIndex = 0
            RenderImage(CurrentIndex, List)
            Me.Invalidate()
        End If
    End Sub

    Private Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        ' The same button toggles between running and stopped.
        If BackgroundWorkerSlideShow.IsBusy Then
            [Stop]()
        Else
            Start()
        End If
    End Sub

End Class
