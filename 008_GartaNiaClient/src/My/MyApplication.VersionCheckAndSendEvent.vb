' Reports the client's version to the license service, uploads pending exception logs and
' feature-usage tracks in the background, and keeps this computer's environment statistics
' current. StoreGartaNiaVersion compares the client file version with the stored
' CheckVersion_Database setting. Only when the client is newer does it call the service and write
' the accepted version back. CustomStart launches a BackgroundWorker whose DoWork handler loads
' server text into ExtendedInfo and persists it, then uploads exceptions and feature tracks over
' one provider clone. CheckExtendedInfo later shows the stored text and ends the process. Failures
' inside the Try blocks are logged through LogFromClient rather than rethrown.
Imports GartaNia

#If _MyType <> "Empty" Then

Namespace My
    Partial Friend Class MyApplication


#Region "CompareClientAndDatabaseVersions"
        ''' <summary>
        ''' Runs the whole version report in one Try, so a failure anywhere ends in the outer catch
        ''' and is logged instead of propagating. The three locals are declared before the Try so
        ''' that the catch can include whatever was read before the failure.
        ''' </summary>
        Private Sub StoreGartaNiaVersion(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            Dim clientVersionStr As String = String.Empty
            Dim settingDatabaseVersionStr As String = String.Empty
            Dim customerName As String = String.Empty

            Try
                clientVersionStr = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion

                ' The version last recorded in the CheckVersion_Database setting, read as its
                ' effective value. An empty result makes CompareClientAndDatabaseVersions return
                ' NoNeed, so nothing is sent.
                settingDatabaseVersionStr = GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.CheckVersion_Database).Value.ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.EffectiveValue, False)


                Dim strRegex As String = "^\d+\.\d+\.\d+\.\d+$"
                If String.IsNullOrEmpty(clientVersionStr) OrElse Not System.Text.RegularExpressions.Regex.IsMatch(clientVersionStr, strRegex) Then
                    Track(String.Format("ClientVersionStr {0} has wrong format", clientVersionStr))
                    Exit Sub
                End If


                Dim resultCompare As GartaNia.Client.UserInterface.Forms.StartUpCheck.ResultCompare = CompareClientAndDatabaseVersions(clientVersionStr, settingDatabaseVersionStr)
                ' Only the FirstVersionBig outcome leads to the license service call. Every other
                ' result, including NoNeed from a skipped or failed comparison, ends the method
                ' without logging.
                If resultCompare = GartaNia.Client.UserInterface.Forms.StartUpCheck.ResultCompare.FirstVersionBig Then
                    Track(String.Format("Need update version by StoreGartaNiaVersionNew ClientVersionStr {0} is more than Setting_CheckVersion_Database {1}", clientVersionStr, settingDatabaseVersionStr))

                    Dim errorText As String = String.Empty

                    ' GetLicense returns problems in errorText. A non-empty text is tracked below,
                    ' and processing continues with the returned license object.
                    Dim licenseLocal As GartaNia.Fundamentals.Model.License.License = GartaNia.Fundamentals.Model.License.License.GetLicense(provider, errorText:=errorText)

                    ' The installation is identified by the SHA-1 hash of the license's database
                    ' name taken as ASCII bytes, so the service receives a 20-byte digest rather
                    ' than the name.
                    Dim installationIdSHA1 As Byte() = System.Security.Cryptography.SHA1.Create().ComputeHash(System.Text.Encoding.ASCII.GetBytes(licenseLocal.DataBaseName.ToCharArray))
                    If Not String.IsNullOrEmpty(errorText) Then
                        Track("In run GetLicense ErrorText is:" & vbCrLf & errorText)
                    End If

                    customerName = licenseLocal.CustomerName


                    ' The service replies with a plain integer; -99 is only an initial value,
                    ' overwritten by the call.
                    Dim resultStoreVersionXXX As Integer = -99
                    resultStoreVersionXXX = GartaNia.Client.Common.MyApplication.LicenseServiceClient.StoreGartaNiaVersionNew(customerName, installationIdSHA1, clientVersionStr)
                    ' Starts the enum at -99 and casts the service value only when Enum.IsDefined
                    ' confirms it is a declared member. An undeclared reply such as 42 therefore
                    ' leaves -99, which matches none of the accepted results below, so the setting
                    ' is not updated. It is still logged as "-99 (-99)", because ToString on an
                    ' undeclared enum value prints the number.
                    Dim resultStoreVersionNew As GartaNia.Fundamentals.Model.License.ResultOfStoreVersion = CType(-99, GartaNia.Fundamentals.Model.License.ResultOfStoreVersion)
                    If System.Enum.IsDefined(GetType(GartaNia.Fundamentals.Model.License.ResultOfStoreVersion), resultStoreVersionXXX) Then
                        resultStoreVersionNew = CType(resultStoreVersionXXX, GartaNia.Fundamentals.Model.License.ResultOfStoreVersion)
                    End If

                    ' VersionUpdated, InstallationDateExpired and NoUpdateNeeded all lead to
                    ' moving the stored setting up to the client version. The next start then
                    ' compares against the version just reported rather than the older one.
                    If resultStoreVersionNew = GartaNia.Fundamentals.Model.License.ResultOfStoreVersion.VersionUpdated _
                        Or resultStoreVersionNew = GartaNia.Fundamentals.Model.License.ResultOfStoreVersion.InstallationDateExpired _
                        Or resultStoreVersionNew = GartaNia.Fundamentals.Model.License.ResultOfStoreVersion.NoUpdateNeeded Then
                        Try
                            ' Loads a fresh StringValue through the provider rather than reusing
                            ' the AllSettings entry read above, writes the client version into its
                            ' actual value and saves it. A failure here is tracked in its own
                            ' catch, so the result log below still runs.
                            Dim setting_CheckVersion_Database_StringValue As GartaNia.Fundamentals.Model.Setting.StringValue = CType(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.CheckVersion_Database), GartaNia.Fundamentals.Model.Setting.StringValue)
                            setting_CheckVersion_Database_StringValue.Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.ActualValue) = clientVersionStr
                            provider.Setting.Save(setting_CheckVersion_Database_StringValue)
                        Catch ex4 As Exception
                            Track("Exception in save Setting_CheckVersion_Database_StringValue:" & vbCrLf & ex4.ToString())
                        End Try
                    End If

                    ' The service outcome is logged with isNecessaryToSave False. Any error from
                    ' the logging itself is swallowed, so it cannot reach the outer handler.
                    Try
                        Dim textLogException As String = String.Format("ResultStoreVersion: {0} ({1}); ClientVersionStr: {2}", CInt(resultStoreVersionNew).ToString(), resultStoreVersionNew.ToString(), clientVersionStr)
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, textLogException, isNecessaryToSave:=False)
                    Catch exception2 As Exception

                    End Try

                End If
            Catch ex As Exception
                ' Builds context for the failure log from whatever was gathered before the
                ' exception. The customer name stays empty if the failure came before the license
                ' was read, and each version line is added only when its string was read.
                Dim addInfo As String = String.Format("Parameters: CustomerName: {0}; TemporaryLicenseServiceUrl: {1}", customerName, GartaNia.Client.Common.MyApplication.LicenseServiceUrl)
                If Not String.IsNullOrEmpty(clientVersionStr) Then
                    addInfo &= vbCrLf & String.Format("ClientVersion: {0}", clientVersionStr)
                End If
                If Not String.IsNullOrEmpty(settingDatabaseVersionStr) Then
                    addInfo &= vbCrLf & String.Format("Setting_CheckVersion_Database: {0}", settingDatabaseVersionStr)
                End If
                ' For a SOAP fault with a non-empty Actor, the Actor text is logged in place of
                ' the message and stack trace; every other exception logs message and stack. Both
                ' paths save with isNecessaryToSave True, unlike the success log above.
                If TypeOf ex Is System.Web.Services.Protocols.SoapException AndAlso Not String.IsNullOrEmpty(CType(ex, System.Web.Services.Protocols.SoapException).Actor) Then
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Concat("Error storing GartaNia version: " & vbCrLf, addInfo, vbCrLf, CType(ex, System.Web.Services.Protocols.SoapException).Actor), isNecessaryToSave:=True)
                Else
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Concat("Error storing GartaNia version: " & vbCrLf, addInfo, vbCrLf, ex.Message, vbCrLf, ex.StackTrace), isNecessaryToSave:=True)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Parses both strings into System.Version and leaves the ordering to
        ''' CheckApplication.CompareVersion. NoNeed is the default result, returned for an empty
        ''' input or a parse failure, so the caller treats any doubt as nothing to report.
        ''' </summary>
        Private Function CompareClientAndDatabaseVersions(ByVal clientVersionStr As String, ByVal settingDatabaseVersionStr As String) As GartaNia.Client.UserInterface.Forms.StartUpCheck.ResultCompare
            Dim resultCompareVersion As GartaNia.Client.UserInterface.Forms.StartUpCheck.ResultCompare = GartaNia.Client.UserInterface.Forms.StartUpCheck.ResultCompare.NoNeed
            Try
                Dim clientVersion As System.Version = Nothing
                Dim settingDatabaseVersion As System.Version = Nothing


                ' An empty client string returns NoNeed before any parse. StoreGartaNiaVersion
                ' already exits on an empty client string, so from there this branch is not
                ' reached.
                If Not String.IsNullOrEmpty(clientVersionStr) Then
                    clientVersion = New System.Version(clientVersionStr)
                Else
                    Track("clientVersionStr is null")
                    Return resultCompareVersion
                End If
                ' An empty stored version, for example a setting that was never written, also
                ' yields NoNeed. StoreGartaNiaVersion therefore reports nothing for that
                ' installation until the setting holds a value.
                If Not String.IsNullOrEmpty(settingDatabaseVersionStr) Then
                    settingDatabaseVersion = New System.Version(settingDatabaseVersionStr)
                Else
                    Track("settingDatabaseVersionStr is null")
                    Return resultCompareVersion
                End If

                If clientVersion Is Nothing Then
                    Track("ClientVersion is null")
                    Return resultCompareVersion
                End If

                If settingDatabaseVersion Is Nothing Then
                    Track("SettingDatabaseVersion is null")
                    Return resultCompareVersion
                End If

                ' The client version goes first, so FirstVersionBig refers to the client side. The
                ' BuildAndRevision option selects which version parts CompareVersion includes.
                resultCompareVersion = GartaNia.Client.UserInterface.Forms.StartUpCheck.CheckApplication.CompareVersion(clientVersion, settingDatabaseVersion, GartaNia.Client.UserInterface.Forms.StartUpCheck.IncludePartsVersion.BuildAndRevision)

                Return resultCompareVersion
            Catch ex As Exception
                ' A parse error, such as a non-numeric part, lands here. It is logged through a
                ' separate clone of the application provider that is disposed right after, and a
                ' logging error is swallowed, so the method still returns NoNeed.
                Try
                    Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, ex.ToString(), isNecessaryToSave:=True)
                    If Not providerClone Is Nothing Then providerClone.Dispose()
                    providerClone = Nothing
                Catch ex4 As Exception

                End Try
            End Try
            Return resultCompareVersion
        End Function
