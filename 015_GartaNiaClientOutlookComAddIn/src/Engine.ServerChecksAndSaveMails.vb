' Checks whether the add-in may save Outlook mails to the GartaNia server, then runs the save
' wizard. A licence check and a version check decide whether work may go ahead.
' CheckServerVersion() caches the result of UpdateExists. In login mode UpdateExists compares the
' local GartaNia.exe version with the version the server reports; otherwise it looks for a newer
' executable in a hotfix directory. SaveInGartaNiaButton_Click is the button entry point: without
' a connection it starts background threads for authentication and progress, otherwise it hands
' over to the Outlook or other-Office save path. StartWizard saves the given mails through
' SaveMails, loads the accepted ones into the shared Wizard, shows it modally and logs out
' afterwards.
Imports ADV_API.clsADV_Mail
Imports Microsoft.Win32
Imports System.Web.Services.Protocols
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.Office.Core
Imports [DeleGate]
Imports System.Runtime.InteropServices
Imports MapiLib
Imports System.Reflection
Imports Language
Imports GartaNia.Functions.WebService
Imports GartaNia.GartaNiaEnvironments
Imports GartaNia.WebService
Imports GartaNia.Client.Common.MyClient
Imports StringHelperFunctions
Imports System.Xml.Schema
Imports AddinExpress.OL
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.WebServiceClient
Imports GartaNia.Fundamentals.Model.Log
Imports System.Threading
Imports System.Deployment.Application
Imports System.ComponentModel
Imports GartaNia.Client.Controls

Imports GartaNia.Functions.JoinEMail

Partial Public Class Engine

#Region "Fields"

#Region "Internal declarations"

#End Region

#End Region

    ''' <summary>
    ''' Returns False when other active sessions already use up the licensed number of concurrent
    ''' users. The server sends the other-user count as a string, and a non-numeric reply leaves the
    ''' count at 0. Example: with a licence of 5, a reply of "4" gives 5 &lt;= 4 false, so the
    ''' result is True; a reply of "5" gives False.
    ''' </summary>
    Public Shared Function CheckLicenseCountConcurentUsers() As Boolean
        Track("CheckLicenseCountConcurentUsers - START")

        Track("CheckLicenseCountConcurentUsers. SynchronizeCountConcurentUsers - START")
        Dim countLicenceConcurentUsers As Integer = Fundamentals.Model.Settings.SynchronizeCountConcurentUsers(Provider)
        Track("CheckLicenseCountConcurentUsers. SynchronizeCountConcurentUsers - END")

        Track("Security_GetCountOtherActiveUsers - START")
        Dim countActiveUser1 As String = Fundamentals.Model.License.License.GetCountOtherActiveUsers(Provider, Provider.Session.Guid.ToString)
        Dim countActiveUser As Integer
        If IsNumeric(countActiveUser1) Then
            countActiveUser = CInt(countActiveUser1)
        End If
        Track("Security_GetCountOtherActiveUsers - END")

        If countLicenceConcurentUsers <= countActiveUser Then
            Return False
        End If

        Return True
    End Function

