' Shared helpers of the partial Values class that turn stored settings and license data into
' values callers can use directly. A decrypted key becomes a License in GetLicenseFromLicenseKey,
' and GetAllowedAction checks that License against the license-dependence attributes on each
' SettingEnum member, folding the per-attribute answers into one action. Other members translate
' drop-down enum items into numbers, strings or file extensions and read values from
' Settings.AllSettings. Several getters cache their result in shared fields. Each of them first
' calls ClearResultOfLazyLoading_CheckIsTimeToRun, which wipes every cache at most about once an
' hour so that later reads reload from Settings.AllSettings.
Imports CommonEnums
Imports CommonEnums.SigningEnums

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Setting

Partial Public Class Values

    ''' <summary>
    ''' Builds a License from an already decrypted key and stamps it with the caller's logged-user
    ''' flag. It returns Nothing when the key is null or empty, when the key's classification does
    ''' not allow a license, or when an exception occurs before GetLicense returns. Exceptions are
    ''' swallowed, so the caller never sees one.
    ''' </summary>
    Public Shared Function GetLicenseFromLicenseKey(provider As Fundamentals.Model.Provider, decryptedLicenseKey As String, loggedUserUsed As Boolean, needLoadAndCheckSQLServerSystemInfo As Boolean) As Fundamentals.Model.License.License
        If String.IsNullOrEmpty(decryptedLicenseKey) Then
            Return Nothing
        End If


        Dim resultLicense As Fundamentals.Model.License.License = Nothing
        Try
            Dim strError = String.Empty
            Dim licenseKey_TypeCorrectLicenseKey = Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown

            ' The key is classified once, and that classification and the same SQL Server check
            ' flag are then passed on to GetLicense.
            licenseKey_TypeCorrectLicenseKey = Fundamentals.Model.License.License.IsCorrectLicenseKey(provider, decryptedLicenseKey, strError, needLoadAndCheckSQLServerSystemInfo)
            ' Stops for classifications that IsPossibleCreateLicense rejects, so GetLicense only
            ' runs for keys that can yield a license.
            If Not Fundamentals.Model.License.License.IsPossibleCreateLicense(licenseKey_TypeCorrectLicenseKey) Then
                Return Nothing
            End If

            resultLicense = Fundamentals.Model.License.License.GetLicense(provider, decryptedLicenseKey, licenseKey_TypeCorrectLicenseKey, strError, needLoadAndCheckSQLServerSystemInfo)
            If resultLicense IsNot Nothing Then
                ' GetAllowedAction later reads this flag as isLoggedUser when it works out the
                ' action for each attribute.
                resultLicense.LoggedUserUsed = loggedUserUsed
            End If
        Catch ex As Exception
        End Try
        Return resultLicense
    End Function

    ''' <summary>
    ''' Marked obsolete with the error flag set, so any reference to this property fails to compile.
    ''' On first read it builds a fixed list of five license types in a shared field.
    ''' </summary>
    <Obsolete("Not used", True)>
    Private Shared ReadOnly Property GetLicenseTypesForCheckList As List(Of Fundamentals.Model.License.LicenseType)
        Get
            If _LicenseTypesForCheckList Is Nothing Then
                _LicenseTypesForCheckList = New List(Of Fundamentals.Model.License.LicenseType)
                _LicenseTypesForCheckList.AddRange(
                {LicenseType.AdministrationLicence,
                LicenseType.AllowFreeOfCharge,
                LicenseType.TCReady0ExternalInvestigationsSigning,
                LicenseType.TCReady0InternalInvestigationsSigning,
                LicenseType.ESigning}
                )
            End If
            Return _LicenseTypesForCheckList
        End Get
    End Property

    ''' <summary>
    ''' Show Setting Info in GetAllowedAction for special Settings id
    ''' </summary>
    Private Shared ReadOnly Property DebugShowInfoInGetAllowedAction As List(Of SettingEnum)
        Get
            ' Built once on first read and reused afterwards; it holds a single setting.
            If _DebugShowInfoInGetAllowedAction Is Nothing Then
                _DebugShowInfoInGetAllowedAction = New List(Of SettingEnum)

                _DebugShowInfoInGetAllowedAction.Add(SettingEnum.Debug_GetServersDriveInfo)

            End If
            Return _DebugShowInfoInGetAllowedAction
        End Get
    End Property

    ''' <summary>
    ''' Decides what a setting may do under a license. Obsolete settings and settings without
    ''' license-dependence attributes get No. Otherwise each attribute yields an action from
    ''' SettingLicenseDependence.GetAllowedAction, and the actions are combined with
    ''' SettingLicenseDependence.Addition. Any exception also yields No, so callers never get an
    ''' error from here.
    ''' </summary>
    Public Shared Function GetAllowedAction(license As Fundamentals.Model.License.License, settingEn As SettingEnum) As SettingLicenseDependence.ActionOfSetting
        Try
            If IsSettingObsolete(settingEn) Then
                Return SettingLicenseDependence.ActionOfSetting.No
            End If

            '*** Загружаем все аттрибуты для настройки ***
            '*** и собираем из них всех все разрешения ***
            Dim licenseDependencesAttrList As New List(Of ILicenseDependencesAttribute)
            ' TryGetAttributes fills the list with the ILicenseDependencesAttribute attributes on
            ' this enum member. A failed lookup is only traced, and the empty-list check below
            ' turns it into No.
            If Not GartaNia.AttributeMethods.TryGetAttributes(Of ILicenseDependencesAttribute, SettingEnum)(licenseDependencesAttrList, settingEn) Then
                Debug.WriteLine(String.Format("No Model.Setting.GetListOfCustomAttributesBySettingId for setting ID: {0}", CInt(settingEn)))
            End If

            If licenseDependencesAttrList Is Nothing OrElse licenseDependencesAttrList.Count = 0 Then
                Return SettingLicenseDependence.ActionOfSetting.No
            End If

            '*** для каждого типа лицензии аттрибута узнаем ***
            '*** есть ли такая лицензия в наличии          ***
            Dim isLicencePresent As Boolean? = Nothing
            ' Starts with no value, so the first Addition call receives Nothing as the running
            ' side. If every attribute also yields Nothing, the result stays empty and No is
            ' returned.
            Dim result As SettingLicenseDependence.ActionOfSetting?
            result = Nothing
            For Each licenseDependencesAttr As ILicenseDependencesAttribute In licenseDependencesAttrList
                Dim typeLicense = licenseDependencesAttr.LicenseType

                ' Reset for each attribute. With no license, presence stays Nothing (unknown)
                ' rather than False, and GetAllowedAction receives that three-state value together
                ' with isLoggedUser = False.
                isLicencePresent = Nothing
                Dim isLoggedUser As Boolean = False
                If license IsNot Nothing Then
                    isLoggedUser = license.LoggedUserUsed

                    ' An attribute that declares LicenseType.Empty counts as not present and is
                    ' not looked up in the license.
                    If typeLicense <> LicenseType.Empty Then
                        isLicencePresent = IsPresentLicense(license, typeLicense)
                    Else
                        isLicencePresent = False
                    End If
                End If

                '*** Получаем разрешение для конкретной настройки с учетом наличия лицензии ***
                '*** А затем суммируем все полученные разрешения методом SettingLicenseDependence.Addition                            ***
                Dim actionByLicenseType As SettingLicenseDependence.ActionOfSetting? = Nothing
                If licenseDependencesAttr IsNot Nothing Then
                    ' The dependence kind, the presence, the logged-user flag and the license type
                    ' together select this attribute's action.
                    actionByLicenseType = SettingLicenseDependence.GetAllowedAction(licenseDependencesAttr.TypeDependence, isLicencePresent, isLoggedUser, typeLicense)
                End If
                ' Folds this attribute's action into the running result.
                result = SettingLicenseDependence.Addition(result, actionByLicenseType)
            Next

            If Not result.HasValue Then
                Return SettingLicenseDependence.ActionOfSetting.No
            End If
            Return result.Value
        Catch ex As Exception
            Return SettingLicenseDependence.ActionOfSetting.No
        End Try
    End Function

    ''' <summary>
    ''' Checks the license's modules for one type. A Nothing license or the Empty type always counts
    ''' as not present.
    ''' </summary>
    Private Shared Function IsPresentLicense(license As Fundamentals.Model.License.License, licenseType As Fundamentals.Model.License.LicenseType) As Boolean

        If license Is Nothing OrElse licenseType = Fundamentals.Model.License.LicenseType.Empty Then
            Return False
        End If

        Select Case licenseType
            ' The two eShare types stand in for each other: having either module makes both count
            ' as present. For example, a license with only eShareUserManagement passes a check for
            ' eShareAPI.
            Case Fundamentals.Model.License.LicenseType.eShareAPI, Fundamentals.Model.License.LicenseType.eShareUserManagement
                Return license.HasModule(Fundamentals.Model.License.LicenseType.eShareAPI) OrElse license.HasModule(Fundamentals.Model.License.LicenseType.eShareUserManagement)

            Case Else
                Return license.HasModule(licenseType)
        End Select
    End Function

    ''' <summary>
    ''' Проверяем в списке атрибутов наличие аттрибута с заданным типом лицензии.
    ''' </summary>
    ''' <remarks>Был создан, когда был X400 Signing Method/Retriever. Он имел лицензию, да выполняеться проверка и для x400 Retriever/Base, потому что одного есть означает второе.</remarks>
    Private Shared Function IsTypeLicensePresentInAttributes(licenseType As Fundamentals.Model.License.LicenseType,
                  licenseDependencesAttrList As List(Of ILicenseDependencesAttribute),
                  ByRef searchedAttribute As ILicenseDependencesAttribute) As Boolean
        ' Returns True and sets searchedAttribute to the first attribute whose LicenseType
        ' matches. A null or empty list returns False and leaves searchedAttribute as passed in;
        ' no match returns False with searchedAttribute set to Nothing.
        If licenseDependencesAttrList Is Nothing OrElse licenseDependencesAttrList.Count = 0 Then
            Return False
        End If

        ' FirstOrDefault gives Nothing when no attribute matches, and the check below relies on
        ' that.
        searchedAttribute = licenseDependencesAttrList.Where(Function(iattr) iattr.LicenseType = licenseType).ToArray.FirstOrDefault
        If IsNothing(searchedAttribute) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Возвращает количество элементов (dropDownItem.Text) на одной странице
    ''' </summary>
    Public Shared Function GetMRUOnPage(dropDownItem As SettingDropDownItemNew) As Integer
        ' Maps page-size items to their numbers. Any other item, NotDefined included, falls back
        ' to 15.
        Select Case dropDownItem
            Case SettingDropDownItemNew.Five
                Return 5
            Case SettingDropDownItemNew.Ten
                Return 10
            Case SettingDropDownItemNew.Fifteen
                Return 15
            Case SettingDropDownItemNew.Twenty
                Return 20
            Case SettingDropDownItemNew.TwentyFive
                Return 25
            Case SettingDropDownItemNew.Thirty
                Return 30

            Case Else
                Return 15
        End Select
    End Function

    ''' <summary>
    ''' Rounds an old day count to one of a fixed set of periods: 30, 90, 182, 365, 730, 1096, 1461
    ''' or 1826 days, that is about one month up to five years. Each boundary lies roughly halfway
    ''' between neighbouring results; for example, 400 falls in 275–548 and becomes 365. Anything
    ''' above 2008 becomes 36500, and zero or negative counts become 30.
    ''' </summary>
    Public Shared Function SaveLogForDays_RoundToMonthsYears(oldSettingValue As Integer) As Integer
        If oldSettingValue <= 60 Then
            Return 30
        ElseIf oldSettingValue > 60 And oldSettingValue <= 135 Then
            Return 90
        ElseIf oldSettingValue > 135 And oldSettingValue <= 274 Then
            Return 182
        ElseIf oldSettingValue > 274 And oldSettingValue <= 548 Then
            Return 365
        ElseIf oldSettingValue > 548 And oldSettingValue <= 912 Then
            Return 730
        ElseIf oldSettingValue > 912 And oldSettingValue <= 1278 Then
            Return 1096
        ElseIf oldSettingValue > 1278 And oldSettingValue <= 1643 Then
            Return 1461
        ElseIf oldSettingValue > 1643 And oldSettingValue <= 2008 Then
            Return 1826
        ElseIf oldSettingValue > 2008 Then
            Return 36500
        Else
            Return DEFAULT_COUNTDAYS_OF_SAVE_LOG_MODULE
        End If
    End Function

    ''' <summary>
    ''' Converts an old power-of-two code to the new enum, and the value must be an exact power of
    ''' two, because only a whole-number logarithm prints as text that Long.TryParse accepts. For
    ''' example, 8 gives log2 3, which parses, and 3 + 10001 = 10004 is returned if that member
    ''' exists. 6 gives 2.58…, which fails to parse, and 0 or negative values give infinity or NaN,
    ''' which also fail, so all of these return NotDefined.
    ''' </summary>
    Public Shared Function SettingDropDownItemConvertOldToNew(value As Long) As SettingDropDownItemNew
        Try
            Dim log2value = Math.Log(value, 2)
            Dim longValue As Long
            If Not Long.TryParse(log2value.ToString, longValue) Then
                Return SettingDropDownItemNew.NotDefined
            End If

            ' The offset 10001 maps exponent 0 to 10001, exponent 1 to 10002, and so on. Round
            ' leaves the exponent unchanged, since the parse above already required a whole
            ' number.
            longValue = CLng(Math.Round(log2value)) + 10001L
            ' Exponents whose offset value is not a member of SettingDropDownItemNew are rejected
            ' instead of being cast to an undefined enum value.
            If Not Fundamentals.Enums.Convert.IsExistsEnumValue(GetType(SettingDropDownItemNew), longValue) Then
                Return SettingDropDownItemNew.NotDefined
            End If
            Return CType(longValue, SettingDropDownItemNew)
        Catch ex As Exception
            Return SettingDropDownItemNew.NotDefined
        End Try
    End Function

    ''' <summary>
    ''' And binds tighter than Or, so this reads as "-1, or a value from 10000 to 11000 inclusive".
    ''' Both operators evaluate all their operands, which has no side effects here.
    ''' </summary>
    Public Shared Function IsValueItemOfDropDownNew(valueLong As Long) As Boolean
        Return valueLong = -1 Or valueLong >= 10000 And valueLong <= 11000
    End Function

    ''' <summary>
    ''' Parses an integer string into an enum member only when the number is a defined member. Null,
    ''' empty or non-numeric strings, and numbers that are not members, all give NotDefined; "abc",
    ''' for example, gives NotDefined.
    ''' </summary>
    Public Shared Function ExtractSettingDropDownItemNewValueFromString(stringValue As String) As SettingDropDownItemNew
        Dim value As Integer = -1
        Dim result As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
        If (Not String.IsNullOrEmpty(stringValue)) AndAlso Integer.TryParse(stringValue, value) AndAlso System.Enum.IsDefined(GetType(SettingDropDownItemNew), value) Then
            result = CType(value, SettingDropDownItemNew)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Limits the parsed item to the four choices that are valid for copying document parts.
    ''' Anything else, including NotDefined from an unparsable string, becomes UseSystemSetting.
    ''' </summary>
    Public Shared Function ExtractSettingForCopyDocumentPartsToParentFromString(stringValue As String) As SettingDropDownItemNew
        Dim extractedValue = ExtractSettingDropDownItemNewValueFromString(stringValue)
        Select Case extractedValue
            Case SettingDropDownItemNew.No, SettingDropDownItemNew.Ask, SettingDropDownItemNew.UseSystemSetting, SettingDropDownItemNew.CopyAutomatically
                Return extractedValue

            Case Else
                Return SettingDropDownItemNew.UseSystemSetting
        End Select
    End Function

    ''' <summary>
    ''' Копировать Документы и ссылки на другие объекты со страницы (вкладки) на вышестоящий объект (Копировать Вложения в Контакты)
    ''' </summary>
    ''' <param name="contactSettingCopy">Настройка из ID 425 для получения данных по Контактов</param>
    ''' <param name="userSettingCopy">Настройка из ID 427 для получения данных по Пользователей</param>
    ''' <param name="userGroupSettingCopy">Настройка из ID 428 для получения данных по Роли</param>
    Public Shared Sub CopyDocumentPartsToParentGetAllSettings(ByRef contactSettingCopy As SettingDropDownItemNew, ByRef userSettingCopy As SettingDropDownItemNew, ByRef userGroupSettingCopy As SettingDropDownItemNew)
#If DEBUG Then
        ' Debug builds put each value in a local so the DropDownValueNew can be inspected; release
        ' builds do the same reads inline. Both read the UserSetting level of each of the three
        ' settings. Nothing here catches, so a missing value, or one that is not a
        ' DropDownValueNew, makes the call throw.
        Dim debugValueOfSetting As DropDownValueNew
        With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT)
            debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
            contactSettingCopy = debugValueOfSetting(TypeSetting.UserSetting)
        End With

        With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_User)
            debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
            userSettingCopy = debugValueOfSetting(TypeSetting.UserSetting)
        End With

        With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_UserGroup)
            debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
            userGroupSettingCopy = debugValueOfSetting(TypeSetting.UserSetting)
        End With
#Else
        ' The same three UserSetting reads as the debug branch, each written as a single
        ' expression.
        contactSettingCopy = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
        userSettingCopy = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_User).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
        userGroupSettingCopy = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_UserGroup).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
#End If
    End Sub
    ''' <summary>
    ''' Picks the copy-to-parent setting for the table a document part belongs to. Contacts use the
    ''' contact setting, Persons and ContactGroups share the user setting, and UserGroups use the
    ''' user-group setting. Any other table returns UseSystemSetting without reading any setting.
    ''' </summary>
    Public Shared Function CopyDocumentPartsToParentGetByPartTableId(partTableId As TableId) As SettingDropDownItemNew
        Dim result As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting


