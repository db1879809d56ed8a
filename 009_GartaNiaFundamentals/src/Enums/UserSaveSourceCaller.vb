' Identifies the caller that saves a user, for tracing where a save came from. Unknown is -1, and
' the named callers take 1 to 29. Value 27 has no name. The later names mix aliases and fresh
' numbers.
Namespace Enums
Public Enum UserSaveSourceCaller
	Unknown = -1
	UserPropertiesForm = 1
	UserPropertiesAspx = 2
	HDEditForm = 3
	HDManagerForm = 4
	WebApiUserServices = 5
	MFUserProperties = 6
	CustomDataObjectSave = 7
	DatabaseObjects_User_Save = 8
	DatabaseObjects_User_SaveUserAndRelatedObjects = 9
	DataBaseObjects_ErrorMark_SettingIsEmpty = 10
	DataBaseObjects_ErrorMark_SettingIsNotInt = 11
	DataBaseObjects_ErrorMark_SettingIsNotDefiened = 12
	DataBaseObjects_ErrorMark_SettingIsNotSupportLang = 13
	DataBaseObjects_ErrorMark_UnknownError = 14
	ADSync_SaveUserAndRelatedObjects = 15
	ADSync_UpdateManagerId = 16
	WebServiceJobGeneral_CheckUserLanguage = 17
	WebServiceJobGeneral_Exception = 18
	SettingPrefs_ContainsLanguageSetting = 19
	SettingPrefs_NotContainsSettings = 20
	ChangeUserLanguage_ashx = 21
	LanguageSelectForm = 22
	CheckLanguage_AskUser = 23
	CheckLanguage_AskUserByOldUser = 24
	CheckLanguage_UpdateUserLanguage = 25
	WorkfrlowStudio = 26
	''' <summary>
	''' The numbering jumps from 26 to 28 here, so 27 stays unnamed.
	''' </summary>
	DNWE_ActivateUserAccount = 28
	EntraIdService = 29
    ' Further members that callers use, numbered after the last value in order of first use.
    GuiSource = HDEditForm
    AdjustingNode = HDManagerForm
    CallFromCheckLanguage_AskUser = CheckLanguage_AskUser
    ''' <summary>
    ''' A fresh value; 30 to 32 are not used.
    ''' </summary>
    CallFromCheckLanguage_AskUserRevert = 33
    CallFromCheckLanguage_UpdateUserLanguage = CheckLanguage_UpdateUserLanguage
End Enum
End Namespace
