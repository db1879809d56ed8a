Imports System.IO
Imports System.Net
Imports System.Reflection
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model

' Jobs of the desktop client (008, GartaNia.exe) behind its log-in and licence check, through the
' client's own forms as the user works them: each form runs on an STA thread of its own, is driven
' through its own controls and buttons, and what it saved is loaded again through 009's provider
' from the application-server stand-in (started on a free port of 127.0.0.1 with a copy of data.xml).
Public Class ClientJobsTests
    Implements IDisposable

    Private Shared ReadOnly ClientAssembly As Assembly = GetType(Global.GartaNia.Client.ItemMoveHelper).Assembly

    Private ReadOnly _server As Process
    Private ReadOnly _previousProvider As Provider = MyApplication.Provider
    Private ReadOnly _previousSharedProvider As Provider = Settings.SharedProvider
    Private ReadOnly _previousLoggedUser As Users.User = MyApplication.LoggedUser
    ' A shared online provider lends its credentials to every signed-in call of the process.
    Private ReadOnly _previousOnlineProvider As Provider = Provider.SharedOnlineProvider
    Private ReadOnly _previousRequestProvider As Provider = Global.GartaNia.Client.WebService.WSRequest.Provider

    Public Sub New()
        Dim port = ServerStandIn.FreePort()
        _server = ServerStandIn.Start(port, ServerStandIn.CopyData(), ServerStandIn.LogTo("ClientJobsTests.server.log"))
        Dim url = "http://127.0.0.1:" & port
        Global.GartaNia.ApplicationContext.CreateWebServerApplicationContext(url, url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _server.HasExited Then _server.Kill()
        MyApplication.Provider = _previousProvider
        Settings.SharedProvider = _previousSharedProvider
        MyApplication.LoggedUser = _previousLoggedUser
        Provider.SharedOnlineProvider = _previousOnlineProvider
        Global.GartaNia.Client.WebService.WSRequest.Provider = _previousRequestProvider
    End Sub

    Private Shared Function Anonymous() As Providers.WebService.Provider
        Return Providers.WebService.Provider.Create(Session.WebServiceSession.Create())
    End Function

    ''' <summary>
    ''' Signs demo in and hands the provider out as the client's start does after the log-in
    ''' (RecreateProvidersForUser): 008's own My.MyApplication.Provider (a Friend class, reached by
    ''' reflection and never constructed), the shared providers and the web-request provider. No
    ''' logged user is kept, so no form rebuilds the providers through the application object.
    ''' </summary>
    Private Shared Function SignIn(account As String, password As String) As Providers.WebService.Provider
        Dim user = Users.User.LoadByPassword(Anonymous(), account, password, "")
        Dim provider = Providers.WebService.Provider.Create(Session.WebServiceSession.Create(), user, account, password)
        ClientAssembly.GetType("GartaNia.Client.My.MyApplication", True).GetProperty("Provider", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).SetValue(Nothing, provider)
        Provider.SharedOnlineProvider = provider
        Settings.SharedProvider = provider
        Global.GartaNia.Client.WebService.WSRequest.Provider = provider
        MyApplication.LoggedUser = Nothing
        Return provider
    End Function

    Private Shared Function Member(Of T)(form As Object, name As String) As T
        Dim found = form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return CType(found.GetValue(form), T)
    End Function

    ''' <summary>
    ''' Makes the form on an STA thread of its own, shows it, runs work on it there (pumping its
    ''' messages) and closes it. A message box left open ends the test at the watch.
    ''' </summary>
    Private Shared Sub RunForm(Of TForm As Windows.Forms.Form)(make As Func(Of TForm), work As Action(Of TForm, Func(Of Integer, Func(Of Boolean), Boolean)), Optional seconds As Integer = 60)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(
            Sub()
                Dim context As New QueueContext()
                Dim autoInstall = Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall
                Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = False
                Threading.SynchronizationContext.SetSynchronizationContext(context)
                Try
                    Using form = make()
                        Dim pump = Function(wait As Integer, until As Func(Of Boolean)) As Boolean
                                       Dim stopAt = DateTime.Now.AddSeconds(wait)
                                       While DateTime.Now < stopAt
                                           Windows.Forms.Application.DoEvents()
                                           context.Run()
                                           If until() Then Return True
                                           Threading.Thread.Sleep(20)
                                       End While
                                       Return False
                                   End Function
                        form.Show()
                        pump(1, Function() False)
                        work(form, pump)
                        If Not form.IsDisposed AndAlso form.Visible Then form.Close()
                    End Using
                Catch ex As Exception
                    failure = ex
                Finally
                    Windows.Forms.WindowsFormsSynchronizationContext.AutoInstall = autoInstall
                End Try
            End Sub) With {.IsBackground = True}
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        Assert.True(thread.Join(TimeSpan.FromSeconds(seconds)), "The form did not end (a message box is open).")
        If failure IsNot Nothing Then Throw New Exception("The form failed.", failure)
    End Sub

    ''' <summary>
    ''' The form thread's synchronization context: what is posted to it (e.g. a web client's
    ''' completion) runs on the form thread when its messages are pumped. (Mono's WinForms context
    ''' hands posts to the first thread that made one, which another test's form thread may have
    ''' been.)
    ''' </summary>
    Private Class QueueContext
        Inherits Threading.SynchronizationContext

        Private ReadOnly _queue As New Concurrent.ConcurrentQueue(Of Tuple(Of Threading.SendOrPostCallback, Object))

        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            _queue.Enqueue(Tuple.Create(d, state))
        End Sub

        Public Overrides Function CreateCopy() As Threading.SynchronizationContext
            Return Me
        End Function

        Public Sub Run()
            Dim item As Tuple(Of Threading.SendOrPostCallback, Object) = Nothing
            While _queue.TryDequeue(item)
                item.Item1.Invoke(item.Item2)
            End While
        End Sub
    End Class

    ''' <summary>Types the old password and the new one twice into the form, then clicks Save (its click is taken when the form's messages are pumped).</summary>
    Private Shared Sub ChangePassword(form As Global.GartaNia.Client.EditCurrentUserPasswordForm, oldPassword As String, newPassword As String)
        Member(Of Windows.Forms.Control)(form, "OldPasswordTextBox").Text = oldPassword
        Dim boxes = Member(Of Windows.Forms.Control)(form, "PasswordControl1").Controls.OfType(Of Windows.Forms.TextBox)().ToList()
        boxes(0).Text = newPassword
        boxes(1).Text = newPassword
        UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(form, "SaveButtonItem"))
    End Sub

    ''' <summary>
    ''' The current user's password change: a wrong current password is refused (the form stays
    ''' open with an error at the old-password box, the password is unchanged); the right one
    ''' stores the new password, so a later log-in takes it and no longer takes the old one.
    ''' </summary>
    <Fact>
    Public Sub ChangePassword_RefusesAWrongCurrentPasswordAndStoresTheNewOneWithTheRightOne()
        SignIn("demo", "demo")
        Dim refusedError As String = Nothing
        Dim stayedOpen As Boolean
        Dim closedAfterSave As Boolean
        RunForm(Function() New Global.GartaNia.Client.EditCurrentUserPasswordForm(),
                Sub(form, pump)
                    ChangePassword(form, "not-the-password", "Fresh-Pass-42")
                    pump(1, Function() False)
                    stayedOpen = form.Visible
                    refusedError = Member(Of Windows.Forms.ErrorProvider)(form, "ErrorProvider1").GetError(Member(Of Windows.Forms.Control)(form, "OldPasswordTextBox"))
                    ChangePassword(form, "demo", "Fresh-Pass-42")
                    closedAfterSave = pump(20, Function() Not form.Visible)
                End Sub)

        Assert.True(stayedOpen)
        Assert.False(String.IsNullOrEmpty(refusedError))
        Assert.True(closedAfterSave)
        Assert.Equal("demo", Users.User.LoadByPassword(Anonymous(), "demo", "Fresh-Pass-42", "").Account)
        Assert.Null(Users.User.LoadByPassword(Anonymous(), "demo", "demo", ""))
    End Sub

    ''' <summary>
    ''' The update download: the form fetches the archive from the update address (a one-shot HTTP
    ''' server on 127.0.0.1) into the local file, hands it to the unpacking, removes it and closes
    ''' with OK. (The archive library's stand-in refuses without its licence file and the unpacking
    ''' passes no error on, so nothing is unpacked here.)
    ''' </summary>
    <Fact>
    Public Sub DownloadUpdate_FetchesTheArchiveFromTheUpdateAddressAndClosesWithOK()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim zipped As Byte()
        Using buffer As New MemoryStream()
            Using archive As New Compression.ZipArchive(buffer, Compression.ZipArchiveMode.Create, True)
                Using writer As New StreamWriter(archive.CreateEntry("GartaNia.Update.txt").Open())
                    writer.Write("version 2")
                End Using
            End Using
            zipped = buffer.ToArray()
        End Using
        Dim requested As String = Nothing
        Dim url = Loopback.Serve(1, Function(request)
                                        requested = request.Line
                                        Return New Loopback.Reply With {.Body = zipped}
                                    End Function)
        Dim localFile = Path.Combine(folder, "Update.zip")
        Dim finished As Boolean
        Dim result As Windows.Forms.DialogResult
        RunForm(Function() New Global.GartaNia.Client.DownloadUpdateArchiveForm(url & "/update/Update.zip", localFile),
                Sub(form, pump)
                    pump(20, Function() Not form.Visible)
                    finished = form.DownloadFinished
                    result = form.DialogResult
                End Sub)

        Assert.StartsWith("GET /update/Update.zip ", requested)
        Assert.True(finished)
        Assert.Equal(Windows.Forms.DialogResult.OK, result)
        Assert.False(IO.File.Exists(localFile))
    End Sub

    ''' <summary>
    ''' The current user's home directory: the form shows the stored one, Save with a new folder
    ''' stores it for the user (read back through the provider) and makes the folder.
    ''' </summary>
    <Fact>
    Public Sub HomeDirectory_SavesTheNewFolderForTheUser()
        Dim provider = SignIn("demo", "demo")
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Home")
        Dim shownOld As String = Nothing
        Dim closedAfterSave As Boolean
        RunForm(Function() New Global.GartaNia.Client.EditCurrentUserHDForm(),
                Sub(form, pump)
                    shownOld = Member(Of Windows.Forms.Control)(form, "OldHDTextBox").Text
                    Member(Of Windows.Forms.Control)(form, "NewHDTextBox").Text = folder
                    UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(form, "SaveButtonItem"))
                    closedAfterSave = pump(20, Function() Not form.Visible)
                End Sub)

        Assert.Equal("/tmp/gartania-demo", shownOld)
        Assert.True(closedAfterSave)
        Assert.Equal(folder, Users.User.LoadById(provider, provider.UserId, False, False).HomeDirectory)
        Assert.Equal(folder, provider.CurrentUser.HomeDirectory)
        Assert.True(Directory.Exists(folder))
    End Sub

    ' ---- the rules these jobs rest on ----

    ''' <summary>
    ''' A new password whose repetition differs can't be saved, though the current password is right: Save
    ''' stays disabled (the user's click on it is refused), the form stays open and the stored password is
    ''' unchanged.
    ''' </summary>
    <Fact>
    Public Sub ChangePassword_RefusesANewPasswordWhoseRepetitionDiffers()
        SignIn("demo", "demo")
        Dim refusedClick As Exception = Nothing
        Dim stayedOpen As Boolean
        RunForm(Function() New Global.GartaNia.Client.EditCurrentUserPasswordForm(),
                Sub(form, pump)
                    Member(Of Windows.Forms.Control)(form, "OldPasswordTextBox").Text = "demo"
                    Dim boxes = Member(Of Windows.Forms.Control)(form, "PasswordControl1").Controls.OfType(Of Windows.Forms.TextBox)().ToList()
                    boxes(0).Text = "Fresh-Pass-42"
                    boxes(1).Text = "Fresh-Pass-43"
                    refusedClick = Record.Exception(Sub() UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(form, "SaveButtonItem")))
                    pump(1, Function() False)
                    stayedOpen = form.Visible
                End Sub)

        Assert.EndsWith("is disabled", refusedClick.GetBaseException().Message)
        Assert.True(stayedOpen)
        Assert.NotNull(Users.User.LoadByPassword(Anonymous(), "demo", "demo", ""))
        Assert.Null(Users.User.LoadByPassword(Anonymous(), "demo", "Fresh-Pass-42", ""))
    End Sub

    ''' <summary>
    ''' A home directory of blanks only is refused at the new-folder field and the stored one stays.
    ''' </summary>
    <Fact>
    Public Sub HomeDirectory_RefusesABlankFolder()
        Dim provider = SignIn("demo", "demo")
        Dim refusedError As String = Nothing
        Dim stayedOpen As Boolean
        RunForm(Function() New Global.GartaNia.Client.EditCurrentUserHDForm(),
                Sub(form, pump)
                    Member(Of Windows.Forms.Control)(form, "NewHDTextBox").Text = "   "
                    UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(form, "SaveButtonItem"))
                    pump(1, Function() False)
                    stayedOpen = form.Visible
                    refusedError = Member(Of Windows.Forms.ErrorProvider)(form, "ErrorProvider1").GetError(Member(Of Windows.Forms.Control)(form, "NewHDTextBox"))
                    ' Closed unsaved without the question whether to save: the change is undone first.
                    Member(Of Windows.Forms.Control)(form, "NewHDTextBox").Text = ""
                    form.GetType().GetProperty("ValueIsChanged", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, False)
                End Sub)

        Assert.True(stayedOpen)
        Assert.False(String.IsNullOrEmpty(refusedError))
        Assert.Equal("/tmp/gartania-demo", Users.User.LoadById(provider, provider.UserId, False, False).HomeDirectory)
    End Sub

    ''' <summary>
    ''' The synonyms editor on a form: the list is shown one word a row; a word edited in its cell
    ''' (trimmed), one added with Add and one deleted with Delete are recorded as edited, added and
    ''' deleted, and the list then validates.
    ''' </summary>
    <Fact>
    Public Sub Synonyms_RecordsEditedAddedAndDeletedWords()
        Dim provider = SignIn("demo", "demo")
        Dim car = Synonym.Create(provider)
        car.Word = "car"
        Dim auto = Synonym.Create(provider)
        auto.Word = "auto"
        Dim editor As Global.GartaNia.Client.RelatedSynonyms = Nothing
        Dim shown As String() = Nothing
        Dim valid As Boolean
        RunForm(Function()
                    Dim host As New Windows.Forms.Form()
                    editor = New Global.GartaNia.Client.RelatedSynonyms(New GartaNiaObjectList(Of Synonym) From {car, auto}) With {.Dock = Windows.Forms.DockStyle.Fill}
                    host.Controls.Add(editor)
                    Return host
                End Function,
                Sub(form, pump)
                    Dim grid = Member(Of Windows.Forms.DataGridView)(editor, "RelatedSynonymsGrid")
                    shown = grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                    grid.Rows(0).Cells(0).Value = " vehicle "
                    Dim rows = grid.Rows.Count
                    UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(editor, "AddButton"))
                    pump(20, Function() grid.Rows.Count > rows)
                    grid.EndEdit()
                    grid.Rows(2).Cells(0).Value = "lorry"
                    For Each row As Windows.Forms.DataGridViewRow In grid.Rows
                        row.Selected = (row.Index = 1)
                    Next
                    rows = grid.Rows.Count
                    UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(editor, "DeleteButton"))
                    pump(20, Function() grid.Rows.Count < rows)
                    valid = editor.Validate()
                End Sub)

        Assert.Equal({"car", "auto"}, shown)
        Assert.Equal("vehicle", Assert.Single(editor.EditedSynonyms).Word)
        Assert.Same(car, editor.EditedSynonyms(0))
        Assert.Equal("lorry", Assert.Single(editor.AddedSynonyms).Word)
        Assert.Same(auto, Assert.Single(editor.DeletedSynonyms))
        Assert.True(valid)
    End Sub

    ''' <summary>
    ''' A word edited in its cell and then deleted with Delete is recorded as deleted only, so a
    ''' save does not write the edit of the deleted word again.
    ''' </summary>
    <Fact>
    Public Sub Synonyms_AWordEditedAndThenDeletedIsOnlyDeleted()
        Dim provider = SignIn("demo", "demo")
        Dim car = Synonym.Create(provider)
        car.Word = "car"
        Dim editor As Global.GartaNia.Client.RelatedSynonyms = Nothing
        RunForm(Function()
                    Dim host As New Windows.Forms.Form()
                    editor = New Global.GartaNia.Client.RelatedSynonyms(New GartaNiaObjectList(Of Synonym) From {car}) With {.Dock = Windows.Forms.DockStyle.Fill}
                    host.Controls.Add(editor)
                    Return host
                End Function,
                Sub(form, pump)
                    Dim grid = Member(Of Windows.Forms.DataGridView)(editor, "RelatedSynonymsGrid")
                    grid.Rows(0).Cells(0).Value = "vehicle"
                    grid.Rows(0).Selected = True
                    UserInput.Press(Member(Of DevComponents.DotNetBar.ButtonItem)(editor, "DeleteButton"))
                    pump(20, Function() grid.Rows.Count = 0)
                End Sub)

        Assert.Same(car, Assert.Single(editor.DeletedSynonyms))
        Assert.Empty(editor.EditedSynonyms)
    End Sub

    ''' <summary>
    ''' The synonyms editor refuses a word that stands twice (whatever its case) and an empty row.
    ''' </summary>
    <Fact>
    Public Sub Synonyms_RefusesDuplicateAndEmptyWords()
        Dim provider = SignIn("demo", "demo")
        Dim car = Synonym.Create(provider)
        car.Word = "car"
        Dim other = Synonym.Create(provider)
        other.Word = "Car"
        Dim editor As Global.GartaNia.Client.RelatedSynonyms = Nothing
        Dim duplicateValid As Boolean = True
        Dim emptyValid As Boolean = True
        RunForm(Function()
                    Dim host As New Windows.Forms.Form()
                    editor = New Global.GartaNia.Client.RelatedSynonyms(New GartaNiaObjectList(Of Synonym) From {car, other}) With {.Dock = Windows.Forms.DockStyle.Fill}
                    host.Controls.Add(editor)
                    Return host
                End Function,
                Sub(form, pump)
                    duplicateValid = editor.Validate()
                    Member(Of Windows.Forms.DataGridView)(editor, "RelatedSynonymsGrid").Rows(1).Cells(0).Value = "  "
                    emptyValid = editor.Validate()
                End Sub)

        Assert.False(duplicateValid)
        Assert.False(emptyValid)
    End Sub

End Class
