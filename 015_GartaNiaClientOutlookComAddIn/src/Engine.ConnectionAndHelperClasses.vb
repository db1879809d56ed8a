' Handles login, provider setup and connection tracking for the add-in engine. Login first tries
' to reuse the last stored session and falls back to a modal login form; either way the web,
' settings and offline providers are rebuilt for the user. CheckCache then drops cached data per
' node type when the offline and online modification logs disagree. ConnectionCheck keeps shared
' state that blocks calls for 20 minutes after a lost connection, and InitializeAddIn retries a
' server check until it succeeds, updating the save button as it goes. Smaller helpers handle
' thread exceptions, wrap window handles, notify the Windows shell of file changes and build debug
' markers.
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client
Imports GartaNia.Functions
Imports GartaNia.Client.Common
Imports System.Threading
Imports GartaNia.Fundamentals.Model.Log
Imports Word = Microsoft.Office.Interop.Word
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class Engine

    Public Enum ConnectionCheckMode
        Sync
        Async
        ManualAsync
    End Enum

    Public Delegate Sub InvoiceChangedEventHandler()

#Region "AddinExpress triggers"

    ''' <summary>
    ''' Tries the automatic login, otherwise asks the user to log in
    ''' </summary>
    ''' <param name="adLoginFailed">True if the previous login attempt failed</param>
    ''' <returns>True if the user is logged in</returns>
    Private Function CheckLoginMode(ByVal adLoginFailed As Boolean) As Boolean
        ' Autologin is tried first so the form appears only when no stored session works; both
        ' success paths set CheckResult to Available before returning True.
        If TryAutologin() Then
            CheckResult = Providers.WebService.Provider.CheckWebServerResult.Available
            Return True
        Else
            Dim form As New LoginForm(adLoginFailed, MyApplication.LastUsedLoginInfo)
            form.IsCallFromAddin = True
            If form.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The cancel flag is copied in both branches, so callers can tell a cancelled
                ' dialog apart from a failed login.
                AuthenticationCanceledByUser = form.AuthenticationCanceledByUser

                ' The account and typed password are passed on here, unlike the autologin path,
                ' which passes empty credentials.
                RecreateProvidersForUser(form.User, form.User.Account, form.PasswordText)

                CheckResult = Providers.WebService.Provider.CheckWebServerResult.Available
                Return True
            Else
                AuthenticationCanceledByUser = form.AuthenticationCanceledByUser
                Return False
            End If
        End If
    End Function

    Private Function TryAutologin() As Boolean
        Dim webProvider As Providers.WebService.Provider = Nothing
        Try
            ' Without stored login info there is no session to reuse, so the login form must be
            ' shown.
            If MyApplication.LastUsedLoginInfo Is Nothing Then Return False
            ' This provider has no user and empty credentials and only serves to ask the server
            ' for the current user; any exception in the attempt counts as a failed autologin.
            webProvider = Providers.WebService.Provider.Create(GartaNia.Fundamentals.Model.Session.WebServiceSession.Create(), Nothing, "", "")
            webProvider.IsOfficeAddin = True
            Dim currentUser As User = MyApplication.LoadCurrentUser(webProvider)
            If currentUser Is Nothing = False Then
                RecreateProvidersForUser(currentUser, "", "")
                Return True
            End If
        Catch
            Return False
        End Try
        Return False
    End Function


    Public Sub RecreateProvidersForUser(ByVal user As User, ByVal userName As String, ByVal password As String)
        ' The logged user is fixed first. The new provider is then handed to the web request layer
        ' and to Settings before settings are reloaded and the offline provider is recreated.
        MyApplication.FixLoggedUser(user, userName, password)

        Provider = Providers.WebService.Provider.Create(GartaNia.Fundamentals.Model.Session.WebServiceSession.Create(), user, userName, password)
        Provider.IsOfficeAddin = True
        WebService.WSRequest.Provider = Provider

        Settings.SharedProvider = Provider

        Settings.ReloadSettings()

        RecreateOfflineProvider()

        GartaNia.GartaNiaEnvironments.InitializeEnvironment(MyApplication.GartaNiaInstanceName)

        ' The cache folder is created if missing, so later cache writes have a target.
        GartaNia.Functions.File.CheckExistsOrCreateFolder(CachePath)
    End Sub

#End Region

    ''' <summary>
    ''' Compares the offline and online modification logs for each node type and clears the cached
    ''' data of a type whose timestamps differ by more than the threshold. For example, offline
    ''' 100.0 and online 100.001 differ by 0.001, which is above 3.57E-05, so that type is cleared.
    ''' </summary>
    Public Sub CheckCache()
        Dim offlineLogs As GartaNiaDictionary(Of NodeType, GartaNia.Fundamentals.Model.Log.ModificationLog) = ModificationLog.LoadAll(OfflineProvider)
        ' A nonzero Count converts to True, so a null or empty offline log set skips the whole
        ' check.
        If offlineLogs Is Nothing = False AndAlso offlineLogs.Count Then
            Dim onlineLogs As GartaNiaDictionary(Of NodeType, GartaNia.Fundamentals.Model.Log.ModificationLog) = ModificationLog.LoadAll(MyApplication.Provider)
            If onlineLogs Is Nothing = False AndAlso onlineLogs.Count Then
                Dim modification As Double
                For Each key As NodeType In offlineLogs.Keys
                    If onlineLogs.ContainsKey(key) Then
                        modification = Math.Abs(onlineLogs(key).LastModified - offlineLogs(key).LastModified)
                        If modification > 3.571428571428572E-05 Then
                            Provider.ClearCashe(key)
                        End If
                    ElseIf Not (offlineLogs(key).LastModified >= 0) Then
                        Provider.ClearCashe(key)
                    End If
                Next
                ' When the online logs have no picture factory entry, the picture cache is updated
                ' with a date of 0.
                Dim picDate As Double = 0.0
                If onlineLogs.ContainsKey(NodeType.LinkedPictureFactory) Then
                    picDate = onlineLogs(NodeType.LinkedPictureFactory).LastModified
                End If
                GartaNia.Fundamentals.Model.LinkedPicture.UpdateCache(MyApplication.Provider, picDate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared, process-wide connection state: after a loss, AllowCall returns False until
    ''' TimeoutMinutes have passed since the first failure, then lets calls through again.
    ''' </summary>
    Public Class ConnectionCheck
        Private Const TimeoutMinutes As Integer = 20
        Private Shared ConnectionLastLostAt As DateTime = DateTime.Now
        Private Shared ConnectionExist As Boolean = True
        Public Shared Sub ConnectionLost()
            ' The time is recorded only on the switch from connected to lost, so repeated failures
            ' do not push the timeout further out.
            If ConnectionExist Then
                ConnectionLastLostAt = DateTime.Now
            End If
            ConnectionExist = False
        End Sub
        Public Shared Sub ConnectionRestored()
            ConnectionExist = True
        End Sub
        Public Shared Function IsConnection() As Boolean
            Return ConnectionExist
        End Function
        Public Shared Function TimeoutExpires(Optional ByRef leftMinutes As Integer = Nothing) As Boolean
            ' The elapsed minutes minus 20 become an Integer. Five minutes after a loss gives -15
            ' and False; 25 minutes gives 5 and True.
            leftMinutes = DateTime.Now.Subtract(ConnectionLastLostAt).TotalMinutes - TimeoutMinutes
            Return leftMinutes >= 0
        End Function
        Public Shared Sub ResetTimer()
            ConnectionLastLostAt = DateTime.Now
        End Sub
        Public Shared Function AllowCall() As Boolean
            Dim result As Boolean

            If ConnectionExist = False Then
                ' While disconnected, a call is allowed only once the timeout has expired.
                result = TimeoutExpires()
            Else
                result = True
            End If

            If result Then
                ' An allowed call marks the connection as existing again, so further calls pass
                ' until ConnectionLost is reported again.
                ConnectionExist = True
            End If

            Return result
        End Function
        Public Shared Function IsCommunicationException(ByVal exc As Exception) As Boolean
            If exc Is Nothing Then
                Return False
            Else
                ' ToString includes inner exceptions and stack text, so the marker text is found
                ' even when it comes from a wrapped exception.
                Return exc.ToString().Contains("Communication exception")
            End If
        End Function
    End Class

#Region "Debug functions"

    Private Sub DebugGuidAndTimeCreateSet()
        Try
            'SILO-207
            Dim guidString As String = System.Guid.NewGuid().ToString().Replace("-", "")
            Dim timeCreateString As String = System.DateTime.Now.ToString("HHmmss")
            _DebugGuidAndTimeCreate = String.Format("{0}_{1}", guidString, timeCreateString)
        Catch ex As Exception
            ' On failure a fixed marker string is stored, so the property still returns text.
            _DebugGuidAndTimeCreate = "DEBUG_DEBUGGUIDANDTIMECREATE_IF_ERROR"
        End Try
    End Sub

    Public ReadOnly Property DebugGuidAndTimeCreate As String
        Get
            Return _DebugGuidAndTimeCreate
        End Get
    End Property

    Private Function DebugGetString() As String
        Try
            ' Every line is indented by four spaces; the final Trim removes the first line's
            ' indent and the trailing newline.
            Dim prefix As String = New String(" "c, 4)
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine(prefix & DEBUG_GET_STRING_MARK)
            sb.AppendLine(prefix & String.Format("DebugGuidAndTimeCreate: {0}", DebugGuidAndTimeCreate))
            Dim isInAddinBeginShutdown As Boolean = Check_AddinModule_InAddinBeginShutdown(String.Empty)
            ' The shutdown line is added only when the check returns True.
            If isInAddinBeginShutdown Then
                sb.AppendLine(prefix & String.Format("IsInAddinBeginShutdown: {0}", isInAddinBeginShutdown.ToString()))
            End If
            Return sb.ToString().Trim()
        Catch exc As Exception
            ' The exception text is returned in place of the debug string, so callers building log
            ' text never get an exception from here.
            Return exc.ToString()
        End Try
    End Function

    Public Function Debug_IsPathOrNameContainsDocNumber(pathOrName As String, trackToLog As Boolean) As Boolean
        Try
            ' A null or empty path never matches.
            If String.IsNullOrEmpty(pathOrName) Then
                Return False
            End If

            If Not String.IsNullOrWhiteSpace(Debug_DocumentNumber) Then

                If pathOrName.Contains(Debug_DocumentNumber) Then
                    If trackToLog Then
                        Track("Debug_IsPathOrNameContainsDocNumber. Path or name: " & pathOrName & " contains debug document number: " & Debug_DocumentNumber)
                    End If
                    Return True
                End If
            End If
        Catch exc As Exception
        End Try

        Return False
    End Function

    Private ReadOnly Property Debug_DocumentNumber As String
        Get
            ' A cached nonblank value is returned at once; the debug file is read again only while
            ' the cached value is blank.
            If Not String.IsNullOrWhiteSpace(_Debug_DocumentNumber) Then
                Return _Debug_DocumentNumber
            End If
            Try
                Dim debugDocuNumber As String = String.Empty
                If Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_138154.txt") Then
                    debugDocuNumber = Fundamentals.Model.General.DebugGetFirstLineFromDebugFile(138154)
                End If

                If Not String.IsNullOrEmpty(debugDocuNumber) Then
                    _Debug_DocumentNumber = debugDocuNumber
                Else
                    _Debug_DocumentNumber = NO_DEBUG_DOC_NUMBER_STRING
                End If
                Return _Debug_DocumentNumber
            Catch exc As Exception
                _Debug_DocumentNumber = NO_DEBUG_DOC_NUMBER_STRING
            End Try

            If String.IsNullOrWhiteSpace(_Debug_DocumentNumber) Then
                _Debug_DocumentNumber = NO_DEBUG_DOC_NUMBER_STRING
            End If
            Return _Debug_DocumentNumber
        End Get
    End Property

    Private Sub DebugPowerPointAddTextBoxWithPath(presentation As PowerPoint.Presentation)
        Try
            Dim presFullName As String = presentation.FullName
            ' Slides are indexed from 1; a presentation with no slides throws, and the exception
            ' is tracked.
            Dim sld As Object = presentation.Slides(1)
            Dim ptxtPath As PowerPoint.Shape = Nothing
            For Each sphp As PowerPoint.Shape In sld.Shapes
                Dim shapeName As String = sphp.Name
                ' An existing box found by name is reused, so repeated calls update one text box
                ' instead of adding more.
                If shapeName = "GartaNiaDebugPathTextBox" Then
                    ptxtPath = sphp
                    Exit For
                End If
            Next
            If ptxtPath Is Nothing Then
                ' The new box sits at 20,20 and is 700 by 60 points.
                ptxtPath = sld.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, 20, 20, 700, 60)
                ptxtPath.Name = "GartaNiaDebugPathTextBox"
            End If

            ptxtPath.TextFrame.TextRange.Text = presFullName
        Catch exc As Exception
            Track("DebugPowerPointAddTextBoxWithPath failed. Exception: " & exc.ToString())
        End Try
    End Sub

