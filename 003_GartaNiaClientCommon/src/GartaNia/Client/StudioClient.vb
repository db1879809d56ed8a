' Client classes that the workflow studio (007) and the client (008) both use, written from their
' callers: only the members they call.

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' The splash window: the program name and a status line that the start updates.
    ''' One splash is open at a time.
    ''' </summary>
    Public Class SplashScreen
        Inherits System.Windows.Forms.Form

        Private Shared _Current As SplashScreen
        Private ReadOnly StatusLabel As System.Windows.Forms.Label

        Public Sub New()
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            ShowInTaskbar = False
            TopMost = True
            Size = New System.Drawing.Size(420, 240)
            BackColor = System.Drawing.Color.White
            Text = "GartaNia"

            Dim titleLabel As New System.Windows.Forms.Label()
            titleLabel.Text = "GartaNia"
            titleLabel.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 24, System.Drawing.FontStyle.Bold)
            titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            titleLabel.Dock = System.Windows.Forms.DockStyle.Fill

            StatusLabel = New System.Windows.Forms.Label()
            StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            StatusLabel.Dock = System.Windows.Forms.DockStyle.Bottom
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

        ''' <summary>Closes the splash if one is open.</summary>
        Public Shared Sub DoHideSplashScreen()
            If _Current IsNot Nothing AndAlso Not _Current.IsDisposed Then
                _Current.Close()
                _Current.Dispose()
            End If
            _Current = Nothing
        End Sub

        ''' <summary>Shows text in the status line of the open splash.</summary>
        Public Shared Sub SplashScreen_UpdateStatusText(text As String)
            If _Current IsNot Nothing AndAlso Not _Current.IsDisposed Then
                _Current.StatusLabel.Text = text
                _Current.StatusLabel.Refresh()
            End If
        End Sub

    End Class

    Partial Public Class Label
        ''' <summary>The client's label set (LoadLabels fills it); the program puts it into Fundamentals.Label.Label.</summary>
        Public Shared Property LabelClient As Global.GartaNia.Fundamentals.Objects.LabelHashTable

        ''' <summary>
        ''' Loads the label set: from the label file labelFilePath (a labels XML element) when given and
        ''' present, else an empty set in the language of the settings (every alias then stands as itself).
        ''' </summary>
        Public Shared Sub LoadLabels(labelFilePath As String)
            If Not String.IsNullOrEmpty(labelFilePath) AndAlso IO.File.Exists(labelFilePath) Then
                Dim doc As New Xml.XmlDocument()
                doc.Load(labelFilePath)
                LabelClient = New Global.GartaNia.Fundamentals.Objects.LabelHashTable(doc.DocumentElement)
            Else
                LabelClient = New Global.GartaNia.Fundamentals.Objects.LabelHashTable(Global.GartaNia.Fundamentals.Model.Settings.GetLanguageFromSettings(Global.GartaNia.Client.Common.MyApplication.Provider))
            End If
        End Sub
    End Class

    ''' <summary>The program's about window: product, version and copyright of the running program.</summary>
    Public Class AboutBox
        Inherits System.Windows.Forms.Form

        Public Sub New()
            Dim info As System.Diagnostics.FileVersionInfo = Nothing
            Dim entry As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
            If entry IsNot Nothing AndAlso Not String.IsNullOrEmpty(entry.Location) Then
                info = System.Diagnostics.FileVersionInfo.GetVersionInfo(entry.Location)
            End If
            Text = Label.GetLabel("@General_About")
            ClientSize = New System.Drawing.Size(360, 160)
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Dim infoLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleCenter}
            If info IsNot Nothing Then
                infoLabel.Text = info.ProductName & vbCrLf & info.ProductVersion & vbCrLf & info.LegalCopyright
            End If
            Dim okButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Label.GetLabel("@general_ok"), .DialogResult = System.Windows.Forms.DialogResult.OK}
            Controls.Add(infoLabel)
            Controls.Add(okButton)
            AcceptButton = okButton
        End Sub
    End Class

    ''' <summary>
    ''' Asks for account and password. OK checks them: the user of that account (DOMAIN\account or
    ''' account) is loaded through a provider made with these credentials; without one the form stays.
    ''' After OK, User and PasswordText hold the logged user and the password typed.
    ''' </summary>
    Partial Public Class LoginForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _AccountTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top}
        Private ReadOnly _PasswordTextBox As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top, .UseSystemPasswordChar = True}
        Private ReadOnly _MessageLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .ForeColor = System.Drawing.Color.DarkRed}

        Public Sub New(isRelogin As Boolean, lastUsedLoginInfo As Global.GartaNia.Fundamentals.Model.LoginInfo)
            Text = Label.GetLabel("@General_Login")
            ClientSize = New System.Drawing.Size(320, 170)
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.IsRelogin = isRelogin
            If lastUsedLoginInfo IsNot Nothing Then _AccountTextBox.Text = lastUsedLoginInfo.LastUsedLogin
            Dim okButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Label.GetLabel("@general_ok")}
            Dim cancelButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Label.GetLabel("@general_cancel"), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
            AddHandler okButton.Click, AddressOf OkButton_Click
            Controls.Add(_MessageLabel)
            Controls.Add(_PasswordTextBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Label.GetLabel("@General_Password")})
            Controls.Add(_AccountTextBox)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = Label.GetLabel("@General_UserName")})
            Controls.Add(okButton)
            Controls.Add(cancelButton)
            AcceptButton = okButton
            Me.CancelButton = cancelButton
        End Sub

        Public ReadOnly Property IsRelogin As Boolean
        Public ReadOnly Property User As Global.GartaNia.Fundamentals.Model.Users.User
        Public ReadOnly Property PasswordText As String

        Private Sub OkButton_Click(sender As Object, e As EventArgs)
            Dim account As String = _AccountTextBox.Text.Trim()
            Dim domain As String = Environment.UserDomainName
            If account.Contains("\") Then
                domain = account.Substring(0, account.IndexOf("\"c))
                account = account.Substring(account.IndexOf("\"c) + 1)
            End If
            Try
                Dim provider = Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider.Create(Global.GartaNia.Fundamentals.Model.Session.WebServiceSession.Create, Nothing, _AccountTextBox.Text.Trim(), _PasswordTextBox.Text)
                Dim loggedUser = Global.GartaNia.Fundamentals.Model.Users.User.LoadByAccountAndDomain(provider, account, domain)
                If loggedUser Is Nothing Then
                    _MessageLabel.Text = Label.GetLabel("@General_LoginFailed")
                    Return
                End If
                _User = loggedUser
                _PasswordText = _PasswordTextBox.Text
                DialogResult = System.Windows.Forms.DialogResult.OK
            Catch ex As Exception
                _MessageLabel.Text = ex.Message
            End Try
        End Sub
    End Class

    Namespace Forms
        Partial Public Class ExceptionMessage
            Private _ButtonPanel As System.Windows.Forms.FlowLayoutPanel

            ''' <summary>Shows an error the server reported (the provider events' e.Exception): its message and long text.</summary>
            Public Sub New(ex As Global.GartaNia.Fundamentals.Objects.ExceptionObject, dialogImage As ExceptionMessageDialogImage)
                Me.New(If(ex Is Nothing, String.Empty, ex.Message), If(ex Is Nothing, String.Empty, ex.MessageLong), dialogImage)
            End Sub

            ''' <summary>Adds a button with text below the message (right to left, in the order added) and returns it.</summary>
            Public Function AddButton(text As String) As DevComponents.DotNetBar.ButtonX
                If _ButtonPanel Is Nothing Then
                    _ButtonPanel = New System.Windows.Forms.FlowLayoutPanel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 32, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
                    Controls.Add(_ButtonPanel)
                End If
                Dim button As New DevComponents.DotNetBar.ButtonX() With {.Text = text, .AutoSize = True}
                _ButtonPanel.Controls.Add(button)
                Return button
            End Function
        End Class
    End Namespace

    Namespace UserInterface.Forms.StartUpCheck
        ''' <summary>The start check of the program; the studio makes it at start (008 runs CheckClient on it).</summary>
        Partial Public Class CheckApplication
            Public Sub New()
            End Sub
        End Class
    End Namespace

    Namespace UserInterface.ActiveUsers
        ''' <summary>
        ''' Shows how many other users are active on the server (the server's count of other active
        ''' users). ShowCurrentUser tells whether the current user is counted in.
        ''' </summary>
        Public Class ActiveUsersForm
            Inherits System.Windows.Forms.Form

            Private ReadOnly _InfoLabel As New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Fill, .TextAlign = System.Drawing.ContentAlignment.MiddleCenter}

            Public Sub New()
                Text = Label.GetLabel("@General_ViewActiveUsersList")
                ClientSize = New System.Drawing.Size(320, 120)
                ShowInTaskbar = False
                Dim closeButton As New System.Windows.Forms.Button() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Text = Label.GetLabel("@General_Close"), .DialogResult = System.Windows.Forms.DialogResult.OK}
                Controls.Add(_InfoLabel)
                Controls.Add(closeButton)
                AcceptButton = closeButton
            End Sub

            Public Property ShowCurrentUser As Boolean = True

            Protected Overrides Sub OnLoad(e As EventArgs)
                MyBase.OnLoad(e)
                Dim provider = Global.GartaNia.Client.Common.MyApplication.Provider
                If provider Is Nothing Then Return
                Try
                    Dim count As Integer
                    Integer.TryParse(provider.General.GetCountOtherActiveUsers(), count)
                    If ShowCurrentUser Then count += 1
                    _InfoLabel.Text = count.ToString()
                Catch ex As Exception
                    _InfoLabel.Text = ex.Message
                End Try
            End Sub
        End Class
    End Namespace
End Namespace