#If DEBUG Then
        Dim debugValueOfSetting As DropDownValueNew
#End If
        Select Case partTableId
            Case TableId.Contacts
#If DEBUG Then
                With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT)
                    debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
                    result = debugValueOfSetting(TypeSetting.UserSetting)
                End With
#Else
                result = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
#End If

            ' ContactGroups is grouped with Persons here, so both read the same user-level
            ' setting.
            Case TableId.Persons, TableId.ContactGroups
#If DEBUG Then
                With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_User)
                    debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
                    result = debugValueOfSetting(TypeSetting.UserSetting)
                End With
#Else
                result = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_User).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
#End If

            Case TableId.UserGroups
#If DEBUG Then
                With Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_UserGroup)
                    debugValueOfSetting = DirectCast(.Value, DropDownValueNew)
                    result = debugValueOfSetting(TypeSetting.UserSetting)
                End With
#Else
                result = CType(Settings.AllSettings(SETTINGID_COPY_PARTS_TO_PARENT_UserGroup).Value, DropDownValueNew).Item(TypeSetting.UserSetting)
#End If
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Turns an item into a number of days. Never, and any item not listed, return
    ''' Integer.MaxValue, which is effectively unbounded. Items reused from the password-history
    ''' options supply the 30 to 180 day choices, and a separate item supplies 360.
    ''' </summary>
    Public Shared Function Get_User_KeepInDBDisabledUsersDays(dropDownItem As SettingDropDownItemNew) As Integer
        Select Case dropDownItem
            Case SettingDropDownItemNew.Never
                Return Integer.MaxValue

            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_30
                Return 30

            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_60
                Return 60

            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90
                Return 90

            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_120
                Return 120

            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_180
                Return 180

            Case SettingDropDownItemNew.User_KeepInDBDisabledUsersDays_360Days
                Return 360

            Case Else
                Return Integer.MaxValue
        End Select
    End Function

    ''' <summary>
    ''' Maps the cached main-message format setting to a file extension that includes the dot. Any
    ''' other item returns Nothing rather than an empty string, so callers must check for Nothing.
    ''' </summary>
    Public Shared Function GetOutlookExtensionMainMessageString() As String
        Select Case GetOutlookExtensionMainMessage()
            Case SettingDropDownItemNew.OutlookExtensionMainMessage_EML
                Return ".eml"

            Case SettingDropDownItemNew.OutlookExtensionMainMessage_MSG
                Return ".msg"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Builds a localized link. Danish maps to "da", Swedish to "se" and every other language to
    ''' "en", and that code replaces {0} in the admin-level value of the TEAMVIEWER_LINK setting. An
    ''' empty value, or any exception such as a missing setting or a malformed format string, yields
    ''' the fixed fallback link instead.
    ''' </summary>
    Public Shared Function GetTeamViewerStartParameter(currentUserLanguages As Fundamentals.Enums.Languages) As String
        Dim result As String = String.Empty
        Dim lng = "en"
        Select Case currentUserLanguages
            Case Fundamentals.Enums.Languages.Danish
                lng = "da"

            Case Fundamentals.Enums.Languages.Swedish
                lng = "se"

            Case Else
                lng = "en"
        End Select

        Try
            Dim ada As String = CType(Settings.AllSettings(TEAMVIEWER_LINK).Value, StringValue).Item(TypeSetting.AdminSetting)
            If String.IsNullOrEmpty(ada) Then
                result = "https://get.teamviewer.com/tellera"
                Return result
            End If

            ' For example, an admin value of "x?lang={0}" with Swedish becomes "x?lang=se", while
            ' a value without {0} is returned unchanged.
            result = String.Format(ada, lng)
        Catch ex As Exception
            result = "https://get.teamviewer.com/tellera"
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Valid ids are positive ids or -2, the pseudo id that
    ''' DocumentTypeGetPseudoForRememberLastItem assigns. Zero, -1 and all other negatives are
    ''' invalid.
    ''' </summary>
    Public Shared Function DocumentTypeIdIsValid(documentTypeId As Integer) As Boolean
        If documentTypeId > 0 Then
            Return True
        ElseIf documentTypeId = -2 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creates a document type that stands for "remember last used". Its id of -2 is accepted by
    ''' DocumentTypeIdIsValid, and its name comes from the localized label. A null provider throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Function DocumentTypeGetPseudoForRememberLastItem(provider As Fundamentals.Model.Provider) As Fundamentals.Model.DocumentType
        If provider Is Nothing Then
            Throw New ArgumentNullException("DocumentTypeGetPseudoForRememberLastItem: provider")
        End If

        Dim result = Fundamentals.Model.DocumentType.Create(provider)
        result.DocumentTypeId = -2
        result.Name = Fundamentals.Label.GetLabel("@General_RememberLastUsed")
        Return result
    End Function

    ''' <summary>
    ''' Reports whether an AD synchronisation date is near an extreme date and, only when it is not,
    ''' whether it lies within three days of FORCE_AD_SYNCHRONIZATION. The two outputs are never
    ''' both True.
    ''' </summary>
    Public Shared Sub Check_ADSynchronizedDate(adSynchronizedDate As Date, ByRef isNearExtremeDate As Boolean, ByRef isNearForceSyncDate As Boolean)
        isNearExtremeDate = Fundamentals.General.IsDateNearExtremDate(adSynchronizedDate)
        If isNearExtremeDate = True Then
            isNearForceSyncDate = False
        Else
            ' Days is the truncated whole-day part of the difference, so Abs(Days) < 3 means less
            ' than three full days in either direction. For example, 2 days 23 hours gives 2 and
            ' counts as near, while exactly 3 days gives 3 and does not.
            If Math.Abs(adSynchronizedDate.Subtract(FORCE_AD_SYNCHRONIZATION).Days) < 3 Then
                isNearForceSyncDate = True
            Else
                isNearForceSyncDate = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when both the Adobe API client id and the client secret settings are non-empty; if
    ''' either is missing, it returns False.
    ''' </summary>
    Public Shared Function IsAdobeAPISettConfiguredToOptimizePDF() As Boolean
        'Return True => no reason for using Compression
        If String.IsNullOrEmpty(Values.GetAdobe_API_ClientId()) Then
            Return False
        End If

        If String.IsNullOrEmpty(Values.GetAdobe_API_ClientSecret()) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the signing API URL setting and the installation id. The URL must be non-empty and
    ''' end with a supported version segment, and the installation id must be positive. Whatever URL
    ''' and id were read are passed back through the ByRef parameters, and any failure text goes to
    ''' exceptionMsg.
    ''' </summary>
    Public Shared Function Debug_Check_SigningAPISetting(provider As Fundamentals.Model.Provider, ByRef signingAPI As String,
                ByRef installationId As Integer, ByRef exceptionMsg As String) As Boolean

        Dim result = False
        Try
            With Fundamentals.Model.Settings.AllSettings(SettingEnum.AddIn_SigningAPI)
                ' When the setting has no value, signingAPI keeps whatever the caller passed in,
                ' and the empty check below sees that input.
                If Not .Value Is Nothing Then
                    signingAPI = DirectCast(.Value, StringValue).Item(TypeSetting.AdminSetting)
                End If
            End With

            If String.IsNullOrEmpty(signingAPI) Then
                exceptionMsg = "signingAPI is empty"
                Return result
            End If

            installationId = GetInstallationId(provider)
            If installationId <= 0 Then
                exceptionMsg = String.Format("installationId is wrong: {0}", installationId.ToString)
                Return result
            End If

            ' Lowercasing and trimming trailing slashes make ".../V4/" and ".../v4" compare the
            ' same. The leading slash in the test keeps a segment such as "/apiv4" from matching.
            Dim lowerVer = signingAPI.ToLower.TrimEnd("/"c)
            Dim versions As String() = {"v3", "v4"}
            Dim hasCorrectApiVersion = False
            Dim foundApiVersion = String.Empty
            For Each version As String In versions
                If lowerVer.EndsWith("/" & version) Then
                    hasCorrectApiVersion = True
                    Exit For
                End If
            Next

            If hasCorrectApiVersion Then
                result = True
            Else
                ' Appends to any message the caller passed in instead of replacing it.
                exceptionMsg = String.Concat(exceptionMsg, vbNewLine, "Debug exception (only for QA and developers): SigningAPI (setting 607) is wrong:", vbNewLine,
                      String.Format("real - {0}", signingAPI),
                      vbNewLine, "URL must end with a supported API version, e.g. /v3 or /v3/")
            End If
        Catch ex As Exception
            ' An exception replaces the message with its full text and returns False. The Finally
            ' block still runs and logs that text.
            exceptionMsg = ex.ToString
            Return result
        Finally
            ' Runs on every exit, including the early Returns. The message is trimmed and, if
            ' anything remains, logged under a fixed message id. A non-empty message passed in by
            ' the caller is therefore logged even when the check succeeds.
            If exceptionMsg IsNot Nothing Then exceptionMsg = exceptionMsg.Trim()
            If Not String.IsNullOrEmpty(exceptionMsg) Then
                Const msgId = "131140"
                LogException.MultipleLog(provider, msgId, exceptionMsg, ExceptionType.Client, False, 3)
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Chooses one of four directory settings from two flags. The provider's LoggedUserUsed picks
    ''' the logged-user or the standard-user pair, and isOfficeDocument picks office or other
    ''' documents within that pair. A null provider throws ArgumentNullException.
    ''' </summary>
    Public Shared Function GetDirectoryForCheckInType(provider As Provider, isOfficeDocument As Boolean) As SettingDropDownItemNew
        If provider Is Nothing Then Throw New ArgumentNullException("GetDirectoryForCheckInType: provider")

        If provider.LoggedUserUsed Then
            If isOfficeDocument Then
                Return GetSetting_DirEditing_LoggedUserUsed_OfficeDocs(provider)
            Else
                Return GetSetting_DirEditing_LoggedUserUsed_OtherDocs(provider)
            End If

        Else
            If isOfficeDocument Then
                Return GetSetting_DirEditing_StandartUserUsed_OfficeDocs(provider)
            Else
                Return GetSetting_DirEditing_StandartUserUsed_OtherDocs(provider)
            End If

        End If

    End Function

    ''' <summary>
    ''' True when, for the provider's user mode, either the office-documents or the other-documents
    ''' directory setting is DirEditing_OneDriveLocal. The exception for a null provider is caught
    ''' like any other, so the method returns False instead of throwing.
    ''' </summary>
    Public Shared Function CheckOutInOneDrive_SettingsExistsAtLeastOneShowedToOneDrive(provider As Provider) As Boolean
        Try
            If provider Is Nothing Then Throw New ArgumentNullException("GetDirectoryForCheckInType: provider")
            If provider.LoggedUserUsed Then
                If GetSetting_DirEditing_LoggedUserUsed_OfficeDocs(provider) = SettingDropDownItemNew.DirEditing_OneDriveLocal Then
                    Return True
                ElseIf GetSetting_DirEditing_LoggedUserUsed_OtherDocs(provider) = SettingDropDownItemNew.DirEditing_OneDriveLocal Then
                    Return True
                End If

            Else
                If GetSetting_DirEditing_StandartUserUsed_OfficeDocs(provider) = SettingDropDownItemNew.DirEditing_OneDriveLocal Then
                    Return True
                ElseIf GetSetting_DirEditing_StandartUserUsed_OtherDocs(provider) = SettingDropDownItemNew.DirEditing_OneDriveLocal Then
                    Return True
                End If

            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The time stamp that the periodic cache wipe compares against and then updates.
    ''' </summary>
    Private Shared Property ClearResultOfLazyLoading_LastRun As Date
        Get
            Return _ClearResultOfLazyLoading_LastRun
        End Get
        Set(value As Date)
            _ClearResultOfLazyLoading_LastRun = value
        End Set
    End Property

    ''' <summary>
    ''' Wipes the caches when at least 60 minutes have passed since the last wipe, then records the
    ''' time. For example, with a last wipe at 10:00 there is no wipe at 10:59 and a wipe at 11:00.
    ''' A gap of more than five days also triggers a wipe. Any exception is swallowed, so the
    ''' getters that call this never fail because of it.
    ''' </summary>
    Private Shared Sub ClearResultOfLazyLoading_CheckIsTimeToRun()
        Try
            Dim ts As New TimeSpan
            ts = DateTime.Now.Subtract(ClearResultOfLazyLoading_LastRun)
            Dim checkTotalDays = True
            If ts.TotalDays > 5 Then checkTotalDays = False
            ' The time is recorded only after clearing. If ClearResultOfLazyLoading throws, the
            ' old time stays and the next getter call tries again.
            If (Not checkTotalDays) OrElse ts.TotalMinutes >= 60 Then
                ClearResultOfLazyLoading()
                ClearResultOfLazyLoading_LastRun = DateTime.Now
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Launch it from ASC Timeout Function about 1 time in hour.
    ''' To eliminate error after start or rare changes on the server after changes the settings
    ''' </summary>
    Public Shared Sub ClearResultOfLazyLoading()
        'Global lazy variables begins from "_Get..". You can use on lazy variable in you module and you have to change the value the lazy variable of powerful reason.
        _GetDocument_Title_ViewDraft = Nothing
        ' Setting a cache back to Nothing makes its getter reload from Settings.AllSettings on its
        ' next call. A lazy field that is not reset here is never refreshed by this wipe.
        _GetDocument_Title_ViewPublished = Nothing
        _GetDocument_Title_Edit = Nothing
        _GetDocument_SendToDocumetnts = Nothing
        _GetCurrentLanguage = Nothing
        _GetCurrentLanguage2 = Nothing
        _GetCurrentLanguageAllowUserSetting = Nothing
        _GetDefaultTemplateDesign = Nothing
        _GetPublicAccess_PublicAccessFileType = Nothing
        _GetContact_FreeTextPosition = Nothing
        _GetSettingRelatedProjectsInABView = Nothing
        _GetSettingUseSelectedFileAsLocationForArchiving = Nothing
        _GetSettingDocuments_ShowToolbarForDocumentPreview = Nothing
        _GetUseTemplateRolePermissionsAction = Nothing
        _GetSettingFileEditSynchronizedProjects = Nothing
        _GetSettingContactAllowEditSynchronizedSetting = Nothing
        _GetSettingMergeDebugInfoAllowed = Nothing
        _GetSettingOutlook_AllowShortcutsWhenMultipleImport = Nothing
        _GetSettingSearchHints_Enable_AutocompleteInTheSearchBox = Nothing
        _GetSettingPublicAccess_CopyInternalDocuments = Nothing
        _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState = Nothing
        _GetSettingTimeout_HeavySqlCommand = Nothing
        _GetSettingAlertSystem_ShowDesktopAlertsSleep = Nothing
        _GetSettingAlertSystem_RelaodAlertsInfoSleep = Nothing
        _GetSetting_GenerateAlertsForEventCreatorAllowed = Nothing
        _GetInstallationId = Nothing
        _GetSettingDocument_DefaultPreviewMode = Nothing
        ' The system-monitoring timestamps are reset in the same wipe as the value caches.
        _SystemMonitoring_LastDateTimeCheck = Nothing
        _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore = Nothing
        _GetColumnViewForMailListValue = Nothing
        _GetAllow_Old_Workflows = Nothing
        _GetSetting_Notification_Smtp_Auth_Method = Nothing
        _GetSettingTConversation_PagingCountOfItemsByOneLoading = Nothing
        _GetAdobe_API_ClientId = Nothing
        _GetAdobe_API_ClientSecret = Nothing
        _GetAdobe_API_DefaultCompression = Nothing
        _GetSetting_DirEditing_StandartUserUsed_OfficeDocs = Nothing
        _GetSetting_DirEditing_StandartUserUsed_OtherDocs = Nothing
        _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs = Nothing
        _GetSetting_DirEditing_LoggedUserUsed_OtherDocs = Nothing
        _GetOutlookExtensionMainMessage = Nothing
    End Sub

    ''' <summary>
    ''' The title getters share one pattern: possibly wipe all caches, load the admin value once,
    ''' and store String.Empty when the setting has no value. Because an empty result is cached too,
    ''' the setting is not read again on every call until the next wipe.
    ''' </summary>
    Public Shared Function GetDocument_Title_ViewDraft() As String
        ClearResultOfLazyLoading_CheckIsTimeToRun()
        If _GetDocument_Title_ViewDraft Is Nothing Then
            Dim tmpStringValue As StringValue = CType(Settings.AllSettings(TEMPLATE_HTML76803_DOCDEFTITLE).Value, StringValue)
            If Not tmpStringValue Is Nothing Then
                _GetDocument_Title_ViewDraft = tmpStringValue.Item(TypeSetting.AdminSetting)
            End If
        End If
        ' Turning Nothing into String.Empty spares callers a null check and also marks the cache
        ' as loaded.
        If _GetDocument_Title_ViewDraft Is Nothing Then _GetDocument_Title_ViewDraft = String.Empty

        Return _GetDocument_Title_ViewDraft
    End Function

    ''' <summary>
    ''' Same caching pattern as the draft-view title, applied to the published-view title setting.
    ''' </summary>
    Public Shared Function GetDocument_Title_ViewPublished() As String
        ClearResultOfLazyLoading_CheckIsTimeToRun()
        If _GetDocument_Title_ViewPublished Is Nothing Then
            Dim tmpStringValue As StringValue = CType(Settings.AllSettings(TEMPLATE_HTML76804_DOCDEFTITLEPUB).Value, StringValue)
            If Not tmpStringValue Is Nothing Then
                _GetDocument_Title_ViewPublished = tmpStringValue.Item(TypeSetting.AdminSetting)
            End If
        End If
        If _GetDocument_Title_ViewPublished Is Nothing Then _GetDocument_Title_ViewPublished = String.Empty

        Return _GetDocument_Title_ViewPublished
    End Function

    ''' <summary>
    ''' Same caching pattern, applied to the setting keyed by TEMPLATE_HTML76805_DOCDEFTITLEDRAFT.
    ''' </summary>
    Public Shared Function GetDocument_Title_Edit() As String
        ClearResultOfLazyLoading_CheckIsTimeToRun()
        If _GetDocument_Title_Edit Is Nothing Then
            Dim tmpStringValue As StringValue = CType(Settings.AllSettings(TEMPLATE_HTML76805_DOCDEFTITLEDRAFT).Value, StringValue)
            If Not tmpStringValue Is Nothing Then
                _GetDocument_Title_Edit = tmpStringValue.Item(TypeSetting.AdminSetting)
            End If
        End If
        If _GetDocument_Title_Edit Is Nothing Then _GetDocument_Title_Edit = String.Empty

        Return _GetDocument_Title_Edit
    End Function

    ''' <summary>
    ''' Same caching pattern, applied to the DOCUMENTS_SEND_TO_DOCUMETNTS setting.
    ''' </summary>
    Public Shared Function GetDocument_SendToDocumetnts() As String
        ClearResultOfLazyLoading_CheckIsTimeToRun()
        If _GetDocument_SendToDocumetnts Is Nothing Then
            Dim tmpStringValue As StringValue = CType(Settings.AllSettings(DOCUMENTS_SEND_TO_DOCUMETNTS).Value, StringValue)
            If Not tmpStringValue Is Nothing Then
                _GetDocument_SendToDocumetnts = tmpStringValue.Item(TypeSetting.AdminSetting)
            End If
        End If
        If _GetDocument_SendToDocumetnts Is Nothing Then _GetDocument_SendToDocumetnts = String.Empty

        Return _GetDocument_SendToDocumetnts
    End Function


    ''' <summary>
    ''' Returns the cached admin integer of the setting keyed by
    ''' SEARCH_TELLERA_MAXRECORDCOUNTDISPLAY, and forceToRefresh re-reads it even when it is cached.
    ''' If the setting has no value, a refresh keeps the previous cache. If nothing has been cached
    ''' yet, the final .Value on an empty Nullable throws InvalidOperationException.
    ''' </summary>
    Public Shared Function GetDefaultTemplateDesign(Optional forceToRefresh As Boolean = False) As Integer

        ClearResultOfLazyLoading_CheckIsTimeToRun()
        If _GetDefaultTemplateDesign Is Nothing OrElse forceToRefresh Then
            Dim tmpIntegerValue As IntegerValue = CType(Settings.AllSettings(SEARCH_TELLERA_MAXRECORDCOUNTDISPLAY).Value, IntegerValue)
            If Not tmpIntegerValue Is Nothing Then
                _GetDefaultTemplateDesign = tmpIntegerValue(TypeSetting.AdminSetting)
            End If
        End If

        Return _GetDefaultTemplateDesign.Value

    End Function

End Class
End Namespace
