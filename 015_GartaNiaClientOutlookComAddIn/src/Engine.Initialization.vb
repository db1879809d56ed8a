' Sets up the Office add-in engine. First it points the AppDomain at a config file that sits
' beside the add-in assembly. It then reads server URLs, an instance name and per-host enable
' flags from that file's setting elements, and builds the web server application context from
' them. AfterInitializeProvider then copies the live provider and a new offline provider into
' shared static holders, and prepares host-specific ribbon state. LoadLabelsFromGartaNia loads
' localized labels from the cache folder and applies them as ribbon captions, keeping a step
' counter so a logged failure shows where it stopped. Several of these methods stop quietly once
' the add-in module reports that shutdown has begun.
Imports System.IO
Imports System.Security.Principal
Imports System.ServiceModel

Imports System.Configuration
Imports System.Xml

Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Excel
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.PowerPoint
Imports GartaNia.Fundamentals.Model.Word
Imports GartaNia.Fundamentals.StringHelper
Imports GartaNia.Fundamentals.Model.Visio
Imports GartaNia.Fundamentals.Model.Project

Partial Public Class Engine

#Region "Declarations"

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Sets the add-in flag before anything else, then loads settings. Any failure in the whole
    ''' sequence ends in the Catch, so settings after a bad node are not read.
    ''' </summary>
    Private Sub InitializeProviderAndHideSplash()
        MyApplication.IsOfficeAddin = True
        Try
            Track("InitBasicSettings InitializeProviderAndHideSplash START")
            Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase
            codeBase.Replace("\", "/")

            Dim configFilePath As String = Path.Combine(codeBase.Substring(0, codeBase.LastIndexOf("/")), "GartaNia.exe.config")

            ' Changing APP_CONFIG_FILE alone does not reload a configuration the AppDomain has
            ' already read, so the reset call must follow right after. This points the add-in
            ' at the shared GartaNia.exe.config rather than the host application's own config.
            AppDomain.CurrentDomain.SetData("APP_CONFIG_FILE", configFilePath)
            ResetConfigMechanism()
            Track("InitBasicSettings Magic happened")
            ' The same file is also parsed as raw XML, so each value is read as plain text from
            ' the setting nodes.
            Dim xml As New XmlDocument
            xml.Load(configFilePath)
            ' Each <setting> is matched by its name attribute and read from its first child,
            ' the <value> element. A setting without a name attribute throws here, which ends
            ' the loop in the Catch.
            ' This is reset once before the loop, so the instance read from a server setting
            ' is kept for the settings that follow it.
            MyApplication.GartaNiaInstanceFromSettings = ""
            For Each xnode As XmlNode In xml.GetElementsByTagName("setting")

                ' The main server setting always overwrites the instance name, even one already
                ' taken from the custom server.
                If xnode.Attributes.GetNamedItem("name").Value = "GartaNiaServer" Then
                    GartaNiaUrl = xnode.ChildNodes(0).InnerText
                    MyApplication.GartaNiaInstanceFromSettings = TakeInstanceName(GartaNiaUrl)
                End If

                ' The custom server only supplies the instance name when none is set yet. If
                ' GartaNiaServer comes first, its instance wins. If GartaNiaCustomServer comes
                ' first, its instance is replaced once GartaNiaServer is read.
                If xnode.Attributes.GetNamedItem("name").Value = "GartaNiaCustomServer" Then
                    GartaNiaCustomServerUrl = xnode.ChildNodes(0).InnerText
                    If MyApplication.GartaNiaInstanceFromSettings = "" Then
                        MyApplication.GartaNiaInstanceFromSettings = TakeInstanceName(GartaNiaCustomServerUrl)
                    End If

                End If

                ' The offline storage copy is refreshed on every node, so after the loop it holds
                ' the final instance name, or an empty string if no server setting gave one.
                Model.Providers.Offline.OfflineStorage.GartaNiaInstanceFromSettings = MyApplication.GartaNiaInstanceFromSettings
                ' Environment setup and cache folder creation run for each node from the one
                ' that yields an instance name on.
                If MyApplication.GartaNiaInstanceFromSettings <> "" Then
                    GartaNiaEnvironments.InitializeEnvironment(MyApplication.GartaNiaInstanceFromSettings)
                    Functions.File.CheckExistsOrCreateFolder(CachePath)
                End If

                ' CBool accepts Boolean words or numeric text. Any other text throws
                ' InvalidCastException, which the outer Catch handles, so the remaining nodes are
                ' skipped.
                If xnode.Attributes.GetNamedItem("name").Value = "UseOutlookAddin" Then
                    UseOutlookAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If
                If xnode.Attributes.GetNamedItem("name").Value = "UseWordAddin" Then
                    UseWordAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If
                If xnode.Attributes.GetNamedItem("name").Value = "UseExcelAddin" Then
                    UseExcelAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If
                If xnode.Attributes.GetNamedItem("name").Value = "UsePowerPointAddin" Then
                    UsePowerPointAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If
                If xnode.Attributes.GetNamedItem("name").Value = "UseVisioAddin" Then
                    UseVisioAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If
                If xnode.Attributes.GetNamedItem("name").Value = "UseProjectAddin" Then
                    UseProjectAddIn = CBool(xnode.ChildNodes(0).InnerText)
                End If

            Next

            MyApplication.CustomWebServerUrlFromSettings = GartaNiaCustomServerUrl
            Model.Providers.Offline.OfflineStorage.ClientConfigurationOfflineFolder = Me.CachePath
            ' This runs after the loop. If GartaNiaServer was absent, GartaNiaUrl is still
            ' Nothing here.
            ApplicationContext.CreateWebServerApplicationContext(GartaNiaUrl, MyApplication.GetCurrentCustomWebServer())

        Catch ex As Exception

            ' Failures are only tracked when no Provider exists yet. With a Provider,
            ' connection-type failures are logged silently: the exception text must contain
            ' "endpointnotfound" or "communication", compared in lower case. Any other failure
            ' shows a critical message box and is then logged.
            Track("InitBasicSettings InitializeProviderAndHideSplash EXCEPTION: " & ex.ToString())
            If Not Provider Is Nothing Then
                If ex.ToString().ToLower().Contains("endpointnotfound") OrElse ex.ToString().ToLower().Contains("communication") Then
                    LogException.LogFromOutlook(Provider, ex.ToString, True) 'невдал опит за връзка с уеб-услуга
                Else
                    MyApplication.MsgBox_OldStyle(ex.ToString(), MsgBoxStyle.Critical, Nothing)
                    LogException.LogFromOutlook(Provider, ex.ToString, False)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the web provider exists. It publishes that provider and a new offline provider to
    ''' the shared holders used by the settings, web request, model and picture code, then adjusts
    ''' ribbon items for the host.
    ''' </summary>
    Private Sub AfterInitializeProvider(ByVal hostType As AddinExpress.MSO.ADXOfficeHostApp)
        Track("ConnectionCheckBackgroundWorker_DoWork. AfterInitializeProvider INSIDE - Start")
        Try
            ' Returns before touching any shared state if shutdown has already begun.
            If Check_AddinModule_InAddinBeginShutdown("ConnectionCheckBackgroundWorker_DoWork. AfterInitializeProvider INSIDE") Then
                Exit Sub
            End If

            ' An existing request provider is kept, and only a missing one is filled in.
            If WebService.WSRequest.Provider Is Nothing Then
                WebService.WSRequest.Provider = Provider
            End If

            Settings.SharedProvider = Provider

            ' The offline provider reads from OfflinePath and CachePath, so both paths must be set
            ' before this method runs.
            OfflineProvider = Model.Providers.Offline.Provider.Create(New DirectoryInfo(OfflinePath), New DirectoryInfo(CachePath))

            If Not MyApplication.ClientConfiguration Is Nothing Then
                Model.Providers.Offline.OfflineStorage.OfflineRootPathSettingString = MyApplication.ClientConfiguration.OfflineRootFolder
            End If

            ' The model and LinkedPicture receive the same offline provider instance created just
            ' above.
            Model.Provider.SharedOfflineProvider = OfflineProvider
            LinkedPicture.OfflineProvider = OfflineProvider

            ' In Word with the advanced panel enabled, each ribbon button is hidden while its task
            ' pane is shown. When the phrase library pane is shown, it is initialized here.
            If hostType = AddinExpress.MSO.ADXOfficeHostApp.ohaWord AndAlso IsEnabledAdvancedPanel Then
                _AddinModule.PhraseLibraryAdxRibbonButton.Visible = Not _AddinModule.IsPhraseLibraryShown
                If _AddinModule.IsPhraseLibraryShown AndAlso Not _AddinModule.PhraseLibraryADXWordTaskPane Is Nothing Then
                    _AddinModule.PhraseLibraryADXWordTaskPane.InitializePhraseLibraryPane()
                End If

                _AddinModule.DistributionMergeAdxRibbonButton.Visible = Not _AddinModule.IsDistributionMergeShown
                If _AddinModule.IsDistributionMergeShown AndAlso Not _AddinModule.DistributionMergeADXWordTaskPane Is Nothing Then
                End If
            End If

            If hostType = AddinExpress.MSO.ADXOfficeHostApp.ohaOutlook Then
                _AddinModule.PhraseLibraryOutlookRibbonButton.Visible = IsEnabledAdvancedPanel
                ' A mail saved and sent from GartaNia is filed once it reaches Sent Items (_SaveFolderItems_ItemAdd).
                _SaveFolderItems = OutlookApp.Session.GetDefaultFolder(Global.Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderSentMail).Items
            End If

            Track("ConnectionCheckBackgroundWorker_DoWork. AfterInitializeProvider INSIDE - End")
        Catch ex As Exception
            ' When shutdown is under way, the exception is dropped without a log entry or message
            ' box.
            If Not Check_AddinModule_InAddinBeginShutdown("ConnectionCheckBackgroundWorker_DoWork. AfterInitializeProvider INSIDE ~~~InException~~~") Then
                LogExceptionToModelLog("AfterInitializeProvider" & ControlChars.NewLine & ex.ToString(), False)
                MyApplication.MsgBox_OldStyle(ex.ToString(), MsgBoxStyle.Critical, Nothing)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the module exists and its InAddinBeginShutdown flag is set, and
    ''' tracks the caller's text with a shutdown suffix. An error while reading the flag is tracked
    ''' and treated as False, so callers carry on.
    ''' </summary>
    Private Function Check_AddinModule_InAddinBeginShutdown(infoForTracking As String) As Boolean
        Try
            If Not _AddinModule Is Nothing AndAlso _AddinModule.InAddinBeginShutdown Then
                If Not String.IsNullOrEmpty(infoForTracking) Then
                    Track(infoForTracking & " - (InAddinBeginShutdown)")
                Else
                    Track(" - (InAddinBeginShutdown)")
                End If
                Return True
            End If
        Catch ex As Exception
            Track("Check_AddinModule_InAddinBeginShutdown - exception: " & ControlChars.NewLine & ex.ToString())
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Loads the labels and applies them to ribbon captions. StepOfTry and ExceptionMessage record
    ''' progress, and the outer Catch writes both to the log.
    ''' </summary>
    Private Sub LoadLabelsFromGartaNia()
        If Check_AddinModule_InAddinBeginShutdown("LoadLabelsFromGartaNia (at start)") Then
            Exit Sub
        End If
        WriteToLog("GartaNia Outlook Add-In started load Labels", EventLogEntryType.Information, OUTLOOK_START_LOAD_LABELS_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)
        Dim OutlookAddInLoadLabelsStart As Date = Date.Now

        ' The language check runs only for a positive UserId. It uses a cloned provider that is
        ' disposed afterwards, so the shared Provider stays open. Any failure is ignored, so
        ' labels still load.
        If (UserId > 0) Then
            Try
                Dim myProvider As Model.Providers.WebService.Provider
                myProvider = Provider.Clone
                Setting.Setting.CheckUserLanguage(myProvider, UserId)
                If Not myProvider Is Nothing Then
                    myProvider.Dispose()
                End If
                myProvider = Nothing
            Catch ex As Exception
            End Try
        End If

        ' Labels are read from the cache folder, and the client label source then becomes the one
        ' used by the Fundamentals label class.
        Label.LoadLabels(CachePath)
        GartaNia.Fundamentals.Label.Label = GartaNia.Client.Label.LabelClient


        ' Records the last checkpoint reached. For example, if a GetLabel call throws, the logged
        ' value is 30. If the save label comes back empty, the logged value is 311.
        Dim StepOfTry As Integer = 0
        Dim ExceptionMessage As String = String.Empty
        Try
            Dim OutlookWizard_SaveInGartaNia As String = String.Empty
            Dim General_SaveInGartaNiaAndSend As String = String.Empty
            Dim General_EmailInformation As String = String.Empty
            Dim PL_OpenPhraseLibrary As String = String.Empty

            Try
                StepOfTry = 10
                OutlookWizard_SaveInGartaNia = Label.GetLabel("@OutlookWizard_SaveInGartaNia")
                General_SaveInGartaNiaAndSend = Label.GetLabel("@General_SaveInGartaNiaAndSend")
                General_EmailInformation = Label.GetLabel("@General_EmailInformation")

                PL_OpenPhraseLibrary = Label.GetLabel("@PL_OpenPhraseLibrary")

                StepOfTry = 20
            Catch ex As Exception
                StepOfTry = 30
                ExceptionMessage = ex.ToString()
                Throw ex
            End Try
            ' These checks throw NullReferenceException carrying the label name.
            ' General_EmailInformation is only checked for Nothing, so an empty value passes.
            ' PL_OpenPhraseLibrary is not checked at all.
            If OutlookWizard_SaveInGartaNia Is Nothing Then
                StepOfTry = 31
                Throw New NullReferenceException("OutlookWizard_SaveInGartaNia")
            End If
            If String.IsNullOrEmpty(OutlookWizard_SaveInGartaNia) Then
                StepOfTry = 311
                Throw New NullReferenceException("OutlookWizard_SaveInGartaNia - zero length")
            End If
            If General_SaveInGartaNiaAndSend Is Nothing Then
                StepOfTry = 32
                Throw New NullReferenceException("General_SaveInGartaNiaAndSend")
            End If
            If String.IsNullOrEmpty(General_SaveInGartaNiaAndSend) Then
                StepOfTry = 321
                Throw New NullReferenceException("General_SaveInGartaNiaAndSend - zero length")
            End If
            If General_EmailInformation Is Nothing Then
                StepOfTry = 34
                Throw New NullReferenceException("General_EmailInformation")
            End If


            ' An error while setting these three captions is kept in ExceptionMessage but not
            ' rethrown, so the method goes on. That text is added to the final log only if a later
            ' step fails.
            Try
                StepOfTry = 40
                _AddinModule.SaveAdxRibbonButton.Caption = OutlookWizard_SaveInGartaNia
                _AddinModule.EmailInformationRibbonButton.Caption = General_EmailInformation
                _AddinModule.EmailInformationAdxRibbonButton.Caption = General_EmailInformation
                StepOfTry = 50
            Catch ex As Exception
                StepOfTry = 60
                ExceptionMessage = ex.ToString()
            End Try

            StepOfTry = 70

            ' These tests only advance StepOfTry. If the module or the button is Nothing, the
            ' member access in the next test throws, and the step value shows how far the checks
            ' got.
            If Not _AddinModule Is Nothing Then

                StepOfTry = 71
            End If

            If Not _AddinModule.SaveReadAdxRibbonButton Is Nothing Then
                StepOfTry = 72
            End If

            If Not _AddinModule.SaveReadAdxRibbonButton.Caption Is Nothing Then
                StepOfTry = 73
            End If
            Try
                If Not _AddinModule Is Nothing Then

                    StepOfTry = 731
                End If

                If Not _AddinModule.SaveReadAdxRibbonButton Is Nothing Then
                    StepOfTry = 732
                End If

                If Not _AddinModule.SaveReadAdxRibbonButton.Caption Is Nothing Then
                    StepOfTry = 733
                End If

                Try
                    ' Any error while comparing or setting this caption is swallowed here, so it
                    ' never reaches the handler below.
                    If _AddinModule.SaveReadAdxRibbonButton.Caption <> OutlookWizard_SaveInGartaNia Then
                        _AddinModule.SaveReadAdxRibbonButton.Caption = OutlookWizard_SaveInGartaNia
                    End If
                Catch

                End Try
            Catch ex As Exception
                ' Outside the 731–735 range, the step is reported as 74. The earlier
                ' ExceptionMessage and the step are merged into a new Exception, which the outer
                ' Catch logs.
                If StepOfTry < 731 Or StepOfTry > 735 Then
                    StepOfTry = 74
                End If
                ExceptionMessage = ExceptionMessage & "20151125 StepOfTry: " & StepOfTry.ToString() & ControlChars.NewLine & ex.ToString()
                Throw New Exception(ExceptionMessage)
            End Try

            StepOfTry = 80

            If Not _AddinModule Is Nothing Then

                StepOfTry = 81
            End If
            If Not _AddinModule.SaveToDNButton Is Nothing Then

                StepOfTry = 82
            End If

            If Not _AddinModule.SaveToDNButton.Caption Is Nothing Then

                StepOfTry = 83
            End If
            ' Shutdown is checked again before the remaining captions are written, and the method
            ' exits without the closing timing entry.
            If Check_AddinModule_InAddinBeginShutdown("LoadLabelsFromGartaNia (before StepOfTry 90)") Then
                Exit Sub
            End If
            _AddinModule.SaveToDNButton.Caption = OutlookWizard_SaveInGartaNia
            StepOfTry = 90
            _AddinModule.SaveAndSendAdxRibbonButton.Caption = General_SaveInGartaNiaAndSend
            _AddinModule.SaveAndSendReadAdxRibbonButton.Caption = General_SaveInGartaNiaAndSend

            _AddinModule.PhraseLibraryOutlookRibbonButton.Caption = PL_OpenPhraseLibrary
            StepOfTry = 100


            StepOfTry = 110


            ' The same label text is used for the attachment menu in both the mail and the
            ' appointment ribbons.
            _AddinModule.AttachmentAdxRibbonMenu.Caption = Label.GetLabel("@General_AttachGartaNiaItem")
            _AddinModule.AttchGartaNiaItemAppointmentAdxRibbonSplitButton.Caption = Label.GetLabel("@General_AttachGartaNiaItem")
            _AddinModule.AdxRibbonMenu1.Caption = Label.GetLabel("@General_AttachGartaNiaItem")
            StepOfTry = 115

            ' These captions come from the attachment type enum labels. The same three types are
            ' applied to the mail buttons and to the appointment buttons.
            _AddinModule.DocumentAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.Document)
            _AddinModule.DnoLinkAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.DnoLink)
            _AddinModule.UrlToDocumentAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.UrlToDocument)

            _AddinModule.DocumentAppointmentAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.Document)
            _AddinModule.DnoLinkAppointmentAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.DnoLink)
            _AddinModule.UrlToDocumentAppointmentAdxRibbonButton.Caption = EnumValueToLabel.EnumValueToString(Fundamentals.Enums.AttachmentType.UrlToDocument)

            StepOfTry = 120

            StepOfTry = 130
        Catch ex As MissingMemberException
        Catch ex As Exception
            ' A MissingMemberException is caught by the empty handler above and leaves no log
            ' entry. Any other exception is logged with its step number, unless shutdown has
            ' begun.
            If Not Check_AddinModule_InAddinBeginShutdown("LoadLabelsFromGartaNia ~~~InException~~~") Then
                Dim additionalInfoForLog As String = ex.ToString() & ControlChars.NewLine & "LoadLabelsFromGartaNia - StepOfTry: " & StepOfTry.ToString()
                If Not String.IsNullOrEmpty(ExceptionMessage) Then
                    additionalInfoForLog = additionalInfoForLog & ControlChars.NewLine & "StepOfTry: " & ControlChars.NewLine & ExceptionMessage
                End If
                LogExceptionToModelLog(additionalInfoForLog, True)
                WriteToLog("GartaNia Outlook error until load Labels." & ControlChars.NewLine & ex.ToString, EventLogEntryType.[Error], OUTLOOK_EXCEPTION_LOAD_LABELS_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)
            End If
        End Try

        ' The elapsed time is logged after a caught failure too, measured from the start entry.
        Dim timeSpent = Date.Now.Subtract(OutlookAddInLoadLabelsStart)
        WriteToLog(String.Format("GartaNia Outlook Add-In finished load Labels. Time for load: {0} seconds.", timeSpent.TotalSeconds), EventLogEntryType.SuccessAudit, OUTLOOK_FINISH_LOAD_LABELS_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)
    End Sub