#Region "Validation Email"

    ''' <summary>
    ''' Returns True as soon as one selected item passes OutlookMail.IsTypeOfItemValid. No active
    ''' explorer, an empty selection or any COM exception gives False.
    ''' </summary>
    Public Function IsAtLeastOneEmailSelected() As Boolean
        Dim explorer As Microsoft.Office.Interop.Outlook.Explorer = Nothing
        Dim selection As Microsoft.Office.Interop.Outlook.Selection = Nothing

        Try

            explorer = Me.OutlookApp.ActiveExplorer
            If explorer Is Nothing Then Return False

            selection = explorer.Selection
            If selection Is Nothing Then Return False
            If selection.Count = 0 Then Return False

            ' Outlook's Selection collection is 1-based, so the loop runs from 1 to Count.
            For i = 1 To selection.Count
                Dim item As Object = selection.Item(i)
                If OutlookMail.IsTypeOfItemValid(item) Then
                    ' The matching item is released here because the Return skips the release
                    ' further down in the loop.
                    Marshal.ReleaseComObject(item)
                    Return True
                End If
                If item IsNot Nothing Then
                    Marshal.ReleaseComObject(item)
                End If
            Next
            Return False

        Catch
            Return False
        Finally
            ' Finally releases selection and explorer on every exit path, including the early
            ' returns above.
            If selection IsNot Nothing Then
                Marshal.ReleaseComObject(selection)
            End If
            If explorer IsNot Nothing Then
                Marshal.ReleaseComObject(explorer)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Counts the selected items that fail IsTypeOfItemValid and builds a user message from the
    ''' first one's subject. Returns True when at least one such item was found. message is cleared
    ''' first, so the caller never sees an earlier value.
    ''' </summary>
    Public Function IsAtLeastOneItemUnsupported(ByRef message As String) As Boolean
        Dim explorer As Microsoft.Office.Interop.Outlook.Explorer = Nothing
        Dim selection As Microsoft.Office.Interop.Outlook.Selection = Nothing
        Dim invalidCounter As Integer = 0
        Dim subject As String = String.Empty
        message = String.Empty
        Try

            explorer = Me.OutlookApp.ActiveExplorer
            If explorer Is Nothing Then Return False

            selection = explorer.Selection
            If selection Is Nothing Then Return False
            If selection.Count = 0 Then Return False

            For i = 1 To selection.Count
                Dim item As Object = selection.Item(i)
                If Not OutlookMail.IsTypeOfItemValid(item) Then
                    invalidCounter = invalidCounter + 1
                    If invalidCounter = 1 Then
                        Try
                            ' The item's Outlook type is unknown here, so Subject is read by late
                            ' binding. If Subject cannot be read, subject stays empty and the item
                            ' is still counted.
                            subject = CType(item.GetType.InvokeMember("Subject", _
                                                                      BindingFlags.GetProperty, _
                                                                      Nothing, _
                                                                      item, _
                                                                      Nothing), String)
                        Catch ex As Exception
                        End Try
                    End If

                End If
                If Not item Is Nothing Then
                    Marshal.ReleaseComObject(item)
                End If
            Next

            ' Example: three unsupported items give the plural label with the first subject and
            ' "2" for the others; exactly one gives the single-item label; none leaves message
            ' empty.
            Select Case invalidCounter
                Case 0
                    message = String.Empty
                Case 1
                    message = GartaNia.Fundamentals.Label.GetLabel("@Outlook_ItemsWillNotBeArchived", subject)
                Case Else
                    message = GartaNia.Fundamentals.Label.GetLabel("@Outlook_ItemTypesNotSupported", _
                                                      subject, (invalidCounter - 1).ToString())
            End Select

            Return (invalidCounter > 0)

        Catch
            ' On a COM failure the message may still be empty, while the count reached so far
            ' decides the result.
            Return (invalidCounter > 0)
        Finally
            If selection IsNot Nothing Then
                Marshal.ReleaseComObject(selection)
            End If
            If explorer IsNot Nothing Then
                Marshal.ReleaseComObject(explorer)
            End If
        End Try
    End Function

#End Region

#Region "CheckServerVersion"

    ''' <summary>
    ''' Returns True when no client update is needed. If an update exists, the compatibility warning
    ''' is shown unless silentMode is set, and False is returned. Exceptions that UpdateExists
    ''' throws, such as the wrapped authentication failure, are passed on to the caller.
    ''' </summary>
    Public Function CheckServerVersion(ByVal silentMode As Boolean) As Boolean
        Track("CheckServerVersion - ENTER")

        If Not Me.UpdateExists Then
            Return True
        End If

        If Not silentMode Then
            GartaNia.Client.Common.MyApplication.MsgBox_OldStyle(GartaNia.Fundamentals.Label.GetLabel("@General_OutlookAddInNotCompatible"), MsgBoxStyle.Exclamation, Nothing)
        End If

        Return False
    End Function

