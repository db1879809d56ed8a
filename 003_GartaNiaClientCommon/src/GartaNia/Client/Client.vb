' Classes of the client that the import wizard, the archiving and the add-in call and that no file
' of the sources holds. Written from their callers in 003, 007, 008, 014 and 015, only the members
' they use.

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' The client's labels: the model's label set (GartaNia.Fundamentals.Label) under the name the
    ''' client code calls it by.
    ''' </summary>
    Partial Public Class Label
        Inherits Global.GartaNia.Fundamentals.Label

        ' Declared here too so that a file importing this class reaches them unqualified.
        Public Shared Shadows Function GetLabel(ByVal [alias] As String) As String
            Return Global.GartaNia.Fundamentals.Label.GetLabel([alias])
        End Function

        Public Shared Shadows Function GetLabel(ByVal [alias] As String, ByVal ParamArray args() As String) As String
            Return Global.GartaNia.Fundamentals.Label.GetLabel([alias], args)
        End Function

        Public Shared Shadows Function GetLabelIfIsLabel(ByVal text As String) As String
            Return Global.GartaNia.Fundamentals.Label.GetLabelIfIsLabel(text)
        End Function
    End Class

    ''' <summary>
    ''' A ribbon button of the client's forms: a DotNetBar button that also holds the job it starts,
    ''' the help page it opens, its description and the hot keys shown beside its text.
    ''' </summary>
    Partial Public Class GartaNiaRibbonButton
        Inherits DevComponents.DotNetBar.ButtonItem

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        Public Property Job As Global.GartaNia.Fundamentals.Enums.Job = CType(-1, Global.GartaNia.Fundamentals.Enums.Job)
        Public Property HelpPath As String = String.Empty
        Public Property ButtonDescription As String
        Public Property PseudoHotKeys As String = String.Empty
    End Class
End Namespace

Namespace Global.GartaNia.Client.App
    ''' <summary>
    ''' The "please wait" window of a long action: a small window with a text and a running bar,
    ''' shown over the active form while the action runs on the UI thread.
    ''' </summary>
    Public Class ProgressForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _MessageLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleCenter}
        Private ReadOnly _ProgressBar As New System.Windows.Forms.ProgressBar() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Style = System.Windows.Forms.ProgressBarStyle.Marquee, .Height = 16}

        Public Sub New()
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            ControlBox = False
            ShowInTaskbar = False
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Size = New System.Drawing.Size(320, 100)
            TopMost = True
            Controls.Add(_MessageLabel)
            Controls.Add(_ProgressBar)
        End Sub

        Public Property Message As String
            Get
                Return _MessageLabel.Text
            End Get
            Set(value As String)
                _MessageLabel.Text = value
                _MessageLabel.Refresh()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A running action with its progress window. An instance belongs to one form (StartProgress,
    ''' EndIfProgressRunning); the shared members drive the one progress window of the program
    ''' (ShowProgress, HideProgress, PauseProgress, RestartProgress).
    ''' </summary>
    Partial Public Class RunningProcess
        Private Shared _Shared As RunningProcess
        Private Shared _SharedPaused As Boolean

        Private ReadOnly _Text As String
        Private ReadOnly _CenterOnOwner As Boolean
        Private _ProgressForm As ProgressForm

        Public Sub New(text As String)
            Me.New(text, Nothing, True)
        End Sub

        Public Sub New(text As String, owner As System.Windows.Forms.Form, centerOnOwner As Boolean)
            _Text = text
            ActiveForm = owner
            _CenterOnOwner = centerOnOwner
        End Sub

        ''' <summary>The form the progress window is shown over; the active form when Nothing.</summary>
        Public Property ActiveForm As System.Windows.Forms.Form

        ''' <summary>The progress window while it is shown; Nothing otherwise (a caller may drop it after EndProgress).</summary>
        Public Property ProgressForm As ProgressForm
            Get
                Return _ProgressForm
            End Get
            Set(value As ProgressForm)
                _ProgressForm = value
            End Set
        End Property

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return _ProgressForm IsNot Nothing
            End Get
        End Property

        Public Sub StartProgress()
            StartProgress(_Text)
        End Sub

        Public Sub StartProgress(text As String)
            If _ProgressForm Is Nothing OrElse _ProgressForm.IsDisposed Then
                _ProgressForm = New ProgressForm()
                Dim owner As System.Windows.Forms.Form = If(ActiveForm, System.Windows.Forms.Form.ActiveForm)
                If owner IsNot Nothing AndAlso _CenterOnOwner AndAlso Not owner.IsDisposed Then
                    _ProgressForm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
                    _ProgressForm.Location = New System.Drawing.Point(owner.Left + (owner.Width - _ProgressForm.Width) \ 2, owner.Top + (owner.Height - _ProgressForm.Height) \ 2)
                End If
                _ProgressForm.Show()
            End If
            _ProgressForm.Message = If(String.IsNullOrEmpty(text), _Text, text)
            System.Windows.Forms.Application.DoEvents()
        End Sub

        Public Sub EndIfProgressRunning()
            If _ProgressForm IsNot Nothing Then
                If Not _ProgressForm.IsDisposed Then
                    _ProgressForm.Close()
                    _ProgressForm.Dispose()
                End If
                _ProgressForm = Nothing
            End If
        End Sub

        ''' <summary>The program's running process (the one ShowProgress shows), made when there is none.</summary>
        Public Shared Function GetProgress() As RunningProcess
            If _Shared Is Nothing Then
                _Shared = New RunningProcess(Global.GartaNia.Client.Label.GetLabel("@General_GartaNiaIsWorking"), Nothing, True)
            End If
            Return _Shared
        End Function

        ''' <summary>Shows the program's progress window with text, over owner when given.</summary>
        Public Shared Sub ShowProgress(text As String, centerOnOwner As Boolean, Optional owner As System.Windows.Forms.Form = Nothing)
            If _Shared Is Nothing Then
                _Shared = New RunningProcess(text, owner, centerOnOwner)
            End If
            _SharedPaused = False
            _Shared.StartProgress(text)
        End Sub

        Public Shared Sub HideProgress()
            If _Shared IsNot Nothing Then
                _Shared.EndIfProgressRunning()
                _Shared = Nothing
            End If
            _SharedPaused = False
        End Sub

        ''' <summary>True while the program's progress window is shown and not paused.</summary>
        Public Shared ReadOnly Property IsSharedProcessRunnging As Boolean
            Get
                Return _Shared IsNot Nothing AndAlso _Shared.IsRunning AndAlso Not _SharedPaused
            End Get
        End Property

        ''' <summary>Hides the program's progress window for a dialog; RestartProgress shows it again.</summary>
        Public Shared Sub PauseProgress()
            If _Shared IsNot Nothing AndAlso _Shared.IsRunning Then
                _Shared.EndIfProgressRunning()
                _SharedPaused = True
            End If
        End Sub

        Public Shared Sub RestartProgress()
            If _Shared IsNot Nothing AndAlso _SharedPaused Then
                _SharedPaused = False
                _Shared.StartProgress()
            End If
        End Sub
    End Class
End Namespace