#End Region


    ''' <summary>
    ''' Gives the icon code the offline provider, then compares the last-edited dates that the web
    ''' provider and the offline provider return as Doubles. The offline copy is updated only when
    ''' they differ by more than the fixed tolerance. For example, equal values give a difference of
    ''' 0, and no update runs.
    ''' </summary>
    Private Sub CheckIcons()
        WriteToLog(String.Format("Checking icons..."), EventLogEntryType.Information, OUTLOOK_TRYING_TO_CONNECT_TO_URL_EVENTID, OUTLOOK_SUCCESSFUL_STARTED_EVENTID)


        Icon.Icon.OfflineProvider = Me.OfflineProvider

        Dim webServiceDate As Double = Icon.Icon.GetLastEditedDate(Provider)
        Dim offlineServiceDate As Double = Icon.Icon.GetLastEditedDate(Me.OfflineProvider)

        If Math.Abs(webServiceDate - offlineServiceDate) > 3.571428571428572E-05 Then
            Icon.Icon.UpdateOffline(Provider, Me.OfflineProvider)
        End If

    End Sub

    ''' <summary>
    ''' Only when UserId equals -17 does this show a message with the current Windows user name and
    ''' return False. Every other value, including 0, returns True.
    ''' </summary>
    Private Function CheckUserPresentInGartaNia() As Boolean
        If (UserId = -17) Then
            Dim user As New Microsoft.VisualBasic.ApplicationServices.User()
            user.InitializeWithWindowsUser()

            MyApplication.MsgBox_OldStyle(String.Format("The user '{0}' is not created in GartaNia. Please, contact system administrator.", user.Name), MsgBoxStyle.OkOnly, Nothing)

            Return False

        End If

        Return True
    End Function
End Class