#End Region

End Class

Class ExceptionHandler
    Public Shared IsEndPointNotFoundException As Boolean = False

    Public Sub OnThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        ' The flag is reset on every exception, so it shows only whether the latest one was an
        ' endpoint failure.
        IsEndPointNotFoundException = False

        If Not e.Exception.InnerException Is Nothing AndAlso e.Exception.InnerException.ToString().Contains("WebService.PerformAuthentication") AndAlso e.Exception.InnerException.ToString.Contains("UserNotFoundException") Then
            ' Authentication failures that name the missing-user exception are rethrown wrapped
            ' rather than shown in a dialog.
            Throw New Exception("WebService.PerformAuthentication", e.Exception.InnerException)
        ElseIf TypeOf (e.Exception) Is System.NullReferenceException AndAlso CType(e.Exception, System.NullReferenceException).StackTrace.Contains("DevComponents.DotNetBar.Validator.") AndAlso CType(e.Exception, System.NullReferenceException).StackTrace.Contains(".OnHandleCreated(EventArgs e)") = True Then
            ' Exception thrown from DevComponents control
        ElseIf Not e.Exception.InnerException Is Nothing AndAlso TypeOf e.Exception.InnerException Is System.ServiceModel.EndpointNotFoundException Then
            ' Endpoint-not-found errors set the shared flag and show a short unresponsive-server
            ' message instead of the full exception dialog.
            IsEndPointNotFoundException = True
            MyApplication.MsgBox_OldStyle(Label.GetLabel("@General_GartaNiaServerUnresponsive"), MsgBoxStyle.Critical, "GartaNia")
        Else
            ' All other exceptions are shown in a modal exception form, which is disposed once it
            ' closes.
            Dim form As Forms.ExceptionMessage = New Forms.ExceptionMessage(e.Exception)
            form.ShowDialog()
            form.Dispose()
        End If
    End Sub
