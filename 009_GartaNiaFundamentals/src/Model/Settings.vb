' Builds a per-instance catalogue of settings arranged as folders, sections, groups and settings,
' filtered by the modules the license allows. It also keeps one process-wide dictionary of Setting
' objects keyed by SettingEnum, which every instance feeds and every shared accessor reads. A
' public constructor first settles the license: either it is passed in, or it is loaded once from
' the stored key. CreateAllSettings then calls the folder builders in a fixed order. Each
' AddSettingToGroup call checks the license, puts a new Setting in a group and registers it in the
' shared dictionary when its key is not there yet. Shared readers go through the indexed
' AllSettings, which runs Value.LoadNew while the dictionary is empty and builds a stand-alone
' Setting on a miss; ClearSettings and ReloadSettings reset that shared state, and the remaining
' shared helpers read or write single values, sync license-derived settings, queue administrator
' e-mails and write debug reports.
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Fundamentals.Constants.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Objects
Imports System.Text
Namespace Model
    ''' <summary>
    ''' Each instance builds a folder, section and group tree of the settings its license allows.
    ''' Setting objects and values are cached in shared state common to all instances and threads.
    ''' </summary>
    Partial Public Class Settings
        Inherits GartaNiaObject

#Region "Concurency"
        ''' <summary>
        ''' Taken by the indexed AllSettings getter and by ClearSettings.
        ''' </summary>
        Private Shared _AllSettingsLockObject As Object = "LockObject"
#End Region

#Region "Shared properties"
        ''' <summary>
        ''' Read by AllSettings, the indexed lookup, GetInstance, ReloadSettings and
        ''' API_iPhone_LoginOnRestart, which pass it on to LoadNew, the Setting constructor or the
        ''' value loaders. It stays Nothing until SetSharedProvider or the SharedProvider setter
        ''' runs, and in that case those readers pass Nothing along.
        ''' </summary>
        Private Shared _SharedProvider As Provider
        ''' <summary>
        ''' Stores the provider as given, while the SharedProvider setter stores a clone of a web
        ''' service provider.
        ''' </summary>
        Public Shared Sub SetSharedProvider(sharedProvider As Provider)
            ' Only the reference is stored, so this field and the caller point at the same
            ' provider object, and any change made to it through either reference is visible
            ' through the other.
            _SharedProvider = sharedProvider
        End Sub

        ''' <summary>
        ''' SetSharedProvider and this setter write the same shared field. Whichever runs last
        ''' decides the provider for every instance and thread that reads SharedProvider afterwards.
        ''' </summary>
        Public Shared Property SharedProvider As Provider
            Get
                Return _SharedProvider
            End Get
            Set(value As Provider)
                ' TypeOf Nothing Is ... gives False, so assigning Nothing takes the Else branch
                ' and stores Nothing. Every provider type other than the web service one,
                ' including a database provider, is also stored by reference.
                If TypeOf value Is Providers.WebService.Provider Then
                    ' The shared provider becomes a Clone() of the caller's web service provider,
                    ' not the caller's instance.
                    _SharedProvider = (CType(value, Providers.WebService.Provider)).Clone()
                Else
                    _SharedProvider = value
                End If
            End Set
        End Property

#End Region

#Region "Constructors"
        ''' <summary>
        ''' No license is passed here. HasLicense therefore relies on the License property, which
        ''' tries the stored key once through the provider held by the base class the first time it
        ''' is read during the build.
        ''' </summary>
        Public Sub New(provider As Provider)
            ' VB requires the base constructor to run first. It has to run before
            ' CreateAllSettings anyway, because every Folder, Section, Group and Setting created
            ' there receives Provider.
            MyBase.New(provider)
            ' Builds this instance's folder tree and, as a side effect, registers every catalogued
            ' setting in the shared dictionary.
            CreateAllSettings(provider)
        End Sub
        ''' <summary>
        ''' The license has to be assigned before CreateAllSettings because HasLicense reads it.
        ''' When license is Nothing, the License property loads one from the stored key on first
        ''' use.
        ''' </summary>
        Public Sub New(provider As Provider, ByVal license As GartaNia.Fundamentals.Model.License.License)
            ' Same base call as the one-argument constructor. The only difference is that a
            ' license given here is set before the catalogue is built.
            MyBase.New(provider)
            'license is set only once
            If _License Is Nothing AndAlso license IsNot Nothing Then
                ' In a constructor _License is still Nothing at this point, so the test comes down
                ' to whether a license was passed. Going through the setter fills only the field
                ' and leaves WasTryedLoadLicense untouched. The getter never loads while the field
                ' holds a value.
                Me.License = license
            End If
            ' With a license passed in, every HasLicense call and every GetAllowedAction call made
            ' during the build uses it, and the stored key is never read for this instance.
            CreateAllSettings(provider)
        End Sub

#End Region

#Region "Methods for work with all settings - variable and methods ( GetSetting(), AllSettings )"

        ''' <summary>
        ''' Shared by all instances and threads and keyed by setting id. It is filled by LoadNew and
        ''' by every Settings constructor.
        ''' </summary>
        Private Shared _AllSettings As New GartaNiaDictionary(Of SettingEnum, Setting.Setting)

        ''' <summary>
        ''' Separate from each instance's _License. In the shown code only the SharedLicense
        ''' property reads or writes it, and nothing copies a value between the two.
        ''' </summary>
        Private Shared _SharedLicense As License.License = Nothing

#Region "license initialization"
        ''' <summary>
        ''' Any exception while reading or decoding the key is reported as a debug exception and
        ''' gives Nothing. HasLicense treats Nothing as all modules licensed.
        ''' </summary>
        Friend Shared Function TryLoadLicense(provider As Provider) As GartaNia.Fundamentals.Model.License.License
            Try
                ' The key is fetched with LoadBySettingId, not through AllSettings. This method
                ' therefore neither reads the shared dictionary nor takes _AllSettingsLockObject
                ' itself.
                Dim settingLicenseKey As Fundamentals.Model.Setting.Value = Fundamentals.Model.Setting.Setting.LoadBySettingId(provider, SettingEnum.LicenseService_LicenseKey)
                ' The user layer is read with False as the second argument. A Value that exists
                ' but holds an empty string is treated like no stored key, and the method falls
                ' through to Return Nothing.
                If settingLicenseKey IsNot Nothing AndAlso String.IsNullOrEmpty(settingLicenseKey(TypeSetting.UserSetting, False)) = False Then
                    ' With no provider, LoggedUserUsed stays False and Nothing is passed on to
                    ' GetLicenseFromLicenseKey as it is.
                    Dim loggedUserUsed As Boolean = False
                    If provider IsNot Nothing Then
                        loggedUserUsed = provider.LoggedUserUsed
                    End If
                    ' Whatever GetLicenseFromLicenseKey returns is returned unchanged, including
                    ' Nothing. The key text is read again from the same Value rather than kept
                    ' from the test above.
                    Return Setting.Values.GetLicenseFromLicenseKey(provider, settingLicenseKey(Setting.TypeSetting.UserSetting, False), loggedUserUsed, False)
                End If
            Catch e As Exception
                ' The caught exception is kept as InnerException of the new one, so the report
                ' carries the original error next to the method name. The True argument is passed
                ' through to ThrowDebugExceptionFromClient unchanged.
                Dim ee As New Exception("ZKV Say: there is debug exception in method TryLoadLicense", e)
                LogException.ThrowDebugExceptionFromClient(provider, ee, True)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Set only by the SharedLicense getter and never reset in the shown code. Neither
        ''' ClearSettings nor ReloadSettings makes the shared load possible again.
        ''' </summary>
        Private Shared WasTryedLoadSharedLicense As Boolean = False
        ''' <summary>
        ''' The provider argument is used only for that first load. Later reads return the cached
        ''' license whatever provider is passed.
        ''' </summary>
        Friend Shared Property SharedLicense(provider As Provider) As License.License
            Get
                ' Only one load is attempted per process. A failed attempt leaves the license
                ' Nothing and is not retried, even if a key is saved later, unless the setter
                ' assigns one. A call with provider Nothing does not count as an attempt.
                If (_SharedLicense Is Nothing AndAlso provider IsNot Nothing) And WasTryedLoadSharedLicense = False Then
                    _SharedLicense = TryLoadLicense(provider)
                    WasTryedLoadSharedLicense = True
                End If
                Return _SharedLicense
            End Get
            Set(value As License.License)
                ' Assigning leaves WasTryedLoadSharedLicense alone. If Nothing is assigned before
                ' any load has been tried, the next read that passes a provider still tries the
                ' stored key.
                _SharedLicense = value
            End Set
        End Property

        ''' <summary>
        ''' Per-instance counterpart of WasTryedLoadSharedLicense. It turns True on the first
        ''' License read that finds no license and a non-Nothing Provider. For the one-argument
        ''' constructor that read normally comes from the first AddSettingToGroup call, through
        ''' GetAllowedAction.
        ''' </summary>
        Private WasTryedLoadLicense As Boolean = False
        Private _License As GartaNia.Fundamentals.Model.License.License = Nothing
        ''' <summary>
        ''' Read by HasLicense and handed to Values.GetAllowedAction by AddSettingToGroup, both many
        ''' times per build. The single-attempt flag limits the stored-key lookup to one try per
        ''' instance however many settings are checked.
        ''' </summary>
        Private Property License As GartaNia.Fundamentals.Model.License.License
            Get
                ' The same single-attempt rule applies per instance. A license loaded here is not
                ' shared with SharedLicense.
                If (_License Is Nothing AndAlso Me.Provider IsNot Nothing) And WasTryedLoadLicense = False Then
                    _License = TryLoadLicense(Me.Provider)
                    WasTryedLoadLicense = True
                End If
                Return _License
            End Get
            Set(value As GartaNia.Fundamentals.Model.License.License)
                ' Assigning Nothing after a load attempt leaves the flag True, so the next read
                ' returns Nothing without trying the stored key again.
                _License = value
            End Set
        End Property


#End Region

#Region "Handling with Setting objects"

        ''' <summary>
        ''' Unlike AllSettings, this check never triggers a load.
        ''' </summary>
        Public Shared ReadOnly Property IsAllSettingsEmpty As Boolean
            Get
                ' Reads the field directly and takes no lock, so a ClearSettings or ReloadSettings
                ' running at the same time can change the state right after the answer is
                ' returned.
                If _AllSettings Is Nothing OrElse _AllSettings.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' The parameterless getter takes no lock. Only the indexed getter and ReloadSettings wrap
        ''' work on the dictionary in SyncLock _AllSettingsLockObject.
        ''' </summary>
        Public Shared Property AllSettings As GartaNiaDictionary(Of SettingEnum, Setting.Setting)
            Get
                ' An empty dictionary counts as not loaded, so every read while it stays empty
                ' calls LoadNew again.
                If _AllSettings Is Nothing OrElse _AllSettings.Count = 0 Then
                    ' A Nothing field, which the setter allows, is replaced with an empty
                    ' dictionary before the load, so LoadNew never runs while the field is
                    ' Nothing.
                    If _AllSettings Is Nothing Then
                        _AllSettings = New GartaNiaDictionary(Of SettingEnum, Setting.Setting)
                    End If
                    ' The load always uses SharedProvider, never an instance's provider, and
                    ' passes Nothing for the user preferences. If SharedProvider was never set,
                    ' Nothing is passed to LoadNew.
                    Setting.Value.LoadNew(SharedProvider, Nothing)
                End If
                Return _AllSettings
            End Get
            Set(value As GartaNiaDictionary(Of SettingEnum, Setting.Setting))
                ' Replacing the dictionary here takes no lock. Assigning Nothing is repaired by
                ' the getter, which creates a new empty dictionary on the next read.
                _AllSettings = value
            End Set
        End Property

        ''' <summary>
        ''' On a miss, a non-obsolete setting is built with its stored value, or its default when
        ''' none is stored. The value is registered through AddValueStringNew, but the Setting
        ''' itself is not added to the dictionary, so each later miss builds a fresh object.
        ''' Obsolete settings give Nothing, so callers that read .Value directly need a non-obsolete
        ''' key.
        ''' </summary>
        Public Shared Property AllSettings(setting As SettingEnum) As Setting.Setting
            Get
                ' Reading AllSettings below can call LoadNew when the dictionary is empty, so that
                ' load runs while this lock is held.
                SyncLock _AllSettingsLockObject
                    ' The parameterless getter is called up to three times in these two lines.
                    ' While the dictionary stays empty, each of those calls can run LoadNew again.
                    If AllSettings() IsNot Nothing AndAlso AllSettings().ContainsKey(setting) Then
                        Return AllSettings().Item(setting)
                    End If
                    If AllSettings() Is Nothing OrElse AllSettings().ContainsKey(setting) = False Then
                        If GartaNia.Fundamentals.Model.Setting.Values.IsSettingObsolete(setting) = False Then
                            ' The label is empty because this object is only returned to the
                            ' caller; this code never places it in any folder or group.
                            Dim newSetting As New GartaNia.Fundamentals.Model.Setting.Setting(SharedProvider, setting, String.Empty)
                            Dim settingValue As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(SharedProvider, newSetting.cpg)
                            If settingValue Is Nothing Then
                                settingValue = GartaNia.Fundamentals.Model.Setting.Value.GetDefaultValue(SharedProvider, setting, True)
                            End If
                            ' Registration happens while the lock is held. Two threads that miss
                            ' on the same key therefore call AddValueStringNew one after the
                            ' other, never at the same time.
                            GartaNia.Fundamentals.Model.Setting.Value.AddValueStringNew(setting, settingValue)
                            Return newSetting
                        End If
                        ' Obsolete keys end here: no Setting is built and no value is registered
                        ' for them.
                        Return Nothing
                    End If
                    ' Reached only if the first test failed and the second found the key. That can
                    ' happen only when the dictionary gained the key between the two reads, for
                    ' example through AddSettingToAll, which takes no lock.
                    Return Nothing
                End SyncLock
            End Get
            Set(value As Setting.Setting)
                ' The parameterless getter runs first and may call LoadNew. The entry is written
                ' under the key without a lock. This setter is the only path in the shown code
                ' that can put a different object under a key that is already registered, since
                ' AddSettingToAll always keeps the first one.
                AllSettings().Item(setting) = value
            End Set
        End Property

#End Region

