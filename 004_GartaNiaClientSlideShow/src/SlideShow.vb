' Shows a list of image files one at a time in a form, either by manual navigation or by a timed
' play mode. Each navigation handler moves CurrentIndex, then RefreshNavigationPanel and
' ShowCurrentImage run in that order. The play toggle switches to borderless full screen, hides
' the navigation panel and starts the timer. Each tick advances the index and wraps to the start.
' Because UseEffects is true while playing, the timer is restarted by AnimationDone rather than by
' the tick itself. ShowFullScreen stores the window layout that ShowNormalSize later restores, so
' the two must alternate.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports System.Drawing.Imaging
Imports DevComponents.DotNetBar.Rendering

Public Class SlideShow

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' ShowCurrentImage indexes this list directly, so it needs at least one item, with
    ''' CurrentIndex in range, before the form loads.
    ''' </summary>
    Public Property List As New List(Of SlideShowItem)

    Public Property CurrentIndex As Integer = 0

    ''' <summary>
    ''' This flag also marks play mode, because only the play toggle sets it.
    ''' </summary>
    Private Property UseEffects As Boolean = False

    ''' <summary>
    ''' Holds seconds; it is multiplied by 1000 for the timer, so 5 becomes 5000 ms. It must be at
    ''' least 1 before playing, because Timer.Interval rejects values below 1.
    ''' </summary>
    Protected TimeInterval As Integer = 0
    Protected IsOn As Boolean = False

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.WindowState = FormWindowState.Maximized
        RefreshNavigationPanel()
        ShowCurrentImage()
    End Sub

    Private Sub NavigateRightButtonX_Click(sender As Object, e As EventArgs) Handles NavigateRightButtonX.Click
        ' The button is disabled at the last item, but this guard keeps the index in range even
        ' when the handler is called directly.
        If CurrentIndex < List.Count - 1 Then
            CurrentIndex += 1
            RefreshNavigationPanel()
            ShowCurrentImage()
        End If
    End Sub

    Private Sub NavigateEndButtonX_Click(sender As Object, e As EventArgs) Handles NavigateEndButtonX.Click
        ' With four items, this jumps straight to index 3.
        If CurrentIndex <> List.Count - 1 Then
            CurrentIndex = List.Count - 1
            RefreshNavigationPanel()
            ShowCurrentImage()
        End If
    End Sub

    Private Sub NavigateLeftButtonX_Click(sender As Object, e As EventArgs) Handles NavigateLeftButtonX.Click
        If CurrentIndex > 0 Then
            CurrentIndex -= 1
            RefreshNavigationPanel()
            ShowCurrentImage()
        End If
    End Sub

    Private Sub NavigateBeginningButtonX_Click(sender As Object, e As EventArgs) Handles NavigateBeginningButtonX.Click
        If CurrentIndex <> 0 Then
            CurrentIndex = 0
            RefreshNavigationPanel()
            ShowCurrentImage()
        End If
    End Sub

    Private Sub PlayButtonX_Click(sender As Object, e As EventArgs) Handles PlayButtonX.Click
        ' Stop play. Removing the click handlers first means clicks no longer toggle once play
        ' ends. Stopping the animation and the timer keeps any later tick from advancing.
        If UseEffects = True Then
            UseEffects = False
            RemoveHandler TableLayoutPanel1.MouseClick, AddressOf TableLayoutPanel1_MouseClick
            RemoveHandler AnimationControl.CustomMouseClick, AddressOf AnimationControl_CustomMouseClick
            RemoveHandler AnimationControl.AnimationDone, AddressOf AnimationControl_AnimationDone

            AnimationControl.StopAnimation()

            SlideShowTimer.Stop()

            ShowNormalSize()
            PanelEx1.Visible = True
            RefreshNavigationPanel()
        Else
            ' Start play. The AnimationDone handler is attached before the timer starts, so every
            ' transition can re-arm it.
            UseEffects = True
            AddHandler AnimationControl.AnimationDone, AddressOf AnimationControl_AnimationDone

            ShowFullScreen()
            PanelEx1.Visible = False

            SlideShowTimer.Interval = TimeInterval * 1000 ' seconds
            SlideShowTimer.Start()

            AddHandler TableLayoutPanel1.MouseClick, AddressOf TableLayoutPanel1_MouseClick
            AddHandler AnimationControl.CustomMouseClick, AddressOf AnimationControl_CustomMouseClick
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles SlideShowTimer.Tick
        ' The timer stays stopped while the next image loads, so each countdown starts only after
        ' that image is shown.
        SlideShowTimer.Stop()

        ' Wraps around. With three items, index 2 goes back to 0.
        If CurrentIndex < List.Count - 1 Then
            CurrentIndex += 1
        Else
            CurrentIndex = 0
        End If

        ' While playing with effects, this returns False, so AnimationDone restarts the timer once
        ' the transition finishes.
        If ShowCurrentImage() = True Then
            SlideShowTimer.Interval = TimeInterval * 1000 ' seconds
            SlideShowTimer.Start()
        End If
    End Sub

    Private Sub TableLayoutPanel1_MouseClick(sender As Object, e As MouseEventArgs)
        ' PlayButtonX_Click ignores its arguments, so passing Nothing is enough to toggle.
        PlayButtonX_Click(Nothing, Nothing)
    End Sub

    Private Sub AnimationControl_CustomMouseClick()
        PlayButtonX_Click(Nothing, Nothing)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' see if we've handled the data here, otherwise pass the base
        If PanelEx1.Visible = False Then
            PlayButtonX_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Escape Then
            Me.Close()
            Return True
        ElseIf keyData = Keys.Left AndAlso NavigateLeftButtonX.Enabled = True Then
            NavigateLeftButtonX_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Right AndAlso NavigateRightButtonX.Enabled = True Then
            NavigateRightButtonX_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.End AndAlso NavigateEndButtonX.Enabled = True Then
            NavigateEndButtonX_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Home AndAlso NavigateBeginningButtonX.Enabled = True Then
            NavigateBeginningButtonX_Click(Nothing, Nothing)
            Return True
        Else
            ' Passes on unhandled keys, and navigation keys whose button is disabled, to normal
            ' processing.
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
    End Function

    Private Sub AnimationControl_AnimationDone()
        If UseEffects = True Then
            SlideShowTimer.Interval = TimeInterval * 1000 ' seconds
            SlideShowTimer.Start()
        End If
    End Sub

    Private Sub RefreshNavigationPanel()
        ' With a single item, all four buttons end up disabled.
        NavigateBeginningButtonX.Enabled = CurrentIndex > 0
        NavigateLeftButtonX.Enabled = CurrentIndex > 0
        NavigateEndButtonX.Enabled = CurrentIndex < List.Count - 1
        NavigateRightButtonX.Enabled = CurrentIndex < List.Count - 1
    End Sub

    Public Function ShowCurrentImage() As Boolean
        Me.Text = List(CurrentIndex).DisplayName
        ' Loads a new Bitmap from the file path on every call; the flag selects an animated or a
        ' direct display.
        AnimationControl.ShowImage(New Bitmap(List(CurrentIndex).Path), UseEffects)

        ' True tells the caller it must restart the timer itself.
        Return Not UseEffects
    End Function

    Private LastSize As System.Drawing.Size = New System.Drawing.Size
    Private LastFormWindowState As FormWindowState
    Private LastLocation As System.Drawing.Point
    Private LastFormBorderStyle As Windows.Forms.FormBorderStyle

    Public Sub ShowFullScreen()
        LastFormWindowState = Me.WindowState
        LastSize = Me.Size
        LastLocation = Me.Location
        LastFormBorderStyle = Me.FormBorderStyle

        Me.BackColor = System.Drawing.Color.Black
        Me.TopMost = True

        ' The form is set to Normal first so the explicit location and size below take effect.
        Me.WindowState = FormWindowState.Normal
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None

        Dim primaryScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Dim primaryScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        Me.Location = New Point(0, 0)
        ' Covers only the primary screen's bounds.
        Me.Size = New System.Drawing.Size(primaryScreenWidth, primaryScreenHeight)
    End Sub

    Private Sub ShowNormalSize()
        Me.TopMost = False
        Me.FormBorderStyle = LastFormBorderStyle
        ' The window state is restored before the size and location, in the reverse order of
        ' ShowFullScreen.
        Me.WindowState = LastFormWindowState

        Me.Size = LastSize
        Me.Location = LastLocation

        Me.BackColor = System.Drawing.Color.Gainsboro
    End Sub

    ''' <summary>
    ''' The seconds each image is shown while playing; it is the TimeInterval that Play reads.
    ''' </summary>
    Public Property TimerInterval As Integer
        Get
            Return TimeInterval
        End Get
        Set(value As Integer)
            TimeInterval = value
        End Set
    End Property

End Class

''' <summary>
''' Pairs an image file path with the title shown in the window caption.
''' </summary>
Public Class SlideShowItem

    Public Property Path As String
    Public Property DisplayName As String

    Public Sub New(ByVal path As String, name As String)
        Me.Path = path
        Me.DisplayName = name
    End Sub

End Class
Public Enum Fade
    [In]
    Out
End Enum
