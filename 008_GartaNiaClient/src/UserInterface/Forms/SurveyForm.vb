' Shows a survey prompt whose captions, message and three button labels come from a Survey object,
' and keeps a cloned web-service provider that the form owns. The constructor hooks MouseDown on
' every non-button control, so dragging anywhere on the form moves the window. Accept opens the
' survey URL after filling its placeholders from the current user and license, then records the
' survey as shown. Decline only records it, and Later only closes. FormClosing disposes the cloned
' provider, so any recording through it must happen before Close is called.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals
Imports JSON_functions_client

Namespace UserInterface.Forms
Public Class SurveyForm
    Inherits GartaNiaBaseForm

    Private _ClonedProvider As Model.Providers.WebService.Provider
    Private _Survey As Model.LicenseManager.Survey

    ''' <summary>
    ''' Posting WM_NCLBUTTONDOWN with HTCAPTION makes Windows treat the press as a click on the
    ''' title bar, so it starts its own window-move loop.
    ''' </summary>
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const HTCAPTION As Integer = 2

    <DllImport("user32.dll")>
    Private Shared Sub ReleaseCapture()
    End Sub

    <DllImport("user32.dll")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function

    Public Property Survey As Model.LicenseManager.Survey
        Get
            Return _Survey
        End Get
        Set(value As Model.LicenseManager.Survey)
            _Survey = value
        End Set
    End Property

    Private Sub SurveyForm_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            ' Release mouse capture and simulate form being dragged via title bar
            ReleaseCapture()
            ' Send message to form window to move it
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, CType(HTCAPTION, IntPtr), IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Child controls get their own mouse events, so each one needs this handler to start the same
    ''' caption drag as the form surface.
    ''' </summary>
    Private Sub Control_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' Releases the capture held by the pressed control so that the caption-drag message
            ' can take over the mouse.
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, CType(HTCAPTION, IntPtr), IntPtr.Zero)
        End If
    End Sub

    ''' <summary>
    ''' Walks the whole control tree once, at construction. Controls added later get no handler.
    ''' </summary>
    Private Sub AddMouseDownHandlers(control As Control)
        ' Skip buttons so their clicks still work
        If TypeOf control IsNot DevComponents.DotNetBar.ButtonX Then
            AddHandler control.MouseDown, AddressOf Control_MouseDown
        End If

        For Each childControl As Control In control.Controls
            AddMouseDownHandlers(childControl) ' recursion
        Next
    End Sub

    Public Sub New(survey As Model.LicenseManager.Survey, clonedProvider As Model.Providers.WebService.Provider)
        InitializeComponent()
        Me.Survey = survey
        Me.Text = ""
        CaptionLabelX.Text = survey.Caption
        ' The label renders <br/> as a line break, so only CRLF pairs become breaks. A lone LF is
        ' left unchanged.
        SurveyTextLabelX.Text = survey.MessageText.Replace(vbCrLf, "<br/>")
        AcceptButtonX.Text = survey.AcceptCaption
        DeclineButtonX.Text = survey.DeclineCaption
        LaterButtonX.Text = survey.LaterCaption

        _ClonedProvider = clonedProvider

        AcceptButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        DeclineButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        LaterButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        ' Must run after InitializeComponent so that the designer's controls already exist.
        AddMouseDownHandlers(Me)
    End Sub

    ''' <summary>
    ''' Placeholders match case-sensitively and are inserted without URL encoding. For example,
    ''' "?u={name}" with UserName "ann" becomes "?u=ann". If there is no primary email, "{email}"
    ''' stays in the URL literally.
    ''' </summary>
    Private Function ConvertUrl() As String
        Dim s As String

        s = Survey.Url

        If My.MyApplication.Provider.CurrentUser.PrimaryEmailAddress IsNot Nothing Then
            s = s.Replace("{email}", My.MyApplication.Provider.CurrentUser.PrimaryEmailAddress.Address)
        End If

        s = s.Replace("{name}", My.MyApplication.Provider.CurrentUser.UserName)
        s = s.Replace("{languageId}", My.MyApplication.Provider.CurrentUser.Language.ToString())
        s = s.Replace("{companyid}", My.Application.License.InstallationId.ToString())

        Return s
    End Function

    Private Sub AcceptButtonX_Click(sender As Object, e As EventArgs) Handles AcceptButtonX.Click
        ' A missing URL shows a message, but the survey is still marked as shown below.
        If Not String.IsNullOrEmpty(Survey.Url) Then
            Process.Start(ConvertUrl())
        Else
            MsgBox(Label.GetLabel("@Survey_CorruptUrl"), MsgBoxStyle.OkOnly, Nothing)
        End If
        ' Must come before Close, because FormClosing disposes _ClonedProvider.
        Model.LicenseManager.Survey.MarkAsShown(_ClonedProvider, Survey.SurveyId)
        Me.Close()
    End Sub

    Private Sub DeclineButtonX_Click(sender As Object, e As EventArgs) Handles DeclineButtonX.Click
        Model.LicenseManager.Survey.MarkAsShown(_ClonedProvider, Survey.SurveyId)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without calling MarkAsShown, so the survey is left unrecorded.
    ''' </summary>
    Private Sub LaterButtonX_Click(sender As Object, e As EventArgs) Handles LaterButtonX.Click
        Me.Close()
    End Sub

    Private Sub SurveyForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _ClonedProvider IsNot Nothing Then
            _ClonedProvider.Dispose()
        End If
        ' Clearing the field after disposal keeps the form from holding on to the disposed
        ' provider.
        _ClonedProvider = Nothing
    End Sub
    Private Sub MainTableLayoutPanel_CellPaint(sender As Object, e As TableLayoutCellPaintEventArgs) Handles MainTableLayoutPanel.CellPaint
        ' Row index 2 is the third row. Its cells are filled light grey before their contents are
        ' drawn.
        If e.Row = 2 Then ' Check if it’s the last row
            Dim bgColor As Color = Color.FromArgb(249, 249, 249)
            Using backBrush As New SolidBrush(bgColor)
                e.Graphics.FillRectangle(backBrush, e.CellBounds)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Working area, not full screen bounds, keeps the form off the taskbar. For example, a
    ''' 1920x1040 working area and a 400x300 form give a location of (1520, 740).
    ''' </summary>
    Private Sub SurveyForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Get the working area of the screen (excluding taskbar)
        Dim screenBounds As Rectangle = Screen.GetWorkingArea(Me)

        ' Calculate bottom-right position
        Dim x As Integer = screenBounds.Right - Me.Width
        Dim y As Integer = screenBounds.Bottom - Me.Height

        ' Set form location
        Me.Location = New Point(x, y)
    End Sub
End Class
End Namespace
