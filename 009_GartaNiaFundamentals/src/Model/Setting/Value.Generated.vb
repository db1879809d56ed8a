' Shared, lazily cached getters that turn stored setting objects from Settings.AllSettings into
' typed values for the rest of the program. Each getter first calls
' ClearResultOfLazyLoading_CheckIsTimeToRun and then fills its own Nullable shared field only
' while that field is empty, so later calls return the cached result without reading the settings
' again. Most getters read the user-level item of a DropDownValueNew and either map it to a
' Boolean or return the item itself, with a hard-coded fallback when nothing was assigned. The two
' language getters do more work. They guard against re-entry, can load the language setting
' through a provider when the shared collection is empty, fall back to English, and collect
' diagnostic codes and text for a logging routine.
Namespace Model.Setting
    Partial Public Class Values

        ''' <summary>
        ''' Resolves the current language from the admin-level value of the Language setting and
        ''' caches it in _GetCurrentLanguage. On any failure it caches English instead, so callers
        ''' always get a usable enum value. A failed read is reported once, through
        ''' Debug_TrackAboutWrongLabelHashTable, with the accumulated codes and text.
        ''' </summary>
        Public Shared Function GetCurrentLanguage(ByVal provider As Provider) As Enums.Languages
            ' Called before the cache check, as in every getter here, so that its effect on the
            ' cached fields comes before they are read.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            ' The whole load, validate and log sequence runs only while the cache is empty. Once a
            ' language, even the English fallback, is stored, later calls go straight to the
            ' return.
            If Not _GetCurrentLanguage.HasValue Then
                ' This Static local lives for the whole program, not for one call, and it belongs
                ' to this method alone. It is True only while the load block below is running. If
                ' loading the setting calls GetCurrentLanguage again, the nested call sees True,
                ' skips the load and falls through to the English fallback instead of recursing
                ' without end.
                Static _IsInRecursion As Boolean = False

                ' isLogged collects short codes and isLoggedDescription collects matching readable
                ' text. A non-empty isLogged at the end is the only trigger for sending a log
                ' entry.
                Dim isLogged As String = String.Empty
                Dim isLoggedDescription As String = String.Empty
                ' Stays Server unless a provider is found later and carries its own
                ' ExceptionTypeForLogExceptions.
                Dim isLoggedExceptionType As Log.ExceptionType = Log.ExceptionType.Server
                Dim isLoggedHowGetSetting As String = String.Empty

                Dim varAllSettings As Value = Nothing
                Dim varProvider As Provider = Nothing

                ' A nested call skips this block entirely, so varAllSettings stays Nothing and the
                ' code below records the "is nothing" case.
                If Not _IsInRecursion Then
                    _IsInRecursion = True

                    Try
                        ' The in-memory collection is preferred. Only when it is empty does the
                        ' method fall back to resolving a real provider and loading the Language
                        ' setting by id. isLoggedHowGetSetting records which path was taken so
                        ' that the log shows it.
                        If Not Settings.IsAllSettingsEmpty Then
                            varAllSettings = Settings.AllSettings(SettingEnum.Language).Value
                            isLoggedHowGetSetting = "AllSettings"
                        Else
                            If varProvider Is Nothing Then
                                ' GetRealProvider also receives the two log strings, so it can add
                                ' its own codes when it cannot produce a provider. In that case
                                ' varAllSettings stays Nothing.
                                varProvider = Fundamentals.Objects.LanguageHashTable.GetRealProvider(provider, isLogged, isLoggedDescription)
                            End If
                            If varProvider IsNot Nothing Then
                                varAllSettings = Value.LoadById(varProvider, SettingEnum.Language)
                                isLoggedHowGetSetting = "LoadById"
                            End If
                        End If
                    Finally
                        ' The flag is reset in Finally, so an exception in LoadById or
                        ' GetRealProvider cannot leave it stuck at True. If it stayed True, every
                        ' later call would skip loading.
                        _IsInRecursion = False
                    End Try
                End If

                If varAllSettings IsNot Nothing Then
                    ' Only the admin-level value is read here. The stored text must be the integer
                    ' form of an Enums.Languages member.
                    Dim currentLanguageStr As String = varAllSettings(TypeSetting.AdminSetting, False)
                    Dim currentLanguageInt = 0

                    ' Both checks must pass before the enum test. An empty string or text such as
                    ' "abc" goes to the Else branch, which records which of the two checks failed.
                    If Not String.IsNullOrEmpty(currentLanguageStr) AndAlso Integer.TryParse(currentLanguageStr, currentLanguageInt) Then
                        ' A number that parses is still rejected if it is not a defined Languages
                        ' member, or if it equals SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE. The second
                        ' test excludes that value even when the enum defines it.
                        If [Enum].IsDefined(GetType(Enums.Languages), currentLanguageInt) AndAlso currentLanguageInt <> SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE Then
                            _GetCurrentLanguage = CType(currentLanguageInt, Enums.Languages)
                        Else
                            isLogged &= vbNewLine & "117251 0811"
                            isLoggedDescription &= vbNewLine & "CurrentLanguageInt is wrong"
                        End If
                    Else
                        ' Worked cases: "" records code 0812 with "CurrentLanguageStr is null".
                        ' "abc" fails TryParse, so it records 0813 and quotes the text.
                        If String.IsNullOrEmpty(currentLanguageStr) Then
                            isLogged &= vbNewLine & "117251 0812"
                            isLoggedDescription &= vbNewLine & "CurrentLanguageStr is null"
                        ElseIf Not String.IsNullOrEmpty(currentLanguageStr) AndAlso Not Integer.TryParse(currentLanguageStr, currentLanguageInt) Then
                            isLogged &= vbNewLine & "117251 0813"
                            isLoggedDescription &= vbNewLine & String.Format("Integer.TryParse from {0} is wrong", currentLanguageStr)
                        Else
                            isLogged &= vbNewLine & "117251 0819"
                            isLoggedDescription &= vbNewLine & "Unhandled case in GetCurrentLanguage"
                        End If
                    End If
                Else
                    ' Reached when the shared collection returned no value, when no provider could
                    ' be resolved, or when the call was nested inside another call.
                    isLogged &= vbNewLine & "117251 0814"
                    isLoggedDescription &= vbNewLine & "CurrentLanguageValue is nothing"
                End If

                ' The English fallback is cached like a real result, so later calls return English
                ' without retrying the load. Only one failure report is written.
                If Not _GetCurrentLanguage.HasValue Then
                    _GetCurrentLanguage = Enums.Languages.English
                    ' Gathering extra diagnostics must not break language resolution. Any
                    ' exception here is swallowed, and the English fallback is already stored.
                    Try
                        If varAllSettings IsNot Nothing Then
                            isLoggedDescription &= vbNewLine & "GetDebugStringInfo: " & varAllSettings.GetDebugStringInfo
                        Else
                            isLoggedDescription &= vbNewLine & "CurrentLanguageValue is null!"
                        End If

                        ' True here means this call came in nested inside another call's load
                        ' block, so the two cases get different codes: 0815 for nested, 0816
                        ' otherwise.
                        If _IsInRecursion Then
                            isLogged &= vbNewLine & "117251 0815"
                            isLoggedDescription &= vbNewLine & "117251 0815 GetCurrentLanguage: _GetCurrentLanguage is nothing and set DEFAULT_LANGUAGE (IsInRecursion = True)"
                        Else
                            isLogged &= vbNewLine & "117251 0816"
                            isLoggedDescription &= vbNewLine & "117251 0816 GetCurrentLanguage: _GetCurrentLanguage is nothing and set DEFAULT_LANGUAGE "
                        End If

                        ' A provider may not have been resolved yet, for example when the shared
                        ' collection was used. It is looked up now only to choose the exception
                        ' type for the log entry.
                        If varProvider Is Nothing Then
                            varProvider = Fundamentals.Objects.LanguageHashTable.GetRealProvider(provider, isLogged, isLoggedDescription)
                        End If
                        If varProvider IsNot Nothing Then
                            If varProvider.ExceptionTypeForLogExceptions.HasValue Then
                                isLoggedExceptionType = varProvider.ExceptionTypeForLogExceptions.Value
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                End If

                ' Logging happens only when some step appended a code. A clean read from the
                ' settings writes nothing.
                If Not String.IsNullOrEmpty(isLogged) Then
                    isLoggedDescription &= vbNewLine & String.Format("~~~~~ HowGetSetting: {0} ~~~~~", isLoggedHowGetSetting)
                    Fundamentals.Objects.LanguageHashTable.Debug_TrackAboutWrongLabelHashTable(varProvider, isLogged, isLoggedDescription, isLoggedExceptionType, False)
                End If

            End If
            ' By this point the field always has a value: either a validated language or the
            ' English fallback.
            Return _GetCurrentLanguage.Value
        End Function
        ''' <summary>
        ''' Like GetCurrentLanguage, but it keeps separate caches, _GetCurrentLanguage2 and
        ''' _GetCurrentLanguageAllowUserSetting, and its own recursion flag. It returns the results
        ''' through ByRef parameters. The return value is True only when both the language and the
        ''' AllowUserSetting flag are known. The caller's niceDescription collects every diagnostic
        ''' message.
        ''' </summary>
        Public Shared Function GetCurrentLanguageAndAllowUserSetting(ByVal provider As Provider, ByRef currentLanguage As Nullable(Of Enums.Languages), ByRef allowUserSetting As Nullable(Of Boolean), ByRef niceDescription As String) As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            ' Reloads if either cached part is missing. Example: when the settings object could
            ' not be loaded, the language falls back to English but AllowUserSetting stays empty,
            ' so the next call runs the whole load again.
            If Not _GetCurrentLanguage2.HasValue Or Not _GetCurrentLanguageAllowUserSetting.HasValue Then
                ' Separate from the flag in GetCurrentLanguage, so a call to one method does not
                ' block the other.
                Static _IsInRecursion As Boolean = False

                Dim isLogged As String = String.Empty
                ' A Nothing description becomes an empty string so that it can be appended to and
                ' passed on to GetRealProvider. Existing caller text is kept, and new messages are
                ' added after it.
                If String.IsNullOrEmpty(niceDescription) Then
                    niceDescription = String.Empty
                End If
                Dim isLoggedExceptionType As Log.ExceptionType = Log.ExceptionType.Server
                Dim isLoggedHowGetSetting As String = String.Empty

                Dim varAllSettings As Value = Nothing
                Dim varProvider As Provider = Nothing

                If Not _IsInRecursion Then
                    _IsInRecursion = True

                    Try
                        ' Same source choice as in GetCurrentLanguage: the shared collection if it
                        ' is filled, otherwise a provider lookup plus LoadById.
                        If Not Settings.IsAllSettingsEmpty Then
                            varAllSettings = Settings.AllSettings(SettingEnum.Language).Value
                            isLoggedHowGetSetting = "AllSettings"
                        Else
                            If varProvider Is Nothing Then
                                varProvider = Fundamentals.Objects.LanguageHashTable.GetRealProvider(provider, isLogged, niceDescription)
                            End If
                            If varProvider IsNot Nothing Then
                                varAllSettings = Value.LoadById(varProvider, SettingEnum.Language)
                                isLoggedHowGetSetting = "LoadById"
                            End If
                        End If
                    Finally
                        _IsInRecursion = False
                    End Try
                End If

                If varAllSettings IsNot Nothing Then
                    Dim currentLanguageStr As String = varAllSettings(TypeSetting.AdminSetting, False)
                    Dim currentLanguageInt = 0

                    ' Validation matches GetCurrentLanguage, except that the codes are in the 082x
                    ' range so the two methods can be told apart in logs.
                    If Not String.IsNullOrEmpty(currentLanguageStr) AndAlso Integer.TryParse(currentLanguageStr, currentLanguageInt) Then
                        If [Enum].IsDefined(GetType(Enums.Languages), currentLanguageInt) AndAlso currentLanguageInt <> SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE Then
                            _GetCurrentLanguage2 = CType(currentLanguageInt, Enums.Languages)
                        Else
                            isLogged &= vbNewLine & "117251 0821"
                            niceDescription &= vbNewLine & "CurrentLanguageInt is wrong"
                        End If
                    Else
                        If String.IsNullOrEmpty(currentLanguageStr) Then
                            isLogged &= vbNewLine & "117251 0822"
                            niceDescription &= vbNewLine & "CurrentLanguageStr is null"
                        ElseIf Not String.IsNullOrEmpty(currentLanguageStr) AndAlso Not Integer.TryParse(currentLanguageStr, currentLanguageInt) Then
                            isLogged &= vbNewLine & "117251 0823"
                            niceDescription &= vbNewLine & String.Format("Integer.TryParse from {0} is wrong", currentLanguageStr)
                        Else
                            isLogged &= vbNewLine & "117251 0829"
                            niceDescription &= vbNewLine & "Unhandled case in GetCurrentLanguage"
                        End If
                    End If

                    ' AllowUserSetting is cached whenever a settings object exists, even if the
                    ' language text itself was invalid.
                    _GetCurrentLanguageAllowUserSetting = varAllSettings.AllowUserSetting
                Else
                    ' In this case neither the language nor AllowUserSetting is read, so only the
                    ' language fallback below is applied and the method will return False.
                    isLogged &= vbNewLine & "117251 0824"
                    niceDescription &= vbNewLine & "CurrentLanguageValue is nothing"
                End If

                ' English is cached as the fallback language, but AllowUserSetting is left
                ' untouched.
                If Not _GetCurrentLanguage2.HasValue Then
                    _GetCurrentLanguage2 = Enums.Languages.English
                    Try
                        If varAllSettings IsNot Nothing Then
                            niceDescription &= vbNewLine & "GetDebugStringInfo: " & varAllSettings.GetDebugStringInfo
                        Else
                            niceDescription &= vbNewLine & "CurrentLanguageValue is null!"
                        End If

                        If _IsInRecursion Then
                            isLogged &= vbNewLine & "117251 0825"
                            niceDescription &= vbNewLine & "117251 0825 GetCurrentLanguageAndAllowUserSetting: _GetCurrentLanguage is nothing and set DEFAULT_LANGUAGE (IsInRecursion = True)"
                        Else
                            isLogged &= vbNewLine & "117251 0826"
                            niceDescription &= vbNewLine & "117251 0826 GetCurrentLanguageAndAllowUserSetting: _GetCurrentLanguage is nothing and set DEFAULT_LANGUAGE "
                        End If

                        If varProvider Is Nothing Then
                            varProvider = Fundamentals.Objects.LanguageHashTable.GetRealProvider(provider, isLogged, niceDescription)
                        End If
                        If varProvider IsNot Nothing Then
                            If varProvider.ExceptionTypeForLogExceptions.HasValue Then
                                isLoggedExceptionType = varProvider.ExceptionTypeForLogExceptions.Value
                            End If
                        End If

                    Catch ex As Exception

                    End Try

                End If

                If Not String.IsNullOrEmpty(isLogged) Then
                    niceDescription &= vbNewLine & String.Format("~~~~~ HowGetSetting: {0} ~~~~~", isLoggedHowGetSetting)
                    ' Unlike GetCurrentLanguage, this method logs through
                    ' Log.LogException.MultipleLog, and the log text is the caller's
                    ' niceDescription.
                    Log.LogException.MultipleLog(varProvider, isLogged, niceDescription, isLoggedExceptionType, False, 5)
                End If

            End If
            ' The ByRef outputs are assigned only when both cached parts exist. Otherwise the
            ' caller's variables keep whatever they held before the call.
            If _GetCurrentLanguage2.HasValue And _GetCurrentLanguageAllowUserSetting.HasValue Then
                currentLanguage = _GetCurrentLanguage2.Value
                allowUserSetting = _GetCurrentLanguageAllowUserSetting.Value
            Else
                ' Explains to the caller which of the two cached parts is missing.
                niceDescription &= vbNewLine & "117251 0827 GetCurrentLanguageAndAllowUserSetting: "
                If Not _GetCurrentLanguage2.HasValue Then
                    niceDescription &= vbNewLine & "_GetCurrentLanguage2 is Nothing"
                End If
                If Not _GetCurrentLanguageAllowUserSetting.HasValue Then
                    niceDescription &= vbNewLine & "_GetCurrentLanguageAllowUserSetting is Nothing"
                End If
            End If
            ' The same condition as above. False tells the caller that currentLanguage and
            ' allowUserSetting were not set by this call.
            Return (_GetCurrentLanguage2.HasValue And _GetCurrentLanguageAllowUserSetting.HasValue)
        End Function
        ''' <summary>
        ''' Returns the admin-level integer of the PublicAccess_PublicAccessFileType setting, which
        ''' is stored as an object list of integer and string pairs. It caches that integer after
        ''' the first read.
        ''' </summary>
        Public Shared Function GetPublicAccess_PublicAccessFileType() As Integer
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetPublicAccess_PublicAccessFileType.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PublicAccess_PublicAccessFileType).Value, GartaNiaObjectListValue(Of PseudoTuples.PseudoTuple(Of Integer, String)))
                ' The cache is filled only when the cast setting object exists.
                If stvAllSettings IsNot Nothing Then
                    _GetPublicAccess_PublicAccessFileType = stvAllSettings(TypeSetting.AdminSetting, False)
                End If
            End If
            Return _GetPublicAccess_PublicAccessFileType.Value
        End Function
        ''' <summary>
        ''' True only when the user-level dropdown item is Yes. Any other item gives False.
        ''' </summary>
        Public Shared Function GetContact_FreeTextPosition() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetContact_FreeTextPosition.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.Contact_FreeTextPosition).Value, DropDownValueNew)
                Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                    _GetContact_FreeTextPosition = True
                Else
                    _GetContact_FreeTextPosition = False
                End If
            End If
            ' The inner If always assigns the field, so this fallback only matters if the field is
            ' still empty at this point.
            If Not _GetContact_FreeTextPosition.HasValue Then
                _GetContact_FreeTextPosition = False
            End If
            Return _GetContact_FreeTextPosition.Value
        End Function
        ''' <summary>
        ''' Chooses the user's value for Explorer_RelatedProjectsInABView when users may override
        ''' it, and otherwise the admin value. The result is cached.
        ''' </summary>
        Public Shared Function GetSettingRelatedProjectsInABView() As Integer
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingRelatedProjectsInABView.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.Explorer_RelatedProjectsInABView).Value, GartaNiaObjectListValue(Of Explorers.ExplorerView))
                If stvAllSettings IsNot Nothing Then
                    Dim hideSettingsForUsers = False
                    ' The user value is considered only when the setting is marked as a user
                    ' setting and user overrides are allowed.
                    If stvAllSettings.IsUserSetting AndAlso stvAllSettings.AllowUserSetting Then
                        Dim intUserValue As Integer = stvAllSettings(TypeSetting.UserSetting, False)
                        ' Zero and SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE mean "no user choice".
                        ' Example: a user value of 0 sets hideSettingsForUsers, and the admin
                        ' value is used. A user value of 7 is cached as is.
                        If intUserValue = 0 Or intUserValue = SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE Then
                            hideSettingsForUsers = True
                        Else
                            _GetSettingRelatedProjectsInABView = intUserValue
                        End If
                    End If
                    ' Covers three cases: the user value was rejected, user overrides are not
                    ' allowed, or the setting is not a user setting.
                    If hideSettingsForUsers Or Not _GetSettingRelatedProjectsInABView.HasValue Then
                        _GetSettingRelatedProjectsInABView = stvAllSettings(TypeSetting.AdminSetting, False)
                    End If

                End If
            End If
            ' When the setting object is missing, 0 is cached and returned.
            If Not _GetSettingRelatedProjectsInABView.HasValue Then
                _GetSettingRelatedProjectsInABView = 0
            End If
            Return _GetSettingRelatedProjectsInABView.Value
        End Function
        ''' <summary>
        ''' The mapping is the reverse of the Yes-based getters. Only No gives False, so Yes and any
        ''' other item give True.
        ''' </summary>
        Public Shared Function GetSettingUseSelectedFileAsLocationForArchiving() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingUseSelectedFileAsLocationForArchiving.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.UseSelectedFileAsLocationForArchiving).Value, DropDownValueNew)
                Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                If selectedDropDownItemNew = SettingDropDownItemNew.No Then
                    _GetSettingUseSelectedFileAsLocationForArchiving = False
                Else
                    _GetSettingUseSelectedFileAsLocationForArchiving = True
                End If
            End If
            If Not _GetSettingUseSelectedFileAsLocationForArchiving.HasValue Then
                _GetSettingUseSelectedFileAsLocationForArchiving = False
            End If
            Return _GetSettingUseSelectedFileAsLocationForArchiving.Value
        End Function
        ''' <summary>
        ''' True only when the user-level item is Yes.
        ''' </summary>
        Public Shared Function GetSettingDocuments_ShowToolbarForDocumentPreview() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingDocuments_ShowToolbarForDocumentPreview.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.Documents_ShowToolbarForDocumentPreview).Value, DropDownValueNew)
                Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                    _GetSettingDocuments_ShowToolbarForDocumentPreview = True
                Else
                    _GetSettingDocuments_ShowToolbarForDocumentPreview = False
                End If
            End If
            If Not _GetSettingDocuments_ShowToolbarForDocumentPreview.HasValue Then
                _GetSettingDocuments_ShowToolbarForDocumentPreview = False
            End If
            Return _GetSettingDocuments_ShowToolbarForDocumentPreview.Value
        End Function
        ''' <summary>
        ''' True only when the user-level item is Yes. Every other item, including an unset one,
        ''' gives False.
        ''' </summary>
        Public Shared Function GetUseTemplateRolePermissionsAction() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetUseTemplateRolePermissionsAction.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.UseTemplateRolePermissionsAction).Value, DropDownValueNew)
                Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                    _GetUseTemplateRolePermissionsAction = True
                Else
                    _GetUseTemplateRolePermissionsAction = False
                End If
            End If
            If Not _GetUseTemplateRolePermissionsAction.HasValue Then
                _GetUseTemplateRolePermissionsAction = False
            End If
            Return _GetUseTemplateRolePermissionsAction.Value
        End Function
        ''' <summary>
        ''' True only for Yes. The result is cached like the other dropdown getters.
        ''' </summary>
        Public Shared Function GetSettingFileEditSynchronizedProjects() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingFileEditSynchronizedProjects.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.EditSynchronizedProjects).Value, DropDownValueNew)
                Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                    _GetSettingFileEditSynchronizedProjects = True
                Else
                    _GetSettingFileEditSynchronizedProjects = False
                End If
            End If
            If Not _GetSettingFileEditSynchronizedProjects.HasValue Then
                _GetSettingFileEditSynchronizedProjects = False
            End If
            Return _GetSettingFileEditSynchronizedProjects.Value
        End Function
        ''' <summary>
        ''' TryCast is used here, so a setting that is not a DropDownValueNew leaves the cache
        ''' empty. The fallback below then gives False.
        ''' </summary>
        Public Shared Function GetSettingContactAllowEditSynchronizedSetting() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingContactAllowEditSynchronizedSetting.HasValue Then
                Dim stvAllSettings = TryCast(Settings.AllSettings(SettingEnum.Contact_AllowEditSynchronized).Value, DropDownValueNew)
                If stvAllSettings IsNot Nothing Then
                    Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                    If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                        _GetSettingContactAllowEditSynchronizedSetting = True
                    Else
                        _GetSettingContactAllowEditSynchronizedSetting = False
                    End If
                End If
            End If
            If Not _GetSettingContactAllowEditSynchronizedSetting.HasValue Then
                _GetSettingContactAllowEditSynchronizedSetting = False
            End If
            Return _GetSettingContactAllowEditSynchronizedSetting.Value
        End Function
        ''' <summary>
        ''' An explicit non-Yes item gives False. A missing setting, or one that is not a
        ''' DropDownValueNew, falls back to True.
        ''' </summary>
        Public Shared Function GetSettingMergeDebugInfoAllowed() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingMergeDebugInfoAllowed.HasValue Then
                Dim stvAllSettings = TryCast(Settings.AllSettings(SettingEnum.MergeDebugInfoAllowed).Value, DropDownValueNew)
                If stvAllSettings IsNot Nothing Then
                    Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                    If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                        _GetSettingMergeDebugInfoAllowed = True
                    Else
                        _GetSettingMergeDebugInfoAllowed = False
                    End If
                End If
            End If
            If Not _GetSettingMergeDebugInfoAllowed.HasValue Then
                _GetSettingMergeDebugInfoAllowed = True
            End If
            Return _GetSettingMergeDebugInfoAllowed.Value
        End Function
        ''' <summary>
        ''' Yes gives True. Any other item, a missing setting, or a setting of another type gives
        ''' False.
        ''' </summary>
        Public Shared Function GetSetting_GenerateAlertsForEventCreatorAllowed() As Boolean
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSetting_GenerateAlertsForEventCreatorAllowed.HasValue Then
                Dim stvAllSettings = TryCast(Settings.AllSettings(SettingEnum.AlertSystem_GenerateAlertsForEventCreator).Value, DropDownValueNew)
                If stvAllSettings IsNot Nothing Then
                    Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                    If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                        _GetSetting_GenerateAlertsForEventCreatorAllowed = True
                    Else
                        _GetSetting_GenerateAlertsForEventCreatorAllowed = False
                    End If
                End If
            End If
            If Not _GetSetting_GenerateAlertsForEventCreatorAllowed.HasValue Then
                _GetSetting_GenerateAlertsForEventCreatorAllowed = False
            End If
            Return _GetSetting_GenerateAlertsForEventCreatorAllowed.Value
        End Function
        ''' <summary>
        ''' Exposed as a read-only property rather than a function, but it follows the same pattern:
        ''' Yes gives True, any other item gives False, and the result is cached.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingOutlook_AllowShortcutsWhenMultipleImport() As Boolean
            Get
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If Not _GetSettingOutlook_AllowShortcutsWhenMultipleImport.HasValue Then
                    Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.Outlook_AllowShortcutsWhenMultipleImport).Value, DropDownValueNew)
                    Dim selectedDropDownItemNew As SettingDropDownItemNew = stvAllSettings(TypeSetting.UserSetting)
                    If selectedDropDownItemNew = SettingDropDownItemNew.Yes Then
                        _GetSettingOutlook_AllowShortcutsWhenMultipleImport = True
                    Else
                        _GetSettingOutlook_AllowShortcutsWhenMultipleImport = False
                    End If
                End If
                ' The fallback is True, unlike most Boolean getters here. It is applied only if
                ' the field is still empty after the read above.
                If Not _GetSettingOutlook_AllowShortcutsWhenMultipleImport.HasValue Then
                    _GetSettingOutlook_AllowShortcutsWhenMultipleImport = True
                End If
                Return _GetSettingOutlook_AllowShortcutsWhenMultipleImport.Value
            End Get
        End Property
        ''' <summary>
        ''' Always returns False. It reads no setting and uses no cache.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingSearchHints_Enable_AutocompleteInTheSearchBox() As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Returns the user-level dropdown item itself rather than a Boolean, so callers compare it
        ''' with SettingDropDownItemNew members.
        ''' </summary>
        Public Shared Function GetSettingPublicAccess_CopyInternalDocuments() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPublicAccess_CopyInternalDocuments.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PublicAccess_CopyInternalDocuments).Value, DropDownValueNew)
                _GetSettingPublicAccess_CopyInternalDocuments = stvAllSettings(TypeSetting.UserSetting)
            End If
            ' Used only if the field is still empty after the read. The fallback item allows
            ' copying only when the document is published.
            If Not _GetSettingPublicAccess_CopyInternalDocuments.HasValue Then
                _GetSettingPublicAccess_CopyInternalDocuments = SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_AllowIfDocumentPublished
            End If
            Return _GetSettingPublicAccess_CopyInternalDocuments.Value
        End Function
        ''' <summary>
        ''' Caches the user-level item for the default expand state of the Word phrases tree. The
        ''' fallback is the all-expanded item.
        ''' </summary>
        Public Shared Function GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.OfficeIntegration_WordPhrasesTreeExpandDefaultState).Value, DropDownValueNew)
                _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState.HasValue Then
                _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState = SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllExpanded
            End If
            Return _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState.Value
        End Function
        ''' <summary>
        ''' Caches the user-level item for selecting Outlook archive items with CTRL. The fallback
        ''' is No.
        ''' </summary>
        Public Shared Function GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.OfficeIntegration_OutlookArchiveSelectItemsByCTRL).Value, DropDownValueNew)
                _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL.HasValue Then
                _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL = SettingDropDownItemNew.No
            End If
            Return _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL.Value
        End Function
        ''' <summary>
        ''' This getter and the other password policy getters below share one pattern. Each returns
        ''' the user-level item unchanged and falls back to No, so callers decide what each item
        ''' means.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyComplexity_MixedLowercaseUppercase).Value, DropDownValueNew)
                _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase.HasValue Then
                _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase.Value
        End Function
        ''' <summary>
        ''' Same pattern for the RequireNumbers rule: the user-level item is cached, with No as the
        ''' fallback.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyComplexity_RequireNumbers() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyComplexity_RequireNumbers.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyComplexity_RequireNumbers).Value, DropDownValueNew)
                _GetSettingPasswordPolicyComplexity_RequireNumbers = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyComplexity_RequireNumbers.HasValue Then
                _GetSettingPasswordPolicyComplexity_RequireNumbers = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyComplexity_RequireNumbers.Value
        End Function
        ''' <summary>
        ''' Same pattern for the RequireSimbols rule. The item returned is whatever the setting
        ''' holds at the user level.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyComplexity_RequireSimbols() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyComplexity_RequireSimbols.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyComplexity_RequireSimbols).Value, DropDownValueNew)
                _GetSettingPasswordPolicyComplexity_RequireSimbols = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyComplexity_RequireSimbols.HasValue Then
                _GetSettingPasswordPolicyComplexity_RequireSimbols = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyComplexity_RequireSimbols.Value
        End Function
        ''' <summary>
        ''' Same pattern for the DomainNameConflicts rule, with No as the fallback.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyComplexity_DomainNameConflicts() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyComplexity_DomainNameConflicts.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyComplexity_DomainNameConflicts).Value, DropDownValueNew)
                _GetSettingPasswordPolicyComplexity_DomainNameConflicts = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyComplexity_DomainNameConflicts.HasValue Then
                _GetSettingPasswordPolicyComplexity_DomainNameConflicts = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyComplexity_DomainNameConflicts.Value
        End Function
        ''' <summary>
        ''' Returns a dropdown item, not a count. Any mapping from the item to a number of history
        ''' entries happens in the caller.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyHistoryOrder_CheckHistoryTimes).Value, DropDownValueNew)
                _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes.HasValue Then
                _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes.Value
        End Function
        ''' <summary>
        ''' Returns the dropdown item for the minimum-age rule. No is the fallback when no item was
        ''' assigned.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyHistoryOrder_MinimumAge() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If Not _GetSettingPasswordPolicyHistoryOrder_MinimumAge.HasValue Then
                Dim stvAllSettings = CType(Settings.AllSettings(SettingEnum.PasswordPolicyHistoryOrder_MinimumAge).Value, DropDownValueNew)
                _GetSettingPasswordPolicyHistoryOrder_MinimumAge = stvAllSettings(TypeSetting.UserSetting)
            End If
            If Not _GetSettingPasswordPolicyHistoryOrder_MinimumAge.HasValue Then
                _GetSettingPasswordPolicyHistoryOrder_MinimumAge = SettingDropDownItemNew.No
            End If
            Return _GetSettingPasswordPolicyHistoryOrder_MinimumAge.Value
        End Function

    End Class

End Namespace