#End Region

    ''' <summary>
    ''' Re-runs the silent version check only when more than two hours have passed since the last
    ''' one, and keeps the result in ServerCheckOK. Between checks the cached result is reused. A
    ''' failed result shows the warning on every call, so each save attempt tells the user again.
    ''' </summary>
    Public Function CheckServerVersion() As Boolean

        If (DateTime.Now.Subtract(ServerCheckLastDate).TotalHours > 2) Then
            ServerCheckLastDate = DateTime.Now
            ServerCheckOK = CheckServerVersion(True)
        End If

        If Not ServerCheckOK Then
            GartaNia.Client.Common.MyApplication.MsgBox_OldStyle(GartaNia.Fundamentals.Label.GetLabel("@General_OutlookAddInNotCompatible"), MsgBoxStyle.Exclamation, Nothing)
            Return False
        End If

        Return True
    End Function

#Region "UpdateExists"

    ''' <summary>
    ''' Ueberprueft, ob es fuer den Client eine Hotfix Version auf dem Server gibt
    ''' </summary>
    Private Function UpdateExists() As Boolean
        Track("UpdateExists - START")

        ' In login mode the local executable is compared with the version the server reports;
        ' outside login mode the hotfix directory is checked instead.
        If Common.MyApplication.IsLoginMode Then

            Track("UpdateExists - IsLoginMode")

            Try
                ' CodeBase is a file URI, and UriBuilder.Path keeps percent escapes, so the
                ' escapes for space, brackets, angle brackets and braces are undone by hand. "%25"
                ' is replaced last, so an escaped percent such as "%2520" ends as "%20" rather
                ' than a space.
                Dim codeBasePath As String = System.Reflection.Assembly.GetCallingAssembly.CodeBase
                Dim aPath As New UriBuilder(codeBasePath)
                Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(Path.Combine(Path.GetDirectoryName(aPath.Path), _
                                                                                    "GartaNia.exe").Replace("%20", " ").Replace("%5B", "[").Replace("%5D", "]").Replace("%3C", "<").Replace("%3E", ">").Replace("%7B", "{").Replace("%7D", "}").Replace("%25", "%"))

                Dim versionClient As New Version(info.FileVersion)
                Dim versionServer As New Version(GartaNia.Fundamentals.Model.General.Check_ServerFileVersion(Common.MyApplication.Provider))
                Return versionServer.Major <> versionClient.Major _
                    OrElse versionServer.Minor <> versionClient.Minor _
                    OrElse versionServer.Build <> versionClient.Build

            Catch ex As Exception

                Track("UpdateExists. Error: " + ex.ToString)

                ' An authentication failure for an unknown user is rethrown in a wrapper so
                ' callers can react to it. Every other error is only tracked, and the method falls
                ' through to return False.
                If Not ex.InnerException Is Nothing AndAlso _
                   ex.InnerException.ToString().Contains("WebService.PerformAuthentication") AndAlso _
                   ex.InnerException.ToString.Contains("UserNotFoundException") Then
                    Throw New Exception("WebService.PerformAuthentication", ex.InnerException)
                End If

            End Try

        Else

            Track("UpdateExists - NOT IsLoginMode")

            Return CheckForClientHotfix()

        End If

        Return False


    End Function

#End Region

