' The start's own steps that the MyApplication pieces call, written from those calls and from the
' Workflow Studio's start (the same server, login and provider steps): the server check, the login,
' the start-up log, the .dno shortcut of the command line and the windows the application keeps.
Imports System.Xml

Namespace My

    Partial Friend Class MyApplication

#Region "Windows"
        ''' <summary>The main window in front (set by the window itself).</summary>
        Public Property GartaNiaExplorer As UserInterface.Forms.GartaNiaExplorer
        Public Property TemplateExplorer As UserInterface.Forms.TemplateExplorerForm
        Public Property MetaFormsExplorer As UserInterface.Forms.MetaFormsExplorerForm
        Public Property AdministrationExplorer As UserInterface.Forms.AdministrationExplorer
        Public Property ActivateTemplateExplorer As Boolean
        ''' <summary>True while a tree node is being selected by code.</summary>
        Public Property IsNodeSelectWorks As Boolean

        Private IsFirstClientStart As Boolean
        Private HandleUnhandledExceptionWithNoMessage As Boolean
#End Region

#Region "Start-up log (/logmode)"
        Private Shared Function QueryPerformanceCounter(ByRef performanceCount As Long) As Boolean
            performanceCount = Stopwatch.GetTimestamp()
            Return True
        End Function

        ''' <summary>
        ''' Traces a start step with the time since the step before.
        ''' </summary>
        Private Sub LogStartUpInfo(text As String)
            Dim counter As Long
            QueryPerformanceCounter(counter)
            Dim elapsedMilliseconds As Double = (counter - LastPerformanceCounter) * 1000.0 / Stopwatch.Frequency
            LastPerformanceCounter = counter
            Trace.WriteLine(String.Format("GartaNia start: {0} (+{1:0} ms)", text, elapsedMilliseconds))
        End Sub

        Private Sub FinishLog()
            LogStartUpInfo("start finished")
            Trace.Flush()
        End Sub
#End Region

#Region "Server and login"
        ''' <summary>
        ''' Makes the provider of the configured server, without a user yet.
        ''' </summary>
        Private Sub CreateOnlineProvider()
            _Session = Fundamentals.Model.Session.WebServiceSession.Create()
            Provider = Fundamentals.Model.Providers.WebService.Provider.Create(_Session)
            Fundamentals.Model.Provider.SharedOnlineProvider = Provider
            Fundamentals.Model.Settings.SharedProvider = Provider
            GartaNia.Client.WebService.WSRequest.Provider = Provider
            AddHandlersToProvider()
        End Sub

        Private Sub AddHandlersToProvider()
            ' The events are Shared: a handler is added once, however often the providers are made.
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.SecurityExceptionOccured, AddressOf OnSecurityExceptionOccured
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.ServerUnableToStart, AddressOf OnServerUnableToStart
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.SoapExceptionOccured, AddressOf OnSoapExceptionOccured
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.UserExceptionOccured, AddressOf OnUserExceptionOccured
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.WebServerOffline, AddressOf OnWebServerOffline
            AddHandler Fundamentals.Model.Providers.WebService.Provider.SecurityExceptionOccured, AddressOf OnSecurityExceptionOccured
            AddHandler Fundamentals.Model.Providers.WebService.Provider.ServerUnableToStart, AddressOf OnServerUnableToStart
            AddHandler Fundamentals.Model.Providers.WebService.Provider.SoapExceptionOccured, AddressOf OnSoapExceptionOccured
            AddHandler Fundamentals.Model.Providers.WebService.Provider.UserExceptionOccured, AddressOf OnUserExceptionOccured
            AddHandler Fundamentals.Model.Providers.WebService.Provider.WebServerOffline, AddressOf OnWebServerOffline
        End Sub

        ''' <summary>
        ''' True when the configured server answers and serves the current user.
        ''' </summary>
        Private Function CheckWebServer() As Boolean
            If _Provider Is Nothing Then
                CreateOnlineProvider()
            End If
            Dim exceptionText As String = String.Empty
            If Provider.CheckWebServer(exceptionText) <> Fundamentals.Model.Providers.WebService.Provider.CheckWebServerResult.Available Then Return False
            Return Provider.CurrentUser IsNot Nothing
        End Function

        ''' <summary>
        ''' Asks for the user and password (always when showLoginForm, else only when the last login
        ''' cannot be used again) and makes the providers for that user. Without a login the program ends.
        ''' </summary>
        Private Sub CheckLoginMode(showLoginForm As Boolean, isStartUp As Boolean)
            If Not showLoginForm AndAlso LastUsedLoginInfo IsNot Nothing Then
                Return
            End If
            If isStartUp Then
                GartaNia.Client.SplashScreen.DoHideSplashScreen()
            End If
            IsLoginFormShown = True
            ' Until a user has logged on there is no shared provider: the login form's provider sends
            ' its own account and password (a shared one would send its credentials instead).
            Fundamentals.Model.Provider.SharedOnlineProvider = Nothing
            ' A wrong account or password is the login form's to report (it stays open); the handler that
            ' ends the program on a user exception comes back with the user's providers.
            RemoveHandler Fundamentals.Model.Providers.WebService.Provider.UserExceptionOccured, AddressOf OnUserExceptionOccured
            Dim login As New LoginForm(False, LastUsedLoginInfo)
            Dim result As DialogResult = login.ShowDialog()
            IsLoginFormShown = False
            If result <> DialogResult.OK Then
                End
            End If
            RecreateProvidersForUser(login.User, login.User.Account, login.PasswordText, login.EntraIDProvider)
        End Sub

        ''' <summary>
        ''' Logs on again through the login form (after a log-off).
        ''' </summary>
        Public Sub LoginUsingLoginForm()
            CheckLoginMode(True, False)
        End Sub

        ''' <summary>
        ''' Makes the online and offline providers anew for user.
        ''' </summary>
        Public Sub RecreateProvidersForUser(user As Fundamentals.Model.Users.User, userName As String, password As String, entraIdProvider As Object)
            FixLoggedUser(user, userName, password)
            _Session = Fundamentals.Model.Session.WebServiceSession.Create()
            GartaNia.ApplicationContext.CreateWebServerApplicationContext(GetCurrentWebServer(), GetCurrentCustomWebServer())
            Provider = Fundamentals.Model.Providers.WebService.Provider.Create(_Session, user, userName, password)
            Fundamentals.Model.Provider.SharedOnlineProvider = Provider
            Fundamentals.Model.Settings.SharedProvider = Provider
            GartaNia.Client.WebService.WSRequest.Provider = Provider
            AddHandlersToProvider()
            RecreateOfflineProvider()
            Fundamentals.Model.Provider.SharedOfflineProvider = OfflineProvider
            Fundamentals.Model.LinkedPicture.OfflineProvider = OfflineProvider
        End Sub

        ''' <summary>
        ''' Forgets the last login, so the next start asks for it.
        ''' </summary>
        Private Sub ResetLastUsedLoginInfo()
            LastUsedLoginInfo = Nothing
        End Sub

        ''' <summary>
        ''' Shows the dialog that reports the unreachable server; Retry, Ignore (work offline) or Cancel.
        ''' </summary>
        Private Function ShowRetryDialog(dialog As Form) As DialogResult
            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Return dialog.ShowDialog()
        End Function

        ''' <summary>
        ''' Asks the user for the licence key; the key is then checked like any stored key.
        ''' </summary>
        Private Function InputLicenseKey() As String
            GartaNia.Client.SplashScreen.DoHideSplashScreen()
            Return InputBox("License key:", "License management")
        End Function

        ''' <summary>
        ''' False when every licensed concurrent user is already logged on.
        ''' </summary>
        Private Function CheckLicenseCountConcurentUsers() As Boolean
            Try
                Dim countLicensedUsers As Integer = Fundamentals.Model.Settings.SynchronizeCountConcurentUsers(Provider)
                Dim countActiveUsersText As String = Fundamentals.Model.License.License.GetCountOtherActiveUsers(Provider, Provider.Session.Guid.ToString)
                Dim countActiveUsers As Integer
                If String.IsNullOrEmpty(countActiveUsersText) OrElse Not Integer.TryParse(countActiveUsersText, countActiveUsers) Then
                    Return False
                End If
                Return countLicensedUsers > countActiveUsers
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region

#Region ".dno shortcut"
        ''' <summary>The document that the .dno shortcut of the command line names.</summary>
        Public Shared Property DocumentByDNO As Fundamentals.Model.Document
        ''' <summary>True when that document lies in a template folder.</summary>
        Public Property DocumentByDNO_IsTemplate As Boolean

        ''' <summary>
        ''' Reads the item of a .dno file: recordId, number, case, parentId and type.
        ''' </summary>
        Friend Shared Function DocumentByDNO_GetDNOAttributes(pathToDNOFile As String, ByRef id As Integer, ByRef number As String,
                                                              ByRef [case] As String, ByRef parentId As Integer, ByRef type As String) As Boolean
            Try
                Dim dno As New XmlDocument()
                dno.Load(pathToDNOFile)
                Dim item As XmlElement = TryCast(dno.SelectSingleNode("/gartania/item"), XmlElement)
                If item Is Nothing Then Return False
                Integer.TryParse(item.GetAttribute("recordId"), id)
                number = item.GetAttribute("number")
                [case] = item.GetAttribute("case")
                Integer.TryParse(item.GetAttribute("parentId"), parentId)
                type = item.GetAttribute("type")
                Return True
            Catch ex As XmlException
                Return False
            Catch ex As IO.IOException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Loads the document of the .dno file that the command line names (none when it names none).
        ''' </summary>
        Public Sub DocumentByDNO_LoadByCommandLine(commandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
            Dim pathToDNOFile As String = PathToDnoFileFromCommandLine(commandLines)
            If String.IsNullOrEmpty(pathToDNOFile) Then Return
            DocumentByDNO = DocumentByDNO_GetByDNOShortcut(pathToDNOFile)
            DocumentByDNO_IsTemplate = DocumentByDNO IsNot Nothing AndAlso
                (DocumentByDNO.ParentType = Fundamentals.Enums.NodeType.TemplateFolder OrElse DocumentByDNO.ParentType = Fundamentals.Enums.NodeType.Template)
        End Sub
#End Region

#Region "Working folders"
        ''' <summary>
        ''' Empties the client's temporary folder.
        ''' </summary>
        Private Sub ClearDirectories()
            ClearDirectory(GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp())
        End Sub

        ''' <summary>
        ''' Deletes the files and folders under path; what is in use stays.
        ''' </summary>
        Private Shared Sub ClearDirectory(path As String)
            If String.IsNullOrEmpty(path) OrElse Not IO.Directory.Exists(path) Then Return
            For Each filePath As String In IO.Directory.GetFiles(path)
                Try
                    IO.File.Delete(filePath)
                Catch ex As IO.IOException
                Catch ex As UnauthorizedAccessException
                End Try
            Next
            For Each directoryPath As String In IO.Directory.GetDirectories(path)
                Try
                    IO.Directory.Delete(directoryPath, True)
                Catch ex As IO.IOException
                Catch ex As UnauthorizedAccessException
                End Try
            Next
        End Sub
#End Region

    End Class

End Namespace