#End Region

#Region "SendEvent"
        ''' <summary>
        ''' Declared WithEvents so that SendEvent_DoWork can attach through its Handles clause.
        ''' CustomStart replaces the instance on each start.
        ''' </summary>
        Private WithEvents CustomBackgroundWorker As System.ComponentModel.BackgroundWorker

        Public Sub CustomStart()
            ' A new worker is created only when none exists or the previous one is idle, and only
            ' when the license service client is set, since every upload in DoWork goes through
            ' that client. A call while the worker is busy does nothing.
            If (CustomBackgroundWorker Is Nothing) OrElse (Not CustomBackgroundWorker.IsBusy) Then
                If GartaNia.Client.Common.MyApplication.LicenseServiceClient Is Nothing Then
                    Exit Sub
                End If
                CustomBackgroundWorker = New System.ComponentModel.BackgroundWorker()
                CustomBackgroundWorker.WorkerReportsProgress = False
                CustomBackgroundWorker.RunWorkerAsync()
            End If
        End Sub

        ''' <summary>
        ''' Holds the text returned by LoadExtendedText in the background job.
        ''' CheckExtendedInfoFromServer persists it, and CheckExtendedInfo later reads the persisted
        ''' copy rather than this property.
        ''' </summary>
        Public Property ExtendedInfo As String

        Private Sub CheckExtendedInfoFromServer()
            ' Only a non-empty text is saved, so an empty server reply leaves any previously
            ' stored text in the setting untouched.
            If Not String.IsNullOrEmpty(ExtendedInfo) Then
                Dim settingValueExtendedInfoFromServer As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(GartaNia.Client.Common.MyApplication.Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.Setting_ExtendedInfoFromServer)
                CType(settingValueExtendedInfoFromServer, GartaNia.Fundamentals.Model.Setting.StringValue).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.ActualValue) = ExtendedInfo
                settingValueExtendedInfoFromServer.Save()
            End If
        End Sub

        ''' <summary>
        ''' Reads the persisted server text back from the Setting_ExtendedInfoFromServer setting as
        ''' its effective value. When the setting is missing, the text stays Nothing and startup
        ''' continues.
        ''' </summary>
        Private Sub CheckExtendedInfo()
            ' Part #1 CheckApplicationStop
            Dim checkApplicationStopText As String = Nothing


            Dim settingValueCheckApplicationStop As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(GartaNia.Client.Common.MyApplication.Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.Setting_ExtendedInfoFromServer)
            If Not settingValueCheckApplicationStop Is Nothing Then
                checkApplicationStopText = settingValueCheckApplicationStop.ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.EffectiveValue, False)
            End If
            ' Any non-empty stored text stops the application. For example, after a background run
            ' has saved a message from the server, the next call here shows it in an OK-only box
            ' and then ends the process with End, so no further startup code runs.
            If Not String.IsNullOrEmpty(checkApplicationStopText) Then
                GartaNia.Client.Common.MyApplication.MsgBox(checkApplicationStopText, vbOKOnly + vbExclamation, "Unable to start GartaNia!")

                End
            End If
        End Sub

        ''' <summary>
        ''' Runs on the worker thread in three stages: load the server text for the licensed
        ''' customer, upload unsent exception logs and mark them sent, then upload previous weeks'
        ''' feature tracks and delete them when accepted. Each stage has its own catch, so a failure
        ''' inside one stage does not skip the later ones. The Finally disposes the shared provider
        ''' clone and clears the running flag on every path.
        ''' </summary>
        Private Sub SendEvent_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CustomBackgroundWorker.DoWork
            Dim backgroundJobWatch As Stopwatch = Stopwatch.StartNew
            ' Steps taking 5000 ms or more are reported through TrackIfSlow or TrackPerformance.
            ' The whole job uses twice that, 10000 ms.
            Dim timeLimit_ms As Integer = 5000 ' 5 seconds
            Dim providerLocal As GartaNia.Fundamentals.Model.Providers.WebService.Provider = Nothing


            ' A second guard besides CustomStart's IsBusy check: the flag is set below and cleared
            ' in the Finally. This exit sits before the Try, so a job that finds the flag set
            ' leaves without clearing it.
            If IsBackGroundJobRunning Then
                Track("Exit from SendEvent_DoWork because already running")
                Exit Sub
            End If
            Try
                IsBackGroundJobRunning = True

                Track("SendEvent_DoWork: Start")

                ' Part #1 Check ExtendedInfo
                Dim execSpeedWatch As Stopwatch = Stopwatch.StartNew()
                Try
                    ' The server text is requested only when a license with a non-blank customer
                    ' name is loaded. Otherwise ExtendedInfo keeps its previous value.
                    If Not Me.License Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Me.License.CustomerName) Then
                        Dim execSpeedWatchLoadExtendedText As Stopwatch = Stopwatch.StartNew()
                        GartaNia.Client.Common.MyApplication.TrackIfSlow(String.Format("LoadExtendedText for CustomerName {0}", Me.License.CustomerName), timeLimit_ms, Sub()
                                                                                                                                                                              Me.ExtendedInfo = GartaNia.Client.Common.MyApplication.LicenseServiceClient.LoadExtendedText(Me.License.CustomerName)
                                                                                                                                                                          End Sub)
                        execSpeedWatchLoadExtendedText.Stop()
                        Track(String.Format("LoadExtendedText time={0:F1}s", execSpeedWatchLoadExtendedText.Elapsed.TotalSeconds))
                    End If
                    If Not String.IsNullOrEmpty(Me.ExtendedInfo) Then
                        Track(String.Format("Me.ExtendedInfo: {0}", Me.ExtendedInfo))
                    End If
                Catch ex As Exception
                    ' The usual logging pattern: a throwaway clone of the application provider
                    ' writes the exception and is disposed, and errors from logging itself are
                    ' swallowed.
                    Try
                        Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, ex.ToString(), isNecessaryToSave:=True)
                        If Not providerClone Is Nothing Then providerClone.Dispose()
                        providerClone = Nothing
                    Catch ex4 As Exception

                    End Try
                Finally
                    ' Only slow runs are reported. At 5000 ms or more, the elapsed seconds go to
                    ' TrackPerformance, e.g. a 6.3 s run produces "LoadExtendedText total
                    ' time=6.3s".
                    execSpeedWatch.Stop()
                    If execSpeedWatch.ElapsedMilliseconds >= timeLimit_ms Then
                        Try
                            GartaNia.Client.Common.MyApplication.TrackPerformance(String.Format("LoadExtendedText total time={0:F1}s", execSpeedWatch.Elapsed.TotalSeconds))
                        Catch

                        End Try
                    End If
                End Try
                With CustomBackgroundWorker

                    ' Uploads and local updates use this clone, which is disposed at the end of
                    ' the job.
                    providerLocal = GartaNia.Client.Common.MyApplication.Provider.Clone()

                    ' Persists the text loaded above before any upload starts, so the stored
                    ' message is in place even if the uploads later fail.
                    CheckExtendedInfoFromServer()

                    ' Holds the Setting_CheckSendErrorIsActive value. A missing setting, a
                    ' non-integer value and a read error all leave it at 0.
                    Dim _410Setting_CheckSendErrorIsActive_MyValue As Integer = 0

                    Try

                        Dim valueSetting622 As Fundamentals.Model.Setting.Value = Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.Setting_CheckSendErrorIsActive).Value
                        If Not valueSetting622 Is Nothing AndAlso TypeOf valueSetting622 Is Fundamentals.Model.Setting.IntegerValue Then
                            Dim integerValue622 = TryCast(valueSetting622, Fundamentals.Model.Setting.IntegerValue)
                            If Not integerValue622 Is Nothing Then
                                _410Setting_CheckSendErrorIsActive_MyValue = integerValue622.Value(Fundamentals.Model.Setting.TypeSetting.ActualValue)
                            End If
                        End If
                    Catch exSetting As Exception
                        _410Setting_CheckSendErrorIsActive_MyValue = 0

                    End Try
                    ' A zero value skips both upload stages: the condition is logged through a
                    ' clone and the Sub exits. The Finally below still disposes providerLocal and
                    ' clears the running flag.
                    If _410Setting_CheckSendErrorIsActive_MyValue = 0 Then
                        Dim logText As String = String.Format("89161 Incorrect value of 622 setting: {0}", _410Setting_CheckSendErrorIsActive_MyValue)
                        Try
                            Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                            GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, logText.ToString(), isNecessaryToSave:=True)
                            If Not providerClone Is Nothing Then providerClone.Dispose()
                            providerClone = Nothing
                        Catch ex4 As Exception

                        End Try
                        Exit Sub
                    End If
                    Dim logException_For_GetUnsended As GartaNia.Fundamentals.Model.Log.LogExceptionCollection = Nothing

                    Dim totalExceptionItems As Int32 = 0
                    Track("Start LogException.GetUnsended}")
                    ' Loads at most LogException.BatchSize unsent entries through providerLocal.
                    ' One run therefore handles a single batch, and only that batch is marked
                    ' afterwards.
                    GartaNia.Client.Common.MyApplication.TrackIfSlow("Load batch unsended exeption", timeLimit_ms, Sub()
                                                                                                                       logException_For_GetUnsended = GartaNia.Fundamentals.Model.Log.LogException.GetUnsended(providerLocal, GartaNia.Fundamentals.Model.Log.LogException.BatchSize)
                                                                                                                   End Sub)
                    If Not logException_For_GetUnsended Is Nothing Then
                        totalExceptionItems = logException_For_GetUnsended.Count
                    End If
                    Track(String.Format("End LogException.GetUnsended: TotalExceptionItems - {0}", totalExceptionItems))
                    ' Upload comes before marking. If ToXmlString or
                    ' StoreLogExceptionByInstallationId throws, the catch is reached before any
                    ' MarkAsSended call, so none of the batch is marked as sent.
                    If Not logException_For_GetUnsended Is Nothing AndAlso logException_For_GetUnsended.Count > 0 Then
                        Dim execSpeedWatchSendExceptionsToLicenceDb As Stopwatch = Stopwatch.StartNew()
                        Dim lenOfXmlString As Int32 = 0
                        Dim logExceptionsAsXMLString__For_UploadToLicenceDb As String = String.Empty

                        Try
                            logExceptionsAsXMLString__For_UploadToLicenceDb = logException_For_GetUnsended.ToXmlString
                            lenOfXmlString = logExceptionsAsXMLString__For_UploadToLicenceDb.Length

                            ' The whole batch goes as one XML string keyed by the installation id
                            ' from the local provider's settings. lenOfXmlString is kept for the
                            ' slow-run report.
                            GartaNia.Client.Common.MyApplication.TrackIfSlow("StoreLogExceptionByInstallationId (upload to license DB)", timeLimit_ms, Sub()
                                                                                                                                                                         GartaNia.Client.Common.MyApplication.LicenseServiceClient.StoreLogExceptionByInstallationId(providerLocal.Setting.InstallationId, logExceptionsAsXMLString__For_UploadToLicenceDb)
                                                                                                                                                                     End Sub)
                            Track(String.Format("End StoreLogExceptionByInstallationId: TotalExceptionItems - {0}", totalExceptionItems))

                            Dim builderForMarkAsSended As Text.StringBuilder
                            builderForMarkAsSended = New Text.StringBuilder()

                            ' Ids are joined as "id;" and passed to MarkAsSended in chunks once
                            ' the text exceeds 3500 characters. With six-digit ids (7 characters
                            ' each), the first flush happens after 501 ids, at 3507 characters.
                            For Each singleException As GartaNia.Fundamentals.Model.Log.LogException In logException_For_GetUnsended

                                builderForMarkAsSended.Append(singleException.LogExceptionId.ToString())
                                builderForMarkAsSended.Append(";")
                                If builderForMarkAsSended.Length > 3500 Then

                                    Dim chunk As String = builderForMarkAsSended.ToString()
                                    Dim idCount As Integer = chunk.Split(";"c).Length
                                    Dim textLength As Integer = chunk.Length

                                    Dim trackText As String = String.Format("MarkAsSended (chunk) Ids={0}, Len={1}", idCount, textLength)
                                    GartaNia.Client.Common.MyApplication.TrackIfSlow(trackText, timeLimit_ms, Sub()
                                                                                                                  GartaNia.Fundamentals.Model.Log.LogException.MarkAsSended(providerLocal, builderForMarkAsSended.ToString())
                                                                                                              End Sub)
                                    Track(String.Format("MarkAsSended chunk: Ids={0}, Len={1}", idCount, textLength))
                                    ' A fresh builder starts the next chunk, so each MarkAsSended
                                    ' call receives only ids not included in an earlier chunk.
                                    builderForMarkAsSended = New Text.StringBuilder()
                                End If
                            Next
                            ' Sends the remainder left after the last full chunk. The builder is
                            ' empty here, and the call skipped, only when the final id itself
                            ' triggered a flush.
                            If builderForMarkAsSended.Length > 0 Then
                                Dim chunk As String = builderForMarkAsSended.ToString()
                                Dim idCount As Integer = chunk.Split(";"c).Length
                                Dim textLength As Integer = chunk.Length

                                GartaNia.Client.Common.MyApplication.TrackIfSlow(String.Format("MarkAsSended (last) Ids={0}, Len={1}", idCount, textLength), timeLimit_ms, Sub()
                                                                                                                                                               GartaNia.Fundamentals.Model.Log.LogException.MarkAsSended(providerLocal, builderForMarkAsSended.ToString())
                                                                                                                                                           End Sub)
                                Track(String.Format("MarkAsSended last: Ids={0}, Len={1}", idCount, textLength))
                            End If
                        Catch ex As Exception
                            Try
                                Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                                GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, ex.ToString(), isNecessaryToSave:=True)
                                If Not providerClone Is Nothing Then providerClone.Dispose()
                                providerClone = Nothing
                            Catch ex4 As Exception

                            End Try
                        Finally
                            ' Reports the combined upload and marking time when it reaches 5000
                            ' ms, with the item count and XML length for context.
                            execSpeedWatchSendExceptionsToLicenceDb.Stop()
                            If execSpeedWatchSendExceptionsToLicenceDb.ElapsedMilliseconds >= timeLimit_ms Then
                                Try
                                    GartaNia.Client.Common.MyApplication.TrackPerformance(String.Format("SendExceptions total time={0:F1}s; TotalExceptionItems - {1}; LenOfXmlString={2}", execSpeedWatchSendExceptionsToLicenceDb.Elapsed.TotalSeconds, totalExceptionItems, lenOfXmlString))
                                Catch

                                End Try
                            End If

                        End Try


                    End If
                    ' Feature tracks are handled whether or not there were exceptions to send. A
                    ' failure in this stage is logged and does not undo the exception stage
                    ' already finished.
                    Dim execSpeedWatchStoreFeatureTrack As Stopwatch = New Stopwatch()
                    execSpeedWatchStoreFeatureTrack.Start()
                    Dim countOfFeatureTracks As Int32 = 0
                    Try
                        Dim FeatureTracks As GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrackCollection = Nothing

                        Track("Start FeatureTrack.LoadPreviousWeeks}")
                        GartaNia.Client.Common.MyApplication.TrackIfSlow("FeatureTrack.LoadPreviousWeeks", timeLimit_ms, Sub()
                                                                                                                             FeatureTracks = GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrack.LoadPreviousWeeks(providerLocal)
                                                                                                                         End Sub)
                        If Not FeatureTracks Is Nothing Then
                            countOfFeatureTracks = FeatureTracks.Count()
                        End If
                        Track(String.Format("End FeatureTrack.LoadPreviousWeeks: FeatureTracksCount - {0}", countOfFeatureTracks))
                        ' Deletion depends on the service's Boolean reply. DeletePreviousWeeks
                        ' runs only when StoreFeatureTrackByInstallationId returns True, so a
                        ' False reply or an exception leaves the tracks in place.
                        If Not FeatureTracks Is Nothing AndAlso FeatureTracks.Count() > 0 Then
                            Dim resultOfStoreFeatureTrack As Boolean = False

                            GartaNia.Client.Common.MyApplication.TrackIfSlow("StoreFeatureTrackByInstallationId", timeLimit_ms, Sub()
                                                                                                                                   resultOfStoreFeatureTrack = GartaNia.Client.Common.MyApplication.LicenseServiceClient.StoreFeatureTrackByInstallationId(providerLocal.Setting.InstallationId, GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrack.ToXmlString(FeatureTracks))
                                                                                                                               End Sub)
                            Track(String.Format("End StoreFeatureTrackByInstallationId: FeatureTracks.Count() - {0}", countOfFeatureTracks))


                            If resultOfStoreFeatureTrack Then
                                GartaNia.Fundamentals.Model.FeatureTrack.FeatureTrack.DeletePreviousWeeks(providerLocal)
                            End If
                            Track(String.Format("End DeletePreviousWeeks: FeatureTracks.Count() - {0}; ResultOfStoreFeatureTrack: {1}", countOfFeatureTracks, resultOfStoreFeatureTrack))

                        End If
                    Catch ex As Exception
                        Try
                            Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                            GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, ex.ToString(), isNecessaryToSave:=True)
                            If Not providerClone Is Nothing Then providerClone.Dispose()
                            providerClone = Nothing
                        Catch ex4 As Exception

                        End Try
                    Finally
                        execSpeedWatchStoreFeatureTrack.Stop()
                        If execSpeedWatchStoreFeatureTrack.ElapsedMilliseconds >= timeLimit_ms Then
                            Try
                                GartaNia.Client.Common.MyApplication.TrackPerformance(String.Format("StoreFeatureTrack total time={0:F1}s; FeatureTracks.Count() - {1}", execSpeedWatchStoreFeatureTrack.Elapsed.TotalSeconds, countOfFeatureTracks))
                            Catch

                            End Try
                        End If
                    End Try

                    ' Disposes the clone on the normal path and sets it to Nothing, so the check
                    ' in the Finally skips a second Dispose.
                    If Not providerLocal Is Nothing Then
                        DirectCast(providerLocal, IDisposable).Dispose()
                    End If
                    providerLocal = Nothing

                End With
            Catch ex2 As Exception
                Try
                    Dim providerClone As GartaNia.Fundamentals.Model.Providers.WebService.Provider = My.Application.Provider.Clone
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(providerClone, ex2.ToString(), isNecessaryToSave:=True)
                    If Not providerClone Is Nothing Then providerClone.Dispose()
                    providerClone = Nothing
                Catch ex4 As Exception

                End Try
            Finally
                ' Covers the early-exit and exception paths, where the clone may still be live.
                ' Clearing IsBackGroundJobRunning here lets the next started job pass the guard at
                ' the top.
                If Not providerLocal Is Nothing Then
                    DirectCast(providerLocal, IDisposable).Dispose()
                End If
                providerLocal = Nothing
                IsBackGroundJobRunning = False

                backgroundJobWatch.Stop()
                ' The whole job is reported only at 10000 ms or more, twice the per-step limit.
                If backgroundJobWatch.ElapsedMilliseconds >= 2 * timeLimit_ms Then
                    Try
                        GartaNia.Client.Common.MyApplication.TrackPerformance(String.Format("SendEvent_DoWork: End: total time={0:F1}s", backgroundJobWatch.Elapsed.TotalSeconds))
                    Catch

                    End Try
                End If
            End Try


        End Sub


        ''' <summary>
        ''' Starts the background job only when the SendError setting's actual value is True. The
        ''' value is cast directly to BooleanValue, so another Value type would throw here.
        ''' </summary>
        Private Sub SendExceptions()
            Dim checkSendError As GartaNia.Fundamentals.Model.Setting.BooleanValue
            checkSendError = CType(GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(GartaNia.Client.Common.MyApplication.Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.SendError), GartaNia.Fundamentals.Model.Setting.BooleanValue)
            If checkSendError.Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.ActualValue) = True Then
                CustomStart()
            End If
        End Sub


        Private Sub SendEnvironmentStatistics(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal environmentStatistics As GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentStatistics)
            ' Seven days in seconds: 60 × 60 × 24 × 7 = 604800, passed as the third argument to
            ' SendStatisticsToTemporaryLicenseService.
            Dim day7_as_seconds As Integer = 60 * 60 * 24 * 7

            SendStatisticsToTemporaryLicenseService(provider, environmentStatistics, day7_as_seconds)
        End Sub

        ''' <summary>
        ''' Returns the environment statistics record after bringing this computer's entry up to
        ''' date, or Nothing when the statistics cannot be read or an exception occurs. The local
        ''' machine name selects the entry, and a new entry is created when the computer is not
        ''' listed. The record is saved only when every check passes and the refresh has run.
        ''' </summary>
        Private Function EnvironmentRefreshComputerInfo(ByVal provider As GartaNia.Fundamentals.Model.Provider) As GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentStatistics
            Try
                Dim environmentStatistics As GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentStatistics = Nothing
                ' environmentStatistics starts as Nothing and is passed into this call. The check
                ' below treats it still being Nothing, or a Nothing environmentInfo, as no data
                ' and returns Nothing.
                Dim environmentInfo As Fundamentals.Model.PerfomanceTest.EnvironmentInfo = GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentStatistics.GetEnvironmentInfoFromEnvironmentStatistics(provider, environmentStatistics, GartaNia.Fundamentals.Model.Log.ExceptionType.MsgBox_ExpandedException, GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum.GartaNiaClient)
                ' read information about environment for future analysis
                If environmentStatistics Is Nothing Or environmentInfo Is Nothing Then
                    Return Nothing
                End If

                Dim resultCheckVersion As Fundamentals.Model.PerfomanceTest.Common.ResultCompare = Fundamentals.Model.PerfomanceTest.Common.CheckVersionFromXML(environmentInfo.VersionOfGetStatistics)


                Dim currentComputerName As String = System.Environment.MachineName
                ' When CheckVersionFromXML reports FirstVersionBig for the stored statistics
                ' version, the mismatch is logged without saving. The record is then returned
                ' without touching any computer entry.
                If resultCheckVersion = Fundamentals.Model.PerfomanceTest.Common.ResultCompare.FirstVersionBig Then
                    Fundamentals.Model.Log.LogException.LogFromClient(provider, GartaNia.Client.Label.GetLabel("@General_ExceptionEnvironmentRefreshComputerInfo") & vbCrLf & String.Format("Current computer {0} ({1}) has obsolete VersionOfGetStatistics - {2}", currentComputerName, Fundamentals.Model.Configuration.ConfigurationEnum.GartaNiaClient.ToString(), Fundamentals.Model.PerfomanceTest.Common.MergedVersion.ToString()), isNecessaryToSave:=False)
                    Return environmentStatistics
                End If


                Dim currentComputerInfo As Fundamentals.Model.PerfomanceTest.ComputerInfo = Nothing
                currentComputerInfo = environmentInfo.GetComputerInfoByName(currentComputerName)
                If Not currentComputerInfo Is Nothing Then
                    ' Works on a copy of the listed entry rather than the instance held inside
                    ' environmentInfo. The copy is what gets updated and passed on below.
                    currentComputerInfo = TryCast(currentComputerInfo.Clone, GartaNia.Fundamentals.Model.PerfomanceTest.ComputerInfo)
                End If

                ' NeedRefreshComputerInfo decides, for the client source types and the
                ' GartaNiaClient role, whether the entry (possibly Nothing) needs new data. When
                ' it does not, the record is returned unsaved.
                If Fundamentals.Model.PerfomanceTest.ComputerInfo.NeedRefreshComputerInfo(currentComputerInfo, Fundamentals.Model.PerfomanceTest.EnvironmentStatisticsHelper.ListSourceTypeForClient, Fundamentals.Model.PerfomanceTest.ComputerInfo.ComputerRoleEnum.GartaNiaClient) = False Then
                    Return environmentStatistics
                End If

                If currentComputerInfo Is Nothing Then
                    ' A computer absent from the statistics gets a new entry stamped with the
                    ' current merged version and the local creation time.
                    currentComputerInfo = New Fundamentals.Model.PerfomanceTest.ComputerInfo With {.ComputerName = currentComputerName, .VersionOfGetStatistics = Fundamentals.Model.PerfomanceTest.Common.MergedVersion.ToString, .Created = DateTime.Now}
                End If

                ' If updating the client computer info reports False, the record is returned
                ' unchanged and not saved.
                If Fundamentals.Model.PerfomanceTest.EnvironmentStatisticsHelper.UpdateComputerInfoForClient(provider, currentComputerInfo) = False Then
                    Return environmentStatistics
                End If

                Dim documentStoreServer As String = String.Empty
                ' The server name comes from the custom server setting in login mode and from the
                ' standard server setting otherwise. It is trimmed, and a Nothing or empty value
                ' becomes an empty string.
                If Common.MyApplication.IsLoginMode Then
                    documentStoreServer = My.Settings.GartaNiaCustomServer
                Else
                    documentStoreServer = My.Settings.GartaNiaServer
                End If
                If Not String.IsNullOrEmpty(documentStoreServer) Then
                    documentStoreServer = documentStoreServer.Trim()
                Else
                    documentStoreServer = String.Empty
                End If

                ' Merges the refreshed entry into environmentInfo, together with the client
                ' configuration and the server name, before the document store step runs on the
                ' same object.
                GartaNia.Fundamentals.Model.PerfomanceTest.EnvironmentInfo.EnvironmentRefreshComputerInfo(provider, environmentInfo, currentComputerInfo, Fundamentals.Model.Configuration.ConfigurationEnum.GartaNiaClient, documentStoreServer)
                EnvironmentRefreshDocumentStoreComputerInfo(environmentInfo)
                If environmentInfo Is Nothing Then
                    Return environmentStatistics
                End If

                ' Entries dropped by RemoveObsoleteCompInfos are removed before the info is
                ' serialized into SystemInfo and the record saved, so they do not reach the stored
                ' XML.
                environmentInfo.RemoveObsoleteCompInfos()
                environmentStatistics.SystemInfo = environmentInfo.ToXmlString
                environmentStatistics.Save(provider)
                Return environmentStatistics


            Catch ex As Exception
                ' Any failure is logged with the localized label plus message and stack, saved
                ' with isNecessaryToSave True, and the function then falls through to return
                ' Nothing.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, GartaNia.Client.Label.GetLabel("@General_ExceptionEnvironmentRefreshComputerInfo") & vbCrLf & ex.Message & vbCrLf & ex.StackTrace(), isNecessaryToSave:=True)
            End Try
            Return Nothing
        End Function

        Private Sub EnvironmentRefreshDocumentStoreComputerInfo(ByRef environmentInfo As Fundamentals.Model.PerfomanceTest.EnvironmentInfo)

        End Sub


#End Region

    End Class

End Namespace

#End If