#Region "CreateAllSettings"
        ''' <summary>
        ''' Filled once per instance during construction. Nothing in the shown code rebuilds it
        ''' afterwards, because Reload does nothing.
        ''' </summary>
        Private _Folders As GartaNiaObjectList(Of Setting.Folder)

        ''' <summary>
        ''' The public setter lets a caller replace the whole tree. GetParentsBySettingId searches
        ''' whatever list this property holds when it is called.
        ''' </summary>
        Public Property Folders As GartaNiaObjectList(Of Setting.Folder)
            Get
                Return _Folders
            End Get
            Set(value As GartaNiaObjectList(Of Setting.Folder))
                _Folders = value
            End Set
        End Property
        ''' <summary>
        ''' All four outputs are reset first, so a setting that isn't found, or an instance with no
        ''' folders, yields Unknown enums and empty labels. Folders are searched in creation order
        ''' and the first match wins.
        ''' </summary>
        Public Sub GetParentsBySettingId(settingId As Setting.SettingEnum, ByRef enumOfFolder As Setting.FolderEnum, ByRef sectionEnum As Setting.SectionEnum,
            ByRef labelOfFolder As String, ByRef labelOfSection As String)

            enumOfFolder = Setting.FolderEnum.Unknown
            sectionEnum = Setting.SectionEnum.Unknown
            labelOfFolder = String.Empty
            labelOfSection = String.Empty
            If Folders Is Nothing OrElse Folders.Count = 0 Then Exit Sub
            ' Folders are searched in the order CreateAllSettings adds them: General, Task,
            ' Workflow, Outlook, Mobile, DNWE, then Agenda when licensed. A setting placed in
            ' sections of two folders is reported under the earlier folder.
            For Each folder In Folders
                ' A Nothing or empty folder, section or group is skipped rather than ending the
                ' search, so one empty branch does not hide matches in the branches after it.
                If folder Is Nothing OrElse folder.Sections Is Nothing OrElse folder.Sections.Count = 0 Then Continue For
                For Each section In folder.Sections
                    ' A match in the search-result section never counts, so a setting listed there
                    ' is reported under its other section.
                    If section.Groups Is Nothing OrElse section.Groups.Count = 0 OrElse section.EnumOfSection = Setting.SectionEnum.GeneralFolder_SearchResult Then Continue For
                    For Each group In section.Groups
                        If group Is Nothing OrElse group.Settings Is Nothing OrElse group.Settings.Count = 0 Then Continue For
                        ' Settings are compared only by their cpg id. The label each one was built
                        ' with plays no part in the match.
                        For Each sett In group.Settings
                            If sett.cpg = settingId Then
                                ' A match in the hidden section, which sits in the General folder,
                                ' reports FolderEnum.General together with SectionEnum.Unvisible
                                ' and that section's label.
                                enumOfFolder = folder.EnumOfFolder
                                sectionEnum = section.EnumOfSection
                                labelOfFolder = folder.Label
                                labelOfSection = section.Label
                                Exit Sub
                            End If
                        Next
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' A folder whose settings were all filtered out is not added. Folders must already exist,
        ''' and CreateAllSettings creates the list first.
        ''' </summary>
        Private Sub FoldersAddFolder(folder As Setting.Folder)
            ' The count is checked here, before CreateAllSettings runs RemoveEmptySubitems, so it
            ' sees the sections and groups as the builder created them.
            If folder Is Nothing OrElse folder.CountOfSettings = 0 Then
                Exit Sub
            End If
            Folders.Add(folder)
        End Sub
        ''' <summary>
        ''' Reads the shared dictionary, so the result includes settings registered by every
        ''' instance, not only this one's folders. It never triggers a load. onlyAllowed = True
        ''' keeps user settings that also have AllowUserSetting; False keeps every user setting.
        ''' </summary>
        Default Public ReadOnly Property UserSettingsDictionary(onlyAllowed As Boolean) As GartaNiaDictionary(Of SettingEnum, Setting.Setting)
            Get
                ' Gives Nothing, not an empty dictionary, when the shared field is Nothing. An
                ' existing but empty shared dictionary gives an empty result instead.
                If _AllSettings Is Nothing Then Return Nothing
                ' A new dictionary is built on every read, so adding to or removing from the
                ' result does not change the shared one. The Setting objects in it are the same
                ' objects the shared dictionary holds.
                Dim list As New GartaNiaDictionary(Of SettingEnum, Setting.Setting)
                ' The loop runs over the live shared dictionary without taking
                ' _AllSettingsLockObject.
                For Each item In _AllSettings.Values
                    ' Every entry needs a non-Nothing Value, because And and Or evaluate both
                    ' sides.
                    If item.Value.IsUserSetting And (item.Value.AllowUserSetting Or onlyAllowed = False) Then
                        ' The key comes from item.cpg. That matches the shared key for every entry
                        ' added by AddSettingToAll, which uses cpg as its key.
                        list.Add(item.cpg, item)
                    End If
                Next
                Return list
            End Get
        End Property

        ''' <summary>
        ''' Folders are added in this order, which is the order they are listed in. A folder left
        ''' with no settings after license filtering is not added. RemoveEmptySubitems runs last,
        ''' after every group has been filled.
        ''' </summary>
        Private Sub CreateAllSettings(provider As Provider)

            ' In both public constructors the field is still Nothing at this point, so each
            ' instance starts from an empty list and its tree holds only what the builders below
            ' add.
            If Folders Is Nothing Then
                Folders = New GartaNiaObjectList(Of Setting.Folder)
            End If
            ' AddSettingToAll keeps the first object registered for each key. A key listed in more
            ' than one builder therefore keeps the object created by the earliest builder in this
            ' sequence, as long as no other instance registered it before.
            CreateGeneralFolder()
            CreateTaskFolder()
            CreateWorkflowFolder()
            CreateOutlookFolder()
            CreateMobileSettingsFolder()
            CreateDNWESettingsFolder()
            ' The Agenda folder needs at least one of the three agenda modules.
            If HasLicense(Model.License.LicenseType.AgendaServer) OrElse HasLicense(Model.License.LicenseType.AgendaClient) OrElse HasLicense(Model.License.LicenseType.AgendaExternalUsers) Then
                ' The three HasLicense calls above use OrElse. With no license at all, the first
                ' call already gives True and the other two are not evaluated.
                CreateAgendaFolder()
            End If
            ' Runs after every visible folder has been built. The bare objects created there only
            ' fill keys that no group registered first; keys already present keep their group
            ' object.
            AddCompleteInvisibleSettings()

            ' Groups can still be empty at this point, because filtered settings leave gaps and
            ' the search-result group never receives a setting here. Pruning them is left to
            ' RemoveEmptySubitems, which runs once per folder after every group is complete.
            For Each folder In Folders
                folder.RemoveEmptySubitems()
            Next
        End Sub
        ''' <summary>
        ''' With no license, every module counts as licensed, so the catalogue shows the settings of
        ''' all modules. That happens when no key is stored, the key is empty, or loading failed.
        ''' </summary>
        Private Function HasLicense(licenseType As License.LicenseType) As Boolean
            ' Reading License here can trigger that instance's single attempt to load the license
            ' from the stored key.
            If License Is Nothing Then
                Return True
            Else
                Return License.ExistsModule(licenseType)
            End If
        End Function
        ''' <summary>
        ''' Builds the General folder from one Folder and many sections, added in this order: search
        ''' result, General, Projects, Documents, Pictures, Address book, Search, Notes, External
        ''' publish, Security, then the further sections (some only with a module license), and the
        ''' hidden section last.
        ''' </summary>
        Private Sub CreateGeneralFolder()
            ' Section and group labels are passed as given, as label keys starting with @, with
            ' the one exception noted further down.
            Dim folder As New Folder(Provider, FolderEnum.General, "@General_Settings")

            ' Created here but added to the folder only after its groups are filled, which is why
            ' the search-result section comes before it in the folder.
            Dim sectionGeneral As New Section(Provider, SectionEnum.GeneralFolder_General, "@SettingItem_General")

            ' CreateSearchResultSection always returns a newly created Section, so the Nothing
            ' check on the next line always passes.
            Dim sectionSearchResult As Section = CreateSearchResultSection()
            ' The search-result section comes first in the General folder, and
            ' GetParentsBySettingId skips it.
            If sectionSearchResult IsNot Nothing Then folder.AddSection(sectionSearchResult)

            ' Each AddSettingToGroup call adds nothing when GetAllowedAction denies that setting
            ' for the current license, so the group can end up with fewer settings than are listed
            ' below.
            Dim groupGeneralSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@SettingGroup_GeneralSettings")
            AddSettingToGroup(groupGeneralSettings, SettingEnum.IndexComponent_IndexPath)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_CurrentLanguage)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_AvailabeRecipientInternalChips)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_AvailabeRecipientInternalChipsHighSecurity)
            ' The license key setting is itself listed here, and it goes through the same license
            ' filter as every other setting in the group.
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_LicenseKey)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.SMTPServer_CompanyAViationAuthority)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ScanNateMail_CompanyAViationAuthority)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ScanNateMail_CompanyAviationAuthorityShowPanel)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ScanNateMail_CompanyAViationAuthorityViewInList)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_ExternalUserAccount)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.AllowCribisCheck)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.DefaultFromAddress)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.LicenseService_EmailForNotifications)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ABSettings_ContactUpdateInterval)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ABSettings_AttemptsCount)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ABSettings_AttemptsInterval)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.ABSettings_HideDisabledContacts)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.SetDisabledUserForDisabledContacts)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.CreateOUForContactsCompany)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.EnableChangeExistingThesaurusOfMainProperties)

            AddSettingToGroup(groupGeneralSettings, SettingEnum.TimeZone)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.UsersSettings_MinimumLoginAttemptsWithDelay)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.UsersSettings_DelayInSecondsBeforeNextPossibleAttemptToLogin)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.HowManyDaysToReportAnUnreadMessage)
            AddSettingToGroup(groupGeneralSettings, SettingEnum.DailyMail_TimeForSending)
            sectionGeneral.AddGroup(groupGeneralSettings)

            ' After this point the General section holds four groups, in this order: general
            ' settings, log, default delimiter colours, and the download-as-zip group added after
            ' the section joins the folder.
            Dim groupLog As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@general_log")
            AddSettingToGroup(groupLog, SettingEnum.SendLogAboutLoadingSettings)
            AddSettingToGroup(groupLog, SettingEnum.log_ForceCompressLogFiles)
            AddSettingToGroup(groupLog, SettingEnum.log_CompressFilesAfterDays)
            sectionGeneral.AddGroup(groupLog)

            Dim groupDelimiterDefaultColors As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@MF_DefaultColoursForDelimiter")
            AddSettingToGroup(groupDelimiterDefaultColors, SettingEnum.MF_DefaulBackColorTitlePanel)
            AddSettingToGroup(groupDelimiterDefaultColors, SettingEnum.MF_DefaulForeColorListOrderCriteria)
            sectionGeneral.AddGroup(groupDelimiterDefaultColors)
            folder.AddSection(sectionGeneral)

            ' This group goes into the General section, not a section of its own.
            Dim groupDownloadAsZip As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@DNWE_DownloadAsZip")
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_EnableDownloadAsZip)
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_EncryptZipFile)
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_SetPasswordType)
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_UserLastPasswordAsPasswordOfZip)
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_LenghtOfGeneratedPassword)
            AddSettingToGroup(groupDownloadAsZip, SettingEnum.DNWE_DownloadDocumentsOffline)
            sectionGeneral.AddGroup(groupDownloadAsZip)

            Dim sectionProjects As New Section(Provider, SectionEnum.GeneralFolder_Projects, "@General_SettingsForProjects")

            Dim groupProject As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SettingsForProjects")
            AddSettingToGroup(groupProject, SettingEnum.FileSharingFolder)
            AddSettingToGroup(groupProject, SettingEnum.ProjectCenter_ProjectNumberFormat)
            AddSettingToGroup(groupProject, SettingEnum.ProjectCenter_AutoCreateFolderInFileExplorer)
            AddSettingToGroup(groupProject, SettingEnum.PC_ProjectMember)
            AddSettingToGroup(groupProject, SettingEnum.Projects_NewProjectToBeAssignedAfterCreation)
            sectionProjects.AddGroup(groupProject)
            folder.AddSection(sectionProjects)


            ' Document settings form a single group. One entry needs the DocumentsArchive module;
            ' for the rest, GetAllowedAction decides setting by setting.
            Dim sectionDocument As New Section(Provider, SectionEnum.GeneralFolder_Document, "@Settings_DocumentsSettings")
            Dim groupDocuments As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_DocumentsSettings")
            AddSettingToGroup(groupDocuments, SettingEnum.Doc_AllowDocumentsWithoutTitle)
            AddSettingToGroup(groupDocuments, SettingEnum.DefaultTitleDate)
            AddSettingToGroup(groupDocuments, SettingEnum.DefaultTitleFormat)
            AddSettingToGroup(groupDocuments, SettingEnum.Doc_IndependentCopyOfSourceFile)
            AddSettingToGroup(groupDocuments, SettingEnum.Doc_IndependentCopyOfSourceFileOnlyTitle)
            AddSettingToGroup(groupDocuments, SettingEnum.DefaultCreateDocumentWithNativeFile)
            AddSettingToGroup(groupDocuments, SettingEnum.Cleanup_InvisibleFiles_AfterDAys)
            AddSettingToGroup(groupDocuments, SettingEnum.Doc_ARevisionOfDocumentIsCreatedAfter)
            AddSettingToGroup(groupDocuments, SettingEnum.NotCreateRevision_WhenChangedOnlyTitleOrDescription)
            AddSettingToGroup(groupDocuments, SettingEnum.Catalogue_AutoCreationFileFolderForNewDocument)
            AddSettingToGroup(groupDocuments, SettingEnum.Catalogue_ShowPanelAfterAutoCreateFolderInFileExp)
            AddSettingToGroup(groupDocuments, SettingEnum.Catalogue_ShowFullNameOfDocumentInFileExplorer)
            AddSettingToGroup(groupDocuments, SettingEnum.AutoAddAuthor)
            AddSettingToGroup(groupDocuments, SettingEnum.DocViewer_OpenToolWhenOpenDocument)
            AddSettingToGroup(groupDocuments, SettingEnum.DocViewer_OpenToolWhenFinaliseAssignment)
            AddSettingToGroup(groupDocuments, SettingEnum.Cleanup_PrintQue_AfterDAys)
            AddSettingToGroup(groupDocuments, SettingEnum.DocVersion_MainFieldIsDocumentNumber)
            AddSettingToGroup(groupDocuments, SettingEnum.DocVersion_ActivateMainField)
            AddSettingToGroup(groupDocuments, SettingEnum.DocVersion_DocumentNumberFormat)
            AddSettingToGroup(groupDocuments, SettingEnum.DocumentNumberFormat_GenerateDocumentNumberAvgLength)
            AddSettingToGroup(groupDocuments, SettingEnum.DocumentNumberFormat_GenerateDocumentNumberPrefix)
            AddSettingToGroup(groupDocuments, SettingEnum.RelatedDocs_MaxLevelsForInfinityAutoAdding)
            AddSettingToGroup(groupDocuments, SettingEnum.AutoCheckInDocumentsAfterCloseOffice)
            AddSettingToGroup(groupDocuments, SettingEnum.ConfirmToDeleteAllVersionsForDocumentWithMoreThanOneVersion)
            ' This setting appears only with the DocumentsArchive module.
            If HasLicense(Model.License.LicenseType.DocumentsArchive) Then
                AddSettingToGroup(groupDocuments, SettingEnum.DocumentsArchive_AutoCreateArchiveCodeForNewDocument)
            End If

            AddSettingToGroup(groupDocuments, SettingEnum.DigitalPost_DenmarkSendOnlyDocumentsApprovedForSigning)
            AddSettingToGroup(groupDocuments, SettingEnum.LicenseService_OptimizeDocumentExplorerInvoices)
            AddSettingToGroup(groupDocuments, SettingEnum.CheckIn_SkipDocViewerWhenCheckInAndScanIsActive)
            AddSettingToGroup(groupDocuments, SettingEnum.DocViewer_ExtraButtons_DisplayNumber)
            AddSettingToGroup(groupDocuments, SettingEnum.DocViewer_ExtraButtons_DoNotDisplayUntil)
            AddSettingToGroup(groupDocuments, SettingEnum.DocViewer_ExtraButtons_DisableToolTips)
            AddSettingToGroup(groupDocuments, SettingEnum.Doc_Automatically_add_Documents_Permissions)
            AddSettingToGroup(groupDocuments, SettingEnum.DefaultOwnercanEditPermissions)
            sectionDocument.AddGroup(groupDocuments)
            folder.AddSection(sectionDocument)


            Dim sectionImages As New Section(Provider, SectionEnum.GeneralFolder_Image, "@Settings_Pictures")
            Dim groupImage As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_Pictures")
            AddSettingToGroup(groupImage, SettingEnum.ZIPFileCompressPercentSize)
            AddSettingToGroup(groupImage, SettingEnum.TiffImage_UseTiffCompression)
            AddSettingToGroup(groupImage, SettingEnum.Images_DefaultWidthImagesInCards)
            sectionImages.AddGroup(groupImage)
            folder.AddSection(sectionImages)

            ' Seven groups follow, several with a single setting. A group whose only setting is
            ' filtered out stays empty until RemoveEmptySubitems runs at the end of
            ' CreateAllSettings.
            Dim sectionAB As New Section(Provider, SectionEnum.GeneralFolder_AddressBook, "@Settings_Addressbook")
            Dim groupCommonABSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_CommonABSettings")
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_DefaultTypeForFavorites)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_TypeOfMainAddressbook)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_ShowColumnExternalUserNumber)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_CopyAuthorityInCCInEmailMessageWhenCaseAndThread)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_AutoAddMainOccupationOnCaseHandlers)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_WhenSMIsSentToCaseHandler_AutoAddCommentInAssignment)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.UF_AutoAssignWhenCreateUser)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.UF_AutoAssignByCVRNumber)
            AddSettingToGroup(groupCommonABSettings, SettingEnum.CommonAB_DateRangeForArchivedCasesViaNotification)
            sectionAB.AddGroup(groupCommonABSettings)

            Dim groupAuthorityABSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@ShowRelatedDocuments_AddressBookSettings")
            AddSettingToGroup(groupAuthorityABSettings, SettingEnum.ShowRelatedDocuments_AddressBook)
            AddSettingToGroup(groupAuthorityABSettings, SettingEnum.ShowRelatedDocuments_AddressBook_ForMainDocument)
            sectionAB.AddGroup(groupAuthorityABSettings)

            Dim groupAO_ABSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SynchronizedContacts")
            AddSettingToGroup(groupAO_ABSettings, SettingEnum.AO_FromWhereSyncRelatedContacts)
            sectionAB.AddGroup(groupAO_ABSettings)

            Dim groupCompanyLinks As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_CompanyLinks")
            AddSettingToGroup(groupCompanyLinks, SettingEnum.AO_CopySectionLinksForMainAO_AtNewExternalUser)
            sectionAB.AddGroup(groupCompanyLinks)

            Dim groupFreeText As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_ForFreeTextPosition")
            AddSettingToGroup(groupFreeText, SettingEnum.DifferentOccupationPositionsPerContactInOneCompany)
            sectionAB.AddGroup(groupFreeText)

            Dim groupPermissions As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SettingsForPermissions")
            AddSettingToGroup(groupPermissions, SettingEnum.Permissions_ShowEnvelopeInheritedPermissions)
            sectionAB.AddGroup(groupPermissions)
            Dim groupDisabledContacts As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SettingsForDisabledContacts")
            AddSettingToGroup(groupDisabledContacts, SettingEnum.AB_CreateContactAsDisabled_WhenTheyAreNotFoundAndActiveIsFalse)
            AddSettingToGroup(groupDisabledContacts, SettingEnum.AB_RevertContact_WhenTheyAreFoundAndActiveIsTrue)
            sectionAB.AddGroup(groupDisabledContacts)
            folder.AddSection(sectionAB)


            ' The search section combines the fuzziness settings, which the GetXxxSearchFuzziness
            ' properties at the bottom of the class read, with indexing-size and quality-check
            ' settings.
            Dim sectionSearchFuzziness As New Section(Provider, SectionEnum.GeneralFolder_FuzzinessSearch, "@Settings_SettingsForSearch")
            Dim groupF As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SettingsForSearch")
            AddSettingToGroup(groupF, SettingEnum.OUSearchFuzziness)
            AddSettingToGroup(groupF, SettingEnum.FuzzinessFileFolderSearch)
            AddSettingToGroup(groupF, SettingEnum.FuzzinessDocumentSearch)
            AddSettingToGroup(groupF, SettingEnum.FuzzinessFileSearch)
            AddSettingToGroup(groupF, SettingEnum.FuzzinessUserSearch)
            AddSettingToGroup(groupF, SettingEnum.FuzzinessContactSearch)
            AddSettingToGroup(groupF, SettingEnum.SearchService_Indexing_FilesWithMaxSizeInMB)
            AddSettingToGroup(groupF, SettingEnum.IndexComponent_UseSmartUserSearch)
            AddSettingToGroup(groupF, SettingEnum.SearchResult_CountDocumentsWhichWillBeVisiblePerPage_General)
            AddSettingToGroup(groupF, SettingEnum.SearchResult_MaxCountDocumentsWithoutSeeMoreButton_General)
            AddSettingToGroup(groupF, SettingEnum.Search_Document_CrawlNonQDocs)
            AddSettingToGroup(groupF, SettingEnum.Denied_Domains_For_DocQuality_Check)
            AddSettingToGroup(groupF, SettingEnum.Allowed_URLs_For_DocQuality_Check)
            AddSettingToGroup(groupF, SettingEnum.QualityCheck_RestartCrawlerAndSearchService)
            sectionSearchFuzziness.AddGroup(groupF)
            folder.AddSection(sectionSearchFuzziness)

            Dim sectionNotes As New Section(Provider, SectionEnum.GeneralFolder_Notes, "@Settings_SettingsForNotes")
            Dim groupNotes As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SettingsForNotes")
            AddSettingToGroup(groupNotes, SettingEnum.LicenseService_Note_DaysFor_DeleteAPINotesFromAPI)
            AddSettingToGroup(groupNotes, SettingEnum.MaxMinutesCountForDisplayPopupNotes)
            AddSettingToGroup(groupNotes, SettingEnum.DisplayPopupNotes_TakeInConsiderationLoggedOnTimeSpan)
            sectionNotes.AddGroup(groupNotes)
            folder.AddSection(sectionNotes)

            Dim sectionExternalPublish As New Section(Provider, SectionEnum.GeneralFolder_ExternalPublish, "@Settings_SettingsForExternalPublish")
            Dim groupExternalPublish As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SettingsForExternalPublish")
            AddSettingToGroup(groupExternalPublish, SettingEnum.ExternalPublish_IsActive)
            AddSettingToGroup(groupExternalPublish, SettingEnum.Publish_MaxAgeAllowedWithModifier)
            sectionExternalPublish.AddGroup(groupExternalPublish)
            folder.AddSection(sectionExternalPublish)

            ' Security_General does not carry the GeneralFolder_ prefix, yet the section is placed
            ' in the General folder, so GetParentsBySettingId reports its settings there.
            Dim sectionSecurity As New Section(Provider, SectionEnum.Security_General, "@Settings_Security")

            ' The three security groups are all created and filled before any of them is attached,
            ' and they are then attached in creation order: complexity, history, authentication.
            Dim groupPasswordComplexity As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_PasswordComplexity")
            AddSettingToGroup(groupPasswordComplexity, SettingEnum.PasswordPolicyComplexity_MinLength)
            AddSettingToGroup(groupPasswordComplexity, SettingEnum.PasswordComplexity_MustContainDigits)
            AddSettingToGroup(groupPasswordComplexity, SettingEnum.PasswordComplexity_MustContainNonalphanumericCharacters)
            AddSettingToGroup(groupPasswordComplexity, SettingEnum.PasswordComplexity_MustContainBothLowerAndUpperCases)
            AddSettingToGroup(groupPasswordComplexity, SettingEnum.PasswordComplexity_MustContainExtendedASCII)

            Dim groupPasswordHistoryOrder As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_PasswordHistoryOrder")
            AddSettingToGroup(groupPasswordHistoryOrder, SettingEnum.UserPasswordHistory_NumberOfHistoryRecords)
            AddSettingToGroup(groupPasswordHistoryOrder, SettingEnum.UserPasswordHistory_DayToChangeItAgain)
            AddSettingToGroup(groupPasswordHistoryOrder, SettingEnum.UserPasswordHistory_NumberOfFirstRecordsCantImportedFromAD)

            Dim groupAuthentication As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_Authentication")
            AddSettingToGroup(groupAuthentication, SettingEnum.APISettings_SignInThroughAD)

            sectionSecurity.AddGroup(groupPasswordComplexity)
            sectionSecurity.AddGroup(groupPasswordHistoryOrder)
            sectionSecurity.AddGroup(groupAuthentication)

            folder.AddSection(sectionSecurity)

            ' Declared outside the If so the variable exists on both paths, but it is used only
            ' inside. Without the ConversionServer module the section is never created and its
            ' settings are not registered by this builder.
            Dim sectionConversionServer As Section = Nothing
            If HasLicense(Model.License.LicenseType.ConversionServer) Then
                sectionConversionServer = New Section(Provider, SectionEnum.GeneralFolder_ConversionServer, "@Settings_SettingsForConversionServer")
                Dim groupConversionServer As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_ConversionServerSettings")
                AddSettingToGroup(groupConversionServer, SettingEnum.LibreOffice_SoLocalServer)
                AddSettingToGroup(groupConversionServer, SettingEnum.LibreOffice_i2pServer)
                AddSettingToGroup(groupConversionServer, SettingEnum.ConversionServer_RestartStartCounter)
                AddSettingToGroup(groupConversionServer, SettingEnum.Doc_IndependentCopyOfSourceFileOnlyTitleSOLocalServer)
                AddSettingToGroup(groupConversionServer, SettingEnum.Attachment_MaxWaitTimeForConversionToAttachmentAsPDF)
                AddSettingToGroup(groupConversionServer, SettingEnum.Attachment_MaxCountConvertionToAttachmentAsPDF)
                AddSettingToGroup(groupConversionServer, SettingEnum.DeleteLibreOfficeTempFiles)
                sectionConversionServer.AddGroup(groupConversionServer)
                folder.AddSection(sectionConversionServer)
            End If

            Dim sectionExplorers As New Section(Provider, SectionEnum.GeneralFolder_Explorers, "@Settings_SettingsForExplorers")
            Dim groupExplorers As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SettingsForExplorers")
            ' FileExp_HierarchInsideColumn, added here, is the setting that
            ' ShowParentFileControlInExplorer reads through the shared indexed lookup.
            AddSettingToGroup(groupExplorers, SettingEnum.NumberCasesShownInCaseExplorer)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_HierarchInsideColumn)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowFilesInsideSubFolder)
            AddSettingToGroup(groupExplorers, SettingEnum.DocExp_HierarchInsideColumn)

            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowParentFileNameInList)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowParentRootAreaInList)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowParentProjectInList)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowDirectParentsInList)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_UseActualPlacingInList)

            AddSettingToGroup(groupExplorers, SettingEnum.DocExp_ShowFilesInsideSubFolder)
            AddSettingToGroup(groupExplorers, SettingEnum.DP_NumberDocumentsShownInDocumentExplorer)
            AddSettingToGroup(groupExplorers, SettingEnum.FileExp_ShowSubfilesInsideSubFolderInFileExplorer)
            AddSettingToGroup(groupExplorers, SettingEnum.DocExp_MoreWaysToPlaceDocument)
            AddSettingToGroup(groupExplorers, SettingEnum.DocExp_ShowParentFileNameInList)

            sectionExplorers.AddGroup(groupExplorers)
            folder.AddSection(sectionExplorers)

            ' Each licensed section below is built entirely inside its If. Without the module,
            ' neither the section nor its settings are created, and none of those keys is
            ' registered by this builder.
            If HasLicense(Model.License.LicenseType.DiscardingDocuments) Then
                Dim sectionAutoDiscarding As New Section(Provider, SectionEnum.GeneralFolder_AutomaticDiscarding, "@General_SettingsForDiscarding")
                Dim groupDiscardingSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_DiscardingSettings")
                AddSettingToGroup(groupDiscardingSettings, SettingEnum.Discarding_AvailableInDiscardExplorer)
                sectionAutoDiscarding.AddGroup(groupDiscardingSettings)
                folder.AddSection(sectionAutoDiscarding)
            End If

            If HasLicense(Model.License.LicenseType.DigitalPost) Then
                Dim sectionDigitalPost As New Section(Provider, SectionEnum.GeneralFolder_EBooksIntegration, "@General_DigitalPost")
                Dim groupSenderSystems As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SenderSystems")
                AddSettingToGroup(groupSenderSystems, SettingEnum.EBooksIntegration_Sender_LogicalAddressForDanishMessages)
                AddSettingToGroup(groupSenderSystems, SettingEnum.EBooksIntegration_Sender_SedexAccount)
                AddSettingToGroup(groupSenderSystems, SettingEnum.EBooksIntegration_Sender_SedexPassword)
                AddSettingToGroup(groupSenderSystems, SettingEnum.DigitalPost_CheckSertificateIfIsRevoked)
                sectionDigitalPost.AddGroup(groupSenderSystems)

                Dim groupReceviingSystems As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_RecevingSystems")
                AddSettingToGroup(groupReceviingSystems, SettingEnum.Folders_ReceivingSystemFor_DigitalPost_Folder)
                sectionDigitalPost.AddGroup(groupReceviingSystems)

                folder.AddSection(sectionDigitalPost)
            End If

            Dim sectionHotkeys As New Section(Provider, SectionEnum.GeneralFolder_Hotkeys, "@Settings_HotkeysSettings")
            Dim sectionHotkeysGroup As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_HotkeysSettings")
            AddSettingToGroup(sectionHotkeysGroup, SettingEnum.EnterAsHotkeyInDocExplorer)
            sectionHotkeys.AddGroup(sectionHotkeysGroup)
            folder.AddSection(sectionHotkeys)

            If HasLicense(Model.License.LicenseType.MapIntegration) Then
                Dim sectionMapIntegrartion As New Section(Provider, SectionEnum.GeneralFolder_MapIntegrartion, "@Map_Integration")

                Dim groupMapCommonSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_Common")
                AddSettingToGroup(groupMapCommonSettings, SettingEnum.Map_Methods)
                AddSettingToGroup(groupMapCommonSettings, SettingEnum.Map_ChoiceOptions)
                sectionMapIntegrartion.AddGroup(groupMapCommonSettings)

                Dim groupKMS As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Map_KMSMethods")
                AddSettingToGroup(groupKMS, SettingEnum.Map_KMS_System)
                AddSettingToGroup(groupKMS, SettingEnum.Map_KMS_Password)
                AddSettingToGroup(groupKMS, SettingEnum.Map_KMS_Magistrat)
                AddSettingToGroup(groupKMS, SettingEnum.Map_KMS_UpdateInterval)

                sectionMapIntegrartion.AddGroup(groupKMS)

                folder.AddSection(sectionMapIntegrartion)
            End If

            If HasLicense(Model.License.LicenseType.PublicAccess) Then
                Dim sectionPublicAccess As New Section(Provider, SectionEnum.GeneralFolder_PublicAccess, "@General_PublicAccess")
                Dim groupPublicAccess As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_PublicAccess")
                AddSettingToGroup(groupPublicAccess, SettingEnum.ACS_ActiveApplications)
                AddSettingToGroup(groupPublicAccess, SettingEnum.ACS_URLForApplication)
                AddSettingToGroup(groupPublicAccess, SettingEnum.DF_MaximumSearchResults)
                AddSettingToGroup(groupPublicAccess, SettingEnum.ACS_DaysToKeepTokens)
                AddSettingToGroup(groupPublicAccess, SettingEnum.AZDu_MapSearchRangeM)

                sectionPublicAccess.AddGroup(groupPublicAccess)
                folder.AddSection(sectionPublicAccess)
            End If

            ' Holds three groups in this order: integration switches, outgoing-mail queue and
            ' notice settings, and daily mail.
            Dim sectionOfficeIntegration As New Section(Provider, SectionEnum.GeneralFolder_OfficeIntegration, "@Genral_OutlookIntegration")
            Dim groupOv As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Genral_OutlookIntegration")
            AddSettingToGroup(groupOv, SettingEnum.Outlook_ShowAddin)
            AddSettingToGroup(groupOv, SettingEnum.OpenEmailInSMWhenOpenedIn)
            sectionOfficeIntegration.AddGroup(groupOv)

            Dim groupEmailDispatching As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SettingsForEmails")
            ' The mail queue timings and entry counters are placed here, while the mail server
            ' address, port and credentials are in the section built further down.
            AddSettingToGroup(groupEmailDispatching, SettingEnum.DaysForArchiveMailProcessResults)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.SMTPServer_SysNotificationEmail)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Smtp_TimeOutQueue)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Smtp_NotEmptyPause)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.SmtpNull_CheckStatusInterval)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Smtp_NumberEntriesSent)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Smtp_NumberEntriesReceived)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.DN_RealLinksForUseingInEmails)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Email_CreateEmailNotificationWhenSentToExtAddForInntAndExtUsers)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Email_InternalAddressesAllowSettingForCcOrBcc)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Email_ExternalAddressesAutoSetAsCcOrBccForInternalUsers)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Email_ExternalAddressesAllowSettingForCcOrBcc)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.SMTPServer_EnvelopeLinkInEMail)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Invoice_SendConfirmationForReceivedMail)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.InfoInEmails_SendDNOutlook)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.InfoInEmails_SendDNMobile)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.ErrorExceptionEmailSendBackups)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.Email_ConvertNonSupportedFilesToPDFWhenSent)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.ForwardDocsToAnswer_SendWithPreviousSent)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.NoteMail_AttachOriginalDocumentAsZIPFile)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.LicenseService_ServiceAccount)
            AddSettingToGroup(groupEmailDispatching, SettingEnum.LicenseService_ServiceAccountPassword)
            sectionOfficeIntegration.AddGroup(groupEmailDispatching)

            Dim groupDailyMail As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_DailyMail")
            AddSettingToGroup(groupDailyMail, SettingEnum.DailyMail_ShowImportAfterSorting)
            AddSettingToGroup(groupDailyMail, SettingEnum.DailyMail_ShowCorrespondanceAfterSorting)
            sectionOfficeIntegration.AddGroup(groupDailyMail)

            folder.AddSection(sectionOfficeIntegration)


            If HasLicense(Model.License.LicenseType.DistributedDelivery) Then
                Dim sectionUpdate As New Section(Provider, SectionEnum.GeneralFolder_UpdateInfo, "@Setting_UpdateInfo")
                Dim groupUpdate As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Setting_UpdateInfo")

                AddSettingToGroup(groupUpdate, SettingEnum.LatestVersion)
                AddSettingToGroup(groupUpdate, SettingEnum.UpdateVersions_UrlForAllUsers)
                AddSettingToGroup(groupUpdate, SettingEnum.UrlForDownLoadTheLatestVersion)
                sectionUpdate.AddGroup(groupUpdate)
                folder.AddSection(sectionUpdate)
            End If


            ' Three groups follow: validation of electronic signing, then the electronic-signature
            ' steps, then the digital-signature steps and their skip switches.
            Dim sectionElectronicSigning As New Section(Provider, SectionEnum.GeneralFolder_ElectronicSigning, "@Sign_ElectronicSigning")

            Dim groupElectronicSigning As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Sign_ElectronicSigning")
            AddSettingToGroup(groupElectronicSigning, SettingEnum.Sign_RequreValidationOfElectronicSigning)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.Sign_ShowOnlyProblemsInValidation)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.Sign_ValidateDocument_WhenDocumentIsCheck_In)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_ValidationOfSignatures)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_CRLCheck)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_OCSPCheck)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_SearchPdfInCertificate)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_ValidationPeriod)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.Sign_PosibilityToBeConfiguredMainSigner)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.NemID_OnlyPublicServiceProvideIsAviable)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.SignerPDFReader_PADESValidation)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.ForceSignsInDocWhichWasPartSignedWhenItWasFirstCheckIn)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.Sign_DontConvertAttachToPDF_ForEbooksIntegration)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.IntegrateEDocs_RequireCVRCheck)
            AddSettingToGroup(groupElectronicSigning, SettingEnum.DK_InternationalCVROrContactNumber)

            sectionElectronicSigning.AddGroup(groupElectronicSigning)

            Dim OGroupElectronicSignatures As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_ElectronicSignatures")
            AddSettingToGroup(OGroupElectronicSignatures, SettingEnum.ElectronicSignatures_FirstStep)
            AddSettingToGroup(OGroupElectronicSignatures, SettingEnum.ElectronicSignatures_SecondStep)
            AddSettingToGroup(OGroupElectronicSignatures, SettingEnum.ElectronicSignatures_ThirdStep)
            AddSettingToGroup(OGroupElectronicSignatures, SettingEnum.ElectronicSignatures_FourthStep)

            sectionElectronicSigning.AddGroup(OGroupElectronicSignatures)

            Dim OGroupDigitalSignatures As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_DigitalSignatures")
            AddSettingToGroup(OGroupDigitalSignatures, SettingEnum.DigitalSignatures_FirstStep)
            AddSettingToGroup(OGroupDigitalSignatures, SettingEnum.DigitalSignatures_SecondStep)
            AddSettingToGroup(OGroupDigitalSignatures, SettingEnum.DigitalSignatures_ThirdStep)
            AddSettingToGroup(OGroupDigitalSignatures, SettingEnum.DigitalSignatures_SkipCreateExternalDigitalSignature)
            AddSettingToGroup(OGroupDigitalSignatures, SettingEnum.DigitalSignatures_SkipCreateInternalDigitalSignature)
            sectionElectronicSigning.AddGroup(OGroupDigitalSignatures)

            folder.AddSection(sectionElectronicSigning)

            Dim sectionCVR As New Section(Provider, SectionEnum.GeneralFolder_CVR, "@general_CVR")
            Dim groupCVR As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@general_CVR")
            AddSettingToGroup(groupCVR, SettingEnum.CVR_Current_RecipientSetting)
            AddSettingToGroup(groupCVR, SettingEnum.CVR_Setting_Suffix_Mode)
            AddSettingToGroup(groupCVR, SettingEnum.CVR_Setting_Suffix)
            sectionCVR.AddGroup(groupCVR)
            folder.AddSection(sectionCVR)

            ' This section's enum has the TaskFolder prefix but the section is added to the
            ' General folder. GetParentsBySettingId therefore reports FolderEnum.General for its
            ' settings.
            Dim sectionSMTP As New Section(Provider, SectionEnum.TaskFolder_SMTP, "@Settings_EmailServer")
            Dim groupServerSMTP As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@SettingGroup_Smtp")
            AddSettingToGroup(groupServerSMTP, SettingEnum.ExternalRecipientSetting)
            AddSettingToGroup(groupServerSMTP, SettingEnum.SMTPServer_SMTPServerURL)
            AddSettingToGroup(groupServerSMTP, SettingEnum.SMTPServer_Port)
            AddSettingToGroup(groupServerSMTP, SettingEnum.SMTPServer_AccountIsTheSameAsLSP)
            AddSettingToGroup(groupServerSMTP, SettingEnum.SMTPServer_UserName)
            AddSettingToGroup(groupServerSMTP, SettingEnum.SMTPServer_Password)
            AddSettingToGroup(groupServerSMTP, SettingEnum.Test_Email_After_Each_SMTP_Change)
            AddSettingToGroup(groupServerSMTP, SettingEnum.i2p_UserPassword)
            sectionSMTP.AddGroup(groupServerSMTP)

            ' The modern-authentication group goes into the same section as the mail server group
            ' instead of getting a section of its own.
            Dim groupModernAuthentication As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Setting_ModernAuthentication")
            AddSettingToGroup(groupModernAuthentication, SettingEnum.DNWEAuthenticationService_ApiKey)
            AddSettingToGroup(groupModernAuthentication, SettingEnum.DNWEAuthenticationService_ServerUrl)
            AddSettingToGroup(groupModernAuthentication, SettingEnum.DNWE_Authentication_ClientID)
            sectionSMTP.AddGroup(groupModernAuthentication)
            folder.AddSection(sectionSMTP)

            ' This label is plain text, without the leading @ that the other label keys use.
            Dim sectionEntraId As New Section(Provider, SectionEnum.GeneralFolder_EntraId, "Entra ID")
            Dim groupEntraId As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "Entra ID")
            AddSettingToGroup(groupEntraId, SettingEnum.OneDrive_ClientId)
            AddSettingToGroup(groupEntraId, SettingEnum.OneDrive_ClientSecret)
            AddSettingToGroup(groupEntraId, SettingEnum.OneDrive_TenantId)
            AddSettingToGroup(groupEntraId, SettingEnum.OneDrive_RedirectUri)
            AddSettingToGroup(groupEntraId, SettingEnum.MsGraph_UseAppPermissions)
            sectionEntraId.AddGroup(groupEntraId)
            folder.AddSection(sectionEntraId)


            ' The hidden section is added last. Its settings are in Folders and in the shared
            ' dictionary, under SectionEnum.Unvisible.
            Dim sectionInvisible As Section = CreateHiddenSection()
            ' CreateHiddenSection always returns a newly created Section, so this check always
            ' passes and the hidden section is the last one added to the General folder.
            If sectionInvisible IsNot Nothing Then folder.AddSection(sectionInvisible)
            ' The whole General folder, hidden section included, is offered to FoldersAddFolder in
            ' one step, and its settings count is taken over every section added above.
            FoldersAddFolder(folder)
        End Sub

        ''' <summary>
        ''' Builds a folder with a single section holding two groups. CreateAllSettings calls it
        ''' fourth, after CreateWorkflowFolder, even though it is defined earlier here.
        ''' </summary>
        Private Sub CreateOutlookFolder()
            Dim folder As New Folder(Provider, FolderEnum.Outlook, "@Settings_ImportSettings")

            Dim sectionGeneral As New Section(Provider, SectionEnum.OutlookFolder_General, "@SettingItem_General")

            Dim groupScanMail As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@scanmail_ScanNoteMailSetting")
            AddSettingToGroup(groupScanMail, SettingEnum.NoteMail_ListOfMailBoxNotOrUsers)
            AddSettingToGroup(groupScanMail, SettingEnum.ImportAllFoldersFromMainInboxOutlook)
            AddSettingToGroup(groupScanMail, SettingEnum.NoteMail_APIImportMailboxes)

            sectionGeneral.AddGroup(groupScanMail)

            Dim groupDocumentSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_DocumentSettings")
            AddSettingToGroup(groupDocumentSettings, SettingEnum.NoteMail_Metadata)
            AddSettingToGroup(groupDocumentSettings, SettingEnum.ExtraMetadata_NumberOfAvailableMetadatas)
            AddSettingToGroup(groupDocumentSettings, SettingEnum.NoImportOnlyAttachedFiles)
            AddSettingToGroup(groupDocumentSettings, SettingEnum.MinFileSizeForAddInfoInImportFromEmail)

            sectionGeneral.AddGroup(groupDocumentSettings)
            folder.AddSection(sectionGeneral)
            FoldersAddFolder(folder)
        End Sub

        ''' <summary>
        ''' Builds the Task folder: an e-mail section with three groups and a system-info section.
        ''' The system-info section holds the recipient list and disk-space threshold that
        ''' SystemInfoAdminsGetEmailsString and SystemInfoAdminsGetMinFreeDiskSpace read later.
        ''' </summary>
        Private Sub CreateTaskFolder()

            Dim folder As New Folder(Provider, FolderEnum.Task, "@SettingItem_Notification")


            Dim sectionEMail As New Section(Provider, SectionEnum.TaskFolder_Email, "@SettingGroup_EMailsGroup")

            Dim groupEmailStatistic As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Setting_Notification_Status")
            AddSettingToGroup(groupEmailStatistic, SettingEnum.SendStatus)
            sectionEMail.AddGroup(groupEmailStatistic)

            Dim groupOverdueEmail As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SettingsForOverdueTaskReminders")
            AddSettingToGroup(groupOverdueEmail, SettingEnum.SendEmailReminder_IntervalDO)
            AddSettingToGroup(groupOverdueEmail, SettingEnum.SendEmailReminder_GroupToAddIn)
            AddSettingToGroup(groupOverdueEmail, SettingEnum.SendEmailReminder_GroupGetReminders)
            AddSettingToGroup(groupOverdueEmail, SettingEnum.SendEmailReminder_AddITInTask)
            sectionEMail.AddGroup(groupOverdueEmail)

            Dim groupNotification As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@setting_SettingsForNotification")
            AddSettingToGroup(groupNotification, SettingEnum.Notification_ExtraText)
            AddSettingToGroup(groupNotification, SettingEnum.Notification_ExtraLink)
            AddSettingToGroup(groupNotification, SettingEnum.SendForUpdatedCheckInOutDocumentStatements)
            AddSettingToGroup(groupNotification, SettingEnum.SendNotificationStatementsForReadDocuments)
            AddSettingToGroup(groupNotification, SettingEnum.NotificationService_SendTime)
            sectionEMail.AddGroup(groupNotification)

            folder.AddSection(sectionEMail)

            Dim sectionSystemInfo As New Section(Provider, SectionEnum.SystemInfo_SystemInfo, "@Settings_SystemInfo")
            Dim groupSystemInfo As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_SystemInfo")
            AddSettingToGroup(groupSystemInfo, SettingEnum.SystemInfo_RecepientsOfEmails)
            AddSettingToGroup(groupSystemInfo, SettingEnum.SystemInfo_DiskFreeSpaceStatementMBytes)
            sectionSystemInfo.AddGroup(groupSystemInfo)

            folder.AddSection(sectionSystemInfo)
            FoldersAddFolder(folder)
        End Sub

        ''' <summary>
        ''' Holds a single setting in a single group. If the license filters that setting out,
        ''' FoldersAddFolder drops the whole folder.
        ''' </summary>
        Private Sub CreateWorkflowFolder()
            'Workflow settings
            Dim folder As New Folder(Provider, FolderEnum.WorkFlow, "@Workflow_WorkflowSettings")
            Dim sectionWorkFlow As New Section(Provider, SectionEnum.WorkFlowFolder_General, "@Workflow_WorkflowGeneralSettings")

            Dim groupWorkFlow As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Workflow_WorkflowGeneralSettings")
            AddSettingToGroup(groupWorkFlow, SettingEnum.NumberDaysBackShownInWorkflowExplorer)
            sectionWorkFlow.AddGroup(groupWorkFlow)
            folder.AddSection(sectionWorkFlow)
            FoldersAddFolder(folder)

        End Sub

        ''' <summary>
        ''' One section with one group. MobileApp_AllowLoginManyTime is added here, and
        ''' API_iPhone_LoginOnRestart reads that same setting from storage without going through the
        ''' shared dictionary.
        ''' </summary>
        Private Sub CreateMobileSettingsFolder()
            Dim folder As New Folder(Provider, FolderEnum.Mobile, "@General_MobileSettings")
            Dim sectionMobileGeneral As New Section(Provider, SectionEnum.MobileFolder_General, "@SettingItem_General")
            Dim groupMobileSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_MobileSettings")
            AddSettingToGroup(groupMobileSettings, SettingEnum.MobileApp_ServerAddress)
            AddSettingToGroup(groupMobileSettings, SettingEnum.MobileApp_AllowLoginManyTime)
            AddSettingToGroup(groupMobileSettings, SettingEnum.MobileApp_NumbersOfAttemptsBeforeLockoutFromAccount)
            AddSettingToGroup(groupMobileSettings, SettingEnum.Caches_MaximumSizeOfCacheInMB)
            AddSettingToGroup(groupMobileSettings, SettingEnum.DEL_Active)
            AddSettingToGroup(groupMobileSettings, SettingEnum.MobileApp_TimeoutReloadPreview)
            sectionMobileGeneral.AddGroup(groupMobileSettings)
            folder.AddSection(sectionMobileGeneral)
            FoldersAddFolder(folder)
        End Sub

        ''' <summary>
        ''' Three sections: general, notification service, and security with a second authentication
        ''' group. DNWENotificationService_SendTime, added in the notification section, is the
        ''' setting DNWENotificationSendTime reads.
        ''' </summary>
        Private Sub CreateDNWESettingsFolder()
            Dim folder As New Folder(Provider, FolderEnum.DNWE, "@General_DNWESettings")
            Dim sectionDNWEGeneral As New Section(Provider, SectionEnum.DNWEFolder_General, "@SettingItem_General")
            Dim groupDNWESettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_DNWESettings")
            AddSettingToGroup(groupDNWESettings, SettingEnum.DNWE_ActiveAdminURL)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Folder_Window_AllowUploadEDocFiles)
            AddSettingToGroup(groupDNWESettings, SettingEnum.LanguageToDisplay)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveField)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForRepresentative_DropDown)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_AutoCheckOnDeadline)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForRepresentative_TextBox)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_AutoCheckForRepresentative_Dropdown)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_AutoCheckForRepresentative_TextBox)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForOutgoingDocCount)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForOutgoingPastDocCount)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForFreeTextCount)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForIncomingDocCount)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Onward_ActiveFieldForIncomingPastDocCount)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Allow_DNWE_Basket)
            AddSettingToGroup(groupDNWESettings, SettingEnum.DNWE_GenerateCopyOfXML)
            AddSettingToGroup(groupDNWESettings, SettingEnum.Agenda_SystemInvite_AllowForward)
            AddSettingToGroup(groupDNWESettings, SettingEnum.AllowAccessToMailBoxExternalUsersViaWebExAndSMS)
            AddSettingToGroup(groupDNWESettings, SettingEnum.DNWE_Language_OtherLanguage)
            AddSettingToGroup(groupDNWESettings, SettingEnum.DNWE_OneDrive_Sync_FolderURL)
            sectionDNWEGeneral.AddGroup(groupDNWESettings)
            folder.AddSection(sectionDNWEGeneral)

            Dim sectionDNWENotificationService As New Section(Provider, SectionEnum.DNWEFolder_NotificationService, "@Settings_DNWENotificationService")
            Dim groupDNWENotificationsPublishedDoc As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_NotificationsForPublishedDocs")
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.DNWE_NS_UseShortDescriptionAllDocsToBePublished)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.DNWENotificationService_SendTime)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.DNWE_NS_IncludeInEmailTextShortDescriptionTitleOfDocsToBePublished)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.Agenda_NotInternalParticipants_CreateArchiveCopyOnPublishAgenda)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.Discussion_InternalParticipants_CreateArchiveCopyOnPublishAgenda)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.PublishedAgendas_Number_DaysAfterCaseIsAutomaticArchived)
            AddSettingToGroup(groupDNWENotificationsPublishedDoc, SettingEnum.PublishedAgendas_DaysBeforeMeetingToReminderAttendee)
            sectionDNWENotificationService.AddGroup(groupDNWENotificationsPublishedDoc)
            Dim groupDNWENotificationsDiscussions As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_NotificationsForDiscussions")
            AddSettingToGroup(groupDNWENotificationsDiscussions, SettingEnum.Discussion_NumberDaysRemains_ToSendNotificationThePollExpires)
            AddSettingToGroup(groupDNWENotificationsDiscussions, SettingEnum.Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated)
            AddSettingToGroup(groupDNWENotificationsDiscussions, SettingEnum.Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated_External)
            AddSettingToGroup(groupDNWENotificationsDiscussions, SettingEnum.Discussion_SendMeeting_WhenAllParticipantsHaveVoted)
            AddSettingToGroup(groupDNWENotificationsDiscussions, SettingEnum.Agenda_NotInternalParticipants_RemoveAccessOnPublishAgenda)

            sectionDNWENotificationService.AddGroup(groupDNWENotificationsDiscussions)
            folder.AddSection(sectionDNWENotificationService)

            Dim sectionSecurity = New Section(Provider, SectionEnum.DNWEFolder_Security, "@Sign_Security")
            Dim groupSecurity As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Sign_Security")
            AddSettingToGroup(groupSecurity, SettingEnum.Security_SendBlockSessionAndIPEmail)
            AddSettingToGroup(groupSecurity, SettingEnum.FailedAttemptsForCaptchaIsDisplayd)
            AddSettingToGroup(groupSecurity, SettingEnum.MobileApp_AllowLoginsFromMoreThanOneIPAddress)
            AddSettingToGroup(groupSecurity, SettingEnum.UsersSettings_FailedLoginAttemptsBeforeLockout)
            AddSettingToGroup(groupSecurity, SettingEnum.UsersSettings_TimeoutInMinutesToReEnableUserAccountAfterLockout)
            AddSettingToGroup(groupSecurity, SettingEnum.UsersSettings_MinutesLockedAccountVisible)
            AddSettingToGroup(groupSecurity, SettingEnum.SMS_AllowLongInactivityPeriodInDNWEAttempts)
            AddSettingToGroup(groupSecurity, SettingEnum.MobileApp_AllowOneClickLogin)
            sectionSecurity.AddGroup(groupSecurity)

            Dim groupAuthentication As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Settings_Authentication")
            AddSettingToGroup(groupAuthentication, SettingEnum.DNWEAuthentication_RequireEmailWhenLogin)
            AddSettingToGroup(groupAuthentication, SettingEnum.DNWEAuthentication_RequirePhoneWhenLogin)
            AddSettingToGroup(groupAuthentication, SettingEnum.DNWEAuthentication_OnDemandAskForEmailOrPhone)
            AddSettingToGroup(groupAuthentication, SettingEnum.DNWEAuthentication_RegisterNemID_UseWS)

            sectionSecurity.AddGroup(groupAuthentication)
            folder.AddSection(sectionSecurity)

            FoldersAddFolder(folder)
        End Sub

        ''' <summary>
        ''' Repeats the three-module test made by CreateAllSettings, so even when called on its own
        ''' it adds no folder unless at least one of the agenda modules is licensed.
        ''' </summary>
        Private Sub CreateAgendaFolder()
            If HasLicense(Model.License.LicenseType.AgendaServer) OrElse HasLicense(Model.License.LicenseType.AgendaClient) OrElse HasLicense(Model.License.LicenseType.AgendaExternalUsers) Then
                Dim folder As New Folder(Provider, FolderEnum.Agenda, "@Agenda_Group_Agenda")
                ' All three sections are created empty up front and filled below. The general
                ' section uses SectionEnum.Agenda_Template together with the general label key.
                Dim sectionGeneral As New Section(Provider, SectionEnum.Agenda_Template, "@SettingItem_General")
                Dim sectionInternal As New Section(Provider, SectionEnum.Agenda_Internal, "@General_Internal")
                Dim sectionExternal As New Section(Provider, SectionEnum.Agenda_External, "@External_External")

                Dim groupAgendaInternal As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_Internal")
                Dim groupAgendaExternal As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@External_External")

                ' This setting additionally needs the AgendaExternalUsers module.
                If HasLicense(Model.License.LicenseType.AgendaExternalUsers) Then
                    AddSettingToGroup(groupAgendaInternal, SettingEnum.LicenseService_AvailabeRecipientExternalCases)
                End If
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_DefaultRole)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_MinimumRole)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_Default_EmailReminders_DaysAdvance)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_Default_SMSReminders_DaysAdvance)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_Default_AppNotifications_DaysAdvance)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_Allow_Default_CommentInCalendar)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_LocationBuilding)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_LocationRoom)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_LocationStreet)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_LocationArea)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_LocationCity)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.AgendaInternal_ShowTime)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_AllowRepeats)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_AllowDeadLine)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_AllowSelectLocationAttendees)
                AddSettingToGroup(groupAgendaInternal, SettingEnum.Agenda_InternalParticipants_EnterLocationSeparateWhenAddParticipant)
                sectionInternal.AddGroup(groupAgendaInternal)

                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_DefaultRole)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_MinimumRole)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_Default_EmailReminders_DaysAdvance)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_Default_SMSReminders_DaysAdvance)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_Default_AppNotifications_DaysAdvance)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_Allow_Default_CommentInCalendar)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationBuilding)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationRoom)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationStreet)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationArea)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationCity)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.AgendaExternal_ShowTime)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_AllowRepeats)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_AllowDeadLine)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_AllowSelectLocationAttendees)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_EnterLocationSeparateWhenAddParticipant)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_DefaultAddRoom)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationZipCode)
                AddSettingToGroup(groupAgendaExternal, SettingEnum.Agenda_ExternalParticipants_LocationCountry)
                sectionExternal.AddGroup(groupAgendaExternal)

                ' The general section receives five groups, in this order: general, PDF conversion
                ' of attachments, alerts, explorer, and notifications for published agendas.
                Dim groupGeneralSettings As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@general_general")
                AddSettingToGroup(groupGeneralSettings, SettingEnum.Agenda_Allow_Comment_In_Calendar)

                sectionGeneral.AddGroup(groupGeneralSettings)

                Dim groupAgendaConvertAttachmentsToPDF As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Agenda_ConvertAttachmentesToPDF")
                AddSettingToGroup(groupAgendaConvertAttachmentsToPDF, SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaPoint)
                AddSettingToGroup(groupAgendaConvertAttachmentsToPDF, SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment)
                AddSettingToGroup(groupAgendaConvertAttachmentsToPDF, SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_Discussion)
                AddSettingToGroup(groupAgendaConvertAttachmentsToPDF, SettingEnum.Assignment_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment)
                sectionGeneral.AddGroup(groupAgendaConvertAttachmentsToPDF)

                Dim groupAgendaAlerts As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@Alert_Alerts")
                AddSettingToGroup(groupAgendaAlerts, SettingEnum.Agenda_ParticipatingAddedToDiscussion_CreateVoteReminder)
                AddSettingToGroup(groupAgendaAlerts, SettingEnum.Agenda_ParticipatingAddedToDiscussion_CreateCommentReminder)
                AddSettingToGroup(groupAgendaAlerts, SettingEnum.Agenda_AddAgendaPoint_CreateTopicFollowUpReminder)
                AddSettingToGroup(groupAgendaAlerts, SettingEnum.Agenda_AddPostponedTask_CreateTaskFollowUpReminder)
                sectionGeneral.AddGroup(groupAgendaAlerts)

                Dim groupExplorer As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@general_explorer")
                AddSettingToGroup(groupExplorer, SettingEnum.Agenda_TaskOwner_ShowArchivedItemsInTaskExplorer)
                sectionGeneral.AddGroup(groupExplorer)

                Dim groupNotificationsPublishedAgendas As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@NotificationsPublishedAgendas")
                AddSettingToGroup(groupNotificationsPublishedAgendas, SettingEnum.PublishedAgenda_SendReminder)

                sectionGeneral.AddGroup(groupNotificationsPublishedAgendas)
                ' Sections are listed as General, Internal, External.
                folder.AddSection(sectionGeneral)
                folder.AddSection(sectionInternal)
                folder.AddSection(sectionExternal)
                ' As with the other builders, the folder is dropped when none of its three
                ' sections kept a setting after license filtering.
                FoldersAddFolder(folder)
            End If
        End Sub