End Class

Public Class DocumentVersionByPath
    Public Sub New(ByVal path As String, ByVal version As String)
        _Path = path
        _Version = version
    End Sub

    Public Property Path As String
    Public Property Version As String
End Class

''' <summary>
''' Presents a raw window handle as an IWin32Window, so it can be passed where WinForms expects one,
''' such as the owner of a dialog.
''' </summary>
Public Class WindowWrapper
    Implements IWin32Window
    Private _hwnd As IntPtr

    Public Sub New(ByVal handle As IntPtr)
        _hwnd = handle
    End Sub

    Public ReadOnly Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
        Get
            Return _hwnd
        End Get
    End Property
End Class

''' <summary>
''' A private constructor leaves only the shared method, so the class is never instantiated.
''' </summary>
Public NotInheritable Class NotifyFileChangedHelper
    Private Sub New()
    End Sub

#Region "windows API"

    Private Const SHCNE_CREATE As Integer = 2
    Private Const SHCNE_UPDATEITEM As Integer = &H2000
    Private Const SHCNE_UPDATEDIR As Integer = &H1000

    ''' <summary>
    ''' This flag tells the shell that the items are Unicode path strings, which matches the Unicode
    ''' CharSet of the import.
    ''' </summary>
    Private Const SHCNF_PATHW As UInt32 = 5

    <DllImport("shell32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Sub SHChangeNotify(ByVal wEventId As Integer,
                                      ByVal uFlags As UInt32,
                                      ByVal dwItem1 As String,
                                      ByVal dwItem2 As String)
    End Sub

#End Region

    ''' <summary>
    ''' Sends create and update-item shell notifications for the file, then an update-directory
    ''' notification for its parent folder if that folder exists. Failures are tracked, never
    ''' thrown.
    ''' </summary>
    Public Shared Sub NotifyFileChanged(filePath As String)
        If String.IsNullOrWhiteSpace(filePath) Then
            Return
        End If
        Try
            'SILO-1432
            SHChangeNotify(SHCNE_CREATE, SHCNF_PATHW, filePath, Nothing)
            SHChangeNotify(SHCNE_UPDATEITEM, SHCNF_PATHW, filePath, Nothing)
            Dim folderPath As String = System.IO.Path.GetDirectoryName(filePath)
            If Not String.IsNullOrWhiteSpace(folderPath) AndAlso System.IO.Directory.Exists(folderPath) Then
                SHChangeNotify(SHCNE_UPDATEDIR, SHCNF_PATHW, folderPath, Nothing)
            End If
        Catch exc As Exception
            GartaNia.Client.Common.MyApplication.Track("OneDriveSyncHelper.NotifyFileChanged failed for file: " & filePath & ". Exception: " & exc.ToString())
        End Try
    End Sub
