' The start window that the client shows while it starts, written from its callers
' (My.MyApplication of this part; the Workflow Studio calls the same three members).

''' <summary>
''' The splash window: the program name and a status line that the start updates.
''' One splash is open at a time.
''' </summary>
Public Class SplashScreen
    Inherits Form

    Private Shared _Current As SplashScreen
    Private ReadOnly StatusLabel As System.Windows.Forms.Label

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        TopMost = True
        Size = New Size(420, 240)
        BackColor = Color.White
        Text = "GartaNia"

        Dim titleLabel As New System.Windows.Forms.Label()
        titleLabel.Text = "GartaNia"
        titleLabel.Font = New Font(FontFamily.GenericSansSerif, 24, FontStyle.Bold)
        titleLabel.TextAlign = ContentAlignment.MiddleCenter
        titleLabel.Dock = DockStyle.Fill

        StatusLabel = New System.Windows.Forms.Label()
        StatusLabel.TextAlign = ContentAlignment.MiddleLeft
        StatusLabel.Dock = DockStyle.Bottom
        StatusLabel.Height = 28

        Controls.Add(titleLabel)
        Controls.Add(StatusLabel)
    End Sub

    ''' <summary>
    ''' Creates and shows the splash (unless one is open) and hands it to application, whose HideSplashScreen closes it.
    ''' </summary>
    Public Shared Sub CreateSplashScreen(application As Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase)
        If _Current Is Nothing OrElse _Current.IsDisposed Then
            _Current = New SplashScreen()
        End If
        application.SplashScreen = _Current
        _Current.Show()
        _Current.Refresh()
    End Sub

    ''' <summary>
    ''' Closes the splash if one is open.
    ''' </summary>
    Public Shared Sub DoHideSplashScreen()
        If _Current IsNot Nothing AndAlso Not _Current.IsDisposed Then
            _Current.Close()
            _Current.Dispose()
        End If
        _Current = Nothing
    End Sub

    ''' <summary>
    ''' Shows text in the status line of the open splash.
    ''' </summary>
    Public Shared Sub SplashScreen_UpdateStatusText(text As String)
        If _Current IsNot Nothing AndAlso Not _Current.IsDisposed Then
            _Current.StatusLabel.Text = text
            _Current.StatusLabel.Refresh()
        End If
    End Sub

End Class