#Region "Add Setting to Groups and Dictionary"
        ''' <summary>
        ''' An obsolete setting is reported as a debug exception but is still added if the license
        ''' allows it.
        ''' </summary>
        Private Function AddSettingToGroup(ByRef group As Setting.Group, settingItem As SettingEnum) As Boolean
            ' group is ByRef but never reassigned here, so the caller's variable is left
            ' unchanged. A Nothing group means nothing is added and False is returned.
            If group Is Nothing Then Return False
            ' The debug report gives both the enum name and its numeric value. The False argument
            ' is passed on as given, and execution continues to the license check either way.
            If Setting.Values.IsSettingObsolete(settingItem) Then LogException.ThrowDebugExceptionFromClient(Provider, String.Format("ZKV Say: there is debug exception: trying to add obsolete setting {0} ({1})", settingItem.ToString(), CInt(settingItem).ToString()), False)

            ' Only the Allow bit of the result is tested, so a result combining Allow with other
            ' flags still adds the setting. Without that bit the setting is left out of both the
            ' group and the shared dictionary.
            If (Values.GetAllowedAction(License, settingItem) And Values.ActionAllowedResult.Allow) <> Values.ActionAllowedResult.Allow Then Return False

            ' GetSettingAlias supplies the display label. Together with the fallback on the next
            ' line, no Setting created on this path gets an empty label.
            Dim label As String = Values.GetSettingAlias(settingItem)
            ' With no alias, the label falls back to the enum member name.
            If String.IsNullOrEmpty(label) Then label = settingItem.ToString()
            ' A New expression never yields Nothing, so the test on the next line always passes
            ' and control always goes on to the second overload.
            Dim objSetting As New Setting.Setting(Provider, settingItem, label)
            If objSetting IsNot Nothing Then Return AddSettingToGroup(group, objSetting)
            Return False
        End Function

        ''' <summary>
        ''' The group always gets this new Setting object. The shared dictionary keeps whichever
        ''' object was registered first for the key. After a second Settings instance, the group's
        ''' object and AllSettings(key) can be different objects.
        ''' </summary>
        Private Function AddSettingToGroup(ByRef group As Setting.Group, setting As Setting.Setting) As Boolean
            If group Is Nothing OrElse setting Is Nothing Then Return False
            ' Called only from the first overload in the shown code. The setting is put in the
            ' group before the shared dictionary is tried, so the group receives it whether or not
            ' the key was already registered.
            group.AddSetting(setting)
            AddSettingToAll(setting)
            Return False
        End Function

        ''' <summary>
        ''' Every hidden setting goes through the same license filter in AddSettingToGroup as the
        ''' visible ones. AddCompleteInvisibleSettings, by contrast, registers its keys with no
        ''' check.
        ''' </summary>
        Private Function CreateHiddenSection() As Section
            Dim section As New Section(Provider, SectionEnum.Unvisible, "@General_Invisible")    'Settings, which visibility=false
            Dim invisibleGroup As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_HiddenSetting")
            AddSettingToGroup(invisibleGroup, SettingEnum.AutomaticSearchPanelInOfficeIsOpened)
            AddSettingToGroup(invisibleGroup, SettingEnum.ArchiveDB_FinishProcess)
            AddSettingToGroup(invisibleGroup, SettingEnum.BackupSettings_LastDateTimeBackup)
            AddSettingToGroup(invisibleGroup, SettingEnum.IndexComponent_CountOfIndexSearchService)
            AddSettingToGroup(invisibleGroup, SettingEnum.ABSettings_LastExecutionTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastDateAndTimeSystemMaintenance)
            AddSettingToGroup(invisibleGroup, SettingEnum.UserSetting_NumberOfViewsBeforeDetailsOpen)
            AddSettingToGroup(invisibleGroup, SettingEnum.ABSettings_TimeForLastUpdate)
            AddSettingToGroup(invisibleGroup, SettingEnum.EmailForService_LastExecution)
            AddSettingToGroup(invisibleGroup, SettingEnum.Error_Exception_EmailSender_LastExecution)
            AddSettingToGroup(invisibleGroup, SettingEnum.AutoReminder_LastTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.CrawlerStartedAfterDBUpdate)
            AddSettingToGroup(invisibleGroup, SettingEnum.Discard_IndexComponent_CalculateTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.Discard_SecretaryToDoListJob_LastTimeRan)
            AddSettingToGroup(invisibleGroup, SettingEnum.Discard_BatchProcessorJob_LastTimeRan)
            AddSettingToGroup(invisibleGroup, SettingEnum.Discard_CreateVoucherJob_LastTimeRan)
            AddSettingToGroup(invisibleGroup, SettingEnum.Outlook_LastTimeLogin)
            AddSettingToGroup(invisibleGroup, SettingEnum.UserModifyToAvoidALot)
            AddSettingToGroup(invisibleGroup, SettingEnum.Outlook_LastTimePassword)
            AddSettingToGroup(invisibleGroup, SettingEnum.SMTPServer_SSLCertificate)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_DateTimeUpdateCaughtSendEmailToAddress)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastExecutionTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastTimeExecutedInParallel)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastTimeRanError)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastTimeGotError)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastTimeCheckResourceUsage)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_IsRunning)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_ListOfSystemInfo)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_ListOfSystemError)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_OutOfDiskSpaceEmailSended)
            AddSettingToGroup(invisibleGroup, SettingEnum.Email_LastExecutionTime_ImportSystem_Mails)
            AddSettingToGroup(invisibleGroup, SettingEnum.Email_LastExecutionTime_ImportScanMail_Mails)
            AddSettingToGroup(invisibleGroup, SettingEnum.Geniesearch_Last_ImportDate)
            AddSettingToGroup(invisibleGroup, SettingEnum.Geniesearch_Imported_Contacts)
            AddSettingToGroup(invisibleGroup, SettingEnum.Geniesearch_Last_DeletedContactsCheckDate)
            AddSettingToGroup(invisibleGroup, SettingEnum.Server_InstallationGUID)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_ExceptionsEmailControlPanel)
            AddSettingToGroup(invisibleGroup, SettingEnum.ACS_LastDateTimeDeleteTokens)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_ExeprionForBackAsyncMethodForSaveDocumentsFiles)
            AddSettingToGroup(invisibleGroup, SettingEnum.DNWENotificationService_LastExecutionTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.Agenda_External_Email_Import_EmailID)
            AddSettingToGroup(invisibleGroup, SettingEnum.Agenda_InternalParticipants_DefaultAddRoom)
            AddSettingToGroup(invisibleGroup, SettingEnum.Conversion_SkipOldMsoffice)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_BeforeSofficeEmailSend)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_LastARSMSCheck)
            AddSettingToGroup(invisibleGroup, SettingEnum.DeactivateUsersWhenEndDateHadPassedComplateJobLastTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.ScanNateMail_CompanyAviationAuthorityLastExceptionSendingEmail)
            AddSettingToGroup(invisibleGroup, SettingEnum.LicenseService_LastDateMoreSMSAdded)
            AddSettingToGroup(invisibleGroup, SettingEnum.DigitalPost_DenmarkStartFromDateTime)
            AddSettingToGroup(invisibleGroup, SettingEnum.DigitalPost_DenmarkStartFromDateTimeOutlook)
            AddSettingToGroup(invisibleGroup, SettingEnum.SearchService_Indexing_LDAPUrl)
            AddSettingToGroup(invisibleGroup, SettingEnum.dtSearchIndexing_SpecialField)
            AddSettingToGroup(invisibleGroup, SettingEnum.ExecutionInNextJobIsStarted)
            AddSettingToGroup(invisibleGroup, SettingEnum.DeviationCaseCPR)
            AddSettingToGroup(invisibleGroup, SettingEnum.CurrentVersionNumber)
            AddSettingToGroup(invisibleGroup, SettingEnum.GeneralSearch_SearchProviderIsWorking)
            AddSettingToGroup(invisibleGroup, SettingEnum.AllowCribis_LastDateTimeCheck)
            AddSettingToGroup(invisibleGroup, SettingEnum.DigitalPost_LastDateForJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteDnWeServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteDnAPIServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteVPNServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteNoteMailServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteOutLookServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteDepositServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecutePublicAccessServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteInvoiceServiceJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteMapJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteSMSJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.SystemService_NextTimeExecuteVisualsJob)
            AddSettingToGroup(invisibleGroup, SettingEnum.NemID_CheckForValidation)
            AddSettingToGroup(invisibleGroup, SettingEnum.Sign_NemID_NumberProcesses)
            AddSettingToGroup(invisibleGroup, SettingEnum.Sign_NemID_StartFromSigningSession)

            ' The group is attached after it has been filled, and the section is returned for
            ' CreateGeneralFolder to add as the last section of the General folder.
            section.AddGroup(invisibleGroup)

            Return section
        End Function

        ''' <summary>
        ''' Gives a section with one group that nothing in the shown code ever fills. It is the
        ''' section GetParentsBySettingId skips.
        ''' </summary>
        Private Function CreateSearchResultSection() As Section
            Dim section As New Section(Provider, SectionEnum.GeneralFolder_SearchResult, "@General_SearchResult")    'Settings, for search result
            Dim groupSearchResult As New GartaNia.Fundamentals.Model.Setting.Group(Provider, "@General_SearchResult")

            section.AddGroup(groupSearchResult)

            Return section
        End Function


        ''' <summary>
        ''' These settings go into the shared dictionary without a group. They never show in any
        ''' folder and bypass the license check in AddSettingToGroup.
        ''' </summary>
        Private Sub AddCompleteInvisibleSettings()
            ' Built with empty labels because no folder displays these objects. Each one is
            ' registered only if its key is still free in the shared dictionary.
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.ContentLayout_MinimumSizeOfContentColumn2, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.LicenseService_InstallationAPIKey, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.LicenseService_InstallationId, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.Discard_SecretaryToDoListJob_IfProcessHasNotHandled, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.Discard_BatchProcessorJob_CountProcessesStartFromLastTimeRan, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.Discard_BatchProcessorJob_CountProcessIteration, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.Discard_Batch_Processor_Extend_Number_Of_Processes, String.Empty))
            AddSettingToAll(New Setting.Setting(Provider, SettingEnum.Discard_CreateVoucherJob_IfProcessHasNotHandled, String.Empty))


            ' Provider must not be Nothing here. Only one pair of install URL settings is
            ' registered per call, chosen by LoggedUserUsed. The other pair is registered only if
            ' some instance is built with the opposite value.
            If Provider.LoggedUserUsed Then
                ' These two registrations carry label keys even though they are added without a
                ' group, unlike the other entries in this method.
                AddSettingToAll(New Setting.Setting(Provider, SettingEnum.GUI_InstallURL_Office_Integration_FromSMDetail_UserName, "@DirEditing_OfficeDocs"))
                AddSettingToAll(New Setting.Setting(Provider, SettingEnum.GUI_InstallURL_Office_Integration_FromDocExp_UserName, "@DirEditing_OtherDocs"))
            Else
                AddSettingToAll(New Setting.Setting(Provider, SettingEnum.GUI_InstallURL_Office_Integration_FromSMDetail_UserIndependent, "@DirEditing_OfficeDocs"))
                AddSettingToAll(New Setting.Setting(Provider, SettingEnum.GUI_InstallURL_Office_Integration_FromDocExp_UserIndependent, "@DirEditing_OtherDocs"))
            End If
        End Sub


        ''' <summary>
        ''' Uses the field directly, not the AllSettings property, so registering a setting never
        ''' triggers LoadNew and never takes _AllSettingsLockObject.
        ''' </summary>
        Private Sub AddSettingToAll(setting As Setting.Setting)
            ' A key already present is left alone. The first Setting object registered for a key
            ' stays until ClearSettings or ReloadSettings.
            If setting Is Nothing OrElse _AllSettings.ContainsKey(setting.cpg) Then Exit Sub
            ' Any exception from Add is swallowed. The setting is then not registered, and
            ' whatever entry the dictionary already holds for the key stays.
            Try
                'thread Saveguard 
                _AllSettings.Add(setting.cpg, setting)
            Catch ex As Exception
                'this is rare thread probles but one per year for 2000+ customers is too much
            End Try
        End Sub


