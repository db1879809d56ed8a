' Reads, validates, saves and deletes application settings stored in SQL Server through stored
' procedures, and repairs stored values while loading them. GetValueStringsNew walks every row
' from Setting_LoadAll. It decodes the license row into a License object, filters rows by the
' allowed action for that license, merges in the current user's preference value, and runs each
' row through ValidateSetting, which decrypts secrets, maps old drop-down codes to current ones
' and clamps numbers. Values whose validated text differs from the stored text, and mandatory
' settings with no row, are written back through Save once the reader is closed; the API key and
' installation id are then resynced from the license. LoadById applies the same validation to a
' single row without the resave steps, and two private reader wrappers map result columns to typed
' properties.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Preferences

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database-backed settings provider; each public override opens its own SqlConnection from the
    ''' provider's connection string instead of sharing one across calls.
    ''' </summary>
    Public Class Setting
        Inherits Providers.Setting.Value

        Public Sub New(Provider As Provider)
            MyBase.New(Provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider member, through which every query here gets its
        ''' connection string, user id and schema prefix.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Removes the row for one setting via Setting_Delete; the Finally closes the connection
        ''' even if Open or ExecuteNonQuery throws, and the exception still reaches the caller.
        ''' </summary>
        Public Overrides Sub DeleteById(ByVal settingId As SettingEnum)
            Dim conTransaction As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Setting_Delete", conTransaction)
            Try
                cmd.Parameters.Add("@SettingId", SqlDbType.Int).Value = settingId
                cmd.CommandType = CommandType.StoredProcedure
                conTransaction.Open()
                cmd.ExecuteNonQuery()
            Finally
                conTransaction.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Loads one setting and validates it like GetValueStringsNew does, but passes no license,
        ''' applies no allowed-action filter and queues nothing for resaving. When the reader
        ''' returns no row, LoadById is never assigned and the function returns Nothing.
        ''' </summary>
        Public Overrides Function LoadById(ByVal settingId As SettingEnum) As Model.Setting.Value
            Dim userPrefs As ApplicationUserPreferences
            ' With a UserId of zero or less, userPrefs stays Nothing and only the stored admin
            ' value is used.
            If DatabaseProvider.UserId > 0 Then
                userPrefs = ApplicationUserPreferences.LoadByUserIdNew(DatabaseProvider, DatabaseProvider.UserId)
            End If

            Dim f_UseUserSettings As Boolean

            ' The Count check lets the ContainsKey lookup below be skipped when the user has no
            ' personal settings at all.
            If userPrefs IsNot Nothing AndAlso
                        userPrefs.UserSettings IsNot Nothing AndAlso
                        userPrefs.UserSettings.Count <> 0 Then
                f_UseUserSettings = True
            End If

            Dim dr As SettingLoadById = Nothing
            Try
                ' The reader is opened with CloseConnection, so closing dr in Finally also
                ' releases its connection.
                dr = New SettingLoadById(SettingLoadById_DR(settingId))
                If dr.Read() Then
                    Dim valueUser As String = String.Empty

                    Dim f_settingId As SettingEnum = dr.SettingId
                    If f_UseUserSettings AndAlso userPrefs.UserSettings.ContainsKey(f_settingId) Then
                        ' The indexer with TypeSetting.UserSetting and False yields the user's own
                        ' text; when the user has none, valueUser stays empty and ValidateSetting
                        ' receives an empty user string.
                        valueUser = userPrefs.UserSettings(f_settingId)(TypeSetting.UserSetting, False)
                    End If
                    LoadById = ValidateSetting(dr, f_settingId, valueUser)

                    If LoadById IsNot Nothing Then
                        ' IsUserSetting and AllowUserSetting come from the row rather than from
                        ' validation, so they are copied after the value has been built.
                        FillProperties(LoadById, dr)
                    End If
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

        End Function
        ''' <summary>
        ''' Builds the full list of settings visible under the current license, merging in user
        ''' preferences and normalizing every stored value. Corrected values and missing mandatory
        ''' rows are saved back, and the API key and installation id may be rewritten and appended
        ''' from the license before the list is returned.
        ''' </summary>
        Public Overrides Function GetValueStringsNew() As GartaNiaObjectList(Of Model.Setting.Value)
            Dim result As New GartaNiaObjectList(Of Model.Setting.Value)
            ' Starts as Nothing; AddValuesAsCandidateToResave takes it ByRef and creates the list
            ' on first use, and the later resave step also accepts Nothing.
            Dim CorrectedValues As List(Of Model.Setting.Value)
            ' Declared outside the loop so the license decoded from the license row applies to
            ' every later row; rows read before that row are filtered and validated with license
            ' still Nothing.
            Dim license As GartaNia.Fundamentals.Model.License.License = Nothing
            Dim serverInfo As SQLServerSystemInfo

            ' Unlike LoadById, preferences are requested whatever value UserId holds.
            Dim userPrefs As ApplicationUserPreferences = ApplicationUserPreferences.LoadByUserIdNew(DatabaseProvider, DatabaseProvider.UserId)

            Dim f_UseUserSettings As Boolean
            If userPrefs IsNot Nothing AndAlso
                        userPrefs.UserSettings IsNot Nothing AndAlso
                        userPrefs.UserSettings.Count <> 0 Then
                f_UseUserSettings = True
            End If

            Dim dr As SettingGetValueStrings = Nothing
            Try
                dr = New SettingGetValueStrings(SettingGetValueStrings_DR)
                While dr.Read()
                    Dim valueUser As String = String.Empty
                    Dim Value As Model.Setting.Value
                    Dim f_settingId As SettingEnum = dr.SettingId
                    ' Rows whose id is not a member of SettingEnum are skipped, so they are
                    ' neither validated, returned nor resaved.
                    If System.Enum.IsDefined(GetType(SettingEnum), f_settingId) Then

                        If f_settingId = SettingEnum.RegistrationInfo_License Then
                            license = GetLicenseFromDataReader(dr)
                            ' Server info is looked up only when the decoded license lacks it, and
                            ' a Nothing lookup result leaves the license unchanged.
                            If license IsNot Nothing AndAlso license.SQLServerSystemInfo Is Nothing Then
                                serverInfo = SQLServerSystemInfo.GetCurrentServerInfo(DatabaseProvider)
                                If serverInfo IsNot Nothing Then
                                    license.SQLServerSystemInfo = serverInfo
                                End If
                            End If
                        End If


                        ' Only the lowest bit of the allowed action is tested: an action of 1 or 3
                        ' includes the row, while 0 or 2 skips it.
                        If (CInt(Values.GetAllowedAction(license, f_settingId)) And 1) = 1 Then

                            If f_UseUserSettings AndAlso
                            userPrefs.UserSettings.ContainsKey(f_settingId) Then
                                valueUser = userPrefs.UserSettings(f_settingId)(TypeSetting.UserSetting, False)
                            End If
                            ' The raw stored text is captured before ValidateSetting can rewrite
                            ' it, so the comparison below can detect any correction.
                            Dim valueStrBeforValidation As String = dr.Value
                            Value = ValidateSetting(dr, f_settingId, valueUser, license)
                            If Value IsNot Nothing Then
                                ' A value that validation changed is queued for writing back to
                                ' the table; AddValuesAsCandidateToResave decides which settings
                                ' qualify.
                                If Not AreValuesBeforeAndAfterValidationEqual(Value, valueStrBeforValidation) Then
                                    AddValuesAsCandidateToResave(CorrectedValues, Value)
                                End If
                                FillProperties(Value, dr)
                                result.Add(Value)
                            End If
                        End If
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' These steps run after the reader has been closed in Finally, so each Save opens its
            ' own connection with no reader still open. The license step may append new API key
            ' and installation id values to result.
            FixIncorrectSettingsAndSaveThem(result, CorrectedValues, license)
            CheckExistsAndResaveSettingsFromLicenseService(result, license)
            Return result
        End Function
        ''' <summary>
        ''' Returns True when no resave is needed: for Nothing, for settings excluded from
        ''' comparison, or when the admin text after validation equals the raw text.
        ''' </summary>
        Private Function AreValuesBeforeAndAfterValidationEqual(correctedValue As Model.Setting.Value, valueStringBeforeValidation As String) As Boolean
            If correctedValue Is Nothing Then
                Return True
            End If
            If IsSettingNotNeedToCompareAfterValidation(correctedValue.Setting) Then
                Return True
            End If
            Dim valueStringAfterValidation As String = correctedValue(Model.Setting.TypeSetting.AdminSetting, False)
            If valueStringBeforeValidation = valueStringAfterValidation Then
                Return True
            End If
            ' For new-style drop-downs, a textual difference can still count as equal: a raw
            ' old-style code is converted to its new item and compared with the validated number.
            ' A raw value that is already a new item, or is not numeric, stays NotDefined. So if
            ' validation replaced it, for instance with the default item, the two sides differ and
            ' the value is resaved.
            If GartaNia.Fundamentals.Model.Setting.Values.ValueType(correctedValue.Setting) = SettingValueType.DropDownValueNew Then
                Dim valueLongBeforeValidation As Long
                Dim convertedValueBeforeValidation As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
                If Not String.IsNullOrEmpty(valueStringBeforeValidation) AndAlso
                    Long.TryParse(valueStringBeforeValidation, valueLongBeforeValidation) AndAlso
                    Not GartaNia.Fundamentals.Model.Setting.Values.IsValueItemOfDropDownNew(valueLongBeforeValidation) Then
                    convertedValueBeforeValidation = GartaNia.Fundamentals.Model.Setting.Values.SettingDropDownItemConvertOldToNew(valueLongBeforeValidation)
                End If
                Dim valueLongAfterValidation As Long
                Dim convertedValueAfterValidation As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
                If Not String.IsNullOrEmpty(valueStringAfterValidation) AndAlso
                Long.TryParse(valueStringAfterValidation, valueLongAfterValidation) Then
                    convertedValueAfterValidation = valueLongAfterValidation
                End If
                Return convertedValueBeforeValidation = convertedValueAfterValidation
            End If
            Return False
        End Function
        ''' <summary>
        ''' Queues a validated value for Save only when its setting is one of the seven listed
        ''' below; Nothing and the excluded secret settings are ignored. The list is created ByRef
        ''' before the Select, so the caller's variable becomes an empty list even when the setting
        ''' itself is not added.
        ''' </summary>
        Private Sub AddValuesAsCandidateToResave(ByRef listOfCorrectedValues As List(Of Model.Setting.Value), correctedValue As Model.Setting.Value)
            If correctedValue Is Nothing Then Return
            If IsSettingNotNeedToCompareAfterValidation(correctedValue.Setting) Then
                Return
            End If
            If listOfCorrectedValues Is Nothing Then
                listOfCorrectedValues = New List(Of Model.Setting.Value)
            End If
            Select Case correctedValue.Setting
                Case SettingEnum.LogModule_SaveLogForDays,
                    SettingEnum.SelectedInitialPage,
                    SettingEnum.ActiveDirectoryConfig_LDAPPath_Prefix,
                    SettingEnum.AutomaticStartDataExport,
                    SettingEnum.RegistrationInfo_APIKey,
                    SettingEnum.RegistrationInfo_InstallationId,
                    SettingEnum.DeleteStrategyMaxItemsToDeletePerBatch
                    listOfCorrectedValues.Add(correctedValue)
                ' Any other setting is not queued, so its corrected value appears only in the
                ' returned list and the table keeps the stored text.
                Case Else
                    ThrowDebugException(String.Format("QRT say: DebugException in AddValuesAsCandidateToResave - not implemented case: {0}", CInt(correctedValue.Setting).ToString()))
            End Select
        End Sub
        ''' <summary>
        ''' These settings are decrypted or otherwise transformed during validation, so their
        ''' validated text does not match the raw text; returning True skips both the comparison and
        ''' the resave for them.
        ''' </summary>
        Private Function IsSettingNotNeedToCompareAfterValidation(setting As SettingEnum) As Boolean
            Select Case setting
                Case SettingEnum.ActiveDirectoryConfig_Password,
                        SettingEnum.ActiveDirectoryConfig_Username,
                        SettingEnum.RegistrationInfo_License,
                        SettingEnum.CPR_conseilIDS_UserPassword,
                        SettingEnum.OSV_SMTPPassword, ' this password is crypted and decrypted to throw exception if password corrupted, value/valueStr from initial not decrypted, but value/valueStr after validation has decrypted value. These values not equal.
                        SettingEnum.OSV_SMTPServiceUserPassword
                    Return True
                Case Else
                    Return False
            End Select
        End Function
        ''' <summary>
        ''' Shared across all instances and built lazily on first read; it lists the settings that
        ''' must exist as rows, which here is only LogModule_SaveLogForDays.
        ''' </summary>
        Private Shared _MandatorySettingsInTblSetting As List(Of SettingEnum)
        Private Shared ReadOnly Property MandatorySettingsInTblSetting As List(Of SettingEnum)
            Get
                If _MandatorySettingsInTblSetting Is Nothing Then
                    _MandatorySettingsInTblSetting = New List(Of SettingEnum)

                    _MandatorySettingsInTblSetting.Add(SettingEnum.LogModule_SaveLogForDays)

                End If
                Return _MandatorySettingsInTblSetting
            End Get
        End Property
        ''' <summary>
        ''' Adds a default value for each mandatory setting missing from both the loaded list and
        ''' the queue, then saves every queued value and returns how many saves succeeded. For
        ''' example, if no LogModule_SaveLogForDays row was loaded, ValidateSetting on an empty
        ''' string falls back to 91 days and that value is saved. The values saved here are not
        ''' added to valueList.
        ''' </summary>
        Private Function FixIncorrectSettingsAndSaveThem(valueList As GartaNiaObjectList(Of Model.Setting.Value), listOfCorrectedValues As List(Of Model.Setting.Value), license As GartaNia.Fundamentals.Model.License.License) As Integer
            Dim countOfFixedSettings As Integer = 0
            Try
                ' An empty load returns 0 before anything is saved, so no defaults are written
                ' when nothing was read.
                If valueList Is Nothing OrElse valueList.Count = 0 Then
                    ThrowDebugException("FixIncorrectSettingsAndSaveThem - valueList is empty!")
                    Return 0
                End If
                If listOfCorrectedValues Is Nothing Then
                    listOfCorrectedValues = New List(Of Model.Setting.Value)
                End If
                ' Distinct setting ids from the loaded values, used to test which mandatory
                ' settings are absent.
                Dim ListOfSettingsEnumsInValueList As New List(Of SettingEnum)
                For Each val As Model.Setting.Value In valueList
                    If Not ListOfSettingsEnumsInValueList.Contains(val.Setting) Then
                        ListOfSettingsEnumsInValueList.Add(val.Setting)
                    End If
                Next
                If MandatorySettingsInTblSetting IsNot Nothing AndAlso MandatorySettingsInTblSetting.Count > 0 Then
                    For Each mSetting As SettingEnum In MandatorySettingsInTblSetting
                        ' Checking the queue as well keeps the same mandatory setting from being
                        ' queued twice in one pass.
                        If Not ListOfSettingsEnumsInValueList.Contains(mSetting) AndAlso
                        Not listOfCorrectedValues.Exists(Function(a) a.Setting = mSetting) Then

                            Dim val As Model.Setting.Value = ValidateSetting(String.Empty, mSetting, String.Empty, license)
                            If val Is Nothing Then
                                ThrowDebugException("FixIncorrectSettingsAndSaveThem - ValidateSetting return empty value")
                            Else
                                AddValuesAsCandidateToResave(listOfCorrectedValues, val)
                            End If
                        End If
                    Next
                End If
                If listOfCorrectedValues.Count > 0 Then
                    ' Each save has its own Try, so one failing setting neither stops the others
                    ' nor adds to the count.
                    For Each val As Model.Setting.Value In listOfCorrectedValues
                        Try
                            Me.Save(val)
                            countOfFixedSettings = countOfFixedSettings + 1
                        Catch ex As Exception
                            ThrowDebugException("FixIncorrectSettingsAndSaveThem - unable to save " & val.Setting.ToString() & " setting" & vbNewLine & ex.ToString())
                        End Try
                    Next
                End If
            Catch ex As Exception
                ' Any other exception ends the pass, and the count of saves already made is still
                ' returned.
                ThrowDebugException("DebugException in FixIncorrectSettingsAndSaveThem" & vbNewLine & ex.ToString())
            End Try
            Return countOfFixedSettings
        End Function
        ''' <summary>
        ''' Compares the API key and installation id stored as settings with those carried by the
        ''' license; when they differ or are missing, it writes the license's values back through
        ''' Save. It returns True only when both stored values are present and already match the
        ''' license. It returns False for an empty list, no decoded license, a missing or too-low
        ''' stored app version, or an exception.
        ''' </summary>
        Private Function CheckExistsAndResaveSettingsFromLicenseService(valueList As GartaNiaObjectList(Of Model.Setting.Value), license As GartaNia.Fundamentals.Model.License.License) As Boolean
            Try
                If valueList Is Nothing OrElse valueList.Count = 0 Then
                    Return False
                End If
                If license Is Nothing Then
                    Return False
                End If
                Dim isAPIKeyEmpty As Boolean = True
                Dim installationId As Integer = 0
                Dim valueAPIKeyStr As String = String.Empty
                Dim valueInstallationIdStr As String = String.Empty
                Dim valueAppVersion As String = String.Empty
                ' If a setting appears more than once, the last one wins; an empty or non-numeric
                ' installation id leaves installationId at 0.
                For Each val As Model.Setting.Value In valueList
                    If val IsNot Nothing Then
                        Select Case val.Setting
                            Case SettingEnum.RegistrationInfo_APIKey
                                valueAPIKeyStr = val(TypeSetting.AdminSetting, False)
                            Case SettingEnum.RegistrationInfo_InstallationId
                                Dim valueInstallationIdStrTmp As String = val(TypeSetting.AdminSetting, False)
                                If String.IsNullOrEmpty(valueInstallationIdStrTmp) Then
                                    Continue For
                                End If
                                Integer.TryParse(valueInstallationIdStrTmp, installationId)
                            Case SettingEnum.CurrentAppVersion
                                valueAppVersion = val(TypeSetting.AdminSetting, False)
                        End Select
                    End If
                Next
                If String.IsNullOrEmpty(valueAppVersion) Then
                    Return False
                End If
                ' System.Version throws on text such as "abc" or "4", and the outer Catch then
                ' logs the error and returns False.
                Dim versionStored As New System.Version(valueAppVersion)
                ' Only stored versions of 4.4 and later continue: 3.9 and 4.3 return False, while
                ' 4.4 and 5.0 go on.
                If versionStored.Major <= 4 Then
                    If versionStored.Major <> 4 OrElse versionStored.Minor < 4 Then
                        Return False
                    End If
                End If
                ' isAPIKeyEmpty stays True only when the stored API key is a GUID and the stored
                ' installation id is positive.
                If String.IsNullOrEmpty(valueAPIKeyStr) OrElse Not GartaNia.TextHelper.IsGuid(valueAPIKeyStr) Then
                    isAPIKeyEmpty = False
                End If
                If installationId <= 0 Then
                    isAPIKeyEmpty = False
                End If
                Dim isInstallationIdEmpty As Boolean = True
                ' isInstallationIdEmpty likewise stays True only when the license has a non-empty
                ' API key and a positive installation id.
                If license.APIKey = Guid.Empty Then
                    isInstallationIdEmpty = False
                End If
                If license.InstallationId <= 0 Then
                    isInstallationIdEmpty = False
                End If
                Dim isLicenseDataCorrect = True
                ' With both sides populated, the stored key is compared with the license key in
                ' the default GUID text format and the ids are compared numerically. A stored key
                ' written in upper case therefore counts as different and is rewritten.
                If isAPIKeyEmpty And isInstallationIdEmpty Then
                    If license.APIKey.ToString() <> valueAPIKeyStr Then
                        isLicenseDataCorrect = False
                    End If
                    If license.InstallationId <> installationId Then
                        isLicenseDataCorrect = False
                    End If
                    If isLicenseDataCorrect Then
                        Return True
                    End If

                End If
                ' Otherwise both settings are rebuilt from the license; an empty license key is
                ' written as an empty string rather than as the empty GUID's text.
                Dim listOfCorrectedValues As New List(Of Model.Setting.Value)
                Dim newAPIKeyStr As String = String.Empty
                If license.APIKey = Guid.Empty Then
                    isInstallationIdEmpty = False
                Else
                    newAPIKeyStr = license.APIKey.ToString()
                End If
                If license.InstallationId <= 0 Then
                    isInstallationIdEmpty = False
                End If
                Dim NewAPIKeyValue As Model.Setting.Value = Model.Setting.Value.CreateValueNew(DatabaseProvider, SettingEnum.RegistrationInfo_APIKey, newAPIKeyStr, String.Empty)
                If NewAPIKeyValue Is Nothing Then
                    ThrowDebugException("89161 CheckExistsAndResaveSettingsFromLicenseService - NewAPIKeyValue Is Nothing", False)
                    Return False
                End If
                ' Logging has its own Try, so a logging failure does not stop the resave.
                Try
                    Dim convertedLogMsg As String = "APIKey was changed"
                    Model.Log.LogException.MultipleLog(DatabaseProvider, "1203740", convertedLogMsg, GartaNia.Fundamentals.Model.Log.ExceptionType.Client, False, 1)
                Catch ex As Exception
                End Try
                ' Both rebuilt settings are in AddValuesAsCandidateToResave's accepted list, so
                ' each one is queued.
                AddValuesAsCandidateToResave(listOfCorrectedValues, NewAPIKeyValue)

                Dim NewInstallationIdValue As Model.Setting.Value = Model.Setting.Value.CreateValueNew(DatabaseProvider, SettingEnum.RegistrationInfo_InstallationId, license.InstallationId.ToString, String.Empty)
                If NewInstallationIdValue Is Nothing Then
                    ThrowDebugException("89161 CheckExistsAndResaveSettingsFromLicenseService - NewInstallationIdValue Is Nothing", False)
                    Return False
                End If
                Try
                    Dim convertedLogMsg As String = String.Format("InstallaionId was changed from {0} to {1}", installationId.ToString(), license.InstallationId.ToString())
                    Model.Log.LogException.MultipleLog(DatabaseProvider, "1203741", convertedLogMsg, GartaNia.Fundamentals.Model.Log.ExceptionType.Client, False, 1)
                Catch ex As Exception
                End Try
                AddValuesAsCandidateToResave(listOfCorrectedValues, NewInstallationIdValue)

                If listOfCorrectedValues.Count > 0 Then
                    Dim i As Integer = 0
                    For Each val As Model.Setting.Value In listOfCorrectedValues
                        Try
                            Me.Save(val)
                            i = i + 1
                        Catch ex As Exception
                            ThrowDebugException("89161 CheckExistsAndResaveSettingsFromLicenseService - unable to save " & val.Setting.ToString() & " setting" & vbNewLine & ex.ToString(), True)
                        End Try
                    Next
                    ' The new values are appended to valueList only when every save succeeded, so
                    ' a partial failure leaves the loaded list as it was.
                    If listOfCorrectedValues.Count = i Then
                        For Each val As Model.Setting.Value In listOfCorrectedValues
                            valueList.Add(val)
                        Next
                    End If
                End If
            Catch ex As Exception
                ThrowDebugException("89161: CheckExistsAndResaveSettingsFromLicenseService: " & vbNewLine & ex.ToString(), True)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Forwards the message and flag to LogException.ThrowDebugExceptionFromClient together
        ''' with this instance's provider.
        ''' </summary>
        Private Sub ThrowDebugException(msg As String, isTryCatched As Boolean)
            Global.GartaNia.Fundamentals.Model.Log.LogException.ThrowDebugExceptionFromClient(Me.Provider, msg, isTryCatched)
        End Sub
        Private Sub ThrowDebugException(msg As String)
            If String.IsNullOrEmpty(msg) Then Return
        End Sub
        ''' <summary>
        ''' Decodes the license row into a License object. It returns Nothing for other rows, for
        ''' empty text, for text already starting with an XML declaration, for a decryption that
        ''' yields nothing, and for any failure during decryption or parsing.
        ''' </summary>
        Private Function GetLicenseFromDataReader(dr As SettingGetValueStrings) As GartaNia.Fundamentals.Model.License.License
            If dr Is Nothing Then Return Nothing
            If dr.SettingId <> SettingEnum.RegistrationInfo_License Then Return Nothing
            If String.IsNullOrEmpty(dr.Value) Then Return Nothing
            If dr.Value.StartsWith("<?xml version=") Then
                Return Nothing
            End If
            Dim license As GartaNia.Fundamentals.Model.License.License = Nothing

            Try
                Dim licenseXmlString As String = GartaNia.Fundamentals.Model.LicenseManager.Installation.DecryptData(dr.Value)
                If String.IsNullOrEmpty(licenseXmlString) Then
                    Return Nothing
                End If
                Dim loggedUserUsed = DatabaseProvider.LoggedUserUsed
                license = Model.Setting.Values.GetLicenseFromLicenseKey(DatabaseProvider, licenseXmlString, loggedUserUsed, False)
            Catch ex As Exception
                ' Decryption or parsing failures are logged and yield Nothing, so
                ' GetValueStringsNew continues with no license.
                Model.Log.LogException.LogFromServer(Me.Provider, ex, False)
            End Try
            Return license
        End Function
        ''' <summary>
        ''' The reader-based overloads pass the row's Value text to the string overload; the
        ''' LoadById form passes no license.
        ''' </summary>
        Private Function ValidateSetting(dr As SettingLoadById, settingEn As SettingEnum, valueUserString As String) As GartaNia.Fundamentals.Model.Setting.Value
            Return ValidateSetting(dr.Value, settingEn, valueUserString, Nothing)
        End Function
        Private Function ValidateSetting(dr As SettingGetValueStrings, settingEn As SettingEnum, valueUserString As String, license As GartaNia.Fundamentals.Model.License.License) As GartaNia.Fundamentals.Model.Setting.Value
            Return ValidateSetting(dr.Value, settingEn, valueUserString, license)
        End Function
        ''' <summary>
        ''' Turns a stored string into a Value. Unknown types return Nothing, and new-style
        ''' drop-downs are normalized to a numeric item in the setting's list. Two double-click
        ''' settings have one item swapped, secrets are decrypted, and several numeric settings are
        ''' replaced or clamped to a supported range; all other settings pass through unchanged.
        ''' </summary>
        Private Function ValidateSetting(ByVal valueStr As String, ByVal settingEn As SettingEnum, valueUserString As String, license As GartaNia.Fundamentals.Model.License.License) As GartaNia.Fundamentals.Model.Setting.Value
            Dim type As SettingValueType = Values.ValueType(settingEn)
            If type = SettingValueType.Unknown Then Return Nothing
            ' Empty or non-numeric drop-down text skips normalization and reaches CreateValueNew
            ' exactly as stored.
            If type = SettingValueType.DropDownValueNew AndAlso
            Not String.IsNullOrEmpty(valueStr) Then
                Dim valueLong As Long
                If Long.TryParse(valueStr, valueLong) Then
                    Dim listOfItems = DropDownValueNew.GetDropDownListItems(settingEn)
                    Dim val As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
                    Dim valueItemOfSetting As SettingEnum
                    ' A number that is not a new-style item is treated as an old code and
                    ' converted; an unconvertible code falls back to the setting's default item.
                    If GartaNia.Fundamentals.Model.Setting.Values.IsValueItemOfDropDownNew(valueLong) = False Then
                        val = GartaNia.Fundamentals.Model.Setting.Values.SettingDropDownItemConvertOldToNew(valueLong)
                        If val = SettingDropDownItemNew.NotDefined Then
                            val = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, settingEn)
                        End If
                    Else
                        ' Valuse from Yes/No to 10247/10008
                        valueItemOfSetting = settingEn
                        Select Case valueItemOfSetting
                            Case SettingEnum.AutomaticStartDataExport
                                ' The check against Int32.MaxValue guards the CInt inside
                                ' IsDefined; a number that names no SettingDropDownItemNew member
                                ' becomes the default item, and defined items other than Yes and
                                ' No pass through.
                                If valueLong < Int32.MaxValue AndAlso
                            System.Enum.IsDefined(GetType(SettingDropDownItemNew), CInt(valueLong)) Then
                                    Dim yesNoCheckDropDown As SettingDropDownItemNew
                                    yesNoCheckDropDown = CType(valueLong, SettingDropDownItemNew)
                                    Select Case yesNoCheckDropDown
                                        Case SettingDropDownItemNew.Yes
                                            valueLong = 10247
                                        Case SettingDropDownItemNew.No
                                            valueLong = 10008
                                    End Select
                                Else
                                    ' Value not from ValueType
                                    valueLong = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, settingEn)
                                End If
                            Case SettingEnum.SelectedInitialPage
                                If valueLong = 10056 Then
                                    valueLong = 10282
                                End If

                        End Select
                        val = valueLong

                    End If
                    ' The chosen item must belong to the setting's list when one exists, otherwise
                    ' the default replaces it; valueStr then becomes that item's number as text.
                    If listOfItems IsNot Nothing AndAlso listOfItems.Contains(val) = False Then
                        val = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, settingEn)
                    End If
                    valueStr = CLng(val).ToString
                End If
            End If
            ' valueUserString is a ByVal parameter, so CheckValue rewrites the local copy that the
            ' CreateValueNew calls below receive, not the caller's string.
            Select Case settingEn
                Case SettingEnum.DefaultDoubleClickActionFunction
                    CheckValue(valueStr, valueUserString, SettingDropDownItemNew.EditDocument, SettingDropDownItemNew.Ask)

                Case SettingEnum.ReminderDoubleClickActionFunction
                    CheckValue(valueStr, valueUserString, SettingDropDownItemNew.EditDocument, SettingDropDownItemNew.LocateDocument)
            End Select
            Select Case settingEn
                ' Empty stored text gives an empty license string. Text that starts with an XML
                ' declaration, or that decrypts to nothing, gives the marker "License is
                ' corrupted". For example, a plain XML value is never decrypted, leaves
                ' licenseXmlString empty, and so becomes the marker.
                Case SettingEnum.RegistrationInfo_License
                    Dim licenseXmlString = String.Empty
                    If Not String.IsNullOrEmpty(valueStr) AndAlso
                        Not valueStr.StartsWith("<?xml version=") Then
                        licenseXmlString = Model.LicenseManager.Installation.DecryptData(valueStr)
                    End If
                    If String.IsNullOrEmpty(licenseXmlString) AndAlso
                        licenseXmlString <> "License is corrupted" AndAlso
                        Not String.IsNullOrEmpty(valueStr) Then
                        licenseXmlString = "License is corrupted"
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, licenseXmlString, valueUserString)

                Case SettingEnum.OSV_SMTPPassword,
                SettingEnum.CPR_conseilIDS_UserPassword,
                SettingEnum.ActiveDirectoryConfig_Password
                    Dim password As String

                    Select Case settingEn
                        Case SettingEnum.OSV_SMTPPassword, SettingEnum.CPR_conseilIDS_UserPassword
                            password = Model.LicenseManager.Installation.DecryptData(valueStr)
                        Case SettingEnum.ActiveDirectoryConfig_Password
                            password = Fundamentals.Functions.Password.DecryptData(valueStr)
                    End Select
                    ' When decryption yields nothing for non-empty input, the stored text itself
                    ' is kept as the password.
                    If String.IsNullOrEmpty(password) And Not String.IsNullOrEmpty(valueStr) Then
                        password = valueStr
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, password, valueUserString)

                    ' Decrypt Password of User For the email service - SMTP service 
                Case SettingEnum.OSV_SMTPServiceUserPassword
                    Dim password As String

                    ' This setting has no fallback: whatever DecryptData returns, including an
                    ' empty string, becomes the value.
                    password = GartaNia.Fundamentals.Functions.Password.DecryptData(valueStr)
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, password, valueUserString)

                Case SettingEnum.LogModule_SaveLogForDays
                    Dim supportedValue As Integer
                    ' Parsable day counts go through SaveLogForDays_RoundToMonthsYears; empty or
                    ' non-numeric text, including the empty string used for a missing mandatory
                    ' row, becomes 91.
                    If Integer.TryParse(valueStr, supportedValue) Then
                        supportedValue = Model.Setting.Values.SaveLogForDays_RoundToMonthsYears(supportedValue)
                    Else
                        supportedValue = 91
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, supportedValue.ToString(), valueUserString)
                Case GartaNia.Fundamentals.Model.Setting.SettingEnum.ActiveDirectoryConfig_PasswordExpirationTimeInDay
                    Dim supportedValue As Integer
                    ' Values from 0 through 999999 are kept; negative, larger or non-integer text
                    ' falls back to 180.
                    If Integer.TryParse(valueStr, supportedValue) Then
                        If supportedValue < 0 Or supportedValue > 999999 Then
                            supportedValue = 180 ' standard value of this setting
                        End If
                    Else
                        supportedValue = 180 ' standard value of this setting
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, supportedValue.ToString(), valueUserString)
                Case GartaNia.Fundamentals.Model.Setting.SettingEnum.MaxValuePropertyMaxAllowedSizeOfTblFileInDB
                    Dim supportedValue As Double
                    ' Non-numeric text becomes Int32.MaxValue; any parsable double, negatives
                    ' included, is kept and reformatted by ToString in the current culture.
                    If Not Double.TryParse(valueStr, supportedValue) Then
                        supportedValue = Int32.MaxValue
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, supportedValue.ToString(), valueUserString)
                Case GartaNia.Fundamentals.Model.Setting.SettingEnum.DeleteStrategyMaxItemsToDeletePerBatch
                    Dim supportedValue = 15
                    ' Integer.TryParse sets supportedValue to 0 on failure, which is why the Else
                    ' resets it to 15. Parsed values are clamped: "1" gives 3, "100" gives 60, and
                    ' "20" stays 20.
                    If Integer.TryParse(valueStr, supportedValue) Then
                        If supportedValue < 3 Then
                            supportedValue = 3
                        ElseIf supportedValue > 60 Then
                            supportedValue = 60
                        End If
                    Else
                        supportedValue = 15
                    End If
                    Return Value.CreateValueNew(DatabaseProvider, settingEn, supportedValue.ToString(), valueUserString)
            End Select

            ' Settings not handled above keep valueStr, which the drop-down step may already have
            ' normalized.
            Return Value.CreateValueNew(DatabaseProvider, settingEn, valueStr, valueUserString)
        End Function
        Private Sub CheckValue(ByRef checkedValueStr As String, wrongValueStr As String, trueValueStr As String)
            If Not String.IsNullOrEmpty(checkedValueStr) AndAlso
                checkedValueStr = wrongValueStr Then
                checkedValueStr = trueValueStr
            End If
        End Sub
        ''' <summary>
        ''' Swaps wrongValueDdi for trueValueDdi in both the admin and the user string, comparing
        ''' against the item's integer written as text. For example, a
        ''' DefaultDoubleClickActionFunction value equal to EditDocument's number becomes Ask's
        ''' number; empty strings are left alone.
        ''' </summary>
        Private Sub CheckValue(ByRef checkedValueStr As String, ByRef checkedValueUserStr As String, wrongValueDdi As SettingDropDownItemNew, trueValueDdi As SettingDropDownItemNew)
            If Not String.IsNullOrEmpty(checkedValueStr) Then
                If checkedValueStr = CInt(wrongValueDdi).ToString Then
                    checkedValueStr = CInt(trueValueDdi).ToString
                End If
            End If
            If Not String.IsNullOrEmpty(checkedValueUserStr) Then
                If checkedValueUserStr = CInt(wrongValueDdi).ToString Then
                    checkedValueUserStr = CInt(trueValueDdi).ToString
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the row's user-setting flags onto a built value; there is one overload per reader
        ''' wrapper because each wrapper declares its own properties.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Setting.Value _
                                  , ByVal dr As SettingGetValueStrings)
            ObjectData.IsUserSetting = dr.IsUserSetting
            ObjectData.AllowUserSetting = dr.AllowUserSetting
        End Sub
        Private Sub FillProperties(ByVal ObjectData As Model.Setting.Value _
                          , ByVal dr As SettingLoadById)
            ObjectData.IsUserSetting = dr.IsUserSetting
            ObjectData.AllowUserSetting = dr.AllowUserSetting
        End Sub
        ''' <summary>
        ''' The caller owns the returned reader, and CommandBehavior.CloseConnection makes closing
        ''' it close the connection opened here. This procedure name carries no schema prefix,
        ''' unlike the one in SettingLoadById_DR.
        ''' </summary>
        Private Function SettingGetValueStrings_DR() As SqlDataReader
            Dim conTransaction As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Setting_LoadAll", conTransaction)
            cmd.CommandType = CommandType.StoredProcedure
            conTransaction.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        Private Function SettingLoadById_DR(ByVal settingId As Integer) As SqlDataReader
            Dim conTransaction As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand(DatabaseProvider.SchemaName & "Setting_LoadById", conTransaction)
            cmd.Parameters.Add("@SettingId", SqlDbType.Int).Value = settingId
            cmd.CommandType = CommandType.StoredProcedure
            conTransaction.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Writes a value's admin text through Setting_Save with the current user id and
        ''' AllowUserSetting, encrypting secret settings first, and returns the procedure's return
        ''' value. OSV_SMTPServiceUserPassword is encrypted even when empty, while the other three
        ''' secret settings are encrypted only when non-empty, so an empty password is stored as
        ''' empty text. The connection is closed in Finally whether or not the call fails.
        ''' </summary>
        Public Overrides Function Save(ByVal Value As Model.Setting.Value) As Integer

            Dim conTransaction As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As SqlCommand = New SqlCommand("Setting_Save", conTransaction)
            Try
                Dim str As String = Value(Model.Setting.TypeSetting.AdminSetting, False)
                If Value.Setting = Fundamentals.Model.Setting.SettingEnum.OSV_SMTPServiceUserPassword Then
                    str = Fundamentals.Functions.Password.EncryptData(str)
                ElseIf Not String.IsNullOrEmpty(str) AndAlso Value.Setting = Fundamentals.Model.Setting.SettingEnum.ActiveDirectoryConfig_Password Then
                    str = Fundamentals.Functions.Password.EncryptData(str)
                ElseIf Not String.IsNullOrEmpty(str) AndAlso (Value.Setting = Fundamentals.Model.Setting.SettingEnum.OSV_SMTPPassword OrElse Value.Setting = Fundamentals.Model.Setting.SettingEnum.CPR_conseilIDS_UserPassword) Then
                    ' The same cipher as ValidateSetting's decryption of these two settings.
                    str = Model.LicenseManager.Installation.EncryptData(str, String.Empty)
                End If
                cmd.Parameters.Add("@SettingId", SqlDbType.Int).Value = Value.Setting
                cmd.Parameters.Add("@Value", SqlDbType.NVarChar).Value = str
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.Parameters.Add("@AllowUserSetting", SqlDbType.Bit).Value = Value.AllowUserSetting
                ' Registered as a ReturnValue parameter, so it receives the procedure's RETURN
                ' status rather than a result column.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conTransaction.Open()
                cmd.ExecuteNonQuery()
                Return CInt(cmd.Parameters("@ReturnId").Value)
            Finally
                conTransaction.Close()
            End Try
        End Function


        Public Overrides Sub ClearSetting()
        End Sub

        Public Overrides Function CheckUserLanguage(ByVal userId As Integer) As String
        End Function

        ''' <summary>
        ''' Typed view over a Setting_LoadAll reader: GetOrdinal caches each column's position once,
        ''' and each property reads that column from the current row.
        ''' </summary>
        Private Class SettingGetValueStrings
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _SettingId As Integer
            ''' <summary>
            ''' Holds the ordinal of the Value column, which is why it is an Integer while the Value
            ''' property returns text.
            ''' </summary>
            Private _Value As Integer

            Private _ChangedBy As Integer
            Private _IsUserSetting As Integer
            Private _AllowUserSetting As Integer
            Protected Overrides Sub GetOrdinal()
                _SettingId = GartaNiaDB.SQLDataReader.GetOrdinal("SettingId")
                _Value = GartaNiaDB.SQLDataReader.GetOrdinal("Value")

                _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
                _IsUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsUserSetting")
                _AllowUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSetting")
            End Sub

            Public ReadOnly Property SettingId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SettingId)
                End Get
            End Property
            Public ReadOnly Property Value() As String
                Get
                    Return GartaNiaDB.GetString(_Value)
                End Get
            End Property

            Public ReadOnly Property ChangedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ChangedBy)
                End Get
            End Property
            Public ReadOnly Property IsUserSetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsUserSetting)
                End Get
            End Property
            Public ReadOnly Property AllowUserSetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowUserSetting)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Same column mapping as SettingGetValueStrings, over the reader returned for
        ''' Setting_LoadById.
        ''' </summary>
        Private Class SettingLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)

            End Sub
            Private _SettingId As Integer
            Private _Value As Integer

            Private _ChangedBy As Integer
            Private _IsUserSetting As Integer
            Private _AllowUserSetting As Integer
            Protected Overrides Sub GetOrdinal()
                _SettingId = GartaNiaDB.SQLDataReader.GetOrdinal("SettingId")
                _Value = GartaNiaDB.SQLDataReader.GetOrdinal("Value")
                _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
                _IsUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("IsUserSetting")
                _AllowUserSetting = GartaNiaDB.SQLDataReader.GetOrdinal("AllowUserSetting")
            End Sub

            Public ReadOnly Property SettingId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SettingId)
                End Get
            End Property
            Public ReadOnly Property Value() As String
                Get
                    Return GartaNiaDB.GetString(_Value)
                End Get
            End Property

            Public ReadOnly Property ChangedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ChangedBy)
                End Get
            End Property
            Public ReadOnly Property IsUserSetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsUserSetting)
                End Get
            End Property

            Public ReadOnly Property AllowUserSetting() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowUserSetting)
                End Get
            End Property
        End Class


    End Class
End Namespace