End Class

Public Class InitializeAddIn
    Private Shared WithEvents BackgroundWorker As BackgroundWorker
    Private Shared WithEvents ServerCheckBackgroundWorker As BackgroundWorker
    Private Shared Server As String
    Private Shared _Provider As Fundamentals.Model.Provider
    Private Shared _Engine As OutlookComAddIn.Engine
    <CLSCompliant(False)>
    Public Shared Sub ServerCheckStart(ByVal serverURL As String, ByVal provider As Fundamentals.Model.Provider, ByVal engine As OutlookComAddIn.Engine, ByVal [async] As Boolean)
        Server = serverURL
        _Provider = provider
        _Engine = engine

        If [async] Then
            If ServerCheckBackgroundWorker Is Nothing OrElse ServerCheckBackgroundWorker.IsBusy = False Then
                ServerCheckBackgroundWorker = New System.ComponentModel.BackgroundWorker()
                ServerCheckBackgroundWorker.WorkerReportsProgress = False
                ServerCheckBackgroundWorker.RunWorkerAsync()
            End If
        Else
            ' In synchronous mode the retry loop runs on the caller's thread and blocks it until
            ' the check succeeds.
            ServerCheck_DoWork(Nothing, Nothing)
        End If
    End Sub
    Public Shared Function ServerCheckIsWorking() As Boolean
        If ServerCheckBackgroundWorker Is Nothing Then
            Return False
        Else
            Return ServerCheckBackgroundWorker.IsBusy
        End If
    End Function
    Private Shared Sub ServerCheck_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ServerCheckBackgroundWorker.DoWork
        ' Loops until loading, Logout and EnableCompleteSave all succeed. Each failure puts the
        ' exception text into the button tooltip and waits 10 seconds before the next try.
        Do
            Try
                ' A clone of the provider is used on each attempt.
                GartaNia.Fundamentals.Model.Integration.AutomaticFileCreation.LoadAll(_Provider.Clone)
                Logout()

                _Engine.EnableCompleteSave()
                Exit Do
            Catch ex As Exception
                Try
                    DisableButtons(ex.ToString())
                Catch
                End Try
            End Try
            Thread.Sleep(10000)
        Loop
    End Sub

    Private Shared Sub Logout()
        Try
            ' Unregistering happens only when the application is not marked as running.
            If Not MyApplication.IsRunning Then
                MyApplication.UnregisterRunningStatus(False)
            End If
        Catch exc As Exception
            ' The failure is logged through a cloned provider, which is disposed right after.
            Dim logProvider As Providers.WebService.Provider = MyApplication.Provider.Clone()
            LogException.LogFromOutlook(logProvider, exc.ToString(), True)
            If logProvider IsNot Nothing Then
                logProvider.Dispose()
            End If
            logProvider = Nothing
        End Try
    End Sub
    Public Shared Function IsWorking() As Boolean
        If BackgroundWorker Is Nothing Then
            Return False
        Else
            Return BackgroundWorker.IsBusy
        End If
    End Function
    Public Sub TryStartAddIn()
        ' A new worker starts only when none exists or the previous one has finished, so this
        ' method never starts a second run alongside a busy one.
        If BackgroundWorker Is Nothing OrElse BackgroundWorker.IsBusy = False Then
            BackgroundWorker = New System.ComponentModel.BackgroundWorker()
            BackgroundWorker.WorkerReportsProgress = False
            BackgroundWorker.RunWorkerAsync()
        End If
    End Sub
    Public Sub TryStopAddIn()
        ' An empty message clears the tooltip.
        DisableButtons("")
    End Sub
    Private Shared Sub DisableButtons(ByVal tooltipMessage As String)
        ' When the caption shows the load error, the button is simply enabled; otherwise the
        ' module decides whether to enable it and gets the given tooltip.
        If Engine._AddinModule.SaveToDNButton.Caption = "Error loading add-in" Then
            Engine._AddinModule.SaveToDNButton.Enabled = True
        Else
            If Not Engine._AddinModule Is Nothing Then
                Engine._AddinModule.EnableSaveToDNButtonIfNotLoading()
                Engine._AddinModule.SaveToDNButton.TooltipText = tooltipMessage
            End If
        End If
    End Sub

End Class
Class License
    Private Shared _License As GartaNia.Fundamentals.Model.License.License
End Class