#End Region
#End Region
#End Region

        ''' <summary>
        ''' Does nothing; the tree is built only by the constructors.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Only the three listed settings are written; any other id returns without doing anything.
        ''' The date is stored as an OLE Automation double, whole days plus the time as a fraction,
        ''' so noon adds 0.5.
        ''' </summary>
        Public Shared Sub FixSettingsDateTimeAsTimeStamp(provider As Provider, setting As Setting.SettingEnum, dt As Date)
            ' Or evaluates all three comparisons, and the parentheses make = False apply to their
            ' combined result. Any one of the three ids therefore gets past this line, and every
            ' other id exits.
            If (setting = SettingEnum.ArchiveDB_FinishProcess Or
                setting = SettingEnum.BackupSettings_LastDateTimeBackup Or
                setting = SettingEnum.SystemService_LastDateAndTimeSystemMaintenance) = False Then Exit Sub
            ' The instance is built only for its side effect of registering the catalogue's
            ' settings in the shared dictionary before the lookup below.
            Dim settings As Model.Settings = New Model.Settings(provider)
            ' LoadNew is called with this method's provider and no preferences before the indexed
            ' lookup. Any reload that the lookup itself triggers would use SharedProvider instead.
            GartaNia.Fundamentals.Model.Setting.Value.LoadNew(provider, Nothing)
            ' The indexed lookup returns Nothing for an obsolete key, and the next line would then
            ' throw. The three accepted ids must therefore be non-obsolete settings.
            Dim settingObject As Setting.Setting = AllSettings(setting)
            ' These settings must hold a DoubleValue, or CType throws InvalidCastException.
            CType(settingObject.Value, DoubleValue)(TypeSetting.AdminSetting) = dt.ToOADate
            ' Save is called on the Value of the object the lookup returned. That object is either
            ' the one registered in the dictionary or, after a miss, a freshly built one.
            settingObject.Value.Save()
        End Sub

        ''' <summary>
        ''' Returns 0 when the value is missing, isn't a DoubleValue, or lies outside the open range
        ''' between MIN_DATE_2DIGIT_YEAR and MAX_REAL_DATE. Both bounds are excluded, so 0 means no
        ''' usable date.
        ''' </summary>
        Public Shared Function GetSettingOfDateAsDoubleValue(provider As Provider, setting As Setting.SettingEnum) As Double
            Dim ret As Double = 0
            ' Loaded by id through Value.LoadById, bypassing AllSettings, so this method takes no
            ' lock and never triggers LoadNew.
            Dim Value = GartaNia.Fundamentals.Model.Setting.Value.LoadById(provider, setting)
            If Value IsNot Nothing AndAlso TypeOf Value Is DoubleValue Then
                ' Both bounds are converted with ToOADate, the same encoding
                ' FixSettingsDateTimeAsTimeStamp writes, so stored timestamps compare directly
                ' against them as doubles.
                Dim minDateOADate As Double = GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR.ToOADate
                Dim maxDateOADate As Double = GartaNia.Fundamentals.General.MAX_REAL_DATE.ToOADate
                ret = CType(Value, DoubleValue)(TypeSetting.AdminSetting)
                If ret > minDateOADate AndAlso ret < maxDateOADate Then
                    Return ret
                Else
                    Return 0
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Returns 0 when the license key setting, the license or the BasicAdministrators module is
        ''' missing. Otherwise it returns the seat count and stores it in
        ''' LicenseService_CountConcurentUsers_Invisible only when the count changed.
        ''' </summary>
        Public Shared Function SynchronizeCountConcurentUsers(provider As Provider) As Integer


            ' The key setting is only tested for a non-Nothing result from the indexed lookup,
            ' which can trigger LoadNew. The license itself comes from License.GetLicense, not
            ' from SharedLicense or TryLoadLicense.
            If Settings.AllSettings(SettingEnum.LicenseService_LicenseKey) Is Nothing Then Return 0

            Dim typeCorrectLicenseKey As License.License.TypeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown
            Dim message As String = String.Empty
            ' typeCorrectLicenseKey and message are passed to GetLicense and never read afterwards
            ' by this method.
            Dim License As GartaNia.Fundamentals.Model.License.License = GartaNia.Fundamentals.Model.License.License.GetLicense(provider, typeCorrectLicenseKey, message)
            If License Is Nothing Then Return 0

            Dim licenseModuleEmploys As License.LicenseModule = License.GetLicenseModule(Model.License.LicenseType.BasicAdministrators)
            If licenseModuleEmploys Is Nothing Then Return 0
            ' Count is the base seat number of the BasicAdministrators module, before any
            ' time-limited seats are added.
            Dim NumberOfConcurencyUsers As Integer = licenseModuleEmploys.Count
            ' Called before the expiry check below, so the time-limited seats are added to
            ' whatever value the variable holds after this call.
            GartaNia.Fundamentals.Model.License.License.SQLExpressCheckLicenseForCountUsers(License, NumberOfConcurencyUsers)
            ' Time-limited seats are added when their expiry is near the extreme date or after
            ' today. With Count 10, CountWithExpire 5 and an expiry tomorrow, the result is 15.
            ' With an expiry today it is 10, because the test is strictly after today.
            If GartaNia.Fundamentals.Model.LicenseManager.License.IsDateNearExtremDate(licenseModuleEmploys.CountExpire) OrElse licenseModuleEmploys.CountExpire.Date > Date.Today Then
                NumberOfConcurencyUsers = NumberOfConcurencyUsers + licenseModuleEmploys.CountWithExpire
            End If

            Dim oldNumberOfConcurentUsers As Integer = 0
            ' Goes through the indexed lookup. A key missing from the dictionary yields a freshly
            ' built object, and an obsolete key yields Nothing.
            Dim settingCountConcurencyUsers As Setting.Setting = AllSettings(SettingEnum.LicenseService_CountConcurentUsers_Invisible)
            ' The value must be an IntegerValue, or CType throws. With no setting object, the old
            ' count stays 0, so any positive new count counts as changed.
            If settingCountConcurencyUsers IsNot Nothing Then oldNumberOfConcurentUsers = CType(settingCountConcurencyUsers.Value, IntegerValue)(TypeSetting.AdminSetting)
            ' Saving only on change avoids a write on every call.
            If NumberOfConcurencyUsers <> oldNumberOfConcurentUsers Then
                CType(settingCountConcurencyUsers.Value, IntegerValue)(TypeSetting.AdminSetting) = NumberOfConcurencyUsers
                settingCountConcurencyUsers.Value.Save()
            End If
            ' The computed count is returned whether or not it was saved on this call.
            Return NumberOfConcurencyUsers
        End Function

        'CRIS_INTEGRATION
        Public Shared Function ExtractAndSaveSettingsFromLicense(provider As Provider, inputtedLicenseKey As String, version As String) As ResultExtractAndSaveSettingsFromLicense
            ' The result is a flags value. A full save returns 12 (APIKeySuccess 4 Or
            ' InstallIdSuccess 8). A failure after the API key was saved returns Exception (64),
            ' not 4. When the license can't supply both values, nothing is saved and the result
            ' stays Unknown (0).
            Dim result As ResultExtractAndSaveSettingsFromLicense = ResultExtractAndSaveSettingsFromLicense.Unknown
            Try
                ' The three arguments are checked before anything else, so parsing the version and
                ' reading any stored setting only happen once provider, key and version text are
                ' all present.
                If provider Is Nothing OrElse String.IsNullOrEmpty(inputtedLicenseKey) OrElse String.IsNullOrEmpty(version) Then
                    Return ResultExtractAndSaveSettingsFromLicense.WrongArguments
                End If
                'версията на сървъра трябва да е лицензиращата се
                Dim versionOfServer As System.Version
                Try
                    ' System.Version needs two to four dot-separated numbers, such as 4.4 or
                    ' 4.4.1.0. A single number such as "4", or any text that is not a version,
                    ' throws and gives WrongVersion.
                    versionOfServer = New System.Version(version)
                Catch ex As Exception
                    'Тази грешка не трябва да се получава, освен ако някой друг извика услугата
                    Return ResultExtractAndSaveSettingsFromLicense.WrongVersion
                End Try
                ' A New expression either yields an object or throws, so after a successful parse
                ' this test does not fire.
                If versionOfServer Is Nothing Then Return ResultExtractAndSaveSettingsFromLicense.WrongVersion
                ' Worked cases: 4.3 and 3.9 return EarlyVersion, while 4.4, 4.10 and 5.0 go on.
                If versionOfServer.Major <= 4 AndAlso (versionOfServer.Major <> 4 OrElse versionOfServer.Minor < 4) Then
                    'ако сървърът е 4.4 и по-нова, само тогава прониква лиценза за подписване
                    'ако сървъра е 4.3 и по-стара версия, тогава лицензиращия се е от стар клиент (вече няма възможност)
                    Return ResultExtractAndSaveSettingsFromLicense.EarlyVersion
                End If

                ' Starts True and is cleared by any missing or invalid stored value. It is still
                ' True after the checks only when a GUID API key and a positive installation id
                ' are both stored.
                Dim setSettingsForLicense As Boolean = True
                Dim number As Integer = 0
                Dim LicenseService_InstallationAPIKey As String = String.Empty
                Dim settingLicenseService_InstallationAPIKey As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(provider, SettingEnum.LicenseService_InstallationAPIKey)
                If settingLicenseService_InstallationAPIKey IsNot Nothing Then LicenseService_InstallationAPIKey = settingLicenseService_InstallationAPIKey(TypeSetting.UserSetting, False)
                ' The stored API key only counts when it parses as a GUID.
                If String.IsNullOrEmpty(LicenseService_InstallationAPIKey) OrElse TextHelper.IsGuid(LicenseService_InstallationAPIKey) = False Then setSettingsForLicense = False
                Dim LicenseService_InstallationId As String = String.Empty
                ' The installation id is read only when the stored API key already passed its
                ' check; otherwise the flag is already False.
                If setSettingsForLicense = True Then
                    Dim settingLicenseService_InstallationId As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(provider, SettingEnum.LicenseService_InstallationId)
                    If settingLicenseService_InstallationId IsNot Nothing Then LicenseService_InstallationId = settingLicenseService_InstallationId(TypeSetting.UserSetting, False)
                    ' TryParse leaves number at 0 on failure, so text that isn't a positive
                    ' integer counts as missing.
                    If String.IsNullOrEmpty(LicenseService_InstallationId) = False Then Integer.TryParse(LicenseService_InstallationId, number)
                    If number <= 0 Then setSettingsForLicense = False
                End If
                ' The method stops without writing only when both stored values are valid. If
                ' either is missing or invalid, both are written again; for example, a valid GUID
                ' with an installation id of "0" rewrites both.
                If setSettingsForLicense = True Then Return ResultExtractAndSaveSettingsFromLicense.SettingsAlreadyExists

                Dim typeCorrectLicenseKey As License.License.TypeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown
                Dim message As String = String.Empty
                ' The key passed in is decrypted here. The stored LicenseService_LicenseKey
                ' setting is not read anywhere in this method.
                Dim license As GartaNia.Fundamentals.Model.License.License = GartaNia.Fundamentals.Model.License.License.GetLicenseByEncryptedLicenseKey(provider, inputtedLicenseKey, typeCorrectLicenseKey, message)
                Dim isNeedToCreateSettingWithAPIKey As Boolean = True
                ' A license that can't be decrypted, an empty GUID, or an installation id of 0 or
                ' less means nothing is saved.
                If license Is Nothing Then
                    isNeedToCreateSettingWithAPIKey = False
                Else
                    If license.APIKey = Guid.Empty Then isNeedToCreateSettingWithAPIKey = False
                    If license.InstallationId <= 0 Then isNeedToCreateSettingWithAPIKey = False
                End If
                If isNeedToCreateSettingWithAPIKey = True Then
                    ' Both values are saved as text. The installation id is converted with plain
                    ' ToString, without a format.
                    Dim apiKeyInString As String = license.APIKey.ToString
                    Dim installationIdInString As String = license.InstallationId.ToString
                    Try
                        Try
                            ' The API key is saved before the installation id. If the second save
                            ' fails, the key stays saved, and the next call finds no valid id and
                            ' writes both again.
                            GartaNia.Fundamentals.Model.Setting.Value.CreateValueNew(provider, SettingEnum.LicenseService_InstallationAPIKey, apiKeyInString, String.Empty).Save()
                            result = ResultExtractAndSaveSettingsFromLicense.APIKeySuccess
                        Catch ex1 As Exception
                            ' The inner handlers throw a new exception carrying only a fixed
                            ' message, so the text logged by the outer handler names the setting
                            ' that failed but not the original cause.
                            Throw New Exception("Exception Occured in process saving setting LicenseService_InstallationAPIKey (621)")
                        End Try
                        ' Blocks the calling thread for half a second between the two saves.
                        Threading.Thread.Sleep(500)
                        Try
                            GartaNia.Fundamentals.Model.Setting.Value.CreateValueNew(provider, SettingEnum.LicenseService_InstallationId, installationIdInString, String.Empty).Save()
                            result = result Or ResultExtractAndSaveSettingsFromLicense.InstallIdSuccess
                        Catch ex1 As Exception
                            Throw New Exception("Exception Occured in process saving setting LicenseService_InstallationId (622)")
                        End Try
                    Catch ex As Exception
                        ' The failure is logged with True as the last argument, while the two
                        ' informational lines below pass False.
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Format("Error in process save settings 621 and 622: {0}", ex.ToString), True)
                        Return ResultExtractAndSaveSettingsFromLicense.Exception
                    End Try
                    ' A failure while logging doesn't change the result.
                    Try
                        ' Guid.ToString gives 36 characters, so Substring keeps the last four, and
                        ' only those are logged.
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Format("CheckSettingsForSigningFromLicenseFor44AndHigher: APIKey = {0}", "****" & apiKeyInString.Substring(apiKeyInString.Length - 4)), False)
                        ' The installation id is logged in full, unlike the API key, of which only
                        ' the last four characters appear.
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Format("CheckSettingsForSigningFromLicenseFor44AndHigher: InstallationId = {0}", installationIdInString), False)
                    Catch ex2 As Exception
                        'do nothing, this is only for log
                    End Try
                End If
            Catch ex As Exception
                ' Catches failures outside the save blocks, such as while loading the stored
                ' values or decrypting the key, and returns Exception.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(provider, String.Format("Error: {0}", ex.ToString), True)
                Return ResultExtractAndSaveSettingsFromLicense.Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' After clearing, the next AllSettings read finds the dictionary empty and loads again.
        ''' Folder trees of existing instances keep their old Setting objects.
        ''' </summary>
        Public Shared Sub ClearSettings()
            ' The emptiness test runs before the lock is taken. When the dictionary is Nothing or
            ' already empty, only the value caches below are cleared.
            If _AllSettings IsNot Nothing AndAlso _AllSettings.Count > 0 Then
                SyncLock _AllSettingsLockObject
                    _AllSettings.Clear()
                End SyncLock
            End If

            ' Value.Clear, ClearResultOfLazyLoading and the debug trace run on every call, outside
            ' the lock and whether or not the dictionary was cleared.
            GartaNia.Fundamentals.Model.Setting.Value.Clear()
            Setting.Values.ClearResultOfLazyLoading()
            Debug_TrackClearOrReloadSettings("ClearSettings")
        End Sub

        Public Shared Sub ReloadSettings(userPreferences As GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences)
            ' This assigns a new dictionary instead of clearing the old one, so code still holding
            ' the previous dictionary keeps its entries.
            SyncLock _AllSettingsLockObject
                ' A new dictionary is assigned before LoadNew runs. The indexed getter waits on
                ' the same lock, so it cannot read the new dictionary while the load is still in
                ' progress.
                _AllSettings = New GartaNiaDictionary(Of SettingEnum, Setting.Setting)
                ' Uses SharedProvider and the preferences given. The parameterless overload passes
                ' Nothing for them.
                Setting.Value.LoadNew(SharedProvider, userPreferences)
                'this is only for Unit Test, in real work is execute in LoadNew
                If _AllSettings Is Nothing Then _AllSettings = New GartaNiaDictionary(Of SettingEnum, Setting.Setting)
            End SyncLock
            ' Unlike ClearSettings, this method does not call Value.Clear; only the lazy-loading
            ' results are cleared after the reload.
            Setting.Values.ClearResultOfLazyLoading()
            Debug_TrackClearOrReloadSettings("ReloadSettings")
        End Sub

        ''' <summary>
        ''' Writes only when the debug file exists. Any failure is swallowed, so tracking never
        ''' affects the caller.
        ''' </summary>
        Private Shared Sub Debug_TrackClearOrReloadSettings(methodName As String)
            Try
                If General.Debug_CheckExistsDebugFile("DEBUG_69931.txt") Then
                    ' The current stack trace is written next to the method name, so each clear or
                    ' reload in the debug file can be traced back to its caller.
                    Dim stackTrace As String = Environment.StackTrace
                    General.Debug_CheckExistsDebugFileAndTrackToIt(vbCrLf & methodName & vbCrLf & stackTrace, "DEBUG_69931.txt")
                End If
            Catch ex As Exception
                'silent Debug methods
            End Try
        End Sub

        Public Shared Sub ReloadSettings()
            ReloadSettings(Nothing)
        End Sub

        ''' <summary>
        ''' The setting must not be obsolete: for an obsolete key AllSettings returns Nothing and
        ''' .Value throws. A value that isn't a drop-down gives NotDefined.
        ''' </summary>
        Public Shared Function GetDropDownValue(setting As SettingEnum) As SettingDropDownItemNew
            Dim result As SettingDropDownItemNew
            ' AllSettings(setting) is looked up twice in this method. For a key not in the
            ' dictionary, each lookup builds a new Setting and registers its value again.
            If TypeOf AllSettings(setting).Value IsNot DropDownValueNew Then
                result = SettingDropDownItemNew.NotDefined
            Else
                ' The user layer is read, while GetStringValue reads the admin layer.
                result = CType(AllSettings(setting).Value, DropDownValueNew)(TypeSetting.UserSetting)
            End If
            Return result
        End Function

        ''' <summary>
        ''' Reads the admin layer. A value that isn't a StringValue gives an empty string.
        ''' </summary>
        Public Shared Function GetStringValue(setting As SettingEnum) As String
            ' Uses the same double lookup as GetDropDownValue. For an obsolete key the lookup
            ' gives Nothing and .Value throws here as well.
            If TypeOf AllSettings(setting).Value IsNot StringValue Then Return String.Empty
            Return CType(AllSettings(setting).Value, StringValue)(TypeSetting.AdminSetting)
        End Function

        'System info settings helper settings 
        Public Shared Function SystemInfoAdminsGetEmailsString([provider] As Provider, ByRef countCorrectAddresses As Integer) As String
            ' Entries are split on ';', trimmed, and kept only if they pass ValidateEmail. Three
            ' entries where one is empty and one fails validation give two addresses joined by a
            ' single ';' and a count of 2. On an exception, the count may already be above zero
            ' while the returned string is empty.
            countCorrectAddresses = 0
            If provider Is Nothing Then Return String.Empty
            Try
                Dim listString As String = String.Empty
                ' Read through Setting.Values.Get, not AllSettings. Apart from the Nothing check,
                ' provider is used only for logging a failure.
                Dim settingValue As Setting.Value = Setting.Values.Get(SettingEnum.SystemInfo_RecepientsOfEmails)
                If settingValue IsNot Nothing Then listString = settingValue(TypeSetting.UserSetting, False)
                If String.IsNullOrEmpty(listString) Then Return String.Empty
                Dim parts As String() = listString.Split(New Char() {";"c})
                If parts Is Nothing OrElse parts.Length = 0 Then Return String.Empty
                Dim addresses As New StringBuilder
                For Each subString In parts
                    ' Empty pieces, such as the one after a trailing ';', are skipped before
                    ' trimming. A piece made only of spaces is trimmed to empty and then left to
                    ' ValidateEmail to judge.
                    If String.IsNullOrEmpty(subString) Then Continue For
                    subString = subString.Trim
                    If Constants.Web.ValidateEmail(subString) = False Then
                        Continue For
                    End If
                    addresses.Append(subString & ";")
                    countCorrectAddresses = countCorrectAddresses + 1
                Next
                Dim listEmails As String = String.Empty
                If String.IsNullOrEmpty(addresses.ToString) = False Then listEmails = addresses.ToString
                listEmails = listEmails.Trim
                ' Removes the ';' appended after the last kept address.
                listEmails = listEmails.Trim(New Char() {";"c})
                Return listEmails
            Catch ex As Exception
                LogException.LogFromServer(provider, String.Format("Error in method SystemInfoAdminsGetEmailsString: {0}", ex.ToString), True)
            End Try
            Return String.Empty
        End Function
        ''' <summary>
        ''' Returns 0 when the setting is missing, empty or not an integer, or when reading it
        ''' throws.
        ''' </summary>
        Public Shared Function SystemInfoAdminsGetMinFreeDiskSpace([provider] As Provider) As Integer
            Dim settingValue As String = String.Empty
            Dim result As Integer = 0
            Try
                ' If Values.Get returns Nothing, indexing it throws, and the handler logs the
                ' error and returns 0.
                settingValue = Setting.Values.Get(SettingEnum.SystemInfo_DiskFreeSpaceStatementMBytes)(TypeSetting.UserSetting, False)
            Catch ex As Exception
                LogException.LogFromServer(provider, String.Format("SystemMonitor_CheckMinSQLSize:  get setting 676:  {0}", ex.ToString), True)
                Return result
            End Try
            ' "500" gives 500, while "500 MB" fails TryParse, which leaves result at 0.
            If String.IsNullOrEmpty(settingValue) = False Then Integer.TryParse(settingValue, result)
            Return result
        End Function
        ''' <summary>
        ''' Returns the admin-layer date of SystemService_LastExecutionChecklogTime, or MIN_DATE
        ''' when no DateValue is stored for it.
        ''' </summary>
        Public Shared Function SystemInfo_GetLastDateTimeCheck() As Date
            Dim value As Date = GartaNia.Fundamentals.General.MIN_DATE
            ' A missing value also fails the TypeOf test, so MIN_DATE is returned.
            If TypeOf Setting.Values.Get(SettingEnum.SystemService_LastExecutionChecklogTime) IsNot Setting.DateValue Then Return value
            ' Values.Get is called a second time for the cast, instead of reusing the value from
            ' the type test.
            Dim dateValue As Setting.DateValue = CType(Setting.Values.Get(SettingEnum.SystemService_LastExecutionChecklogTime), Setting.DateValue)
            value = dateValue(TypeSetting.AdminSetting)
            Return value
        End Function

        ''' <summary>
        ''' Returns the saved message id, or 0 in these cases: there are no valid recipients, the
        ''' user is missing or has no user name, or saving throws. Subject and body use the same
        ''' label.
        ''' </summary>
        Public Shared Function SystemInfoAdminsSendEmailAboutBlockedUser(provider As Provider, userId As Integer) As Integer
            Dim result As Integer = 0
            If provider Is Nothing Then Return result
            Try
                Dim countAddresses As Integer = 0
                ' countAddresses is filled but never read here; only the returned string decides
                ' whether to go on.
                Dim listAddresses As String = SystemInfoAdminsGetEmailsString(provider, countAddresses)
                If String.IsNullOrEmpty(listAddresses) = True Then Return result
                Dim user As Global.GartaNia.Fundamentals.Model.Users.User = Users.User.LoadById(provider, userId, False, False)
                If user Is Nothing OrElse String.IsNullOrEmpty(user.UserName) Then Return result
                Dim message As Email.EmailMessage = Email.EmailMessage.Create(provider)
                With message
                    ' The blocked-user and blocked-IP notices share Priority 50 and differ only in
                    ' CallerId, label key and the value substituted into the label.
                    .CallerId = Email.EmailMessage.Caller.BlockedUser
                    .To = listAddresses
                    .Subject = Label.GetLabel("@General_UserBlockedNotification", {user.UserName})
                    .Body = Label.GetLabel("@General_UserBlockedNotification", {user.UserName})
                    .Priority = 50
                    ' The return value of Save becomes EmailMessageId, which is read as the result
                    ' after the With block.
                    .EmailMessageId = .Save
                End With
                ' If Save throws, execution skips this line and result stays 0.
                result = message.EmailMessageId
            Catch ex As Exception
                LogException.LogFromServer(provider, String.Format("Error in method SystemInfoAdminsSendEmailAboutBlockedUser: {0}", ex.ToString), True)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same rules as the blocked-user message; an empty IP address also gives 0.
        ''' </summary>
        Public Shared Function SystemInfoAdminsSendEmailAboutBlockedIPAddress(provider As Provider, ipAddress As String) As Integer
            Dim result As Integer = 0
            ' Checked before the recipient list is read, so an empty address costs no setting
            ' lookup.
            If provider Is Nothing OrElse String.IsNullOrEmpty(ipAddress) = True Then Return result
            Try
                Dim countAddresses As Integer = 0
                Dim listAddresses As String = SystemInfoAdminsGetEmailsString(provider, countAddresses)
                If String.IsNullOrEmpty(listAddresses) = True Then Return result
                Dim message As Email.EmailMessage = Email.EmailMessage.Create(provider)
                With message
                    .CallerId = Email.EmailMessage.Caller.BlockedIPAddress
                    .To = listAddresses
                    .Subject = Label.GetLabel("@General_IPaddressBlockedNotification", {ipAddress})
                    .Body = Label.GetLabel("@General_IPaddressBlockedNotification", {ipAddress})
                    .Priority = 50
                    .EmailMessageId = .Save
                End With
                result = message.EmailMessageId
            Catch ex As Exception
                LogException.LogFromServer(provider, String.Format("Error in method SystemInfoAdminsSendEmailAboutBlockedIPAddress: {0}", ex.ToString), True)
            End Try
            Return result
        End Function
        'System info settings helper settings

        'CRIS_INTEGRATION
        <Flags>
        Public Enum ResultExtractAndSaveSettingsFromLicense As Integer
            ''' <summary>
            ''' Values are powers of two so results can be combined with Or. 12 means both
            ''' installation values were saved.
            ''' </summary>
            Unknown = 0
            ''' <summary>
            ''' Returned when provider is Nothing or the key or version text is empty.
            ''' </summary>
            WrongArguments = 1
            ''' <summary>
            ''' Returned alone when both stored values already pass their checks; nothing is
            ''' decrypted or written then.
            ''' </summary>
            SettingsAlreadyExists = 2
            APIKeySuccess = 4
            InstallIdSuccess = 8
            ''' <summary>
            ''' Returned when the version text cannot be parsed by System.Version.
            ''' </summary>
            WrongVersion = 16
            ''' <summary>
            ''' Returned for any version below 4.4.
            ''' </summary>
            EarlyVersion = 32
            [Exception] = 64
        End Enum

        ''' <summary>
        ''' Holds one instance for the process. It is replaced only when GetInstance is called with
        ''' reload True.
        ''' </summary>
        Private Shared _Intance As Settings

        ''' <summary>
        ''' reload = True replaces the cached instance, and firstTimeRelad = False skips the value
        ''' load. The instance has no folder tree, because the private constructor doesn't build
        ''' one.
        ''' </summary>
        Public Shared Function GetInstance(Optional ByVal reload As Boolean = False, Optional ByVal firstTimeRelad As Boolean = True) As Settings
            ' With a cached instance and reload False, firstTimeRelad is ignored and no load runs.
            If reload OrElse _Intance Is Nothing Then
                _Intance = New Settings()
                ' The load uses SharedProvider, the same provider the private constructor passes
                ' to the base class.
                If firstTimeRelad = True Then Setting.Value.LoadNew(SharedProvider, Nothing)
            End If
            Return _Intance
        End Function

        ''' <summary>
        ''' The private constructor never calls CreateAllSettings. An instance from GetInstance
        ''' therefore has Folders = Nothing and registers nothing in the shared dictionary.
        ''' GetParentsBySettingId on it always reports Unknown and empty labels.
        ''' </summary>
        Private Sub New()
            MyBase.New(SharedProvider)
        End Sub

        ''' <summary>
        ''' Only Yes counts as on, and the user layer is read.
        ''' </summary>
        Public ReadOnly Property UseSmartUserSearch() As Boolean
            Get
                ' Goes through the shared indexed lookup even though this is an instance property.
                ' The value must be a DropDownValueNew, or CType throws.
                Dim dropdownItemValue As SettingDropDownItemNew = CType(Settings.AllSettings(SettingEnum.IndexComponent_UseSmartUserSearch).Value, DropDownValueNew)(TypeSetting.UserSetting)
                If dropdownItemValue = SettingDropDownItemNew.Yes Then
                    Return True
                End If
                Return False
            End Get
        End Property
        Public ReadOnly Property GetSearchServiceURL() As String
            Get
                ' Reads the admin layer as text through the Value's two-argument indexer. This key
                ' is one of the hidden settings, registered only if the license allows it;
                ' otherwise every read is a miss that builds a new Setting.
                Return Settings.AllSettings(SettingEnum.SearchService_Indexing_LDAPUrl).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property
        Public ReadOnly Property dtSearchIndexing_SpecialField() As String
            Get
                ' Also a hidden-section setting, read from the admin layer in the same way.
                Return Settings.AllSettings(SettingEnum.dtSearchIndexing_SpecialField).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property
        Public ReadOnly Property GetCPRValidationException() As String
            Get
                ' DeviationCaseCPR is registered by the hidden section too. The admin-layer text
                ' is returned as it is.
                Return Settings.AllSettings(SettingEnum.DeviationCaseCPR).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property
        Public ReadOnly Property GetUserSearchFuzziness() As Integer
            Get
                ' The stored text is converted to Integer implicitly. Text that isn't a number,
                ' including empty text, throws.
                Return Settings.AllSettings(SettingEnum.FuzzinessUserSearch).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property
        Public ReadOnly Property GetUserGroupSearchFuzziness() As Integer
            Get
                ' User groups use the same fuzziness setting as users.
                Return GetUserSearchFuzziness
            End Get
        End Property
        Public ReadOnly Property GetDocumentSearchFuzziness() As Integer
            Get
                ' Uses the same implicit text-to-Integer conversion as GetUserSearchFuzziness, so
                ' "2" gives 2 and empty text throws.
                Return Settings.AllSettings(SettingEnum.FuzzinessDocumentSearch).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public ReadOnly Property GetFileSearchFuzziness() As Integer
            Get
                Return Settings.AllSettings(SettingEnum.FuzzinessFileSearch).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public ReadOnly Property GetFileFolderSearchFuzziness() As Integer
            Get
                Return Settings.AllSettings(SettingEnum.FuzzinessFileFolderSearch).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public ReadOnly Property GetOUFolderSearchFuzziness() As Integer
            Get
                ' The OU fuzziness comes from OUSearchFuzziness, the first entry in the search
                ' section's group.
                Return Settings.AllSettings(SettingEnum.OUSearchFuzziness).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public ReadOnly Property GetContactSearchFuzziness() As Integer
            Get
                Return Settings.AllSettings(SettingEnum.FuzzinessContactSearch).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public ReadOnly Property GetIndexPath() As String
            Get
                ' Admin-layer text. Each of the eight index path properties below calls this
                ' property, so every one of them reads the setting again.
                Return Settings.AllSettings(SettingEnum.IndexComponent_IndexPath).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        ''' <summary>
        ''' Each index sits in a fixed subfolder of GetIndexPath: C:\Index gives
        ''' C:\Index\DocumentIndex. An empty index path gives the relative path DocumentIndex.
        ''' </summary>
        Public ReadOnly Property GetDocumentIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "DocumentIndex")
            End Get
        End Property
        Public ReadOnly Property GetFileIndexPath() As String
            Get
                ' The same construction as GetDocumentIndexPath with the FileIndex subfolder. All
                ' subfolder names here are relative, so Path.Combine always appends them to the
                ' base path.
                Return IO.Path.Combine(GetIndexPath, "FileIndex")
            End Get
        End Property
        Public ReadOnly Property GetFileFolderIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "FileFolderIndex")
            End Get
        End Property
        Public ReadOnly Property GetOUFolderIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "OUFolderIndex")
            End Get
        End Property
        Public ReadOnly Property GetContactIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "ContactIndex")
            End Get
        End Property

        Public ReadOnly Property GetEnvelopeIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "EnvelopeIndex")
            End Get
        End Property

        Public ReadOnly Property GetUserIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "UserIndex")
            End Get
        End Property
        Public ReadOnly Property GetUserGroupIndexPath() As String
            Get
                Return IO.Path.Combine(GetIndexPath, "UserGroupIndex")
            End Get
        End Property

        Public ReadOnly Property DNWENotificationSendTime() As TimeSpan
            Get
                ' Read through Value.GetValueNew with this instance's provider, not the shared
                ' dictionary. The value must be a TimeSpanValue, or CType throws.
                Return CType(Value.GetValueNew(Provider, SettingEnum.DNWENotificationService_SendTime), TimeSpanValue)(TypeSetting.AdminSetting)
            End Get
        End Property

        Public ReadOnly Property NotificationSendTime() As TimeSpan
            Get
                ' Same pattern as DNWENotificationSendTime, for the general notification service
                ' time added in the Task folder.
                Return CType(Value.GetValueNew(Provider, SettingEnum.NotificationService_SendTime), TimeSpanValue)(TypeSetting.AdminSetting)
            End Get
        End Property

        Public ReadOnly Property CurrentLanguage() As Languages
            Get
                ' The admin-layer result is returned as Languages, so the stored value must be
                ' this list type, or CType throws.
                Return CType(Setting.Value.GetValueNew(Provider, SettingEnum.LicenseService_CurrentLanguage), GartaNiaObjectListValue(Of Model.LicenseManager.LicenseLanguage))(TypeSetting.AdminSetting)
            End Get
        End Property

        ''' <summary>
        ''' Any exception falls back to CurrentOSLanguage. Failures while reporting it are swallowed
        ''' too, so this never throws, and provider may be Nothing.
        ''' </summary>
        Public Shared Function GetLanguageFromSettings(Optional provider As Provider = Nothing) As Languages
            Dim language As Languages = Languages.CurrentOSLanguage
            Try
                language = Setting.Values.GetCurrentLanguage(provider)
            Catch ex As Exception
                Try
                    Dim typeOfDebugRecord As Log.ExceptionType = Log.ExceptionType.Server
                    ' Without a provider, or with no exception type set on it, the report is
                    ' logged as a Server exception.
                    If provider IsNot Nothing Then
                        If provider.ExceptionTypeForLogExceptions IsNot Nothing Then
                            typeOfDebugRecord = CType(provider.ExceptionTypeForLogExceptions, Log.ExceptionType)
                        End If
                    End If
                    LanguageHashTable.Debug_TrackAboutWrongLabelHashTable(provider, "117251 0507", ex.ToString, typeOfDebugRecord, False)
                Catch
                End Try
            End Try
            Return language
        End Function


        Public ReadOnly Property ShowParentFileControlInExplorer() As Boolean
            Get
                ' Only Yes counts as on, and the user layer is read.
                Dim dropdownItemValue As SettingDropDownItemNew = CType(Settings.AllSettings(SettingEnum.FileExp_HierarchInsideColumn).Value, DropDownValueNew)(TypeSetting.UserSetting)
                If dropdownItemValue = SettingDropDownItemNew.Yes Then
                    Return True
                End If
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Bypasses the shared dictionary: each read loads the stored value, or the default when
        ''' none is stored.
        ''' </summary>
        Public Shared ReadOnly Property API_iPhone_LoginOnRestart() As Boolean
            Get
                ' The Setting is built only to get its cpg for the lookup on the next line. It is
                ' never registered or cached.
                Dim [setting] As New Setting.Setting(SharedProvider, SettingEnum.MobileApp_AllowLoginManyTime, String.Empty)
                Dim settingValue As Value = GartaNia.Fundamentals.Model.Setting.Setting.LoadBySettingId(SharedProvider, setting.cpg)
                ' The True argument is passed to GetDefaultValue, as in the indexed AllSettings
                ' getter.
                If settingValue Is Nothing Then settingValue = Value.GetDefaultValue(SharedProvider, SettingEnum.MobileApp_AllowLoginManyTime, True)
                ' The value must be a BooleanValue, or CType throws.
                Return CType(settingValue, BooleanValue)(TypeSetting.AdminSetting)
            End Get
        End Property

        Public Shared ReadOnly Property OneDrive_ClientId() As String
            Get
                ' These three properties read the admin layer of settings from the last visible
                ' section of the General folder. If the license left that group empty, every read
                ' builds a new Setting.
                Return Settings.AllSettings(SettingEnum.OneDrive_ClientId).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public Shared ReadOnly Property OneDrive_ClientSecret() As String
            Get
                ' The value is returned as stored in the admin layer, with no transformation.
                Return Settings.AllSettings(SettingEnum.OneDrive_ClientSecret).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        Public Shared ReadOnly Property OneDrive_TenantId() As String
            Get
                Return Settings.AllSettings(SettingEnum.OneDrive_TenantId).Value(TypeSetting.AdminSetting, False)
            End Get
        End Property

        ''' <summary>
        ''' The caller picks the admin or user layer, and the value must be a BooleanValue.
        ''' </summary>
        Public Shared Function GetBooleanSettingValue(setting As SettingEnum, typeSetting As Setting.TypeSetting) As Boolean
            ' The key must not be obsolete, because the lookup would give Nothing and .Value would
            ' throw.
            Return (CType(Settings.AllSettings(setting).Value, BooleanValue)(typeSetting))
        End Function

        ''' <summary>
        ''' Only Yes gives True; No and NotDefined give False.
        ''' </summary>
        Public Shared Function GetBooleanSettingValueFromDropDown(setting As SettingEnum) As Boolean
            ' Reads the user layer only; the admin layer is never consulted here.
            Dim value As SettingDropDownItemNew = CType(Settings.AllSettings(setting).Value, DropDownValueNew)(TypeSetting.UserSetting)
            If value = SettingDropDownItemNew.Yes Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Ids are listed in ascending numeric order, each followed by " ;", e.g. "3 ;7 ;12 ;".
        ''' </summary>
        Private Shared Function DebugGetSettingsIds() As String
            ' Returns a marker text instead of an empty string when there are no settings, so an
            ' empty result only appears if the dictionary has no readable keys.
            If _AllSettings Is Nothing OrElse _AllSettings.Count = 0 Then Return "Wrong _AllSettings"
            Dim result As New StringBuilder
            Dim list As New List(Of Integer)()
            ' Keys are copied out as integers, so the sort orders the numeric ids and leaves the
            ' shared dictionary itself unchanged.
            For Each item As SettingEnum In _AllSettings.Keys
                list.Add(CInt(item))
            Next
            If list IsNot Nothing AndAlso list.Count > 0 Then
                list.Sort()
                For Each element As Integer In list
                    result.Append(element.ToString + " ;")
                Next
            End If
            Return result.ToString
        End Function

        ''' <summary>
        ''' Both values are cut to 35 characters. When they match after cutting, only the admin
        ''' value is printed; otherwise both are printed. The value's path follows on the next line.
        ''' </summary>
        Public Shared Function DebugGetInfoAboutSetting(setting As SettingEnum) As String
            Dim result As New StringBuilder
            Try
                ' The indexed lookup builds a new object for a key missing from the dictionary.
                ' The message below therefore only appears for keys where the lookup gives
                ' Nothing, such as obsolete ones.
                Dim settingFromAll As Setting.Setting = AllSettings(setting)
                If settingFromAll Is Nothing Then Return (String.Format("There isn't setting {0} in AllSettings", CInt(setting)))
                If settingFromAll.Value Is Nothing Then Return (String.Format("Value of setting {0} in is null", CInt(setting)))
                Dim pathOfValue As String = String.Empty
                ' pathOfValue is printed as DebugGetValue leaves it, on its own line after the
                ' values.
                Dim Value As Setting.Value = settingFromAll.DebugGetValue(pathOfValue)
                Dim valueAdmin As String = String.Empty
                Dim valueUser As String = String.Empty
                If String.IsNullOrEmpty(Value(TypeSetting.AdminSetting, False)) = False Then
                    valueAdmin = Value(TypeSetting.AdminSetting, False)
                    If valueAdmin.Length > 35 Then valueAdmin = valueAdmin.Substring(0, 35)
                End If
                If String.IsNullOrEmpty(Value(TypeSetting.UserSetting, False)) = False Then
                    valueUser = Value(TypeSetting.UserSetting, False)
                    If valueUser.Length > 35 Then valueUser = valueUser.Substring(0, 35)
                End If
                ' Example: an admin value and a user value that share the same first 35 characters
                ' print a single value, even if they differ after that point.
                If valueAdmin <> valueUser Then
                    Return (String.Concat(String.Format("{0} ({1}) - Admin: {2} === User {3}", setting, CInt(setting), valueAdmin, valueUser), vbCrLf, pathOfValue))
                Else
                    Return (String.Concat(String.Format("{0}  ({1})- Admin: {2} ", setting, CInt(setting), valueAdmin), vbCrLf, pathOfValue))
                End If
            Catch ex As Exception
                ' Exceptions come back as the returned text, so callers always get a string and
                ' never a throw from this method.
                Return (ex.ToString())
            End Try
        End Function


        ''' <summary>
        ''' Appends to a file on the desktop named after today's date. Returns False when the list
        ''' is empty, the desktop folder doesn't exist, or anything throws.
        ''' </summary>
        Public Shared Function DebugWriteToFileInfoAboutSettings(settingsList As List(Of SettingEnum)) As Boolean
            If settingsList Is Nothing OrElse settingsList.Count = 0 Then Return False
            Dim providersTheSame As Boolean = False
            ' The flag records only whether SharedProvider is of the database provider type; no
            ' second provider is compared.
            If TypeOf Settings.SharedProvider Is GartaNia.Fundamentals.Model.Providers.Database.Provider Then
                providersTheSame = True
            End If
            Try
                Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                ' Or evaluates both sides, but Directory.Exists gives False for an empty path
                ' instead of throwing, so both an empty and a missing desktop path return False.
                If String.IsNullOrEmpty(desktop) Or IO.Directory.Exists(desktop) = False Then Return False
                ' The ddMMyy format gives day, month and two-digit year, so every call made on the
                ' same day writes into one file.
                Dim fileName As String = IO.Path.Combine(desktop, Date.Today.ToString("ddMMyy") & "_Settings.txt")
                Dim existsFile As Boolean = IO.File.Exists(fileName)
                Dim firstLine As String = String.Format("~~~~~~~~~~~~~~~~~~~~~~~{0}~~~~~~~~~~~~~~~~~~~~~~~~", Date.Now.ToString("ddMMyy HHmmss"))
                Dim commonData As String = String.Empty
                ' Reading AllSettings here can run LoadNew when the dictionary is empty.
                If Settings.AllSettings IsNot Nothing Then
                    commonData = String.Format("Count {0}, GuidAndDate: {1}", Settings.AllSettings.Count, Settings.AllSettings.DebugGuidAndTimeCreate)
                Else
                    commonData = "~~~~~ Empty AllSettings ~~~~~"
                End If
                Dim fileMode As IO.FileMode = IO.FileMode.Append
                ' A new file is opened with OpenOrCreate, and an existing one is appended to.
                If existsFile = False Then fileMode = IO.FileMode.OpenOrCreate
                ' Disposing the writer at the end of Using also closes the file stream opened with
                ' File.Open.
                Using swOut As New IO.StreamWriter(IO.File.Open(fileName, fileMode))
                    swOut.WriteLine(firstLine)
                    swOut.WriteLine("DataBaseProvider and SharedProvider are the same" & providersTheSame.ToString)
                    swOut.WriteLine(commonData)
                    ' settingItem is reassigned inside the loop, which changes only what this
                    ' iteration reports.
                    For Each settingItem In settingsList
                        ' ShowRelatedDocuments_Files is reported under
                        ' ShowRelatedDocuments_AddressBook.
                        If settingItem = SettingEnum.ShowRelatedDocuments_Files Then settingItem = SettingEnum.ShowRelatedDocuments_AddressBook
                        ' DebugGetInfoAboutSetting catches its own exceptions and returns their
                        ' text, so one failing setting does not end the file early.
                        Dim ss As String = DebugGetInfoAboutSetting(settingItem)
                        If String.IsNullOrEmpty(ss) = False Then
                            swOut.WriteLine(ss)
                        End If
                    Next
                End Using
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Built lazily by the property below, and Nothing until the first read.
        ''' </summary>
        Private Shared _DebugListNotNecessaryItems As List(Of SettingEnum)
        ''' <summary>
        ''' These settings are ignored by the orphan check. The list is rebuilt whenever it is
        ''' empty.
        ''' </summary>
        Private Shared ReadOnly Property DebugListNotNecessaryItems As List(Of SettingEnum)
            Get
                ' Nothing in the shown code empties the list, so it is built on the first read and
                ' reused after that.
                If _DebugListNotNecessaryItems Is Nothing OrElse _DebugListNotNecessaryItems.Count = 0 Then
                    _DebugListNotNecessaryItems = New List(Of SettingEnum)
                    _DebugListNotNecessaryItems.Add(SettingEnum.LastDateTimeUpdatePackagesFromSoftwareUpdate)
                    _DebugListNotNecessaryItems.Add(SettingEnum.ADO_PathToLogFile)
                    _DebugListNotNecessaryItems.Add(SettingEnum.Notification_Smtp_Server)
                    _DebugListNotNecessaryItems.Add(SettingEnum.LicenseService_ConnectionString)
                    _DebugListNotNecessaryItems.Add(SettingEnum.LicenseService_HardwareId)
                    _DebugListNotNecessaryItems.Add(SettingEnum.NumberHtmlObjectID)
                    _DebugListNotNecessaryItems.Add(SettingEnum.ScanNateMail_CompanyAviationAuthorityInstanceName)
                    _DebugListNotNecessaryItems.Add(SettingEnum.LicenseService_CountConcurentUsers_Invisible)
                    _DebugListNotNecessaryItems.Add(SettingEnum.DigitalPost_SynхronizedFromCVR)
                End If
                Return _DebugListNotNecessaryItems
            End Get
        End Property

        ''' <summary>
        ''' Reports every non-obsolete SettingEnum member outside the ignore list that has no entry
        ''' in the shared dictionary. It does nothing when the dictionary is empty, which would
        ''' otherwise report every member.
        ''' </summary>
        Private Shared Sub DebugGetNotAddedSettingToAllSettings([provider] As Provider)
            If _AllSettings Is Nothing OrElse _AllSettings.Count = 0 Then Return
            Dim listAllSettings As New List(Of SettingEnum)
            ' Enum.GetValues returns every member, and the cast turns the result into a typed list
            ' to walk.
            listAllSettings.AddRange(CType([Enum].GetValues(GetType(SettingEnum)), IEnumerable(Of SettingEnum)))

            Dim sb As New StringBuilder
            Dim countOrphanSetting As Integer = 0
            For Each settingEnumItem As SettingEnum In listAllSettings
                Dim attrObsolete As New List(Of System.ObsoleteAttribute)
                ' Obsolete members are found through their ObsoleteAttribute, not through
                ' Values.IsSettingObsolete.
                AttributeMethods.TryGetAttributes(Of System.ObsoleteAttribute, SettingEnum)(attrObsolete, settingEnumItem)
                If attrObsolete IsNot Nothing AndAlso attrObsolete.Count > 0 Then Continue For
                If DebugListNotNecessaryItems.Contains(settingEnumItem) = True Then Continue For
                If _AllSettings.ContainsKey(settingEnumItem) = False Then
                    ' Orphans are listed by number, each followed by ';'. For example, ids 12 and
                    ' 40 give "12;40;".
                    sb.Append((CInt(settingEnumItem)).ToString + ";")
                    countOrphanSetting = countOrphanSetting + 1
                End If
            Next
            ' One debug report carries the count and the list, and nothing is reported when every
            ' member is accounted for.
            If countOrphanSetting > 0 Then LogException.ThrowDebugExceptionFromClient([provider], String.Format("ZKV Say (debug exception): there are {0} orphan settings:", countOrphanSetting.ToString) & sb.ToString, False)
        End Sub

    End Class
End Namespace