#Region "Check Client HotfFix"

    ''' <summary>
    ''' Das Verzeichnis auf dem Server ermitteln, welches die aktuellen Client-Dateien enthält
    ''' </summary>
    Private Function CheckForClientHotfix() As Boolean
        ' Asks the web service for the hotfix directory and reports an update when the
        ' GartaNia.exe stored there differs from the local one.
        Track("Engine - CheckForClientHotfix")

        Dim hotfixLocation As String = String.Empty
        Try

            ' Outside login mode the current web server's URL is used, in login mode the custom
            ' web server's URL. Any service error leaves the location empty.
            If Not GartaNia.Client.Common.MyApplication.IsLoginMode Then

                Track("GartaNia.ApplicationContext.CurrentWebServer is Nothing: " + (GartaNia.ApplicationContext.CurrentWebServer Is Nothing).ToString())

                Using ws As New GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentWebServer.Url)
                    hotfixLocation = ws.ClientLocation()
                End Using

            Else

                Using ws As New GartaNiaServiceClient(GartaNia.ApplicationContext.CurrentCustomWebServer.Url)
                    hotfixLocation = ws.ClientLocation()
                End Using

            End If

        Catch ex As Exception
            Track("CheckForClientHotfix. Error: " + ex.ToString)
            hotfixLocation = String.Empty
        End Try

        ' No location, a missing directory or no GartaNia.exe in it all count as no update.
        If hotfixLocation Is Nothing OrElse hotfixLocation.Length = 0 Then
            Return False

        End If
        Try

            If Not Directory.Exists(hotfixLocation) Then
                Return False

            End If
            Dim hotfixDirectory As New DirectoryInfo(hotfixLocation)
            Dim exeFoundOnServer As Boolean = False

            For Each file As FileInfo In hotfixDirectory.GetFiles()
                If (file.Name = "GartaNia.exe") Then
                    exeFoundOnServer = True
                    ' The local executable is looked up next to the executing assembly, using the
                    ' LocalPath of its CodeBase URI. It is compared with the server copy on Major,
                    ' Minor and Build, as in UpdateExists.
                    Dim currentFullName As String = Path.Combine(Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath), "GartaNia.exe")
                    Dim infoClient As FileVersionInfo = FileVersionInfo.GetVersionInfo(currentFullName)
                    Dim versionClient As New Version(infoClient.FileVersion)

                    Dim infoServer As FileVersionInfo = FileVersionInfo.GetVersionInfo(file.FullName)
                    Dim versionServer As New Version(infoServer.FileVersion)

                    If versionServer.Major <> versionClient.Major OrElse versionServer.Minor <> versionClient.Minor OrElse versionServer.Build <> versionClient.Build Then

                        Return True
                    End If
                End If
            Next


            If Not exeFoundOnServer Then
                Return False
            End If
        Catch ex As Exception

            ' File or version errors are tracked, logged to the server and then treated as no
            ' update.
            Track("CheckForClientHotFIx. Error2: " + ex.ToString)
            Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex, False)
            Return False
        End Try

        Return False
    End Function

#End Region

    Private Sub AddImportInvoiceCategory()
    End Sub
    ''' <summary>
    ''' StartWizard wird von verschiedenen Stellen aufgerufen.
    ''' </summary>
    <STAThread()> _
    Private Function StartWizard(ByVal emailMessage As Fundamentals.Model.GartaNiaObjectList(Of OutlookMail), _
                                 ByVal windowState As Microsoft.Office.Interop.Outlook.OlWindowState, _
                                 ByVal isCancelEmptyAddress As Boolean, _
                                 ByVal isSend As Boolean, _
                                 ByVal isOpenedEmail As Boolean) _
                                 As Boolean

        _Wizard = Nothing

        Track("StartWizard. CheckServerVersion - START")
        ' The cached version check runs first, so an incompatible client stops before any mail is
        ' saved.
        If Not CheckServerVersion() Then
            Return False
        End If

        GartaNia.GartaNiaEnvironments.SetDefaultSystemLog(GartaNia.SystemLogType.Gartania_AddIn)

        Try
            ' Clearing the users' language cache is best effort; a failure here does not stop the
            ' wizard.
            Fundamentals.Cache.UsersLanguagesCache.Clear()
        Catch ex As Exception
        End Try

        Dim saveChanged As Boolean = False

        Dim selectedCategory As String = String.Empty

        ' DPI awareness for the thread is taken from the active window before the dialog is shown,
        ' so its scaling matches the host window.
        DPIAwareAPI.SetThreadDPIContext(GetActiveWindow())

        ' The whole save flow runs only when Wizard yields an instance; otherwise saveChanged
        ' stays False and False is returned.
        If Me.Wizard IsNot Nothing Then
            Try

                Dim errorMessage As String = String.Empty

                Wizard.Enabled = True

                Wizard.ClearEmail()

                Dim suggestionList As New List(Of String)

                Track("StartWizard. SaveEmails -  START")
                ' Only mails that SaveMail accepted are added to the wizard. Messages from
                ' rejected mails are joined into errorMessage and passed to the wizard below. For
                ' sent mails, each address is also collected as a contact suggestion.
                For Each ma As OutlookMail In SaveMails(emailMessage, errorMessage)
                    Try
                        ' Tracking is wrapped on its own because reading the EmailKey items can
                        ' throw, and a logging failure must not stop the mail from being added.
                        Track(String.Format("ENGINE - Add Email to Wizard, subject = {0}, keyNewStyle = {1}, keyOldStyle = {2}", ma.Subject, ma.EmailKey.Item(0), ma.EmailKey.Item(1)))
                    Catch ex As Exception
                        Track("ENGINE - Add Email to Wizard failed: " + ex.ToString)
                    End Try

                    Wizard.AddEmail(ma)

                    If isSend Then
                        suggestionList.Add(ma.EmailAddress)
                    End If

                Next
                Track("StartWizard. SaveEmails -  END")

                SaveSuggestedContactList(suggestionList)
                Wizard.ErrorMessage = errorMessage
                Wizard.[Error] = Me.[Error]
                Wizard.LdapException = Me.LdapException
                Wizard.IsSend = isSend
                isCancelEmptyAddress = False
                Track("StartWizard. Wizard.Email - LOOP START")
                ' Empty addresses are set to String.Empty, so later code never meets Nothing for
                ' EmailAddress.
                For Each dnmsg As Common.ImportOutlookMessages.Mail In Wizard.GetEmail
                    If isCancelEmptyAddress _
                        AndAlso String.IsNullOrEmpty(dnmsg.EmailAddress) _
                        AndAlso OutlookMail.CanBeSent(dnmsg.Email) Then
                        GartaNia.Client.Common.MyApplication.MsgBox_OldStyle(Label.GetLabel("@AddinModule_EmailISNotSpecified"), MsgBoxStyle.Exclamation, Label.GetLabel("@Outlook_EmailIsEmpty"))
                        Return False
                    End If
                    If String.IsNullOrEmpty(dnmsg.EmailAddress) Then dnmsg.EmailAddress = String.Empty
                Next
                Track("StartWizard. Wizard.Email - LOOP END")
                Track("StartWizard. _IsWindowStateChangePossible: " + _IsWindowStateChangePossible.ToString)

                ' If the explorer is minimized, it is restored to the captured state, or maximized
                ' when that state was itself minimized; then the state is applied again. Example:
                ' a captured olMinimized with a minimized explorer sets both the window and
                ' windowState to olMaximized. Errors are ignored because the active window may not
                ' be an Explorer.
                If _IsWindowStateChangePossible Then
                    Try
                        If CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMinimized Then
                            If Not windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMinimized Then
                                CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = windowState
                            Else
                                CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMaximized
                                windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMaximized
                            End If
                        End If
                        CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = windowState
                    Catch ex As Exception
                    End Try
                End If

                Try
                    Track("StartWizard. CreateCategory")
                Catch ex As Exception
                    Track("StartWizard. CreateCategory. Error: " + ex.ToString)
                    LogException.LogFromOutlook(Provider, ex.ToString, True)
                End Try

                Try
                    Track("StartWizard. Wizard.ShowDialog - START")
                    Wizard.ClearFileTreeViewSelection()
                    ' Any dialog result other than Cancel counts as a save, so the method returns
                    ' True.
                    If Wizard.ShowDialog <> System.Windows.Forms.DialogResult.Cancel Then
                        saveChanged = True
                    End If

                Catch ex As Exception
                    Track("StartWizard. Wizard.ShowDialog Error: " + ex.ToString)
                    LogException.LogFromOutlook(Provider, ex.ToString, True)
                End Try

                ' The same restore runs again after the dialog closes, using windowState as
                ' possibly updated above.
                If _IsWindowStateChangePossible Then
                    Try
                        If CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMinimized Then
                            If Not windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMinimized Then
                                CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = windowState
                            Else
                                CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMaximized
                                windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olMaximized
                            End If
                        End If
                        CType(OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState = windowState
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                ' On an unexpected error the session is logged out, the error is logged to the
                ' server and the exception is rethrown. Finally also logs out on normal
                ' completion.
                Track("StartWizard. Final Error: " + ex.ToString)
                Logout()
                LogException.LogFromOutlook(Provider, ex.ToString, True)
                Throw ex
            Finally
                Logout()
            End Try
        End If

        Return saveChanged

    End Function

    ''' <summary>
    ''' Creates a named Outlook category through late binding on an Outlook.Application object; this
    ''' is skipped for demo licences. The major version is parsed from the text before the first
    ''' dot. An empty or non-numeric version leaves 0 and returns early, as does any major version
    ''' below 12.
    ''' </summary>
    Private Sub CreateCategory(ByVal categoryName As String)
        If DemoLicense Then Return ' Keine Kategorie in Demo Version

        Dim outlook As Object
        Dim outlookType As Type = Type.GetTypeFromProgID("Outlook.Application")

        outlook = Activator.CreateInstance(outlookType)

        Dim stringVersion As String = outlookType.InvokeMember("Version", BindingFlags.GetProperty, Nothing, outlook, Nothing).ToString()
        Dim versionNumber As Integer = 0
        If Not String.IsNullOrEmpty(stringVersion) Then
            Integer.TryParse(stringVersion.Split(CChar("."))(0), versionNumber)
        End If

        If versionNumber < 12 Then
            Return
        End If

        Dim categories As Object
        Dim session As Object = outlookType.InvokeMember("Session", BindingFlags.GetProperty, Nothing, outlook, Nothing)
        categories = session.GetType.InvokeMember("Categories", _
                                                  BindingFlags.GetProperty, _
                                                  Nothing, _
                                                  session, _
                                                  Nothing)
        Dim categoryCount As Integer = CInt(categories.GetType.InvokeMember("Count", _
                                                                            BindingFlags.GetProperty, _
                                                                            Nothing, _
                                                                            categories, _
                                                                            Nothing))

        ' Categories.Item returns Nothing when no category has that name, so Add is called only
        ' when it is missing. An Add failure is logged to the server instead of being thrown.
        Dim categoryExist As Object = categories.GetType.InvokeMember("Item", _
                                                                      BindingFlags.GetProperty, _
                                                                      Nothing, _
                                                                      categories, _
                                                                      New Object() {categoryName})

        If categoryExist Is Nothing Then
            Try
                categories.GetType.InvokeMember("Add", _
                       BindingFlags.InvokeMethod, _
                       Nothing, _
                       categories, _
                       New Object() {categoryName, 1})

            Catch ex As Exception
                Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each mail is passed to SaveMail, the first with the LDAP check. A failing mail is left out and
    ''' its message is appended with "; ", e.g. "text; ".
    ''' </summary>
    Private Function SaveMails(ByVal email As Fundamentals.Model.GartaNiaObjectList(Of OutlookMail), ByRef errorMessage As String) As Fundamentals.Model.GartaNiaObjectList(Of OutlookMail)

        ' errorMessage is reset, so it reports only the failures from this call; with two failing
        ' mails it reads "a; b; ".
        errorMessage = ""
        Dim result As New Fundamentals.Model.GartaNiaObjectList(Of OutlookMail)
        Dim isFirst As Boolean = True
        For Each ma As OutlookMail In email
            Dim anyMessage As String = ""
            ma.SaveMail(Me.OutlookApp, isFirst, anyMessage)
            Track("SaveMails. ErrorMessageItem: " + anyMessage)
            ' isFirst is cleared after the first mail whether or not that mail saved, so the
            ' first-mail treatment happens once per call.
            isFirst = False
            If String.IsNullOrEmpty(anyMessage) Then
                result.Add(ma)
            Else
                errorMessage &= anyMessage + "; "
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' The message is followed by two line breaks and errorMessage, then written with the given
    ''' entry type; eventID and category default to 0.
    ''' </summary>
    Private Sub WriteToLog(message As String, entryType As EventLogEntryType, Optional eventID As Integer = 0, Optional category As Short = 0)
        Dim errorMessage As String = String.Empty

        ' Logs a message via EventViewerLog Functions, not GartaNia.Fundamentals logs
        GartaNia.Functions.EventViewerLog.WriteEventViewerLog(RESSOURCE_NAME, message & vbCrLf & vbCrLf & errorMessage, entryType, eventID, category)
    End Sub

#Region "Button Actions"

    ''' <summary>
    ''' Calls CheckUserPresentInGartaNia only on the first read and caches the answer in the
    ''' nullable field; later reads return the stored value.
    ''' </summary>
    Private ReadOnly Property UserPresentInGartaNia As Boolean

        Get
            If Not _UserPresentInGartaNia.HasValue Then
                _UserPresentInGartaNia = CheckUserPresentInGartaNia()
            End If
            Return _UserPresentInGartaNia.Value
        End Get
    End Property
    ''' <summary>
    ''' Button 'Save in GartaNia'
    ''' </summary>
    Public Sub SaveInGartaNiaButton_Click()
        ' Captures the Outlook window state, makes sure a connection exists, then saves either
        ' from Outlook or from another Office host.
        Dim windowState As Microsoft.Office.Interop.Outlook.OlWindowState
        Dim hostType As AddinExpress.MSO.ADXOfficeHostApp
        hostType = CType(CInt(_AddinModule.HostApplicationType), AddinExpress.MSO.ADXOfficeHostApp)
        If (hostType = (AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook)) Then
            ' If the active window cannot be cast to an Explorer, for example when an Inspector is
            ' active, a normal window is assumed and window-state changes are turned off.
            Try
                windowState = CType(Me.OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState
            Catch ex As Exception
                windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olNormalWindow
                _IsWindowStateChangePossible = False
            End Try
        End If
        ' When the server check or the user lookup fails and no connection exists yet, the save is
        ' deferred. One thread shows progress and waits for the connection, another authenticates,
        ' and the handler returns at once. If a connection is already established, the save goes
        ' on despite the failed check.
        If Not Me.CheckServerState(ConnectionCheckMode.Async) OrElse Not Me.CheckUserPresentInGartaNia() Then
            If Not Me.ConnectionEstablished Then
                Me.ForceConnection = True
                Dim stProgress As New System.Threading.Thread(Sub() Me.ShowEmailInformationAsync(hostType, True))
                ' Both threads are set to STA because they work with UI and COM objects.
                stProgress.SetApartmentState(System.Threading.ApartmentState.STA)
                stProgress.Start()
                Dim stConnection As New System.Threading.Thread(Sub() Me.AuthenticationAsync(False))
                stConnection.SetApartmentState(System.Threading.ApartmentState.STA)
                stConnection.Start()
                Exit Sub
            End If
        End If
        If (hostType = AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook) Then
            ' The flag is set back to True before the state is read again, so an earlier failed
            ' read does not keep window changes turned off.
            Me._IsWindowStateChangePossible = True
            Try
                windowState = CType(Me.OutlookApp.ActiveWindow, Microsoft.Office.Interop.Outlook.Explorer).WindowState
            Catch ex As Exception
                windowState = Microsoft.Office.Interop.Outlook.OlWindowState.olNormalWindow
                Me._IsWindowStateChangePossible = False
            End Try
            Me.SaveFromOutlook(windowState, False, False, True, False)
        Else
            Me.SaveFromOfficeApplication(hostType)
        End If
    End Sub

    ''' <summary>
    ''' Waits on a background thread until the connection is established, polling every 200 ms, and
    ''' stops if the user cancels authentication. Progress is started only when ForceConnection is
    ''' set and is ended on both exits. The mail information is shown only for the Outlook host.
    ''' </summary>
    Private Sub ShowEmailInformationAsync(hostType As AddinExpress.MSO.ADXOfficeHostApp, actionFromInspector As Boolean)

        If ForceConnection Then
            Me.RunningProcess.StartProgress(False)
        End If
        While Not Me.ConnectionEstablished
            If Me.AuthenticationCanceledByUser Then
                Me.RunningProcess.EndIfProgressRunning()
                Exit Sub
            End If

            Thread.Sleep(200)
        End While
        Me.RunningProcess.EndIfProgressRunning()
        If (hostType = AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook) Then
            Me.ShowEmailInformation_Intern(hostType, actionFromInspector)
        End If
    End Sub
#End Region

End Class
