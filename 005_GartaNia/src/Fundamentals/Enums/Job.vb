' Numbers every job that a request names between client, server and services, as members of the
' Integer enumeration Job. Most members fall into areas bounded by a _First and a _Last marker,
' and code finds a job's area by testing its value against those bounds rather than by reading its
' name. A block that begins at NewFile, 10723000, and ends at 10725318 holds more members, all
' outside every area. Many of those members take an area job's value by naming that job, so one
' number can carry two or more names. Obsolete marks and trailing remarks retire names but do not
' free their numbers.
Namespace Fundamentals.Enums
''' <summary>
''' Client, server and services name a job by its number, so a number already in use must keep its
''' job. Changing it, or giving it to another member, makes the two sides run different jobs for the
''' same request. Numbers come in areas of a thousand: Area_First is the base, Area_Last is base +
''' 999, and the jobs lie strictly between. First and Last are bounds, not jobs. The underlying type
''' is Integer, and the largest value, 10722999, is far below its limit of 2147483647. Obsolete
''' attributes act only at compile time, so an incoming number still converts to its member at run
''' time whether or not that member is marked.
''' </summary>
Public Enum Job
    ''' <summary>
    ''' -1 lies outside every area, so no First-to-Last test matches it. It is not the default
    ''' value: a Job that is never assigned holds 0, which names no member, so code that wants this
    ''' marker has to set it. Enum.GetValues orders members by their unsigned bits, which puts -1
    ''' last, after AuthenticatorSession_Last.
    ''' </summary>
    NotInUse = -1

    ''' <summary>
    ''' Jobs here run 10001001 to 10001037 without a gap, so the next General job takes 10001038.
    ''' Anything up to 10001998 stays inside the area; 10002000 is already OU_First.
    ''' </summary>
    General_First = 10001000
    ''' <summary>
    ''' This is the lowest General job. General_GetClientLabelsByLanguage, at 10001014, is a
    ''' separate number thirteen places later, so a handler registered for 10001001 never receives a
    ''' by-language request. A strict test between General_First (10001000) and General_Last
    ''' (10001999) matches both label jobs, because both numbers lie inside that span.
    ''' </summary>
    General_GetClientLabels = 10001001
    General_GetLabelVersion = 10001002
    General_GetRequiredClientVersion = 10001003
    General_GetLastEditDateTimeLabelFile = 10001004
    General_GetMyServerApplicationProjectAlias = 10001005
    General_GetServerLabelFilePath = 10001006
    General_SynchronizeLabel = 10001007
    General_RestartServerApplication = 10001008
    General_VerifyAdminPassword = 10001009
    General_CheckAdminPasswordPresense = 10001010
    General_ShutdownAdminMode = 10001011
    General_ResetAdminMode = 10001012
    General_CheckUserLanguage = 10001013
    General_GetClientLabelsByLanguage = 10001014
    'UserDefinedView ability
    General_SQLView_IsExists = 10001015
    General_SQLViewFile_Create = 10001016
    General_SQLView_CheckCredantials = 10001017
    General_SQLView_SaveCredentials = 10001018
    General_SQLView_Delete = 10001019
    General_GetActiveLanguages = 10001020
    General_SQLView_HasCreateCredantials = 10001021
    General_SQLViewCommon_Create = 10001022
    ''' <summary>
    ''' ClearLicense and ClearSetting are adjacent numbers, 10001023 and 10001024.
    ''' General_ClearHomeDirectory sits at 10001026, after the reserved obsolete 10001025, so the
    ''' three clear jobs cannot be matched by one small contiguous range.
    ''' </summary>
    General_ClearLicense = 10001023
    General_ClearSetting = 10001024
    ''' <summary>
    ''' With True as its second argument, Obsolete makes every source reference to this member a
    ''' compile error. The number stays reserved all the same, and CType(10001025, Job) still gives
    ''' this member at run time.
    ''' </summary>
    <Obsolete("obsolete", True)> General_SendDNOShortcutByEmail = 10001025
    General_ClearHomeDirectory = 10001026
    ''' <summary>
    ''' False gives only a compiler warning, so existing callers still build and the job remains
    ''' reachable.
    ''' </summary>
    <Obsolete("obsolete", False)> General_ConvertDocumentsToOffice2007 = 10001027
    General_ViewPermissionLog = 10001028
    General_ViewReadPermissionsForItem = 10001029
    General_ViewRolesForItem = 10001030
    General_DocumentStoreGetFiles = 10001031
    General_DocumentStoreGetDirectories = 10001032
    General_CreateSmartSheetFromtemplate = 10001033
    General_DocumentStoreDirectoryNamesWithSize = 10001034
    General_DocumentStoreGetComputerInfo = 10001035
    General_AddUpdateUserIdLanguageToCache = 10001036
    General_GetLabelByAliasAndLanguage = 10001037
    ''' <summary>
    ''' General_Last, 10001999, is a bound and not a job. A dispatcher that tests General_First &lt;
    ''' value &lt; General_Last leaves out both markers. A test written with &lt;= accepts 10001000
    ''' and 10001999 as if they were General jobs. The same choice between strict and inclusive
    ''' comparison applies to every _First and _Last pair in this enum.
    ''' </summary>
    General_Last = 10001999

    ''' <summary>
    ''' Membership goes by number, not by name prefix. The OrganizationalUnit_ and
    ''' OrganisationalUnit_ members also lie in this area, so a test between OU_First and OU_Last
    ''' covers them along with the OU_ members.
    ''' </summary>
    OU_First = 10002000
    ''' <summary>
    ''' OUCreate, in the block after AuthenticatorSession, is declared as OU_Create, so both names
    ''' stand for 10002001. A receiver that gets this number cannot tell which name the sender used.
    ''' Enum.GetName or ToString on it returns one of the two names, and .NET does not specify which
    ''' one. A Select Case that lists both names as separate Cases only ever takes the first of
    ''' them.
    ''' </summary>
    OU_Create = 10002001
    OU_Move = 10002002
    OU_Edit = 10002003
    OU_Delete = 10002004
    OU_LoadById = 10002005
    OU_Save = 10002006
    OU_CheckDependence = 10002007
    OU_SearchIn = 10002008
    OU_CheckName = 10002009
    ''' <summary>
    ''' The OrganizationalUnit_Model_ jobs live in the OU area. OrganizationalUnitLoadById in the
    ''' later block is a different member with the number 10724586, not 10002010. A range test on OU
    ''' bounds accepts this member and rejects that one, even though their names differ only by
    ''' underscores and the Model part.
    ''' </summary>
    OrganizationalUnit_Model_LoadById = 10002010
    OrganizationalUnit_Model_LoadRoot = 10002011
    OrganizationalUnit_Model_InUse = 10002012
    OrganizationalUnit_Model_Delete = 10002013
    OrganizationalUnit_Model_Move = 10002014
    OrganizationalUnit_Model_Save = 10002015
    OrganizationalUnit_Model_CheckName = 10002016
    ''' <summary>
    ''' This name is spelled Organisational with an s, unlike its OrganizationalUnit_Model_
    ''' neighbours. Enum.Parse needs the text exactly as written. OrganizationalUnitIsNeedsIndexing,
    ''' further down, is a separate member at 10724587 and lies outside the OU bounds.
    ''' </summary>
    OrganisationalUnit_Model_IsNeedsIndexing = 10002017
    OU_ViewLog = 10002018
    OU_SearchByTitle = 10002019

    ''' <summary>
    ''' The four single-target SaveTo jobs take 10002020 to 10002023, and their Multiple forms take
    ''' 10002027 to 10002030, seven numbers later. OU_SaveToEmail_Template (10002025) and its
    ''' Multiple form (10002031) are six apart. A handler therefore cannot turn a single job into
    ''' its multiple form by adding one fixed offset.
    ''' </summary>
    OU_SaveToFileLocate = 10002020
    OU_SaveToDesktopFileLocate = 10002021
    OU_SaveToEmailFileLocate = 10002022
    OU_SaveToClipBoardFileLocate = 10002023

    OU_Locate = 10002024
    OU_SaveToEmail_Template = 10002025

    OU_DeleteMultiple = 10002026

    OU_SaveToFileLocateMultiple = 10002027
    OU_SaveToDesktopFileLocateMultiple = 10002028
    OU_SaveToEmailFileLocateMultiple = 10002029
    OU_SaveToClipBoardFileLocateMultiple = 10002030
    OU_SaveToEmail_Template_Multiple = 10002031
    OrganizationalUnit_Model_CheckNameLikeInWindows = 10002032
    OU_LoadLevel = 10002033
    OU_SaveSorting = 10002034
    OU_IsParentDiscarded = 10002035
    ''' <summary>
    ''' OU jobs run without a gap from 10002001 to 10002035, so the next OU job takes 10002036. The
    ''' OrganizationalUnit-named members at 10724586 to 10724599 in the later block lie above
    ''' OU_Last, so an OU range test rejects them.
    ''' </summary>
    OU_Last = 10002999

    ''' <summary>
    ''' OUFolder jobs run without a gap from 10003001 to 10003030, so the next one takes 10003031.
    ''' OuFolderCreate, further down, is declared as OUFolder_Create and shares 10003001.
    ''' DeleteOUFolder through SaveImportOUFolder (10724550 to 10724556) carry their own numbers and
    ''' fall outside these bounds.
    ''' </summary>
    OUFolder_First = 10003000
    OUFolder_Create = 10003001
    OUFolder_Move = 10003002
    OUFolder_MoveLocal = 10003003
    OUFolder_Save = 10003004
    OUFolder_LoadById = 10003005
    OUFolder_Edit = 10003006
    OUFolder_Delete = 10003007
    OUFolder_CheckDependence = 10003008
    OUFolder_SearchIn = 10003009
    OUFolder_Model_InUse = 10003010
    OUFolder_Model_LoadById = 10003011
    OUFolder_Model_Save = 10003012
    OUFolder_Model_Delete = 10003013
    OUFolder_Model_Move = 10003014

    OUFolder_SaveToFileLocate = 10003015
    OUFolder_SaveToDesktopFileLocate = 10003016
    OUFolder_SaveToEmailFileLocate = 10003017
    OUFolder_SaveToClipBoardFileLocate = 10003018
    OUFolder_ViewLog = 10003019
    OUFolder_SearchByTitle = 10003020
    OUFolder_Model_SaveImport = 10003021
    ''' <summary>
    ''' Each area has its own CreateLinkToDNO number: OUFolder 10003022, File 10004068, Document
    ''' 10012184, FileFolder 10013026, Person 10026017, Company 10027018, Notification 10057031 and
    ''' Contact 10059044. Because they are different numbers, a handler bound to one of them never
    ''' receives the others.
    ''' </summary>
    OUFolder_CreateLinkToDNO = 10003022

    OUFolder_Locate = 10003023
    OUFolder_SaveToEmail_Template = 10003024

    OUFolder_DeleteMultiple = 10003025

    OUFolder_SaveToFileLocateMultiple = 10003026
    OUFolder_SaveToDesktopFileLocateMultiple = 10003027
    OUFolder_SaveToEmailFileLocateMultiple = 10003028
    OUFolder_SaveToClipBoardFileLocateMultiple = 10003029
    OUFolder_SaveToEmail_Template_Multiple = 10003030
    ''' <summary>
    ''' OUFolder_Last, 10003999, closes the area. The area's highest job is 10003030, so 10003031 to
    ''' 10003998 are free for new OUFolder jobs.
    ''' </summary>
    OUFolder_Last = 10003999

    ''' <summary>
    ''' These numbers have no member in the File area: 10004006, 10004007, 10004030, 10004031,
    ''' 10004044 to 10004047, 10004049, 10004051 to 10004058 and 10004067. For them Enum.IsDefined
    ''' returns False and ToString returns the bare digits. If a new job takes one of them, any
    ''' client, server or service that already gives that number another meaning runs the wrong job.
    ''' </summary>
    File_First = 10004000
    ''' <summary>
    ''' FileCreate, in the block after AuthenticatorSession, is declared as File_Create, so both
    ''' names carry 10004001 and both pass a File range test. CreateFile at 10723119 is a separate
    ''' member with its own number outside the File area.
    ''' </summary>
    File_Create = 10004001
    File_Edit = 10004002
    File_GetById = 10004003
    File_Save = 10004004
    File_Delete = 10004005
    ''' <summary>
    ''' File_Move has three look-alikes with different numbers: File_Model_Move at 10004039,
    ''' ExecuteMoveFile at 10724326 and EventMoveFile at 10724823. A sender that picks File_Move
    ''' reaches only the handler for 10004008.
    ''' </summary>
    File_Move = 10004008
    File_SelectMRU = 10004009
    ''' <summary>
    ''' The obsolete mark here is only a comment, so the compiler does not warn on use and the
    ''' number remains taken.
    ''' </summary>
    File_SelectMFU = 10004010 'obsolete
    File_CheckDependence = 10004011
    ''' <summary>
    ''' File_LoadByNumber, File_LoadByPartOfNumber (10004065) and File_LoadByNumberNoPermission
    ''' (10004122) are separate File jobs. LoadFilesByNumber (10724315) and LoadFilesByPartOfNumber
    ''' (10724330) in the later block are further separate numbers that lie outside the File bounds.
    ''' </summary>
    File_LoadByNumber = 10004012
    File_SaveToFile = 10004013
    File_SaveToFileLocate = 10004014
    File_SaveToFileProperties = 10004015
    File_SaveToDesktopFileLocate = 10004016
    File_SaveToDesktopFileProperties = 10004017
    File_SaveToEmailFileLocate = 10004018
    File_SaveToEmailFileProperties = 10004019
    File_SaveToClipBoardFileLocate = 10004020
    File_SaveToClipBoardFileProperties = 10004021
    File_SearchIn = 10004022
    File_Model_LoadById = 10004023
    File_Model_UpdateMRU = 10004024
    File_DeleteFromJournal = 10004025
    File_Locate = 10004026
    File_Model_ChangeFileType = 10004027
    File_Model_Save = 10004028
    File_Model_Delete = 10004029
    ''' <summary>
    ''' File_Model_Delete is 10004029 and this member is 10004032, so the two numbers between them
    ''' are unassigned.
    ''' </summary>
    File_Model_InUse = 10004032

    ''' <summary>
    ''' The offline sync jobs from 10004033 to 10004037 carry no Obsolete attribute, unlike
    ''' File_MarkOffline and File_SynchronizeOffline further down. Code that names them builds with
    ''' no warning at all.
    ''' </summary>
    File_TakeOffline = 10004033
    File_Synchronize = 10004034
    File_UpdateOffline = 10004035
    File_SyncBoth = 10004036
    File_SyncEverything = 10004037

    File_ValidateNumber = 10004038
    File_Model_Move = 10004039
    File_Cancel = 10004040

    File_DeleteMultiple = 10004041
    File_IsExists = 10004042
    File_IsExistsMultiple = 10004043
    ''' <summary>
    ''' Both offline members here only warn at compile time. 10004049, between them, is unassigned.
    ''' </summary>
    <Obsolete("Offline is deprecated", False)> File_MarkOffline = 10004048
    <Obsolete("Offline is deprecated", False)> File_SynchronizeOffline = 10004050 'obsolete

    ''' <summary>
    ''' This member also carries no attribute, although it follows the two deprecated offline
    ''' members. Naming it raises no compiler message, and its number is live.
    ''' </summary>
    File_UpdateAllMarkedOffline = 10004059
    File_ViewLog = 10004060
    File_MailToContact = 10004061
    File_SelectReport = 10004062
    File_LoadByField = 10004063
    File_AutomaticFileCreation = 10004064

    File_LoadByPartOfNumber = 10004065
    File_IsChild = 10004066

    ''' <summary>
    ''' The name has a double underscore. Name-based lookups such as Enum.Parse need that exact
    ''' text, so the single-underscore form used by OUFolder_CreateLinkToDNO and
    ''' FileFolder_CreateLinkToDNO finds no File member.
    ''' </summary>
    File__CreateLinkToDNO = 10004068
    File_LoadNodeById = 10004069
    File_ChangeChildrenByFileTypeFolderStruct = 10004070
    File_SaveToEmail_Template = 10004071
    File_ChangeStatus = 10004072
    File_SaveStatus = 10004073
    File_ChangeStatus_Multiple = 10004074
    File_SaveStatus_Multiple = 10004075
    File_CreateMeetingRequest = 10004076
    File_CreateOutlookTask = 10004077
    File_TryFindByName = 10004078
    ''' <summary>
    ''' In this recycle-bin family only the permanent-delete members are compile errors. The restore
    ''' members beside them carry no attribute and stay usable.
    ''' </summary>
    <Obsolete("obsolete", True)> File_Delete_Permanently_FromAutomaticDiscardingRecycleBin = 10004079
    File_Restore_FromAutomaticDiscardingRecycleBin = 10004080
    <Obsolete("obsolete", True)> File_Model_DeleteSubDocuments = 10004081
    File_CreateWebSpace = 10004082
    <Obsolete("obsolete", True)> File_Delete_Permanently_FromAutomaticDiscardingRecycleBinMultiple = 10004083
    File_Restore_FromAutomaticDiscardingRecycleBinMultiple = 10004084
    File_MailUsingTemplate = 10004085
    <Obsolete("obsolete", True)> File_UpdateLatestDocumentPublishDate = 10004086
    File_LoadGeneralArchive = 10004087
    File_LoadGeneralArchiveNode = 10004088
    File_UpdateJournalDate = 10004089
    File_LoadByIdentity = 10004090
    File_PrintAllDocuments = 10004091
    File_EmailAllDocuments = 10004092
    File_LoadMyOpenedFiles = 10004093
    File_LoadFilesByOrganizationalUnit = 10004094
    File_SavePACFileNoteRelation = 10004095
    File_DeletePACFileNodeRelation = 10004096
    File_LoadNoteIdByPACFileId = 10004097
    File_PacToZip = 10004098

    File_SaveToFileLocateMultiple = 10004099
    File_SaveToDesktopFileLocateMultiple = 10004100
    File_SaveToEmailFileLocateMultiple = 10004101
    File_SaveToClipBoardFileLocateMultiple = 10004102
    File_SaveToEmail_Template_Multiple = 10004103
    File_LoadOthersOpenedFiles = 10004104
    File_SavePACFileNoteRelationByIdString = 10004105
    File_DeletePACFileNodeRelationByIdString = 10004106
    ''' <summary>
    ''' File_Copy is 10004107. Document_Copy (10012089), FileType_Copy (10011017) and Template_Copy
    ''' (10018024) are separate jobs in their own areas, and COPY_DOCUMENT (10723017) and CopyItems
    ''' (10723534) lie outside every area.
    ''' </summary>
    File_Copy = 10004107
    File_Lock = 10004108
    File_Unlock = 10004109

    File_LoadDepartmentFiles = 10004110
    File_Discard = 10004111
    File_GetSortingOrder = 10004112
    File_LoadBySynchronizeSourceAndId = 10004113
    File_GetPathToZIP = 10004114
    File_SendAlertNotification = 10004115

    File_GetFileCountByParent = 10004116

    File_Restore_FromAutomaticDiscardingRecycleBinToNewLocation = 10004117
    File_Restore_FromAutomaticDiscardingRecycleBinToNewLocationMultiple = 10004118

    File_PortalLocatorLinkToClipboard = 10004119
    File_PortalLocatorToContact = 10004120
    ''' <summary>
    ''' Applying properties has four numbers: File_ApplyProperties here, Document_ApplyProperties at
    ''' 10012356, OrganizationHierachy_ApplyProperties at 10043024 and
    ''' ApplyPropertiesToHierarchyItem at 10724585. Only the first three fall inside an area.
    ''' </summary>
    File_ApplyProperties = 10004121
    File_LoadByNumberNoPermission = 10004122
    File_LoadByPartId = 10004123
    ''' <summary>
    ''' The highest File job is 10004123, leaving 10004124 to 10004998 for new ones.
    ''' </summary>
    File_Last = 10004999

    ''' <summary>
    ''' Numbers run without a gap from 10005001 to 10005079, so the next User job takes 10005080.
    ''' </summary>
    User_First = 10005000
    ''' <summary>
    ''' User_GetCurrent is the lowest User job. User_GetUserById (10005005), User_Model_LoadById
    ''' (10005010) and User_LoadById (10725028, in the later block) are three different numbers for
    ''' loading a user.
    ''' </summary>
    User_GetCurrent = 10005001
    User_Delete = 10005002
    User_Save = 10005003
    User_GetAll = 10005004
    User_GetUserById = 10005005
    User_GetUsersInGroup = 10005006
    User_SearchLike = 10005007
    ''' <summary>
    ''' UserInformation_ members lie in the User area by number, so a User range test accepts them.
    ''' UserInformationLoadById in the later block is declared as this member and shares 10005008.
    ''' </summary>
    UserInformation_LoadById = 10005008
    User_GetUserId = 10005009
    User_Model_LoadById = 10005010
    User_Model_LoadUsersByGroupId = 10005011
    User_Model_Save = 10005012
    User_HomeDirectoryValidate = 10005013
    User_Model_SearchLike = 10005014
    User_Model_LoadAll = 10005015
    ''' <summary>
    ''' UserInformationLoadUserId in the later block is declared as this member and shares 10005016.
    ''' User_GetUserId (10005009) and UserTokenGetUserId (10725303) are different numbers.
    ''' </summary>
    UserInformation_GetUserId = 10005016
    User_Model_LoadByUserIdList = 10005017
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so source that writes User_UpdateUserLanguage compiles
    ''' against this member. Enum.Parse is case-sensitive by default, though, and finds nothing for
    ''' that spelling unless its ignoreCase argument is True.
    ''' </summary>
    User_UpdateUSerLanguage = 10005018
    User_Cansel = 10005019
    User_Model_LoadByGroupId = 10005020
    User_Model_LoadDisabled = 10005021
    User_Model_LoadHidden = 10005022
    User_Model_HideUnhide = 10005023
    User_Model_LoadActive = 10005024
    User_Model_GetExtendedOverwritePermissions = 10005025
    User_Model_LoadByAccount = 10005026
    User_Model_LoadByPassword = 10005027
    User_Model_SetPassword = 10005028
    User_Model_SearchLikeWithUserGroupIdList = 10005029
    User_Model_LoadUsersByGroupIdList = 10005030 ' sync job
    ''' <summary>
    ''' This name is spelled Objerct. User_LoadAllowedViewObjectUsers, further down, is a separate
    ''' member at 10725054, outside the User bounds. Sending that name's value reaches a different
    ''' handler from 10005031.
    ''' </summary>
    User_LoadAllowedViewObjerctUsers = 10005031 'view job
    ''' <summary>
    ''' User_ClearSynchronizedData, spelled with an h and declared at 10725055 further down, is a
    ''' different member from this one at 10005032. Only this one passes a User range test.
    ''' </summary>
    User_ClearSyncronizedData = 10005032
    User_ValidateAccount = 10005033
    User_Model_Delete = 10005034
    User_Model_LoadBySID = 10005035
    User_Model_SaveSID = 10005036
    User_Model_LoadWebUsers = 10005037
    User_Model_WebUsersExist = 10005038
    User_Model_UpdateParentGroups = 10005039
    User_Model_SetHomeDirectory = 10005040
    User_Model_GetUsersCount = 10005041
    User_LoadAllForSubstitute = 10005042
    User_Model_SaveType = 10005043
    User_Model_LoadMarkedAsWebUsers = 10005044
    User_Model_LoadByNemIdPid = 10005045
    User_Model_LoadByCpr = 10005046
    User_Model_LoadCpr = 10005047
    User_Model_SaveCpr = 10005048
    User_Model_CheckCpr = 10005049
    User_Model_SetPasswordIsTemporary = 10005050
    User_Model_LoadByAccountAndDomain = 10005051
    User_GetCurrentWebConnectionCount = 10005052
    User_LoadByAccessRelation = 10005053
    User_LoadWithAccessClient = 10005054
    User_LoadWithAccessPortal = 10005055
    User_LoadWithAccessMobile = 10005056
    User_GetUserSubGroups = 10005057
    User_GetMaconomyUserIdByGartaniaUserId = 10005058
    User_LoadSubscribedToMobileAlerts = 10005059
    User_LoadPlayerIds = 10005060
    User_PasswordHistory_AlreadyUsed = 10005061
    User_LoadRecentUsedUsers = 10005062
    User_SaveRecentUsedUser = 10005063
    User_SaveSigningType = 10005064
    User_SaveValidationType = 10005065
    User_ClientMakeLoginAttempt = 10005066
    User_Model_SetLoginState = 10005067
    User_Model_LoadBlocked = 10005068
    User_GetDistributionArchiveLocations = 10005069

    User_Model_LoadAllByAccount = 10005070
    User_LoadFromGroupByPageNumber = 10005071
    User_LoadByParentAndPageNumber = 10005072
    User_LoadSoonToExpire = 10005073

    User_DeleteDisabled = 10005074

    User_GetGUID = 10005075
    User_LoadAllEntraId = 10005076
    User_Model_ValidateEntraIdUser = 10005077
    User_Model_LoadByPrimaryEmail = 10005078
    ''' <summary>
    ''' This is the highest User job. User_SetAuthenticatorState, at 10725071, carries a separate
    ''' number, and the AuthenticatorSession area (10722000 to 10722999) holds neither of them.
    ''' </summary>
    User_Model_SetAuthenticatorState = 10005079
    User_Last = 10005999

    ''' <summary>
    ''' Group jobs run without a gap from 10006001 to 10006047, so the next one takes 10006048.
    ''' Group-related members in the later block, such as AddUserToGroup (10723076), DeleteGroup
    ''' (10723078) and GroupCreateNewGroup (10724858), lie outside these bounds.
    ''' </summary>
    Group_First = 10006000
    Group_GetAll = 10006001
    Group_GetGroupById = 10006002
    Group_GetGroupByUserId = 10006003
    Group_GetListByNameLike = 10006004
    Group_Model_LoadById = 10006005
    Group_Model_LoadGroupsByUserId = 10006006
    Group_Model_LoadAll = 10006007
    Group_SearchLike = 10006008 'for end user
    Group_CheckUserIsMemberGoupOrSubGroup = 10006009
    Group_Edit = 10006010
    Group_Save = 10006011
    Group_Delete = 10006012

    Group_Create = 10006013
    Group_AddUser = 10006014
    Group_RemoveUser = 10006015
    Group_InUse = 10006016
    Group_EditUser = 10006017
    Group_CheckName = 10006018
    'sync job only
    Group_InsertRelation = 10006019
    Group_DeleteRelation = 10006020
    Group_UserViewLogByUser = 10006021
    'sync user

    Group_HideUnhideUser = 10006022
    'Sync Controll
    Group_ManageExtendedOverwritePermissions = 10006023
    Group_User_ManageExtendedOverwritePermissions = 10006024
    Group_Model_LoadByIdList = 10006025
    Group_User_OpenVCard = 10006026 'for users
    Group_Model_LoadWithChildrenByIdList = 10006027

    Group_LoadAllUsersPrimaryEmails = 10006028

    ''' <summary>
    ''' Group_CreateWebUser is 10006029 and Person_CreatWebUser is 10026019. They sit in different
    ''' areas, so each dispatcher sees only its own number.
    ''' </summary>
    Group_CreateWebUser = 10006029
    Group_DeleteUser = 10006030

    Group_ShowUsersProperties = 10006031
    Group_User_ManageGroups = 10006032
    Group_MarkUserAsWeb = 10006033
    Group_UnMarkUserAsWeb = 10006034
    Group_RemoveAdGroup = 10006035
    Group_UserViewLog = 10006036

    Group_SaveBelongingToGroups = 10006037
    Group_LoadOrganizationalUnitsForCurrentUser = 10006038
    Group_LoadDepartmentGroupsByUserId = 10006039
    Group_LoadGroupsByUserIdWithParents = 10006040
    Group_CheckUserIsGroupsMember = 10006041
    Group_LoadAllDepartmentGroups = 10006042
    Group_LoadAllUsersGroup = 10006043

    Group_UnblockUser = 10006044
    Group_ManagerResponsibleUsers = 10006045

    Group_EntraIdLoadAll = 10006046
    Group_ViewLog = 10006047
    Group_Last = 10006999

    ''' <summary>
    ''' The Menu area holds two jobs. ContextMenuLoadContextMenu (10724456) and
    ''' ContextMenuGetToolStrip (10724457) in the later block are separate numbers, so a test
    ''' between Menu_First and Menu_Last rejects them.
    ''' </summary>
    Menu_First = 10007000
    Menu_GetContextMenu = 10007001
    Menu_GetToolStrip = 10007002
    Menu_Last = 10007999

    ''' <summary>
    ''' Permission's highest job is Permission_HasImplicitShortcutPermission at 10008028, so the
    ''' next takes 10008029. Permission checks have three numbers: Permission_HasPermission
    ''' (10008006), Permission_Model_HasPermission (10008014) and HasPermission (10724638). Only the
    ''' first two are in this area.
    ''' </summary>
    Permission_First = 10008000
    Permission_GetAll = 10008001
    Permission_Add = 10008002
    ''' <summary>
    ''' 10008003, between Permission_Add and this member, is unassigned.
    ''' </summary>
    Permission_Remove = 10008004
    Permission_PermissionHashTable = 10008005
    Permission_HasPermission = 10008006
    Permission_Model_Save = 10008007
    Permission_Model_Delete = 10008008
    Permission_Model_Allow = 10008009
    Permission_Model_Disalow = 10008010
    Permission_Model_LoadUserPermissionById = 10008011
    Permission_Model_LoadGroupPermissionById = 10008012
    Permission_Model_LoadUsersAdministrativeFunctions = 10008013
    Permission_Model_HasPermission = 10008014
    Permission_Model_LoadPermission = 10008015
    Permission_Model_Allowable_Allow = 10008016
    Permission_Model_Allowable_Disallow = 10008017
    Permission_Model_LoadPermissionForNode = 10008018
    Permission_Model_HasPermissionOnObject = 10008019
    Permission_GetUserRoles = 10008020
    Permission_IsObjectDisconnected = 10008021
    Permission_Disconnect = 10008022
    Permission_Connect = 10008023
    Permission_Model_LoadPermissionOnRoot = 10008024
    Permission_LoadPermissionRootForObject = 10008025
    Permission_Unroot = 10008026
    Permission_GetByUserTableAndRecordId = 10008027
    Permission_HasImplicitShortcutPermission = 10008028
    Permission_Last = 10008999

    Role_First = 10009000
    ''' <summary>
    ''' Role_SaveRole (10009001) and Role_Save are different jobs. Role_Save, in the later block, is
    ''' declared as Role_Model_Save, so it carries 10009008. In the same way Role_DeleteRole is
    ''' 10009002, while Role_Delete takes Role_Model_Delete's 10009009.
    ''' </summary>
    Role_SaveRole = 10009001
    Role_DeleteRole = 10009002
    Role_AddFunction = 10009003
    Role_GetAll = 10009004
    ''' <summary>
    ''' 10009005 is unassigned: Role_GetAll is 10009004 and this member is 10009006.
    ''' </summary>
    Role_CheckDependence = 10009006
    Role_GetAllByType = 10009007
    ''' <summary>
    ''' Role_Save in the later block shares this number, 10009008. Many Role_LoadAll… members there
    ''' are likewise declared as the matching Role_Model_LoadAll… jobs, so they fall inside Role
    ''' bounds and keep the same numbers.
    ''' </summary>
    Role_Model_Save = 10009008
    Role_Model_Delete = 10009009
    Role_Model_LoadAllOrganizationalRoles = 10009010
    Role_Model_LoadAllAdministrativeRoles = 10009011
    Role_Model_LoadByRoleId = 10009012
    Role_Model_LoadFunctionsInRole = 10009013
    Role_Model_SaveFunction = 10009014
    Role_Model_RemoveFunction = 10009015
    Role_Model_CheckDependence = 10009016
    Role_Model_LoadAllTemplateRoles = 10009017
    Role_Model_LoadAllCustomSendToRoles = 10009018
    Role_Model_LoadAllProjectTypeRoles = 10009019
    Role_Model_LoadAllSavedSearchRoles = 10009020
    Role_Model_LoadAllSearchResultViewRoles = 10009021
    Role_Model_LoadAllABRoles = 10009022
    Role_Model_LoadAllExternalPublishSiteRoles = 10009023
    Role_Model_LoadAllWorkflowRoles = 10009024
    Role_Model_LoadAllFavouriteTabRoles = 10009025
    Role_Model_LoadAllAutomaticFileCreationRoles = 10009026
    Role_Model_LoadAllExtendedOverwriteRoles = 10009027

    Role_Model_LoadAllNoteProfileRoles = 10009028
    Role_Model_LoadAllDocumentTypeRoles = 10009029
    Role_Model_LoadAllExplorerViewRoles = 10009030
    Role_Model_LoadAllSharedLMLRoles = 10009031
    Role_LoadRolesForItem = 10009032
    Role_CheckName = 10009033

    Role_Model_LoadAllFavouriteRoles = 10009034
    Role_Model_LoadAllSubjectRoles = 10009035
    Role_Model_LoadAllAccountRoles = 10009036
    Role_Model_LoadAllOrganizationalRoleRoles = 10009037
    Role_Model_LoadAllAllowedOrganizationalRoles = 10009038
    ''' <summary>
    ''' The trailing "+" is an ordinary remark with no effect on compiling. Role_LoadAll in the
    ''' later block is declared as this member and shares 10009039.
    ''' </summary>
    Role_Model_LoadAll = 10009039 '+
    Role_Model_LoadAllAgendaRoles = 10009040
    Role_Model_LoadAllFavouriteTabViewRoles = 10009041
    Role_Model_LoadAllowedAgendaRoles = 10009042
    Role_Model_LoadAllReportRoles = 10009043
    Role_Model_LoadAllDocumentFlowTypeRoles = 10009044
    Role_Model_LoadAllDocumentBoxSenderSystemRoles = 10009045
    Role_Model_LoadAllMetaformFieldRoles = 10009046
    Role_Model_LoadAllDigitalPostSenderSystemRoles = 10009047
    Role_Model_LoadAllDigitalPostReceiverSystemRoles = 10009048
    Role_Model_LoadAllMailingListRoles = 10009049
    Role_Model_LoadAllMailListNotificationAtArrivalRoles = 10009050
    Role_Model_LoadAllMailingListDistributeRoles = 10009051
    ''' <summary>
    ''' Role jobs run without a gap from 10009006 to 10009051, so the next takes 10009052. Role_Last
    ''' itself is 10009999.
    ''' </summary>
    Role_Last = 10009999

    ''' <summary>
    ''' Security holds four consecutive jobs, 10010001 to 10010004. Invariant_Security_Login
    ''' (10724397), Invariant_Security_Logout (10724396), Invariant_GetCountOtherActiveUsers
    ''' (10724395) and GetCountOtherActiveUser (10724877) are separate numbers outside these bounds.
    ''' </summary>
    Security_First = 10010000
    Security_Login = 10010001
    Security_Logout = 10010002
    Security_GetCountActiveUsers = 10010003
    Security_GetCountOtherActiveUsers = 10010004
    Security_Last = 10010999

    ''' <summary>
    ''' The highest FileType job is FileType_ViewLog at 10011021, so the next takes 10011022.
    ''' FileType_UpdateArchivingActionForExistedItems, at 10724364, differs from
    ''' FileType_UpdateArchivingActionForExistedObjects here only in its last word, yet it is a
    ''' separate number outside the area.
    ''' </summary>
    FileType_First = 10011000
    FileType_Create = 10011001
    FileType_Save = 10011002
    FileType_Delete = 10011003
    FileType_Open = 10011004
    FileType_LoadById = 10011005
    FileType_LoadAll = 10011006
    FileType_Edit = 10011007
    FileType_InUse = 10011008
    FileType_CheckName = 10011009
    FileType_Model_LoadById = 10011010
    FileType_Model_LoadAll = 10011011
    FileType_Model_Save = 10011012
    FileType_Model_Delete = 10011013
    FileType_Model_InUse = 10011014
    FileType_Model_CheckName = 10011015
    FileType_ShowSQLViewList = 10011016
    FileType_Copy = 10011017
    FileType_Model_LoadAllAllowed = 10011018

    ''' <summary>
    ''' 10011019 is unassigned; FileType_Model_LoadAllAllowed ends the run before it.
    ''' </summary>
    FileType_UpdateArchivingActionForExistedObjects = 10011020
    FileType_ViewLog = 10011021
    FileType_Last = 10011999

    ''' <summary>
    ''' Document is the largest area. These numbers inside it are unassigned: 10012042, 10012043,
    ''' 10012117 to 10012121, 10012180, 10012181, 10012227, 10012242, 10012300, 10012308 to 10012310
    ''' and 10012320. The highest used is 10012364, so new Document jobs have 10012365 to 10012998.
    ''' </summary>
    Document_First = 10012000
    ''' <summary>
    ''' Document_Create is 10012001. DocumentCreateNewDocument (10724851) and
    ''' CreateDocumentFromTemplate (10723048) are separate members outside the Document bounds. A
    ''' Document range test accepts only the first.
    ''' </summary>
    Document_Create = 10012001
    ''' <summary>
    ''' DeleteDictionaryDualNode, in the later block, is declared as Document_Delete and shares
    ''' 10012002. It therefore passes a Document range test, and a receiver cannot tell the two
    ''' names apart.
    ''' </summary>
    Document_Delete = 10012002
    Document_Trash = 10012003
    ''' <summary>
    ''' AgendaItemProperties, in the later block, is declared as Document_Edit and carries 10012004.
    ''' Although its name says Agenda, that member falls inside the Document bounds, not inside
    ''' Agenda_First to Agenda_Last.
    ''' </summary>
    Document_Edit = 10012004
    Document_LoadById = 10012005
    Document_GetFile = 10012006 'retrieve file from document store to client
    Document_LoadAll = 10012007
    Document_Save = 10012008
    Document_Lock = 10012009
    Document_UnLock = 10012010
    ''' <summary>
    ''' The attribute only warns, so callers that still name Document_Move build, and 10012011 keeps
    ''' mapping to it at run time.
    ''' </summary>
    <Obsolete("This enum item is obsolete and shouldn't be used. Use Document_MoveMultiple item instead ", False)> Document_Move = 10012011
    Document_SelectMRU = 10012012
    ''' <summary>
    ''' Only a trailing comment marks this one, so the compiler raises nothing.
    ''' </summary>
    Document_SelectMFU = 10012013 'obsolete
    Document_Upload = 10012014
    Document_IsCreatedInDocumentStore = 10012015
    ''' <summary>
    ''' Document_LoadByNumber (10012016), Document_LoadByNumber_User (10012178),
    ''' LoadDocumentByNumber (10724027) and LoadDocumentsByNumber (10724026) are four numbers. Only
    ''' the first two pass a Document range test.
    ''' </summary>
    Document_LoadByNumber = 10012016
    Document_SaveToFile = 10012017
    Document_SaveShortcutToFileLocate = 10012018
    Document_SaveToFileProperties = 10012019
    Document_SaveToFileShow = 10012020
    Document_SaveShortcutToDesktopFileLocate = 10012021
    Document_SaveToDesktopFileProperties = 10012022
    Document_SaveToDesktopFileShow = 10012023
    Document_SaveToEmailFileLocate = 10012024
    Document_SaveToEmailFileProperties = 10012025
    Document_SaveToEmailFileShow = 10012026
    Document_SaveToClipBoardFileLocate = 10012027
    Document_SaveToClipBoardFileProperties = 10012028
    Document_SaveToClipBoardFileShow = 10012029
    Document_GetSearchDataById = 10012030
    Document_Model_LoadById = 10012031
    Document_Model_LoadWord = 10012032
    Document_Model_SavedHtml = 10012033
    Document_Model_SavedPdf = 10012034
    Document_Model_UpdateMRU = 10012035
    Document_Locate = 10012036
    Document_Model_Save = 10012037
    Document_DeleteFromJournal = 10012038
    ''' <summary>
    ''' The obsolete Document_Move points callers to this member. MOVE_DOCUMENT (10723442) and
    ''' WebServiceDocumentMove (10724070) in the later block are separate numbers.
    ''' </summary>
    Document_MoveMultiple = 10012039
    ''' <summary>
    ''' DeleteDictionaryReferenceNode, in the later block, is declared as this member and shares
    ''' 10012040. DOCUMENT_DELETE_MULTI, at 10723449, is a different number outside the area.
    ''' </summary>
    Document_DeleteMultiple = 10012040
    Document_Model_LoadByIdWithSearchData = 10012041

    ''' <summary>
    ''' Numbering jumps from 10012041 to 10012044, and the two numbers between have no member.
    ''' </summary>
    Document_Model_CheckOut = 10012044
    Document_Model_UndoCheckOut = 10012045
    Document_Model_CheckIn = 10012046
    Document_Model_Delete = 10012047

    Document_Model_ShowActiveVersion = 10012048
    Document_Model_ShowSpecificVersion = 10012049

    Document_Model_CreateDocumentFromTemplate = 10012050
    Document_Model_CreateDocumentFromUploadedFile = 10012051
    Document_Model_CreateTemplate = 10012052

    Document_EmailDocument = 10012053
    Document_EmailDocumentMultiple = 10012054

    Document_SaveToEmailFileLocateMultiple = 10012055
    Document_SaveToClipBoardFileLocateMultiple = 10012056
    Document_Model_InUse = 10012057
    Document_SaveShortcutToFileLocateMultiple = 10012058
    Document_SaveShortcutToDesktopFileLocateMultiple = 10012059

    Document_SaveDocumentToDesktop = 10012060
    Document_SaveDocumentToFile = 10012061
    Document_SaveDocumentToClipBoard = 10012062
    Document_SaveDocumentToEmail = 10012063
    Document_SaveDocumentToDesktopMultiple = 10012064
    Document_SaveDocumentToFileMultiple = 10012065
    Document_SaveDocumentToClipBoardMultiple = 10012066
    Document_SaveDocumentToEmailMultiple = 10012067

    Document_TakeOffline = 10012068
    Document_Synchronize = 10012069
    Document_UpdateOffline = 10012070
    Document_Model_ShowDraftVersion = 10012071
    Document_Model_CheckIn_Path = 10012072
    Document_SyncBoth = 10012073
    Document_Model_LoadListFromIdList = 10012074
    Document_Model_ExistsInDocumentStore = 10012075
    Document_CreateImage = 10012076

    Document_TakeOffline_Multiple = 10012077
    Document_Synchronize_Multiple = 10012078
    Document_UpdateOffline_Multiple = 10012079
    Document_SyncBoth_Multiple = 10012080

    Document_Restore = 10012081
    Document_Delete_Permanently = 10012082
    ''' <summary>
    ''' The trailing "RestoreFrom" is a remark only. Template_Restore_NewLocation at 10018013
    ''' carries the same remark but is a Template job with its own number.
    ''' </summary>
    Document_Restore_NewLocation = 10012083 'RestoreFrom
    Document_EmptyRecycleBin = 10012084
    Document_RestoreMultiple = 10012085
    Document_Delete_PermanentlyMultiple = 10012086
    Document_Restore_NewLocationMultiple = 10012087

    Document_LoadUserEntryIds = 10012088
    Document_Copy = 10012089

    Document_Model_ExistDocumentByEntryId = 10012090
    Document_Copy_Multiple = 10012091

    Document_SendToContact = 10012092
    Document_SendToContactMultiple = 10012093
    Document_Model_IsCreatedInDocumentStore = 10012094
    Document_Model_Move = 10012095
    Document_Cancel = 10012096
    Document_Model_LoadAll = 10012097

    Document_SavePdfToDesktop = 10012098
    Document_SavePdfToFile = 10012099
    Document_SavePdfToEmail = 10012100
    Document_SavePdfToClipBoard = 10012101
    Document_SendPdfToContact = 10012102

    Document_SavePdfToDesktopMultiple = 10012103
    Document_SavePdfToFileMultiple = 10012104
    Document_SavePdfToEmailMultiple = 10012105
    Document_SavePdfToClipBoardMultiple = 10012106
    Document_SendPdfToContactMultiple = 10012107

    Document_LoadByParentId = 10012108
    Document_GetAttachmentCount = 10012109
    Document_CreateExternalDocumentLink = 10012110
    Document_ChangeExternalDocumentLinkProperties = 10012111
    Document_IsDeleted = 10012112
    Document_IsDeletedMultiple = 10012113

    Document_GetDocumentsByCheckBox = 10012114

    Document_Model_LoadAllFileOnline = 10012115

    ''' <summary>
    ''' After this member five numbers, 10012117 to 10012121, are unassigned; the next job is
    ''' 10012122.
    ''' </summary>
    <Obsolete("Offline is deprecated", False)> Document_MarkOffline = 10012116
    ''' <summary>
    ''' DocumentUploadNewVersion, in the later block, is declared as Document_UploadNewVersion and
    ''' shares 10012122. DocumentVersion_UploadNewVersion, at 10016021, is a separate job in the
    ''' DocumentVersion area.
    ''' </summary>
    Document_UploadNewVersion = 10012122
    Document_Model_LoadAllMarkedOffline = 10012123

    Document_UpdateAllMarkedInList = 10012124

    Document_CustomSendToShortcut = 10012125
    Document_CustomSendToDocument = 10012126
    Document_MailListSendEmailWithShortCut = 10012127
    Document_Model_PublishByUser = 10012128
    Document_ViewLog = 10012129

    Document_LoadTemplatesByParentId = 10012130
    Document_LoadReportTemplatesByFileTypeId = 10012131

    Document_GetSearchDataCompleteById = 10012132

    Document_ExternalPublish = 10012133
    Document_ExternalUnpublish = 10012134
    Document_ExternalRepublish = 10012135

    Document_LoadRelatedTemplatesByFileTypeId = 10012136

    Document_LoadRelatedTemplates = 10012137

    Document_LoadFavoriteTemplates = 10012138
    Document_LoadByTitle = 10012139

    Document_UploadNewVersionAndDeleteSource = 10012140

    ''' <summary>
    ''' Referencing this member is a compile error. The attribute text names two jobs that take its
    ''' place, and both are live members further down, at 10012345 and 10012346.
    ''' </summary>
    <Obsolete("Use Document_SavePDFForVersion or Document_GetPDFForVersion", True)> Document_ConvertToPdf = 10012141
    ''' <summary>
    ''' Document_CopyToPdf and its Multiple form (10012142 and 10012143) carry no attribute, unlike
    ''' Document_ConvertToPdf at 10012141 just before them. CopyAsPdf (10723314) and
    ''' CopyMultipleAsPdf (10723313) are separate numbers outside the area.
    ''' </summary>
    Document_CopyToPdf = 10012142
    Document_CopyToPdf_Multiple = 10012143

    Document_ShowActiveVersion_Pdf = 10012144
    Document_SendFolderContentToZip = 10012145
    Document_SendSelectionToZip = 10012146

    Document_Print = 10012147
    Document_Print_Multiple = 10012148

    ''' <summary>
    ''' ConvertToOffice2007, in the later block, is a separate member at 10724089. So are
    ''' ConvertDocumentActionToOffice2007 (10723560) and BatchConvertDocumentActionToOffice2007
    ''' (10723561). Only this one passes a Document range test.
    ''' </summary>
    Document_ConvertToOffice2007 = 10012149
    Document_LoadDocumentsByParent = 10012150

    Document_SaveExtension = 10012151
    Document_ArchiveToZip = 10012152

    Document_ArchiveToZipToDesktop = 10012153
    Document_ArchiveToZipToFile = 10012154
    Document_ArchiveToZipToEmail = 10012155
    Document_ArchiveToZipToClipBoard = 10012156
    Document_ArchiveToZipToContact = 10012157

    Document_ArchiveToZipToDesktopMultiple = 10012158
    Document_ArchiveToZipToFileMultiple = 10012159
    Document_ArchiveToZipToEmailMultiple = 10012160
    Document_ArchiveToZipToClipBoardMultiple = 10012161
    Document_ArchiveToZipToContactMultiple = 10012162

    Document_CopyThumbnailsAndPreviewsToHomeDirectory = 10012163
    Document_GetThumbnailPathList = 10012164
    Document_GetPreviewPathList = 10012165
    ''' <summary>
    ''' DocumentDeleteAllVersions, in the later block, is declared as this member and shares
    ''' 10012166.
    ''' </summary>
    Document_DeleteAllVersions = 10012166
    Document_ChangeStatus = 10012167
    Document_ChangeStatusMultiple = 10012168

    Document_CustomSendToShortcutMultiple = 10012169
    Document_CustomSendToDocumentMultiple = 10012170

    Document_CreateLetterMergeDocument = 10012171
    Document_CreateLetterMergeDocumentFromTemplate = 10012172
    Document_LoadLetterMergeSource = 10012173
    Document_SaveStatus = 10012174

    Document_CheckInWithParameters = 10012175

    Document_ShowActiveVersionForPictures = 10012176
    Document_UpdateLetterMergeSource = 10012177

    Document_LoadByNumber_User = 10012178
    Document_CreateLinkToDocument = 10012179

    ''' <summary>
    ''' 10012180 and 10012181 have no member; the run resumes here at 10012182.
    ''' </summary>
    Document_Print_MultiplePictures = 10012182
    Document_ImplementMSOPproperties = 10012183
    Document_CreateLinkToDNO = 10012184

    Document_ReExtract = 10012185
    Document_ReExtractById = 10012186
    Document_CreateDocumentFromUploadedInOutlookFile = 10012187
    Document_ViewProperties = 10012188
    Document_Model_CopyActiveVersionToReadOnly = 10012189
    Document_CheckNameUsingCreationPath = 10012190
    Document_CheckPictureFoldersInCreationPath = 10012191
    Document_UpdateExcelReferences = 10012192
    Document_LoadExcelReferences = 10012193
    Document_ShowReferencedExcelDocuments = 10012194
    Document_GetDocumentCountByParent = 10012195
    Document_GetDocumentCountByParentIds = 10012196

    Document_LoadAllRelatedTemplates = 10012197
    Document_CreateDocumentCreatedInOffline = 10012198

    Document_SaveToEmail_Template = 10012199
    Document_SaveToEmail_Template_Multiple = 10012200

    Document_CreateMeetingRequest = 10012201
    Document_ChangeDocumentType = 10012202

    Document_ImplementMSOPpropertiesFromFile = 10012203
    Document_CreateOutlookTask = 10012204

    Document_CreateDocumentFromTemplateReference = 10012205
    Document_Model_CreateDocumentFromTemplateReference = 10012206
    Document_ViewReferencedTemplate = 10012207
    Document_IsTemplateUsedInFileTypes = 10012208
    Document_CopyTemplate = 10012209
    Document_LoadNativeDocumentsByParent = 10012210
    Document_LoadStreamDocumentsByParent = 10012211
    Document_LoadThumbnailsAndPreviews = 10012212
    Document_CreateRegistration = 10012213
    Document_Model_CreateRegistration = 10012214

    Document_LoadDeletedNativeDocuments = 10012215

    Document_ImplementMSOPproperties_Multiple = 10012216
    Document_ImplementMSOPpropertiesFromFile_Multiple = 10012217

    Document_ExportImageToPicasa = 10012218

    Document_LoadDocumentListWebPartDocumentsByParent = 10012219
    Document_GetDocumentImageDataPath = 10012220

    ''' <summary>
    ''' In the Document area too, emptying this recycle bin and deleting from it permanently are
    ''' compile errors, while the restore members stay live. 10012221, 10012222 and 10012224 remain
    ''' reserved.
    ''' </summary>
    <Obsolete("obsolete", True)> Document_EmptyAutomaticDiscardingRecycleBin = 10012221
    <Obsolete("obsolete", True)> Document_Delete_Permanently_FromAutomaticDiscardingRecycleBin = 10012222
    Document_Restore_FromAutomaticDiscardingRecycleBin = 10012223
    <Obsolete("obsolete", True)> Document_Delete_Permanently_FromAutomaticDiscardingRecycleBinMultiple = 10012224
    Document_Restore_FromAutomaticDiscardingRecycleBinMultiple = 10012225

    Document_LoadDocumentListByDocumentIds = 10012226
    ''' <summary>
    ''' 10012227 is unassigned; this member is 10012228.
    ''' </summary>
    Document_GetInvoiceStatistics = 10012228
    Document_CreateFromDefinedTemplate = 10012229
    Document_SendToEmailUsingTemplate = 10012230
    Document_SendToEmailUsingTemplate_Multiple = 10012231
    Document_ChangeDocumentType_Multiple = 10012232
    Document_LoadByWebCommentAttachmentId = 10012233

    Document_RotateInvoice = 10012234

    Document_LoadCheckedOutFromWebClient = 10012235
    Document_SendDocumentVersionShortcutToFile = 10012236
    Document_SendDocumentVersionShortcutToDesktop = 10012237
    Document_SendDocumentVersionShortcutToEmail = 10012238
    Document_SendDocumentVersionShortcutToEmailTemplate = 10012239
    Document_SendDocumentVersionShortcutToClipboard = 10012240
    Document_SendDocumentVersionShortcutToURL = 10012241
    ''' <summary>
    ''' 10012242 is unassigned; this member is 10012243.
    ''' </summary>
    Document_AddToNeededToConvertVideo = 10012243 'show job
    Document_EditThumbnail = 10012244 'edit job
    Document_CreateThumbnailFromUploadedFile = 10012245
    Document_SaveUploadedByUserPreviewThumbnail = 10012246
    Document_GetUploadedByUserThumbnailPath = 10012247
    Document_MakeThumbnailDefault = 10012248
    Document_DeleteThumbnailsFromHomeDirectory = 10012249
    Document_OpenWithViewer = 10012250
    Document_Journalize = 10012251
    Document_RemoveFromDailyMail = 10012252
    Document_ShowActiveVersion_Tif = 10012253
    Document_GetDailyMailDocumentsCount = 10012254
    Document_CanViewDailyMailDocument = 10012255
    Document_CreateDocumentFromUploadedOfficeFile = 10012256
    Document_CopyPreviewsToHomeDirectory = 10012257
    Document_LoadPreviews = 10012258
    Document_LoadByIdentity = 10012259
    Document_CopyThumbnailsToHomeDirectory = 10012260
    Document_LoadThumbnails = 10012261
    Document_AssignUsers = 10012262
    Document_AssignGroups = 10012263
    Document_EditConfidential = 10012264
    Document_SaveDailyMailParts = 10012265
    Document_LoadAllFromFile = 10012266
    ''' <summary>
    ''' The DocumentBox members differ in strength. This one only warns, while the
    ''' _CheckSubscription member below and Document_SendToDocumentBox_IsAvailable at 10012343 are
    ''' compile errors.
    ''' </summary>
    <Obsolete("obsolete since 6.3", False)> Document_SendToDocumentBox = 10012267
    Document_Model_ExistsInDocumentStoreByUrl = 10012268
    Document_ShowPdfPreview = 10012269
    <Obsolete("obsolete since 6.3", True)> Document_SendToDocumentBox_CheckSubscription = 10012270
    Document_SavePdfPreview = 10012271
    Document_IsConvertedToPdf = 10012272
    Document_ChangeStatusWithoutPrompt = 10012273
    Document_CreateEmail = 10012274
    Document_UseAsSource = 10012275
    Document_LoadAllFromFileWithoutPermissions = 10012276
    Document_SavePreviewThumbnailPathes = 10012277

    ' ----------- Agenda -----------
    Document_CreateAgendaItem = 10012278
    ''' <summary>
    ''' The agenda jobs from 10012278 on act on documents and carry Document numbers. A test on the
    ''' Agenda, AgendaItem or Agenda_Meeting areas therefore does not match them.
    ''' </summary>
    Document_LoadDeletedAgendaItems = 10012279
    Document_Model_MarkDocumentAsViewed = 10012280
    Document_Model_MarkDocumentAsViewedByUser = 10012281
    ' The document_createagendadecision was created for specific behaves of bot and will be changed in the future
    Document_CreateAgendaDecision = 10012282
    ' The document_createdecisiondocumentfromtemplate is differ from the document_createdocumentfromtemplate in the custom header handling
    Document_CreateDecisionDocumentFromTemplate = 10012283
    ' The document_editagendadecision was created for obtaining the appropriate permission on meeting mode
    Document_EditAgendaDecision = 10012284
    Document_OpenWith = 10012285
    Document_IsTemplateUsedInAgendaCommittee = 10012286
    Document_CreateDecisionDocumentFromFile = 10012287

    Document_SaveDocumentPdfPreview = 10012288
    Document_LockMultiple = 10012289
    Document_UnlockMultiple = 10012290
    ''' <summary>
    ''' Referencing this member is a compile error. 10012291 stays reserved and does not act as a
    ''' second number for Document_Save, which is 10012008.
    ''' </summary>
    <Obsolete("Please, use Document_Save instead", True)> Document_SavePhraseMergeOptions = 10012291
    Document_SendDocumentURLToContact = 10012292
    Document_LoadPhrasesByMergeType = 10012293
    Document_LoadPhrasesByIdList = 10012294
    ''' <summary>
    ''' This member only warns, and its job number remains live.
    ''' </summary>
    <Obsolete("obsolete since 6.3", False)> Document_Distribute = 10012295
    Document_LoadPhrasesByCustomFieldNameList = 10012296
    Document_CreateDistributionDocument = 10012297
    Document_PreviewDistributionDocument = 10012298
    Document_CombineDocuments = 10012299

    ''' <summary>
    ''' 10012300 is unassigned; the run resumes here at 10012301.
    ''' </summary>
    Document_GetDocumentsInformationByName = 10012301
    Document_SaveSigningRoleTypeId = 10012302
    ''' <summary>
    ''' RequestElectronicSigningOfDocument is declared as this member, and
    ''' RequestElectronicSigningOfMultipleDocuments as Document_PrepareForSigningMultiple, so each
    ''' pair shares one number: 10012303 and 10012304.
    ''' </summary>
    Document_PrepareForSigningSingle = 10012303
    Document_PrepareForSigningMultiple = 10012304
    Document_VerifyPhraseMergeOptions = 10012305
    Document_IsUsedInActiveEnvelope = 10012306
    Document_GenerateThumbnail = 10012307

    ''' <summary>
    ''' 10012308 to 10012310 have no member.
    ''' </summary>
    Document_CombineDocuments_SaveToGartaNia = 10012311
    Document_CombineDocuments_Combine = 10012312
    Document_CombineDocuments_PdfPreview = 10012313
    Document_RemovePDFPassword = 10012314
    Document_ComposePDF = 10012315
    Document_CheckInLock = 10012316
    Document_CheckInUnlock = 10012317
    Document_GetCheckInLock = 10012318

    Document_AreUsedInActiveEnvelope = 10012319

    ''' <summary>
    ''' 10012320 is unassigned.
    ''' </summary>
    Document_ShowParentEnvelopes = 10012321

    Document_PublishAsPDF = 10012322

    ''' <summary>
    ''' RequestNemIDSigningOfDocument and RequestNemIDSigningOfMultipleDocuments, in the later
    ''' block, are declared as these two members and carry 10012323 and 10012324.
    ''' </summary>
    Document_PrepareForSigningSingleNemID = 10012323
    Document_PrepareForSigningMultipleNemID = 10012324

    ''' <summary>
    ''' RequestBankIDSigningOfDocument and RequestBankIDSigningOfMultipleDocuments are declared as
    ''' these two members and carry 10012325 and 10012326.
    ''' </summary>
    Document_PrepareForSigningSingleBankId = 10012325
    Document_PrepareForSigningMultipleBankId = 10012326
    Document_CreateAndSendForm = 10012327
    Document_EmptyRecycleBin_DocumentId = 10012328
    Document_IsNativeDocument = 10012329
    Document_RecycleBin_ViewLog = 10012330
    Document_PortalLinkToClipboard = 10012331
    Document_PortalPDFLinkToClipboard = 10012332
    Document_SendDocumentPDFURLToContact = 10012333
    Document_LoadTitlesByParent = 10012334
    Document_DistributeToSigning = 10012335
    Document_CreateRegistrationWithDefinedDocType = 10012336
    Document_CreateSigningDistributionDocument = 10012337
    Document_GetPathListOnEmptyRecycleBin = 10012338
    Document_GetDocumentContent = 10012339
    Document_CombineDocuments_UpdateEachDocument = 10012340
    Document_SendAlertNotification = 10012341
    Document_CopyActiveVersion = 10012342
    <Obsolete("obsolete", True)> Document_SendToDocumentBox_IsAvailable = 10012343
    Document_Model_SaveCheckOutInfo = 10012344
    ''' <summary>
    ''' The obsolete Document_ConvertToPdf names this job and Document_GetPDFForVersion (10012346)
    ''' as its replacements. ServerCacheSavePDFForVersion (10724084) and ServerCacheGetPDFForVersion
    ''' (10724085) are separate numbers outside the Document bounds.
    ''' </summary>
    Document_SavePDFForVersion = 10012345
    Document_GetPDFForVersion = 10012346
    Document_GetPDFForVersionDSPath = 10012347
    Document_LoadByNodeId = 10012348

    Document_Restore_FromAutomaticDiscardingRecycleBinToNewLocation = 10012349
    Document_Restore_FromAutomaticDiscardingRecycleBinToNewLocationMultiple = 10012350

    Document_SendToOneDrive = 10012351
    Document_SendToOneDrive_Multiple = 10012352
    Document_LoadByOneDriveIds = 10012353

    Document_PortalLocatorToClipboard = 10012354
    Document_PortalLocatorToContact = 10012355
    Document_ApplyProperties = 10012356

    Document_CreateMedia = 10012357
    Document_DistributeDigitalPost = 10012358
    Document_SendToDigitalPost = 10012359
    Document_CopyLatestVersion = 10012360
    Document_DistributeSplitByCPR = 10012361
    Document_PdfTestUa = 10012362
    Document_PdfOptimize = 10012363
    ''' <summary>
    ''' This is the highest Document job. SaveCheckOutPath (10724035) and SaveCheckOutInfo
    ''' (10724034) in the later block are separate numbers from this member and from
    ''' Document_Model_SaveCheckOutInfo (10012344).
    ''' </summary>
    Document_Model_SaveCheckOutPath = 10012364

    ''' <summary>
    ''' Document_Last is 10012999. Aliases from the later block that name Document jobs fall inside
    ''' it and pass a Document range test. These include AgendaItemProperties,
    ''' DeleteDictionaryDualNode, DeleteDictionaryReferenceNode, DocumentUploadNewVersion,
    ''' DocumentDeleteAllVersions and the six Request…Signing members.
    ''' </summary>
    Document_Last = 10012999

    ''' <summary>
    ''' FileFolder jobs run without a gap from 10013008 to 10013071, so the next takes 10013072.
    ''' FileFolderCreate and FileFolder_RestoreFromAutomaticDiscardingRecycleBin, in the later
    ''' block, are declared as members of this area and share their numbers.
    ''' </summary>
    FileFolder_First = 10013000
    FileFolder_Create = 10013001
    ''' <summary>
    ''' 10013002 is unassigned.
    ''' </summary>
    FileFolder_Delete = 10013003
    FileFolder_GetById = 10013004
    ''' <summary>
    ''' The trailing "refactored" is a remark only. It does not change the number or how the
    ''' compiler treats the member.
    ''' </summary>
    FileFolder_Move = 10013005 'refactored
    FileFolder_Edit = 10013006
    ''' <summary>
    ''' 10013007 is unassigned.
    ''' </summary>
    FileFolder_SearchIn = 10013008
    FileFolder_InUse = 10013009
    FileFolder_Model_LoadById = 10013010
    FileFolder_Model_InUse = 10013011
    FileFolder_CreateImageFolder = 10013012
    FileFolder_Model_Save = 10013013
    FileFolder_Model_Delete = 10013014
    FileFolder_Model_Move = 10013015
    FileFolder_DeleteMultiple = 10013016

    FileFolder_SaveToFileLocate = 10013017
    FileFolder_SaveToDesktopFileLocate = 10013018
    FileFolder_SaveToEmailFileLocate = 10013019
    FileFolder_SaveToClipBoardFileLocate = 10013020
    FileFolder_Locate = 10013021
    FileFolder_ViewLog = 10013022
    FileFolder_GetByParentAndPath = 10013023
    FileFolder_MailToContact = 10013024
    FileFolder_TryFindByName = 10013025
    FileFolder_CreateLinkToDNO = 10013026
    ''' <summary>
    ''' FileFolder_MarkOffline and its neighbours carry no Obsolete attribute, unlike
    ''' File_MarkOffline and Document_MarkOffline. Naming them raises no warning.
    ''' </summary>
    FileFolder_MarkOffline = 10013027
    FileFolder_MarkOffline_Multiple = 10013028
    FileFolder_UnMarkOffline = 10013029
    FileFolder_UnMarkOffline_Multiple = 10013030
    FileFolder_MoveOffline = 10013031
    FileFolder_Sync = 10013032
    FileFolder_SaveToEmail_Template = 10013033
    FileFolder_CreateMeetingRequest = 10013034
    FileFolder_CreatePermissionFolder = 10013035
    FileFolder_PublishImagesToPicasa = 10013036
    FileFolder_MailUsingTemplate = 10013037
    FileFolder_LoadStreamsByFileId = 10013038
    FileFolder_CreateVideoFolder = 10013039
    FileFolder_HasAnySubFile = 10013040
    FileFolder_CreateEmailFolder = 10013041
    FileFolder_ConvDocFol2EmailFol = 10013042
    FileFolder_ContainsEmailsOnly = 10013043
    FileFolder_ConvDocFol2EmailFolById = 10013044
    FileFolder_ConvEmailFol2DocFolById = 10013045
    FileFolder_ConvDocFol2EmailFolById_Multiple = 10013046
    FileFolder_ConvEmailFol2DocFolById_Multiple = 10013047
    FileFolder_SaveEmailGroupState = 10013048
    FileFolder_CollapseAllGroups = 10013049
    FileFolder_ExpandAllGroups = 10013050
    FileFolder_SaveEmailGroupStateByParentAndDocumentId = 10013051
    FileFolder_LoadByFileId = 10013052
    FileFolder_SaveToFileLocateMultiple = 10013053
    FileFolder_SaveToDesktopFileLocateMultiple = 10013054
    FileFolder_SaveToEmailFileLocateMultiple = 10013055
    FileFolder_SaveToClipBoardFileLocateMultiple = 10013056
    FileFolder_SaveToEmail_Template_Multiple = 10013057
    FileFolder_CreateAgendaFolder = 10013058
    FileFolder_HasDocuments = 10013059

    ''' <summary>
    ''' FileFolder_RestoreFromAutomaticDiscardingRecycleBin, without the underscore before From, is
    ''' declared as this member and shares 10013060. RestoreFromAutomaticDiscardingRecycleBin
    ''' (10724170) and RestoreFileFromAutomaticDiscardingRecycleBin (10724336) are separate numbers.
    ''' </summary>
    FileFolder_Restore_FromAutomaticDiscardingRecycleBin = 10013060
    FileFolder_Restore_FromAutomaticDiscardingRecycleBinMultiple = 10013061

    FileFolder_Discard = 10013062
    FileFolder_ContentZIP = 10013063
    FileFolder_SyncEmailFolderGroupState = 10013064

    FileFolder_Restore_FromAutomaticDiscardingRecycleBinToNewLocation = 10013065
    FileFolder_Restore_FromAutomaticDiscardingRecycleBinToNewLocationMultiple = 10013066

    FileFolder_PortalLocatorToClipboard = 10013067
    FileFolder_PortalLocatorToContact = 10013068
    FileFolder_GetEmailGroupName = 10013069
    FileFolder_CreateMediaFolder = 10013070
    ''' <summary>
    ''' This is the highest FileFolder job. ExportDocumentFolder, at 10723139, is a separate number
    ''' outside these bounds.
    ''' </summary>
    FileFolder_ExportFolder = 10013071
    FileFolder_Last = 10013999

    ''' <summary>
    ''' In this area 10014007 and 10014012 to 10014015 have no member.
    ''' </summary>
    DocumentStore_First = 10014000
    DocumentStore_GetList = 10014001
    DocumentStore_Edit = 10014002
    DocumentStore_Delete = 10014003
    DocumentStore_Create = 10014004
    DocumentStore_LoadById = 10014005
    DocumentStore_Save = 10014006
    DocumentStore_DefaultPath = 10014008
    ''' <summary>
    ''' DocumentStoreInUse, in the later block, is declared as this member and shares 10014009.
    ''' Nearby names there, such as LoadDocumentStoreById (10724239), carry numbers of their own.
    ''' </summary>
    DocumentStore_InUse = 10014009
    DocumentStore_CheckName = 10014010
    DocumentStore_Model_LoadById = 10014011
    DocumentStore_Model_InUse = 10014016
    DocumentStore_Model_CheckName = 10014017
    DocumentStore_Model_Delete = 10014018
    DocumentStore_Model_Save = 10014019
    DocumentStore_Model_LoadAll = 10014020
    DocumentStore_Model_Validation = 10014021
    DocumentStore_Model_ValidationHomeDirectory = 10014022
    DocumentStore_Model_ValidateAll = 10014023
    DocumentStore_Model_GetDefault = 10014024
    DocumentStore_Model_LoadByIdWithoutPassword = 10014025
    DocumentStore_Last = 10014999

    ''' <summary>
    ''' DocumentType jobs run without a gap from 10015001 to 10015018, so the next takes 10015019.
    ''' DocumentTypeFirst and DocumentTypeLast, in the later block, are declared as this area's
    ''' bounds, so a test between them covers exactly 10015000 to 10015999.
    ''' </summary>
    DocumentType_First = 10015000
    DocumentType_LoadAll = 10015001
    DocumentType_LoadById = 10015002
    DocumentType_Save = 10015003
    DocumentType_Delete = 10015004
    DocumentType_Create = 10015005
    DocumentType_Edit = 10015006
    DocumentType_InUse = 10015007
    DocumentType_CheckName = 10015008
    DocumentType_Model_LoadById = 10015009
    DocumentType_Model_LoadAll = 10015010
    DocumentType_Model_InUse = 10015011
    DocumentType_Model_Delete = 10015012
    DocumentType_Model_Save = 10015013
    DocumentType_Model_CheckName = 10015014
    ''' <summary>
    ''' DocumentType_LoadWithMailList (10724249) and DocumentType_LoadWithDailyMail (10724250) in
    ''' the later block are separate members. Despite the prefix they lie outside the DocumentType
    ''' bounds.
    ''' </summary>
    DocumentType_Model_LoadWithMailList = 10015015
    DocumentType_LoadAllForArchiving = 10015016
    DocumentType_Model_LoadWithDailyMail = 10015017

    DocumentType_LoadDocumentRegistrationTypesByFileTypeId = 10015018
    DocumentType_Last = 10015999

    ''' <summary>
    ''' DocumentVersion jobs run without a gap from 10016001 to 10016023, so the next takes
    ''' 10016024. The DocumentVersion_ members at 10724251 to 10724262 share the prefix but fall
    ''' outside these bounds.
    ''' </summary>
    DocumentVersion_First = 10016000
    DocumentVersion_GetList = 10016001
    DocumentVersion_Compare = 10016002
    DocumentVersion_LoadById = 10016003
    DocumentVersion_GetLatest = 10016004
    DocumentVersion_Model_GetList = 10016005
    DocumentVersion_Model_LoadById = 10016006
    DocumentVersion_Model_GetActive = 10016007
    DocumentVersion_Model_MakeActiveVersion = 10016008
    DocumentVersion_Model_GetLatest = 10016009
    ''' <summary>
    ''' "refactored" is a remark only. DocumentVersion_Delete, at 10724257, is a different member
    ''' from this one at 10016010.
    ''' </summary>
    DocumentVersion_Model_Delete = 10016010 'refactored
    DocumentVersion_Model_GetNextVersion = 10016011
    DocumentVersion_Model_GetDraft = 10016012
    DocumentVersion_Save = 10016013

    DocumentVersion_LoadAllForDocumentDataMove = 10016014

    DocumentVersion_UpdateDocumentData = 10016015
    DocumentVersion_SaveDescription = 10016016
    ''' <summary>
    ''' Drafts have several numbers: this job, DocumentVersion_MakeDraft1 and
    ''' DocumentVersion_MakeDraft2 (10724259 and 10724260), DocumentAction_MakeDraft (10022015) and
    ''' DocumentConvertToDraft (10723193). Only the first is a DocumentVersion job.
    ''' </summary>
    DocumentVersion_MakeDraft = 10016017
    DocumentVersion_VerifyVersion = 10016018
    DocumentVersion_LoadLatestPublishFromLog = 10016019
    DocumentVersion_SaveCertifiedBySigning = 10016020
    DocumentVersion_UploadNewVersion = 10016021
    DocumentVersion_ChangeToPublish = 10016022
    DocumentVersion_ChangeToDraft = 10016023

    DocumentVersion_Last = 10016999

    ''' <summary>
    ''' This area holds a single job, but its bounds still reserve 10017002 to 10017998 for it.
    ''' </summary>
    DocumentAttachment_First = 10017000
    DocumentAttachment_Create = 10017001
    DocumentAttachment_Last = 10017999

    ''' <summary>
    ''' Template jobs run without a gap from 10018001 to 10018048, so the next takes 10018049.
    ''' MoveTemplate (10724071) and WebServiceCopyTemplate (10724011) in the later block lie outside
    ''' these bounds.
    ''' </summary>
    Template_First = 10018000
    Template_Create = 10018001
    Template_Trash = 10018002
    Template_Delete = 10018003
    Template_Open = 10018004
    Template_Move = 10018005
    Template_LoadByParentId = 10018006
    Template_CheckDependence = 10018007
    Template_Model_InUse = 10018008
    Template_Model_Move = 10018009
    Template_EmptyRecycleBin = 10018010
    Template_Delete_Permanently = 10018011
    Template_Restore = 10018012
    Template_Restore_NewLocation = 10018013 'RestoreFrom
    Template_Delete_PermanentlyMultiple = 10018014
    Template_RestoreMultiple = 10018015
    Template_Restore_NewLocationMultiple = 10018016 'RestoreFrom
    Template_Dno_ToDesktop = 10018017
    Template_Dno_ToFile = 10018018
    Template_Dno_ToEmail = 10018019
    Template_Dno_ToClipboard = 10018020
    Template_ImplementMsoProperties = 10018021
    Template_Dno_ToEmail_Template = 10018022
    Template_ImplementMsoPropertiesFromFile = 10018023
    Template_Copy = 10018024
    Template_ImplementMsoProperties_Multiple = 10018025
    Template_ImplementMsoPropertiesFromFile_Multiple = 10018026
    Template_Locate = 10018027

    ''' <summary>
    ''' The Send_To singles take 10018028 to 10018035 and their Multiple forms are eight later. The
    ''' Dno singles do not follow that pattern: they take 10018017 to 10018020 plus ToEmail_Template
    ''' at 10018022, while their Multiple forms at 10018044 to 10018048 place
    ''' ToEmail_Template_Multiple before ToClipboard_Multiple. No single offset maps one Dno job to
    ''' its multiple form.
    ''' </summary>
    Template_Send_To_Desktop = 10018028
    Template_Send_To_File = 10018029
    Template_Send_To_Email = 10018030
    Template_Send_To_Clipboard = 10018031
    Template_Send_To_Contact = 10018032
    Template_Send_To_Printer = 10018033
    Template_Send_To_CreateLink = 10018034
    Template_Send_To_Custom = 10018035

    Template_Send_To_Desktop_Multiple = 10018036
    Template_Send_To_File_Multiple = 10018037
    Template_Send_To_Email_Multiple = 10018038
    Template_Send_To_Clipboard_Multiple = 10018039
    Template_Send_To_Contact_Multiple = 10018040
    Template_Send_To_Printer_Multiple = 10018041
    Template_Send_To_CreateLink_Multiple = 10018042
    Template_Send_To_Custom_Multiple = 10018043

    Template_Dno_ToDesktop_Multiple = 10018044
    Template_Dno_ToFile_Multiple = 10018045
    Template_Dno_ToEmail_Multiple = 10018046
    Template_Dno_ToEmail_Template_Multiple = 10018047
    Template_Dno_ToClipboard_Multiple = 10018048

    Template_Last = 10018999

    ''' <summary>
    ''' TemplateFolder holds nine consecutive jobs. TemplateFolder_InUse (10725026) and
    ''' TemplateFolder_LoadById (10725027) in the later block share the prefix but lie outside these
    ''' bounds, apart from TemplateFolder_Model_InUse and TemplateFolder_GetById here.
    ''' </summary>
    TemplateFolder_First = 10019000
    TemplateFolder_Create = 10019001
    TemplateFolder_Save = 10019002
    TemplateFolder_Delete = 10019003
    TemplateFolder_GetById = 10019004
    TemplateFolder_Move = 10019005
    TemplateFolder_LoadByParent = 10019006
    TemplateFolder_CheckDependence = 10019007
    TemplateFolder_CheckName = 10019008
    TemplateFolder_Model_InUse = 10019009
    TemplateFolder_Last = 10019999

    ''' <summary>
    ''' Journal jobs run without a gap from 10020001 to 10020028, so the next takes 10020029.
    ''' </summary>
    Journal_First = 10020000
    Journal_CreateItem = 10020001
    Journal_SaveItem = 10020002
    Journal_DeleteItem = 10020003

    Journal_GetById = 10020004
    Journal_GetByAlias = 10020005
    Journal_Search = 10020006
    Journal_EditItem = 10020007
    Journal_ShowFilesAndDocuments = 10020008

    Journal_GetDocumentList = 10020009
    Journal_GetFileList = 10020010

    Journal_SaveSelection = 10020011
    Journal_GetSelection = 10020012

    Journal_CheckDependence = 10020013
    Journal_Move = 10020014

    Journal_DeleteDependence = 10020015
    Journal_CheckName = 10020016

    Journal_Model_GetSelection = 10020017
    Journal_Model_LoadByParentId = 10020018
    Journal_Model_ItemSelectionRemove = 10020019
    Journal_Model_LoadById = 10020020
    Journal_Model_InUse = 10020021
    Journal_Model_LoadByAlias = 10020022
    Journal_Model_Search = 10020023

    Journal_Model_ImportFromXMLFile = 10020024
    Journal_Model_SaveItem = 10020025

    Journal_Model_DeleteList = 10020026

    Journal_Model_LoadAll = 10020027
    Journal_Model_Save = 10020028
    Journal_Last = 10020999

    Tree_First = 10021000
    Tree_GetRoot = 10021001
    Tree_GetNodes = 10021002
    Tree_OpenInNewWindow = 10021003
    ''' <summary>
    ''' Both Tree path jobs are marked obsolete only by a remark, so naming them compiles with no
    ''' warning. Tree_Model_GetTreePath (10021007) and Node_GetTreePath (1019024) are separate
    ''' numbers.
    ''' </summary>
    Tree_GetPathToNode = 10021004 ' *** obsolete
    Tree_Model_GetPathToNode = 10021005 ' *** obsolete
    Tree_GetNodesPart = 10021006
    Tree_Model_GetTreePath = 10021007
    Tree_Last = 10021999

    ''' <summary>
    ''' The member named DocumentAction, at 10723165, is not in this area: its value lies far above
    ''' DocumentAction_Last. Its name matches the area prefix, but a range test rejects it.
    ''' </summary>
    DocumentAction_First = 10022000
    ''' <summary>
    ''' Check-in has several numbers: this job, Document_Model_CheckIn (10012046), DocumentCheckIn
    ''' (10723187), ServerDoCheckIn (10724039) and CheckinDocument (10723475). Each is a separate
    ''' job for the receiver.
    ''' </summary>
    DocumentAction_CheckIn = 10022001
    DocumentAction_CheckOut = 10022002
    DocumentAction_UndoCheckOut = 10022003
    DocumentAction_CheckOutAndOpen = 10022004

    DocumentAction_ShowActiveVersion = 10022005
    DocumentAction_ShowVersion = 10022006

    DocumentAction_CreateFromTemplate = 10022007
    DocumentAction_CreateFromUploadedFile = 10022008
    DocumentAction_CreateTemplate = 10022009

    DocumentAction_GetHtmlContent = 10022010
    DocumentAction_GetImage = 10022011

    DocumentAction_UndoCheckOutOfAnotherUser = 10022012
    DocumentAction_Rollback = 10022013
    DocumentAction_Publish = 10022014
    DocumentAction_MakeDraft = 10022015

    DocumentAction_GetDocument = 10022016
    DocumentAction_ShowExternalDocumentLink = 10022017
    DocumentAction_ShowAsDocumentMailList = 10022018
    DocumentAction_ForceCheckIn = 10022019
    DocumentAction_ShowActiveVersion_Multiply = 10022020

    DocumentAction_ShowActiveVersion_Pdf = 10022021
    DocumentAction_ShowActiveVersion_Multiply_Pdf = 10022022

    ''' <summary>
    ''' Both members only warn. Document_ConvertToOffice2007 in the Document area carries no
    ''' attribute at all, while General_ConvertDocumentsToOffice2007 does.
    ''' </summary>
    <Obsolete("obsolete", False)> DocumentAction_ConvertToOffice2007 = 10022023
    <Obsolete("obsolete", False)> DocumentAction_ConvertToOffice2007_Multiple = 10022024
    DocumentAction_CopyToHomeDirectory = 10022025
    DocumentAction_ShowActiveVersion_MultiplyPictures = 10022026
    ''' <summary>
    ''' 10022027 is unassigned; the run resumes here at 10022028.
    ''' </summary>
    DocumentAction_ShowActiveVersion_Tif = 10022028
    DocumentAction_GetDocumentSize = 10022029
    DocumentAction_CreateNewHTMLTemplate = 10022030

    DocumentAction_Last = 10022999

    ''' <summary>
    ''' Replication holds nine consecutive jobs, so the next takes 10023010. No member elsewhere is
    ''' declared as one of them.
    ''' </summary>
    Replication_First = 10023000
    Replication_SaveProfile = 10023001
    Replication_GetList = 10023002
    Replication_GetProfile = 10023003
    Replication_Direction_GetList = 10023004
    Replication_DeleteProfile = 10023005
    Replication_GetProfileRelations = 10023006
    Replication_RelationSave = 10023007
    Replication_RelationDelete = 10023008
    Replication_RelationAllow = 10023009
    Replication_Last = 10023999

    ''' <summary>
    ''' Note jobs run without a gap from 10024001 to 10024012, so the next takes 10024013.
    ''' Note_LoadList (10724509) and Note_LoadById (10724510) in the later block lie outside these
    ''' bounds.
    ''' </summary>
    Note_First = 10024000
    Note_Save = 10024001
    Note_Delete = 10024002
    Note_GetListByContext = 10024003
    Note_Model_Save = 10024004
    Note_Model_Delete = 10024005
    ''' <summary>
    ''' "obsolete" here is only a remark, so the compiler neither warns nor stops callers, and
    ''' 10024006 still reaches its handler.
    ''' </summary>
    Note_Model_GetListByContext = 10024006 'obsolete
    Note_EditListByContext = 10024007
    ''' <summary>
    ''' The trailing "show job" is a remark only. ShowNoteList, at 10723558, is a separate member
    ''' outside the Note area.
    ''' </summary>
    Note_ShowNoteList = 10024008 'show job
    Note_Add = 10024009
    Note_Model_LoadById = 10024010
    Note_HasNotes = 10024011
    Note_GetCount = 10024012

    Note_Last = 10024999

    ''' <summary>
    ''' The first part of this area steps unevenly: 10025003, 10025005, 10025007, 10025009,
    ''' 10025011, 10025013, 10025014 and 10025018 to 10025020 have no member. From 10025021 to
    ''' 10025032 the numbers are consecutive.
    ''' </summary>
    Designer_First = 10025000
    Designer_DeleteField = 10025001
    Designer_SaveField = 10025002
    Designer_SaveForm = 10025004
    Designer_GetAllFields = 10025006
    Designer_CreateField = 10025008
    Designer_EditField = 10025010
    Designer_GetField = 10025012
    Designer_FieldCheckName = 10025015
    Designer_FormCheckDependence = 10025016
    Designer_FieldCheckDependence = 10025017
    ''' <summary>
    ''' Designer_MetaFormConfig_CheckName, in the later block, is declared as this member and shares
    ''' 10025021.
    ''' </summary>
    Designer_Model_FormCheckName = 10025021
    ''' <summary>
    ''' Designer_MetaFormConfig_Delete is declared as this member, so it sits in the Designer area
    ''' at 10025022. Most other Designer_MetaFormConfig_ members are declared as MetaForm jobs and
    ''' fall in the MetaForm area. The Designer_ prefix does not decide the area.
    ''' </summary>
    Designer_Model_DeleteForm = 10025022
    Designer_Model_CopyActiveVersion = 10025023
    Designer_SetAsDefault = 10025024
    Designer_ExportWorkflowForm = 10025025
    Designer_ImportWorkflowForm = 10025026
    ''' <summary>
    ''' Designer_MetaFormVersionConfig_RemoveHistory, _RemoveOldDesignerVerisons and
    ''' _RollbackVersion are declared as these three jobs at 10025027 to 10025029. RemoveHistory
    ''' (10723367) and RollbackHistory (10723370) are separate numbers.
    ''' </summary>
    Designer_RemoveHistory = 10025027
    Designer_RemoveOldDesignerVersions = 10025028
    Designer_RollbackVersion = 10025029
    Designer_SetAsDefaultForm = 10025030

    Designer_AttachDesign = 10025031
    Designer_Model_CopyActiveVersionToDnwe = 10025032
    Designer_Last = 10025999

    ''' <summary>
    ''' 10026006, 10026012 and 10026016 are unassigned in this area.
    ''' </summary>
    Person_First = 10026000
    Person_LoadById = 10026001
    Person_LoadAll = 10026002
    Person_Delete = 10026003
    Person_Create = 10026004
    Person_Save = 10026005
    Person_Edit = 10026007
    Person_GetListByNameLike = 10026008
    Person_LoadByCompanyId = 10026009
    Person_Model_LoadById = 10026010
    Person_Model_Save = 10026011
    Person_Model_Move = 10026013
    Person_Model_OpenVCard = 10026014
    Person_ShowSQLViewList = 10026015

    Person_CreateLinkToDNO = 10026017
    Person_SendAlertNotification = 10026018
    ''' <summary>
    ''' The name is spelled CreatWebUser. Enum.Parse needs that exact text. Group_CreateWebUser, at
    ''' 10006029, is a different job in another area.
    ''' </summary>
    Person_CreatWebUser = 10026019

    Person_Last = 10026999

    ''' <summary>
    ''' Company's highest job is Company_AttachToCVR at 10027021, so the next takes 10027022.
    ''' LoadByIdCompanyPart (10723830) and GetAllCompanyPart (10723831) lie outside these bounds.
    ''' </summary>
    Company_First = 10027000
    Company_LoadById = 10027001
    Company_LoadAll = 10027002
    Company_Delete = 10027003
    Company_Create = 10027004
    Company_Save = 10027005
    ''' <summary>
    ''' 10027006 is unassigned; this member is 10027007.
    ''' </summary>
    Company_Edit = 10027007
    Company_GetListByNameLike = 10027008
    Company_CheckName = 10027009
    Company_Model_LoadById = 10027010
    Company_Model_LoadAll = 10027011
    Company_ShowPersons = 10027012
    Company_Move = 10027013
    Company_EnablePrimaryPerson = 10027014
    Company_DisablePrimaryPerson = 10027015
    Company_AttachPerson = 10027016
    Company_ShowSQLViewList = 10027017
    Company_CreateLinkToDNO = 10027018

    Company_EnableDisablePrimaryPerson = 10027019
    Company_SendAlertNotification = 10027020
    Company_AttachToCVR = 10027021
    Company_Last = 10027999

    ''' <summary>
    ''' Address jobs run without a gap from 10028001 to 10028013, so the next takes 10028014.
    ''' </summary>
    Address_First = 10028000
    Address_LoadById = 10028001
    Address_LoadAll = 10028002
    Address_Delete = 10028003
    Address_Create = 10028004
    Address_Save = 10028005
    Address_LoadByParent = 10028006
    Address_ExistByType = 10028007
    Address_CheckName = 10028008

    Address_Model_LoadByParent = 10028009
    Address_Model_Save = 10028010
    Address_Model_Delete = 10028011
    Address_Model_ExistByType = 10028012
    Address_LoadPrimaryByContactId = 10028013
    Address_Last = 10028999

    ''' <summary>
    ''' EmailAddress jobs run without a gap from 10029001 to 10029015, so the next takes 10029016.
    ''' </summary>
    EmailAddress_First = 10029000
    EmailAddress_LoadById = 10029001
    EmailAddress_LoadAll = 10029002
    EmailAddress_Delete = 10029003
    EmailAddress_Create = 10029004
    EmailAddress_Save = 10029005
    EmailAddress_LoadByParent = 10029006
    EmailAddress_ExistByType = 10029007
    EmailAddress_CheckName = 10029008

    EmailAddress_Model_LoadByParent = 10029009
    EmailAddress_Model_Save = 10029010
    EmailAddress_Model_Delete = 10029011
    EmailAddress_Model_ExistByType = 10029012
    EmailAddress_Model_SaveList = 10029013
    EmailAddress_LoadForUsersWithModulePermission = 10029014
    EmailAddress_LoadPrimaryByContactId = 10029015
    EmailAddress_Last = 10029999

    ''' <summary>
    ''' EmailAddressType jobs run without a gap to 10030017, so the next takes 10030018.
    ''' EmailAddressType_SaveList through EmailAddressType_InUse, at 10724284 to 10724288, share the
    ''' prefix but lie outside these bounds.
    ''' </summary>
    EmailAddressType_First = 10030000
    EmailAddressType_LoadById = 10030001
    EmailAddressType_LoadAll = 10030002
    EmailAddressType_Delete = 10030003
    EmailAddressType_Create = 10030004
    EmailAddressType_Save = 10030005
    EmailAddressType_Edit = 10030006
    EmailAddressType_CheckName = 10030007

    EmailAddressType_Model_LoadById = 10030008
    EmailAddressType_Model_LoadAll = 10030009
    EmailAddressType_Model_CheckName = 10030010
    EmailAddressType_Model_InUse = 10030011
    EmailAddressType_Model_Save = 10030012
    EmailAddressType_Model_Delete = 10030013

    EmailAddressType_LoadEmailAddressTypeByOutlookAlias = 10030014
    EmailAddressType_CheckOutlookType = 10030015
    EmailAddressType_Model_LoadByTableId = 10030016
    EmailAddressType_Model_SaveList = 10030017
    EmailAddressType_Last = 10030999

    ''' <summary>
    ''' Phone jobs run without a gap from 10031001 to 10031012, so the next takes 10031013.
    ''' </summary>
    Phone_First = 10031000
    Phone_LoadById = 10031001
    Phone_LoadAll = 10031002
    Phone_Delete = 10031003
    Phone_Create = 10031004
    Phone_Save = 10031005
    Phone_LoadByParent = 10031006
    Phone_ExistByType = 10031007
    Phone_CheckName = 10031008
    Phone_Model_LoadByParent = 10031009
    Phone_Model_Save = 10031010
    Phone_Model_Delete = 10031011
    Phone_LoadPrimaryByContactId = 10031012
    Phone_Last = 10031999

    ''' <summary>
    ''' PhoneType jobs run without a gap to 10032017, so the next takes 10032018.
    ''' PhoneType_SaveList, _DeleteById, _InUse and _OutlookType_Check (10724659 to 10724662) fall
    ''' outside these bounds.
    ''' </summary>
    PhoneType_First = 10032000
    PhoneType_LoadById = 10032001
    PhoneType_LoadAll = 10032002
    PhoneType_Delete = 10032003
    PhoneType_Create = 10032004
    PhoneType_Save = 10032005
    PhoneType_Edit = 10032006
    PhoneType_CheckName = 10032007
    PhoneType_Model_LoadById = 10032008
    PhoneType_Model_LoadAll = 10032009
    PhoneType_Model_InUse = 10032010
    PhoneType_Model_Save = 10032011
    PhoneType_Model_Delete = 10032012
    PhoneType_Model_CheckName = 10032013
    PhoneType_LoadPhoneTypeByOutlookAlias = 10032014
    PhoneType_CheckOutlookType = 10032015
    PhoneType_Model_LoadByTableId = 10032016
    PhoneType_Model_SaveList = 10032017
    PhoneType_Last = 10032999

    ''' <summary>
    ''' ShortCut jobs run without a gap to 10033014, so the next takes 10033015. ShortcutExists, in
    ''' the later block, is declared as ShortCut_Exists and shares 10033007.
    ''' </summary>
    ShortCut_First = 10033000
    ShortCut_LoadById = 10033001
    ShortCut_LoadAll = 10033002
    ShortCut_Delete = 10033003
    ShortCut_Create = 10033004
    ShortCut_Save = 10033005
    ShortCut_LoadByParent = 10033006
    ShortCut_Exists = 10033007
    ShortCut_LoadByNode = 10033008
    ShortCut_CreateToLocation = 10033009
    ShortCut_Move = 10033010
    ShortCut_LoadShortCutId = 10033011
    ShortCut_DeleteByNodeList = 10033012

    ShortCut_LoadAllByParent = 10033013
    ShortCut_CreateToLocationMultiple = 10033014
    ShortCut_Last = 10033999

    ''' <summary>
    ''' AddressType jobs run without a gap to 10034017, so the next takes 10034018.
    ''' AddressTypeLoadAll and AddressTypeSave are declared as AddressType_LoadAll and
    ''' AddressType_Save. AddressTypeSaveList, AddressTypeDel and their neighbours (10723687 to
    ''' 10723691) carry numbers of their own.
    ''' </summary>
    AddressType_First = 10034000
    AddressType_LoadById = 10034001
    AddressType_LoadAll = 10034002
    AddressType_Delete = 10034003
    AddressType_Create = 10034004
    AddressType_Save = 10034005
    AddressType_Edit = 10034006
    AddressType_CheckName = 10034007
    AddressType_Model_LoadById = 10034008
    AddressType_Model_LoadAll = 10034009
    AddressType_Model_CheckName = 10034010
    AddressType_Model_InUse = 10034011
    AddressType_Model_Save = 10034012
    AddressType_Model_Delete = 10034013
    AddressType_LoadAddressTypeByOutlookAlias = 10034014
    AddressType_Model_CheckOutlookType = 10034015
    AddressType_Model_LoadByTableId = 10034016
    AddressType_Model_SaveList = 10034017
    AddressType_Last = 10034999

    Part_First = 10035000
    Part_LoadById = 10035001
    ''' <summary>
    ''' 10035002 is unassigned.
    ''' </summary>
    Part_Delete = 10035003
    Part_Create = 10035004
    Part_Save = 10035005
    Part_LoadByParent = 10035006
    ''' <summary>
    ''' 10035007 is unassigned.
    ''' </summary>
    Part_Model_LoadByParent = 10035008
    Part_Model_Save = 10035009
    Part_Model_Delete = 10035010
    Part_Model_SearchAll = 10035011
    Part_Model_Merge = 10035012
    Part_Model_LoadByPartIdList = 10035013
    Part_ResetAddressMergeProperties = 10035014
    Part_LoadByIdListFieldNameList = 10035015
    Part_LoadByEmailList = 10035016
    Part_ReplaceResponsible = 10035017
    Part_Last = 10035999

    ' "Sequence"
    SequenceYear_First = 10039000
    ''' <summary>
    ''' The areas from 10036000 to 10038999 have no members; after Part the numbering resumes at
    ''' 10039000. Inside this area 10039007 is unassigned.
    ''' </summary>
    SequenceYear_LoadById = 10039001
    SequenceYear_LoadAll = 10039002
    SequenceYear_Delete = 10039003
    SequenceYear_Create = 10039004
    SequenceYear_Save = 10039005
    SequenceYear_LoadByParent = 10039006

    SequenceYear_Edit = 10039008
    SequenceYear_Last = 10039999

    ' "Sequence"
    SequenceRelation_First = 10040000
    ''' <summary>
    ''' SequenceRelation shares its "Sequence" heading with SequenceYear, but the two areas are
    ''' separate, at 10040000 and 10039000. This area holds six consecutive jobs.
    ''' </summary>
    SequenceRelation_LoadBySequenceId = 10040001
    SequenceRelation_LoadAll = 10040002
    SequenceRelation_Delete = 10040003
    SequenceRelation_Create = 10040004
    SequenceRelation_Save = 10040005
    SequenceRelation_LoadByRelationId = 10040006
    SequenceRelation_Last = 10040999

    ''' <summary>
    ''' FileShortCut holds nine consecutive jobs, so the next takes 10041010.
    ''' </summary>
    FileShortCut_First = 10041000
    FileShortCut_LoadById = 10041001
    FileShortCut_LoadAll = 10041002
    FileShortCut_Delete = 10041003
    FileShortCut_Create = 10041004
    FileShortCut_Save = 10041005
    FileShortCut_LoadByParent = 10041006
    FileShortCut_Exists = 10041007
    FileShortCut_Move = 10041008
    FileShortCut_MoveMultiple = 10041009
    FileShortCut_Last = 10041999

    ''' <summary>
    ''' DocumentShortCut jobs run without a gap to 10042013, so the next takes 10042014.
    ''' SaveDocumentShortCut through LoadDocumentShortCutByParent (10724217 to 10724224) carry their
    ''' own numbers outside these bounds.
    ''' </summary>
    DocumentShortCut_First = 10042000
    DocumentShortCut_LoadById = 10042001
    DocumentShortCut_LoadAll = 10042002
    DocumentShortCut_Delete = 10042003
    DocumentShortCut_Create = 10042004
    DocumentShortCut_Save = 10042005
    DocumentShortCut_LoadByParent = 10042006
    DocumentShortCut_Exists = 10042007
    DocumentShortCut_Move = 10042008
    DocumentShortCut_LoadShortCutId = 10042009
    DocumentShortCut_LoadShortCutsByIdList = 10042010
    DocumentShortCut_MoveMultiple = 10042011
    DocumentShortCut_Copy = 10042012
    DocumentShortCut_CopyMultiple = 10042013
    DocumentShortCut_Last = 10042999

    ''' <summary>
    ''' The highest OrganizationHierachy job is 10043024, so the next takes 10043025. The
    ''' GetOrganizationHierachy… members in the later block (10724564 onward) are outside these
    ''' bounds.
    ''' </summary>
    OrganizationHierachy_First = 10043000
    OrganizationHierachy_LoadById = 10043001
    OrganizationHierachy_LoadByParent = 10043002
    OrganizationHierachy_LoadRoot = 10043003
    OrganizationHierachy_LoadByItemId = 10043004
    OrganizationHierachy_LoadForContact = 10043005
    OrganizationHierachy_Search = 10043006
    OrganizationHierachy_SaveName = 10043007
    ''' <summary>
    ''' 10043008 is unassigned.
    ''' </summary>
    OrganizationHierachy_LoadFavouriteTemplates = 10043009
    OrganizationHierachy_LoadTemplatesByParent = 10043010
    OrganizationHierachy_LoadDocumentsByParent = 10043011
    OrganizationHierachy_ShortcutExists = 10043012
    OrganizationHierachy_LoadShortcutLocations = 10043013
    OrganizationHierachy_LoadTemplatesByTitle = 10043014

    OrganizationHierachy_LoadByIdList = 10043015
    OrganizationHierachy_LoadDailyMailAttachmentsByParent = 10043016

    OrganizationHierachy_LoadAttachmentsByParent = 10043017

    OrganizationHierachy_LoadAllAgendaTemplates = 10043018
    OrganizationHierachy_LoadTemplatesByTitleAndRoot = 10043019

    OrganizationHierachy_LoadFavouritePhraseLibraryTemplates = 10043020

    OrganizationHierachy_LoadAgendaAttachmentsByParent = 10043021
    OrganizationHierachy_LoadDuplicatesDocumentNamesCountByParent = 10043022
    OrganizationHierachy_LoadSharedToOneDriveDocuments = 10043023

    OrganizationHierachy_ApplyProperties = 10043024

    OrganizationHierachy_Last = 10043999

    ''' <summary>
    ''' MetaForm jobs run without a gap from 10044001 to 10044055, so the next takes 10044056. Many
    ''' Designer_MetaFormConfig_ members and MetaForm_UserForm_ members in the later block are
    ''' declared as jobs here and pass a MetaForm range test.
    ''' </summary>
    MetaForm_First = 10044000
    MetaForm_FormLoadByFormId = 10044001
    MetaForm_FormVersionLoadByFormId = 10044002
    MetaForm_FormLoadByType = 10044003
    MetaForm_FieldLoadFieldsByFormId = 10044004
    MetaForm_FieldLoadByFieldId = 10044005
    MetaForm_FieldLoadByType = 10044006
    MetaForm_FieldLoadAll = 10044007

    MetaForm_FormVersionLoadById = 10044008
    MetaForm_Model_CreateForm = 10044009
    MetaForm_Model_EditForm = 10044010
    MetaForm_Save = 10044011
    MetaForm_InUse = 10044012

    MetaForm_Field_Model_InUse = 10044013
    MetaForm_Field_Model_LoadTextFromValue = 10044014
    MetaForm_Field_Model_Save = 10044015
    MetaForm_Field_Model_CheckName = 10044016
    MetaForm_Field_Model_Delete = 10044017
    MetaForm_Field_Model_LoadByIdList = 10044018
    MetaForm_Field_Model_LoadByNameList = 10044019

    MetaForm_FormLoadByParentId = 10044020
    MetaForm_FormSetAsStartForm = 10044021

    MetaForm_FormLoadByMainFormId = 10044022
    MetaForm_Model_CreateFormNewDesign = 10044023

    MetaForm_Model_LoadResponsibleFormFieldId = 10044024

    MetaForm_ExistUserForm = 10044025
    MetaForm_LoadUserForm = 10044026

    MetaForm_FieldLoadOutlookFields = 10044027
    MetaForm_FormLoadByTypeWithTitle = 10044028
    MetaForm_Field_LoadAllForSearch = 10044029
    MetaForm_Field_IsLastCompanyPicker = 10044030

    MetaForm_FieldLoadAllNumeric = 10044031

    MetaForm_Field_Model_LoadMirrorField = 10044032
    MetaForm_FormLoadByName = 10044033

    MetaForm_Field_LoadItemsCountByNameList = 10044034

    MetaForm_Model_PreviewForm = 10044035

    MetaForm_FormLoadByFormIdVersionId = 10044036

    MetaForm_LoadAllNewDesign = 10044037

    MetaForm_Field_Model_LoadResponsibleField = 10044038

    MetaForm_SetFormAsDefaultForVirtualContact = 10044039
    MetaForm_LoadDefaultForVirtualContact = 10044040

    MetaForm_Field_Model_AddStateArchiveFields = 10044041
    MetaForm_Field_Model_AddInvoiceFields = 10044042
    MetaForm_FormLoadByTypeAndKind = 10044043

    ''' <summary>
    ''' The remark names MetaForm_Save, which is 10044011. Only the remark marks this member
    ''' obsolete, so callers still build, and 10044044 still reaches this job, not MetaForm_Save.
    ''' </summary>
    MetaForm_SetFormAsDefault = 10044044 'obsolete. replaced with MetaForm_Save
    MetaForm_LoadDefault = 10044045

    MetaForm_LoadAttachedForms = 10044046
    MetaForm_UpdateAttachedForms = 10044047
    MetaForm_AttachForm = 10044048
    MetaForm_DetachForm = 10044049
    MetaForm_CanAttachForm = 10044050
    MetaForm_Field_Model_IsUsedOnForms = 10044051

    MetaForm_Field_AddMailRoomFields = 10044052

    MetaForm_LoadFieldsForDocumentDistribution = 10044053

    ''' <summary>
    ''' MetaForm_LoadByMFRuleId, at 10725312, is a separate member from this one at 10044054 and
    ''' lies outside the MetaForm bounds.
    ''' </summary>
    MetaForm_LoadByRuntimeMFRule = 10044054

    MetaForm_Field_UP_ApplyIncludeUsersToAllMetaforms = 10044055
    MetaForm_Last = 10044999

    ''' <summary>
    ''' SearchPreferences has three jobs. Search_Preferences_Save, _GetLastByUserId and _GetById in
    ''' the later block are declared as them and share their numbers.
    ''' </summary>
    SearchPreferences_First = 10045000
    SearchPreferences_Save = 10045001
    SearchPreferences_GetById = 10045002
    SearchPreferences_GetLastByUserId = 10045003
    SearchPreferences_Last = 10045999

    Search_First = 10046000
    ''' <summary>
    ''' Search_PerformSearch, at 10725085, and SearchCriteria_Search, at 10218008, are different
    ''' numbers from this job at 10046001.
    ''' </summary>
    Search_Search = 10046001
    Search_QuickSearch = 10046002
    Search_GetMatchingWords = 10046003
    Search_OpenTabWithLocation = 10046004
    Search_Last = 10046999

    ''' <summary>
    ''' Indexing holds six consecutive jobs. Indexing_UnusedIndexes_RunAnalyzer, _SetSent and
    ''' _SaveUsedIndexes (10724413 to 10724415) are separate members outside these bounds.
    ''' </summary>
    Indexing_First = 10047000
    Indexing_LoadAll = 10047001
    Indexing_UpdateDictionaryAndLanguage = 10047002
    Indexing_LoadAllImages = 10047003
    Indexing_UnusedRunAnalyzer = 10047004
    Indexing_UsedIndexesSave = 10047005
    Indexing_UnusedUsedSetSent = 10047006
    Indexing_Last = 10047999

    PropertyProfile_First = 10048000
    PropertyProfile_Save = 10048001
    PropertyProfile_Delete = 10048002
    ''' <summary>
    ''' 10048003 is unassigned.
    ''' </summary>
    PropertyProfile_LoadByType = 10048004
    PropertyProfile_LoadById = 10048005
    PropertyProfile_InUse = 10048006
    ''' <summary>
    ''' The three PropertyProfile…Type_Create members use different prefixes but sit inside
    ''' PropertyProfile bounds, so a range test groups them with PropertyProfile_ jobs.
    ''' </summary>
    PropertyProfileContactType_Create = 10048007
    PropertyProfileDocumentType_Create = 10048008
    PropertyProfileFileType_Create = 10048009
    PropertyProfile_Edit = 10048010
    PropertyProfile_CheckName = 10048011
    PropertyProfile_Copy = 10048012
    PropertyProfile_SetAsPrimary = 10048013
    ''' <summary>
    ''' Designer_PropertyProfile_LoadPrimaryProfiles is declared as this member and shares 10048014.
    ''' PropertyProfile_Load, at 10725311, is separate and lies outside the area.
    ''' </summary>
    PropertyProfile_LoadPrimaryProfiles = 10048014
    PropertyProfile_Last = 10048999

    Property_First = 10049000
    Property_Save = 10049001
    Property_Delete = 10049002
    Property_LoadByProfileId = 10049003
    Property_CheckName = 10049004
    Property_Last = 10049999

    ''' <summary>
    ''' DestinationLog holds six consecutive jobs. The EmailDestinationLog members at 10724271 to
    ''' 10724276 carry their own numbers.
    ''' </summary>
    DestinationLog_First = 10050000
    DestinationLog_Save = 10050001
    DestinationLog_LoadExactMatch = 10050002
    DestinationLog_LoadSimilarMatches = 10050003
    DestinationLog_LoadSimilarMatchesList = 10050004
    DestinationLog_LoadByEmailKey = 10050005
    DestinationLog_DeleteObsolete = 10050006
    DestinationLog_Last = 10050999

    '"TaskType"
    TaskType_First = 10051000
    ''' <summary>
    ''' TaskType holds eight consecutive jobs. TaskTypeLoadAll, TaskTypeCheckName, TaskTypeDelete,
    ''' TaskTypeInUse and TaskTypeSave in the later block are declared as TaskType jobs and share
    ''' their numbers.
    ''' </summary>
    TaskType_LoadAll = 10051001
    TaskType_LoadById = 10051002
    TaskType_Delete = 10051003
    TaskType_Save = 10051004
    TaskType_InUse = 10051005
    TaskType_CheckName = 10051006
    TaskType_Create = 10051007
    TaskType_Edit = 10051008
    TaskType_Last = 10051999

    '"NotificationType"
    GeneralNotificationType_First = 10052000
    ''' <summary>
    ''' GeneralNotificationType holds eight consecutive jobs. LoadGeneralNotificationTypeById
    ''' through SaveGeneralNotificationType (10724404 to 10724409) carry their own numbers.
    ''' </summary>
    GeneralNotificationType_LoadAll = 10052001
    GeneralNotificationType_LoadById = 10052002
    GeneralNotificationType_Delete = 10052003
    GeneralNotificationType_Save = 10052004
    GeneralNotificationType_InUse = 10052005
    GeneralNotificationType_CheckName = 10052006
    GeneralNotificationType_Create = 10052007
    GeneralNotificationType_Edit = 10052008
    GeneralNotificationType_Last = 10052999

    '"NotificationReminder"
    NotificationReminder_First = 10053000
    ''' <summary>
    ''' NotificationReminder holds four jobs. LoadReminderByNotificationId, LoadReminderById,
    ''' DeleteReminder and SaveNotificationReminder (10724534 to 10724537) are separate numbers.
    ''' </summary>
    NotificationReminder_LoadById = 10053001
    NotificationReminder_Delete = 10053002
    NotificationReminder_Save = 10053003
    NotificationReminder_LoadByNotificationId = 10053004
    NotificationReminder_Last = 10053999

    NotificationReminderLog_First = 10054000
    ''' <summary>
    ''' NotificationReminderLogSave and NotificationReminderLogLoadAll in the later block are
    ''' declared as this area's two jobs.
    ''' </summary>
    NotificationReminderLog_Save = 10054001
    NotificationReminderLog_LoadAll = 10054002
    NotificationReminderLog_Last = 10054999

    GeneralNotificationLink_First = 10055000
    ''' <summary>
    ''' GeneralNotificationLink holds six consecutive jobs. LoadGeneralNotificationLinkById through
    ''' SaveGeneralNotificationLink (10724400 to 10724403) are separate numbers.
    ''' </summary>
    GeneralNotificationLink_LoadAll = 10055001
    GeneralNotificationLink_LoadById = 10055002
    GeneralNotificationLink_Delete = 10055003
    GeneralNotificationLink_Save = 10055004
    GeneralNotificationLink_InUse = 10055005
    GeneralNotificationLink_CheckName = 10055006
    GeneralNotificationLink_Last = 10055999

    '"NotificationReference"
    NotificationReference_First = 10056000
    ''' <summary>
    ''' NotificationReference holds five jobs. The NotificationReference-named members at 10724529
    ''' to 10724533 lie outside these bounds.
    ''' </summary>
    NotificationReference_LoadById = 10056001
    NotificationReference_Delete = 10056002
    NotificationReference_Save = 10056003
    NotificationReference_LoadByNotification = 10056004
    NotificationReference_LoadByParent = 10056005
    NotificationReference_Last = 10056999

    '"Notification"
    Notification_First = 10057000
    Notification_LoadById = 10057001
    Notification_Delete = 10057002
    Notification_Save = 10057003
    Notification_Add = 10057004
    Notification_Cancel = 10057005
    Notification_LoadAlByType = 10057006
    Notification_ShowList = 10057007
    Notification_Edit = 10057008
    Notification_LocateFile = 10057009
    Notification_LocateDocument = 10057010
    Notification_LoadAlByTypeAndUser = 10057011

    ''' <summary>
    ''' The four single-target Notification SaveTo jobs take 10057012 to 10057015, and their
    ''' Multiple forms take 10057038 to 10057041, twenty-six later. SaveToEmail_Template (10057032)
    ''' and its Multiple form (10057042) are ten apart.
    ''' </summary>
    Notification_SaveToFileLocate = 10057012
    Notification_SaveToDesktopLocate = 10057013
    Notification_SaveToEmailLocate = 10057014
    Notification_SaveToClipBoardLocate = 10057015
    Notification_SendEmailToAssigned = 10057016
    Notification_SendEmailToCreator = 10057017
    Notification_SimpleSendEmailToAssigned = 10057018
    Notification_SimpleSendEmailToCreator = 10057019
    Notification_SendEmailTaskCompletedByCreator = 10057020
    Notification_LoadAllByList = 10057021
    Notification_DeleteMultiply = 10057022
    Notification_Move = 10057023
    Notification_MoveMultiply = 10057024
    Notification_DisableWorkflowTasks = 10057025
    Notification_ShowDocumentProperties = 10057026
    Notification_ShowDocument = 10057027
    Notification_ShowFileProperties = 10057028
    Notification_LoadWorkflowTask = 10057029

    Notification_ShowDocument_Pdf = 10057030
    Notification_CreateLinkToDNO = 10057031

    Notification_SaveToEmail_Template = 10057032
    ''' <summary>
    ''' 10057033 to 10057035 have no member; Reassign follows at 10057036.
    ''' </summary>
    Notification_Reassign = 10057036
    Notification_ViewLog = 10057037
    Notification_SaveToFileLocateMultiple = 10057038
    Notification_SaveToDesktopLocateMultiple = 10057039
    Notification_SaveToEmailLocateMultiple = 10057040
    Notification_SaveToClipBoardLocateMultiple = 10057041
    Notification_SaveToEmail_Template_Multiple = 10057042
    Notification_Last = 10057999

    '"MostRecentlyUsed"
    MostRecentlyUsed_First = 10058000
    MostRecentlyUsed_LoadMRU = 10058001
    MostRecentlyUsed_LoadMFU = 10058002
    MostRecentlyUsed_LoadMRUByType = 10058003
    ''' <summary>
    ''' "for files system" and "for search" are remarks only. LogUsage (10724481), LogUsageByList
    ''' (10724485) and LogUsageString (10724491) are separate numbers.
    ''' </summary>
    MostRecentlyUsed_Update = 10058004 'for files system
    MostRecentlyUsed_UpdateList = 10058005 'for search
    MostRecentlyUsed_LoadMRUFileFolderOutlook = 10058006
    MostRecentlyUsed_LoadFileTypes = 10058007
    MostRecentlyUsed_LoadSearchCriterias = 10058008
    MostRecentlyUsed_Delete = 10058009
    MostRecentlyUsed_LoadMRUTemplates = 10058010
    MostRecentlyUsed_LoadFavouriteFolders = 10058011
    MostRecentlyUsed_DeleteRecord = 10058012
    MostRecentlyUsed_LoadMoveFilesFolders = 10058013
    MostRecentlyUsed_LoadMoveOUs = 10058014

    MostRecentlyUsed_LoadKeywordAttachedObjects = 10058015
    MostRecentlyUsed_LoadMyDrafts = 10058016
    MostRecentlyUsed_UpdateString = 10058017
    MostRecentlyUsed_UpdateIntegerType = 10058018
    MostRecentlyUsed_LoadMRUByTypeId = 10058019
    MostRecentlyUsed_LoadCheckedOut = 10058020
    MostRecentlyUsed_LoadMRUByDocumentFormat = 10058021
    MostRecentlyUsed_LoadMRUSubject = 10058022
    ''' <summary>
    ''' 10058023 is unassigned.
    ''' </summary>
    MostRecentlyUsed_LoadMFUSubject = 10058024

    ''' <summary>
    ''' 10058025 is unassigned.
    ''' </summary>
    MostRecentlyUsed_LoadMRUSearchTitle = 10058026
    MostRecentlyUsed_LoadMRUSearchFreeText = 10058027
    MostRecentlyUsed_LoadFavouriteDocumentsAndFiles = 10058028
    MostRecentlyUsed_LoadMostRecentlyUsedDocuments = 10058029
    MostRecentlyUsed_Last = 10058999

    ''' <summary>
    ''' Contact jobs run without a gap from 10059009 to 10059086, so the next takes 10059087.
    ''' Twenty-eight members in the later block are declared as Contact jobs, such as ContactSave =
    ''' Contact_Save, and pass a Contact range test. ContactMerge (10723877), EnableContact
    ''' (10723861) and DisableContact (10723860) carry their own numbers.
    ''' </summary>
    Contact_First = 10059000
    Contact_LoadById = 10059001
    ''' <summary>
    ''' 10059002 is unassigned; Contact_LoadById is 10059001.
    ''' </summary>
    Contact_LoadPersonsByCompanyId = 10059003
    Contact_Save = 10059004
    Contact_Delete = 10059005
    Contact_CheckName = 10059006
    Contact_Search = 10059007
    ''' <summary>
    ''' 10059008 is unassigned.
    ''' </summary>
    Contact_GetFirstLetters = 10059009
    Contact_LoadFiltered = 10059010
    Contact_LoadByContactTypeId = 10059011
    Contact_Move = 10059012
    Contact_InUse = 10059013
    Contact_LoadByName = 10059014
    Contact_LoadByContactTypeIdLastEdited = 10059015
    Contact_LoadListFromIdList = 10059016
    Contact_Lock = 10059017
    Contact_MultipleDelete = 10059018
    Contact_Cancel = 10059019
    Contact_SearchCompanyWithPersons = 10059020
    Contact_LoadPartsByParent = 10059021
    Contact_CheckAccount = 10059022
    Contact_LoadPartsByContactTypeId = 10059023
    ''' <summary>
    ''' ContactMerge, at 10723877, is not declared as this member. The two are different numbers,
    ''' and only this one lies in the Contact area.
    ''' </summary>
    Contact_CompanyMerge = 10059024
    Contact_CreateShortcutCompanyInCompany = 10059025
    Contact_RemoveShortcut = 10059026
    Contact_CreateShortcutCompanyInAddressList = 10059027
    Contact_CreateShortcutPersonInAddressList = 10059028
    Contact_DetachPersonFromCompany = 10059029
    Contact_SendMail = 10059030
    Contact_LoadByAccount = 10059031
    Contact_LocateInAB = 10059032
    Contact_SendShortcutToFile = 10059033
    Contact_SendShortcutToDesktop = 10059034
    Contact_SendShortcutToClipboard = 10059035
    Contact_SendShortcutToEmail = 10059036
    Contact_LoadPartsCountByContactTypeId = 10059037
    Contact_EnableContact = 10059038
    Contact_DisableContact = 10059039
    Contact_AddToLetterMailingList = 10059040
    Contact_LoadPrimaryPersonByCompanyId = 10059041
    Contact_AddToLetterMailingList_Multiple = 10059042
    Contact_SearchResult_AddToLetterMailingList = 10059043
    Contact_CreateLinkToDNO = 10059044
    Contact_LocateGoogleMaps = 10059045
    Contact_LoadListIdsByContactId = 10059046
    Contact_SendShortcutToEmail_Template = 10059047
    Contact_LoadByIds = 10059048
    Contact_LoadAllReferenced = 10059049
    Contact_AttachPerson = 10059050
    Contact_LoadCompaniesByPersonId = 10059051
    Contact_LoadPrimaryCompanyByPersonId = 10059052
    Contact_AttachCompany = 10059053
    Contact_DeleteCompanyPersonRelation = 10059054
    Contact_UpdateParentCompanies = 10059055
    Contact_UpdateRelatedPersons = 10059056
    Contact_LoadRelatedPersonsByCompanyId = 10059057
    Contact_LoadStandaloneContactsByContactTypeId = 10059058
    Contact_LoadByCVR = 10059059
    Contact_LoadChildContactsByParentIds = 10059060
    Contact_CheckCVR = 10059061
    Contact_LoadAllVendors = 10059062
    Contact_LoadShortcutsByContactTypeId = 10059063
    Contact_LoadShortcutsByContactId = 10059064
    Contact_ViewLog = 10059065
    Contact_Model_SaveCpr = 10059066
    Contact_Model_LoadCpr = 10059067
    Contact_CheckCpr = 10059068
    Contact_DetachPersonFromCompany_Multiple = 10059069
    ''' <summary>
    ''' Person loads by this kind of number take Contact_LoadByCPR here, Contact_LoadByCprCvr
    ''' (10059085), LoadContactByCpr (10723899) and LoadContactByCprCvr (10723900). Each is its own
    ''' job.
    ''' </summary>
    Contact_LoadByCPR = 10059070
    Contact_CheckModificationDateById = 10059071
    Contact_UpdateCVRDataById = 10059072

    Contact_UpdateCPRDataById = 10059073
    Contact_LoadPersonsByCompanyIdList = 10059074
    Contact_GetDistributionArchiveLocation = 10059075
    Contact_GetDistributionArchiveLocations = 10059076
    Contact_LoadRecentUsedContacts = 10059077
    Contact_SaveRecentUsedContact = 10059078
    Contact_SaveValidationType = 10059079

    Contact_LoadBySynchronizeSourceAndId = 10059080
    Contact_LoadNextBySynchronizeSource = 10059081
    Contact_CheckPNumber = 10059082
    Contact_LoadChildrenForExplorer = 10059083
    Contact_LoadByIdWithColumnView = 10059084
    Contact_LoadByCprCvr = 10059085
    Contact_LoadByEmail = 10059086
    Contact_Last = 10059999

    '"UserPreferences"
    UserPreferences_First = 10060000
    ''' <summary>
    ''' UserPreferences holds eight consecutive jobs. LoadPreferencesByUserIdNew (10725073),
    ''' Save_PreferencesPerUser (10725074) and LoadAllByUserId (10725075) are separate numbers
    ''' outside these bounds.
    ''' </summary>
    UserPreferences_LoadByUserId = 10060001
    UserPreferences_Save = 10060002
    UserPreferences_SearchSimilarAddress = 10060003
    UserPreferences_SearchExactAddress = 10060004
    UserPreferences_LoadLocationHistory = 10060005
    UserPreferences_LoadByUserIdNew = 10060006
    UserPreferences_SaveAndLogOutlookUsage = 10060007
    UserPreferences_LoadAllByUserId = 10060008
    UserPreferences_Last = 10060999

    Setting_First = 10061000
    ''' <summary>
    ''' Setting has no 10061001, so its lowest job is this one at 10061002.
    ''' </summary>
    Setting_Save = 10061002
    Setting_GetValueStringsNew = 10061003
    Setting_LoadById = 10061004
    Setting_DeleteById = 10061005
    Setting_Last = 10061999

    '"Test"
    Test_First = 10062000
    ''' <summary>
    ''' Test_HeavyWebServiceCall (10723371) and Test_RunFreeQuery (10723372) share the Test_ prefix
    ''' but lie far above Test_Last, so a Test range test rejects them.
    ''' </summary>
    Test_LoadById = 10062001
    Test_LoadAll = 10062002
    Test_Delete = 10062003
    Test_Save = 10062004
    Test_Last = 10062999

    '"LabelItem"
    LabelItem_First = 10063000
    ''' <summary>
    ''' LocalizationLabelItemSave (10724922) and LocalizationLabelItemSaveList (10724923) are
    ''' separate numbers from these two LabelItem jobs.
    ''' </summary>
    LabelItem_Save = 10063001
    LabelItem_SaveList = 10063002
    LabelItem_Last = 10063999

    '"Label"
    Label_First = 10064000
    ''' <summary>
    ''' The Localization… label members at 10724907 to 10724921 carry their own numbers. None of
    ''' them passes a test between Label_First and Label_Last.
    ''' </summary>
    Label_LoadAll = 10064001
    Label_LoadByAlias = 10064002
    Label_LoadCustomizedLabels = 10064003
    Label_SearchByLanguageAndText = 10064004
    Label_CheckName = 10064005
    Label_InUse = 10064006
    Label_Delete = 10064007
    Label_SaveAllLabel = 10064008
    Label_SaveByAlias = 10064009
    Label_SearchAlias = 10064010
    Label_DeleteCustoms = 10064011
    ''' <summary>
    ''' 10064012 and 10064014 have no member.
    ''' </summary>
    Label_SearchByLanguageShowAll = 10064013
    Label_SynchronizeXMLAndDataBaseLabels = 10064015
    Label_DeleteCustomsByListAndLanguage = 10064016
    Label_DeleteCustomByLabelAndLanguage = 10064017
    Label_Last = 10064999

    '"CustomLabelItem"
    CustomLabelItem_First = 10065000
    ''' <summary>
    ''' LocalizationCustomLabelItemsDeleteItem, DeleteList and LoadByLanguage (10724903 to 10724905)
    ''' are separate from these three CustomLabelItem jobs.
    ''' </summary>
    CustomLabelItem_Delete = 10065001
    CustomLabelItem_LoadByLanguage = 10065002
    CustomLabelItem_DeleteList = 10065003
    CustomLabelItem_Last = 10065999

    '"Check"
    Check_First = 10066000
    ''' <summary>
    ''' Invariant_Check_ServerVersion (10724394) and Invariant_Check_ServerFileVersion (10724393)
    ''' are separate members from Check_ServerVersion and Check_ServerFileVersion here.
    ''' WebService_Check_CheckWebService (10723829) is likewise separate from Check_WebService.
    ''' </summary>
    Check_ServerVersion = 10066001
    Check_DocumentStoreVersion = 10066002
    Check_ServerDateTime = 10066003
    Check_SpeedIndexIsStarted = 10066004
    Check_WebService = 10066005
    ''' <summary>
    ''' 10066006 is unassigned.
    ''' </summary>
    Check_SMTP = 10066007
    Check_POP3 = 10066008
    Check_ServerFileVersion = 10066009
    ''' <summary>
    ''' Obsolete without a second argument only warns, so callers still build.
    ''' </summary>
    <Obsolete("JDO >> obsolete")> Check_SMTP_SendTestEmail = 10066010
    ''' <summary>
    ''' These names are spelled Stutus. ClientCheck_SigningApiStatus (10724398) and
    ''' ClientCheck_SigningPortalStatus (10724399) are different members with their own numbers.
    ''' </summary>
    Check_SigningApiStutus = 10066011
    Check_SigningPortalStutus = 10066012
    Check_Last = 10066999

    '"CustomLabelItemChangeLog"
    CustomLabelItemChangeLog_First = 10067000
    CustomLabelItemChangeLog_LoadByLabelItem = 10067001
    CustomLabelItemChangeLog_Last = 10067999

    '"NotificationEmailSentDates"
    NotificationEmailSentDates_First = 10068000
    ''' <summary>
    ''' LoadLastEmailSentDates (10724525) and SaveNotificationEmailSentDates (10724526) are separate
    ''' numbers from these two jobs.
    ''' </summary>
    NotificationEmailSentDates_Save = 10068001
    NotificationEmailSentDates_LoadLast = 10068002
    NotificationEmailSentDates_Last = 10068999

    ' "Document Extension"
    DocumentExtension_First = 10069000
    ''' <summary>
    ''' DocumentExtension holds seven consecutive jobs. SaveDocumentExtension, at 10724100, is
    ''' separate.
    ''' </summary>
    DocumentExtension_Save = 10069001
    DocumentExtension_Delete = 10069002
    DocumentExtension_LoadAll = 10069003
    DocumentExtension_LoadById = 10069004
    DocumentExtension_CheckName = 10069005
    DocumentExtension_InUse = 10069006
    DocumentExtension_LoadByExtension = 10069007
    DocumentExtension_Last = 10069999

    ' "Document Format"
    DocumentFormat_First = 10070000
    ''' <summary>
    ''' DocumentFormat_ChekName, at 10724215 and spelled without the c, is a separate member from
    ''' DocumentFormat_CheckName here.
    ''' </summary>
    DocumentFormat_Save = 10070001
    DocumentFormat_Delete = 10070002
    DocumentFormat_LoadAll = 10070003
    DocumentFormat_LoadById = 10070004
    DocumentFormat_CheckName = 10070005
    DocumentFormat_InUse = 10070006
    DocumentFormat_Last = 10070999

    ' "Document Format Extension"
    DocumentFormatExtension_First = 10071000
    ''' <summary>
    ''' DocumentFormatExtension_LoadByFormatId, at 10724216, differs from
    ''' DocumentFormatExtension_LoadByFormat here and lies outside these bounds.
    ''' </summary>
    DocumentFormatExtension_Save = 10071001
    DocumentFormatExtension_Delete = 10071002
    DocumentFormatExtension_LoadByFormat = 10071003
    DocumentFormatExtension_SaveListByFormat = 10071004
    DocumentFormatExtension_Last = 10071999

    ' "NumberSeries"
    NumberSeries_First = 10072000
    ''' <summary>
    ''' LoadByTypeNumberSeries through IsUseNumberSeries (10724540 to 10724546) carry their own
    ''' numbers and fall outside NumberSeries bounds.
    ''' </summary>
    NumberSeries_Save = 10072001
    NumberSeries_Delete = 10072002
    NumberSeries_LoadByType = 10072003
    NumberSeries_LoadById = 10072004
    NumberSeries_Edit = 10072005
    NumberSeries_CreateDocument = 10072006
    NumberSeries_CreateFile = 10072007
    NumberSeries_CreateTemplate = 10072008
    ''' <summary>
    ''' 10072009 to 10072011 are unassigned; this member is 10072012.
    ''' </summary>
    NumberSeries_InUse = 10072012
    NumberSeries_CheckName = 10072013
    NumberSeries_CheckNameEquation = 10072014
    NumberSeries_Last = 10072999

    '"NumberSeriesYear"
    NumberSeriesYear_First = 10073000
    ''' <summary>
    ''' NumberSeriesYear holds four jobs. LoadByNumberSeriesNumberSeriesYear,
    ''' LoadByNumberSeriesAndYearNumberSeriesYear and IncrementNextNumberNumberSeriesYear (10724547
    ''' to 10724549) are separate numbers.
    ''' </summary>
    NumberSeriesYear_LoadByNumberSeries = 10073001
    NumberSeriesYear_LoadByNumberSeriesAndYear = 10073002
    NumberSeriesYear_IncrementNextNumber = 10073003
    NumberSeriesYear_Save = 10073004
    NumberSeriesYear_Last = 10073999

    '"EventEntry"
    EventEntry_First = 10074000
    ''' <summary>
    ''' Load_Events_10074002 and Save_Event_10074001 carry 10724289 and 10724290. The digits in
    ''' their names match EventEntry_LoadAll and EventEntry_Save, but the values do not, so a
    ''' receiver sees different jobs.
    ''' </summary>
    EventEntry_Save = 10074001
    EventEntry_LoadAll = 10074002
    EventEntry_ReLoad = 10074003
    EventEntry_Last = 10074999

    '"ServiceStatus"
    ServiceStatus_First = 10075000
    ''' <summary>
    ''' Load_ServiceStatuss_10075002 is 10724943 and Save_ServiceStatus_10075001 is 10724944. The
    ''' digits in a name are not the member's value.
    ''' </summary>
    ServiceStatus_Save = 10075001
    ServiceStatus_LoadAll = 10075002
    ServiceStatus_ReLoad = 10075003
    ServiceStatus_Last = 10075999

    '"Diagnostics"
    Diagnostics_First = 10076000
    ''' <summary>
    ''' Load_Diagnostics_10076001 carries 10723978, not 10076001, and so falls outside these
    ''' Diagnostics bounds.
    ''' </summary>
    Diagnostics_Load = 10076001
    Diagnostics_ViewExtendedInformation = 10076002
    Diagnostics_Last = 10076999

    '"OfflineDocument"
    OfflineDocument_First = 10077000
    ''' <summary>
    ''' OfflineDocument jobs run without a gap from 10077001 to 10077018, so the next takes
    ''' 10077019.
    ''' </summary>
    OfflineDocument_LoadAll = 10077001
    OfflineDocument_Edit = 10077002
    OfflineDocument_View = 10077003
    OfflineDocument_SendToDesktop = 10077004
    OfflineDocument_SendToFile = 10077005
    OfflineDocument_SendToEmail = 10077006
    OfflineDocument_SendToClipboard = 10077007
    OfflineDocument_LoadById = 10077008
    OfflineDocument_UpdateAfterMove = 10077009
    OfflineDocument_ExistInOffline = 10077010
    OfflineDocument_LoadAllFullOffline = 10077011
    OfflineDocument_CreateFromTemplate = 10077012
    OfflineDocument_Delete = 10077013
    OfflineDocument_EditProperties = 10077014
    OfflineDocument_CreateFromUploadedFile = 10077015
    OfflineDocument_Move = 10077016
    OfflineDocument_CreateDocumentFromTemplateReference = 10077017
    OfflineDocument_ViewReferencedTemplate = 10077018
    OfflineDocument_Last = 10077999

    '"OfflineFile"
    OfflineFile_First = 10078000
    OfflineFile_LoadAll = 10078001
    OfflineFile_UpdateAll = 10078002
    OfflineFile_GetCount = 10078003
    OfflineFile_LoadAllFullOffline = 10078004
    OfflineFile_Last = 10078999

    '"OfflineFileFolder"
    OfflineFileFolder_First = 10079000
    ''' <summary>
    ''' This area has bounds but no jobs, so every value strictly between 10079000 and 10079999 is
    ''' undefined.
    ''' </summary>
    OfflineFileFolder_Last = 10079999

    '"FileType Folder"
    FileTypeFolder_First = 10080000
    ''' <summary>
    ''' FileTypeFolder holds fourteen consecutive jobs. DeleteFileTypeFolder through
    ''' CheckNameFileTypeFolder (10724365 to 10724370) are separate numbers.
    ''' </summary>
    FileTypeFolder_LoadById = 10080001
    FileTypeFolder_LoadByParentId = 10080002
    FileTypeFolder_Save = 10080003
    FileTypeFolder_Delete = 10080004
    FileTypeFolder_InUse = 10080005
    FileTypeFolder_Create = 10080006
    FileTypeFolder_Edit = 10080007
    FileTypeFolder_CreatePictureFolder = 10080008
    FileTypeFolder_CheckName = 10080009
    FileTypeFolder_CreateVideoFolder = 10080010
    FileTypeFolder_Permissions = 10080011
    FileTypeFolder_CreateEmailFolder = 10080012
    FileTypeFolder_CreateAgendaFolder = 10080013
    FileTypeFolder_CreateMediaFolder = 10080014
    FileTypeFolder_Last = 10080999

    '"Instance"
    Instance_First = 10081000
    Instance_LoadAll = 10081001
    Instance_LoadByDatabaseName = 10081002
    Instance_LoadMasterPassword = 10081003
    Instance_LoadByComputerName = 10081004
    Instance_GetServerName = 10081005
    Instance_Save = 10081006
    Instance_LoadServerPort = 10081007
    Instance_Last = 10081999

    '"EncryptContract"
    EncryptContract_First = 10082000
    ''' <summary>
    ''' 10082001 is unassigned, so this is the lowest EncryptContract job.
    ''' </summary>
    EncryptContract_LoadAll = 10082002
    EncryptContract_LoadById = 10082003
    EncryptContract_Last = 10082999

    '"Taxonomy Type"
    TaxonomyType_First = 10083000
    ''' <summary>
    ''' No Taxonomy area exists; only TaxonomyType does. Taxonomy_SaveSelection through
    ''' Taxonomy_CheckName (10725008 to 10725023) and TaxonomyType_Remove (10725024) lie outside
    ''' every area.
    ''' </summary>
    TaxonomyType_LoadById = 10083001
    TaxonomyType_LoadByParent = 10083002
    TaxonomyType_Save = 10083003
    TaxonomyType_SaveList = 10083004
    TaxonomyType_Delete = 10083005
    TaxonomyType_Last = 10083999

    '"Document Status"
    DocumentStatus_First = 10084000
    ''' <summary>
    ''' DocumentStatusInUse is declared as DocumentStatus_InUse and shares 10084002. Names such as
    ''' DeleteDocumentStatus (10724226) carry their own numbers.
    ''' </summary>
    DocumentStatus_LoadAll = 10084001
    DocumentStatus_InUse = 10084002
    DocumentStatus_Save = 10084003
    DocumentStatus_Delete = 10084004
    DocumentStatus_LoadById = 10084005
    DocumentStatus_CheckName = 10084006
    DocumentStatus_LoadAvailableList = 10084007
    DocumentStatus_ResetUniqueStatus = 10084008
    DocumentStatus_Last = 10084999

    '"Document Status Property"
    DocumentStatusProperty_First = 10085000
    DocumentStatusProperty_LoadById = 10085001
    DocumentStatusProperty_LoadAll = 10085002
    DocumentStatusProperty_Save = 10085003
    DocumentStatusProperty_Last = 10085999

    '"File Status"
    FileStatus_First = 10086000
    ''' <summary>
    ''' FileStatus_LoadAvailableStatusList, at 10724361, is a separate member from
    ''' FileStatus_LoadAvailableList here at 10086007.
    ''' </summary>
    FileStatus_LoadAll = 10086001
    FileStatus_InUse = 10086002
    FileStatus_Save = 10086003
    FileStatus_Delete = 10086004
    FileStatus_LoadById = 10086005
    FileStatus_CheckName = 10086006
    FileStatus_LoadAvailableList = 10086007
    FileStatus_ResetUniqueStatus = 10086008
    FileStatus_LoadAllShownInFilters = 10086009
    FileStatus_Last = 10086999

    '"Document Status Property Document Status"
    DocumentStatusPropertyDocumentStatus_First = 10087000
    DocumentStatusPropertyDocumentStatus_Save = 10087001
    DocumentStatusPropertyDocumentStatus_Delete = 10087002
    DocumentStatusPropertyDocumentStatus_LoadByDocumentStatus = 10087003
    DocumentStatusPropertyDocumentStatus_SaveByDocumentStatus = 10087004
    DocumentStatusPropertyDocumentStatus_InUse = 10087005
    DocumentStatusPropertyDocumentStatus_LoadByDocumentStatusPropertyId = 10087006
    DocumentStatusPropertyDocumentStatus_LoadAll = 10087007
    DocumentStatusPropertyDocumentStatus_Last = 10087999

    '"View"
    View_First = 10088000
    ''' <summary>
    ''' CheckNameView through SaveView (10725076 to 10725080) are separate numbers, outside View
    ''' bounds.
    ''' </summary>
    View_Save = 10088001
    View_Delete = 10088002
    View_LoadAll = 10088003
    View_LoadById = 10088004
    View_CheckName = 10088005
    View_InUse = 10088006
    View_Last = 10088999

    '"View Status"
    ViewStatus_First = 10089000
    ViewStatus_Save = 10089001
    ViewStatus_Delete = 10089002
    ViewStatus_LoadByView = 10089003
    ViewStatus_SaveListByView = 10089004
    ViewStatus_Last = 10089999

    '"ArchiveFolder"
    ArchiveFolder_First = 10090000
    ''' <summary>
    ''' LoadArchiveFolders, at 10723793, is separate from ArchiveFolder_LoadFolders here.
    ''' </summary>
    ArchiveFolder_LoadFolders = 10090001
    ArchiveFolder_Last = 10090999

    '"Contact Type"
    ContactType_First = 10100000
    ''' <summary>
    ''' The areas from 10091000 to 10099999 have no members. The next areas start at 10100000,
    ''' 10110000, 10130000, 10140000 and 10150001. Each still spans only a thousand numbers, which
    ''' leaves the rest of each ten-thousand step empty.
    ''' </summary>
    ContactType_LoadAll = 10100001
    ContactType_LoadById = 10100002
    ContactType_Save = 10100003
    ContactType_CheckName = 10100004
    ContactType_InUse = 10100005
    ContactType_Delete = 10100006
    ContactType_Create = 10100007
    ContactType_Edit = 10100008
    ContactType_LoadAllInUse = 10100009

    ContactType_LoadAllAllowed = 10100010
    ContactType_AddToLetterMailingList = 10100011
    ContactType_LoadAllReferenced = 10100012
    ContactType_LoadByIdString = 10100013
    ContactType_ViewLog = 10100014
    ContactType_Last = 10100999

    '"TemplateArchiveFolder"
    TemplateArchiveFolder_First = 10110000
    ''' <summary>
    ''' LoadFoldersTemplateArchiveFolder, at 10725025, is separate from
    ''' TemplateArchiveFolder_LoadFolders here.
    ''' </summary>
    TemplateArchiveFolder_LoadFolders = 10110001
    TemplateArchiveFolder_Last = 10110999

    '"FormFolder"
    FormFolder_First = 10130000
    ''' <summary>
    ''' FormFolderDelete, FormFolderInUse, FormFolderMove and FormFolderSave are declared as
    ''' FormFolder jobs. FormFolderLoad, which sits where a load-by-id alias would be, has its own
    ''' number, 10724384.
    ''' </summary>
    FormFolder_LoadById = 10130001
    ''' <summary>
    ''' 10130002 is unassigned; FormFolder_LoadById is 10130001.
    ''' </summary>
    FormFolder_Save = 10130003
    FormFolder_Delete = 10130004
    FormFolder_InUse = 10130005
    FormFolder_CheckName = 10130006
    FormFolder_Move = 10130007
    FormFolder_Create = 10130008
    FormFolder_Edit = 10130009
    FormFolder_DeleteMultiple = 10130010
    FormFolder_Last = 10130999

    '"FormData"
    FormData_First = 10140000
    ''' <summary>
    ''' FormDataCheckName, Delete, Move, Save and GetNextFormId are declared as FormData jobs.
    ''' FormDataLoad instead carries 10724378 and lies outside these bounds.
    ''' </summary>
    FormData_LoadById = 10140001
    ''' <summary>
    ''' 10140002 is unassigned.
    ''' </summary>
    FormData_Save = 10140003
    FormData_Delete = 10140004
    ''' <summary>
    ''' 10140005 is unassigned.
    ''' </summary>
    FormData_CheckName = 10140006
    FormData_Move = 10140007
    FormData_Create = 10140008
    FormData_Edit = 10140009
    FormData_Cancel = 10140010
    FormData_GetNextFormId = 10140011
    FormData_DeleteMultiple = 10140012
    FormData_Last = 10140999

    '"SQLView"
    SQLView_First = 10150001
    ''' <summary>
    ''' The lower bound of this area is 10150001 rather than a round thousand. That number is the
    ''' marker itself, so the lowest job is 10150002.
    ''' </summary>
    SQLView_LoadByParent = 10150002
    SQLView_LoadById = 10150003
    SQLView_Save = 10150004
    SQLView_Delete = 10150005
    ''' <summary>
    ''' 10150006 is unassigned.
    ''' </summary>
    SQLView_CheckName = 10150007
    SQLView_SaveList = 10150008
    SQLView_LoadAll = 10150009
    SQLView_Last = 10150999

    ' "Address Format"
    AddressFormat_First = 1016000
    ''' <summary>
    ''' Values from here to Node_Last have seven digits, 1016000 to 1019999, and are smaller than
    ''' every eight-digit value. Enum.GetValues therefore lists these areas before General_First
    ''' even though they come later in the source, and a test between General_First and
    ''' AuthenticatorSession_Last leaves them out. Within this area 1016001 to 1016003, 1016005 and
    ''' 1016007 are unassigned.
    ''' </summary>
    AddressFormat_Create = 1016004
    AddressFormat_Edit = 1016006
    AddressFormat_Model_LoadById = 1016008
    AddressFormat_Model_LoadAll = 1016009
    AddressFormat_Model_CheckName = 1016010
    AddressFormat_Model_InUse = 1016011
    AddressFormat_Model_Save = 1016012
    AddressFormat_Model_Delete = 1016013
    AddressFormat_Last = 1016999

    '"UserDefinedMenu"
    UserDefinedMenu_First = 1017000
    ''' <summary>
    ''' UserDefinedMenu__CheckName, __InUse and __ReplaceTagsWithCustomDataValues are declared as
    ''' jobs here, so they take seven-digit values such as 1017012. They sort among the low values
    ''' even though they are declared late. UserDefinedMenu_LoadByTypeIdAndType (10724460) is
    ''' separate.
    ''' </summary>
    UserDefinedMenu_CreateDocumentMenu = 1017001
    UserDefinedMenu_CreateFileMenu = 1017002
    UserDefinedMenu_CreateContactMenu = 1017003
    UserDefinedMenu_Edit = 1017004
    UserDefinedMenu_InUse = 1017005
    UserDefinedMenu_Save = 1017006
    UserDefinedMenu_Delete = 1017007
    UserDefinedMenu_LoadById = 1017008
    UserDefinedMenu_LoadByType = 1017009
    UserDefinedMenu_Execute = 1017010
    UserDefinedMenu_LoadByObjectAndNodeType = 1017011
    UserDefinedMenu_CheckName = 1017012
    UserDefinedMenu_ReplaceTagsWithCustomDataValues = 1017013
    UserDefinedMenu_CreateGlobalMenu = 1017014
    UserDefinedMenu_GlobalMenuExists = 1017015
    UserDefinedMenu_LoadGlobalMenu = 1017016
    UserDefinedMenu_ExecuteMultiple = 1017017
    UserDefinedMenu_Last = 1017999

    '"UserDefinedMenuItem"
    UserDefinedMenuItem_First = 1018000
    ''' <summary>
    ''' UserDefinedMenuItem holds five consecutive seven-digit jobs, 1018001 to 1018005, all below
    ''' every eight-digit value.
    ''' </summary>
    UserDefinedMenuItem_Save = 1018001
    UserDefinedMenuItem_Delete = 1018002
    UserDefinedMenuItem_LoadById = 1018003
    UserDefinedMenuItem_LoadByParent = 1018004
    UserDefinedMenuItem_LoadAllWithHotKey = 1018005
    UserDefinedMenuItem_Last = 1018999

    ' "Tree" 'obsolete
    Node_First = 1019000
    ''' <summary>
    ''' Node_First and Node_Last bound both the tree-level members here and the members under the
    ''' second heading, so one range covers both groups.
    ''' </summary>
    Node_AddressFormatLoadTreeLevel = 1019001
    Node_AddressTypeLoadTreeLevel = 1019002
    Node_ArchiveFolderLoadTreeLevel = 1019003
    Node_ContactMenuLoadTreeLevel = 1019004
    Node_ContactTypeItemLoadTreeLevel = 1019005
    Node_ContactTypeLoadTreeLevel = 1019006
    Node_DesignerFieldTreeLevel = 1019007
    Node_DocumentMenuTreeLevel = 1019008
    Node_DocumentStoreTreeLevel = 1019009
    Node_DocumentTypeTreeLevel = 1019010
    Node_EmailTypeTreeLevel = 1019011
    Node_FileMenuTreeLevel = 1019012
    Node_FileTypeTreeLevel = 1019013
    Node_GeneralNotificationTypeTreeLevel = 1019014
    Node_GroupTreeLevel = 1019015
    Node_JournalItemTreeLevel = 1019016
    Node_JournalItemGetPath = 1019017
    Node_NumberSeriesTreeLevel = 1019018
    Node_OUTreeLevel = 1019019
    Node_OUGetPath = 1019020 'obsolete
    Node_PhoneTypeTreeLevel = 1019021
    Node_TaskTypeTreeLevel = 1019022

    ' "Node"
    Node_LoadTreeLevel = 1019023
    Node_GetTreePath = 1019024
    Node_LoadTreeLevelPart = 1019025
    Node_OutlookSearchNumber = 1019026
    Node_OutlookSearchContact = 1019027
    Node_MixedObjectsMoveLoadRoot = 1019028
    Node_SearchFileFolders = 1019029
    Node_CheckMixedObjectsMoveAllowed = 1019030
    Node_MixedObjectsMove = 1019031
    Node_MixedObjectsKeywordAttachLoadRoot = 1019032
    Node_GetTreeToNode = 1019033
    Node_LoadNodeByIdAndType = 1019034
    Node_SearchOuFolders = 1019035
    Node_Last = 1019999

    ' "Task List"
    TaskList_First = 10201000
    ''' <summary>
    ''' Numbering returns to eight digits here. 10151000 to 10200999 hold no member, so in value
    ''' order this area follows SQLView.
    ''' </summary>
    TaskList_LoadAll = 10201001
    ''' <summary>
    ''' TaskLoadAll, TaskCheckName, TaskDelete, TaskInUse and TaskSave in the later block are
    ''' declared as TaskList jobs, not TaskType jobs. The member named Task, at 10724803, is
    ''' separate from all of them.
    ''' </summary>
    TaskList_LoadById = 10201002
    TaskList_Delete = 10201003
    TaskList_Save = 10201004
    TaskList_InUse = 10201005
    TaskList_CheckName = 10201006
    TaskList_Create = 10201007
    TaskList_Edit = 10201008
    TaskList_Last = 10201999

    '"GartaniaTracking"
    GartaniaTracking_First = 10202000
    ''' <summary>
    ''' Load_GartaniaTrackings_10202002, Save_GartaniaTrackings_10202001,
    ''' Find_GartaniaTracking_10202003 and Find_GartaniaTrackingsByUserId_10202004 carry 10724387 to
    ''' 10724390. None of them equals the number in its name.
    ''' </summary>
    GartaniaTracking_Save = 10202001
    GartaniaTracking_LoadAll = 10202002
    GartaniaTracking_LoadById = 10202003
    GartaniaTracking_LoadByUser = 10202004
    GartaniaTracking_Last = 10202999

    ' "FileStatusProperty"
    FileStatusProperty_First = 10203000
    FileStatusProperty_LoadAll = 10203001
    FileStatusProperty_LoadById = 10203002
    FileStatusProperty_Save = 10203003
    FileStatusProperty_IsSetOnFile = 10203004
    FileStatusProperty_Last = 10203999

    '"FileStatusPropertyFileStatus"
    FileStatusPropertyFileStatus_First = 10204000
    ''' <summary>
    ''' FileStatusPropertyFileStatus_SaveListByFileStatus (10724362) and _InUseByOtherFileStatus
    ''' (10724363) share this prefix but lie outside these bounds.
    ''' </summary>
    FileStatusPropertyFileStatus_Delete = 10204001
    FileStatusPropertyFileStatus_LoadByFileStatus = 10204002
    FileStatusPropertyFileStatus_Save = 10204003
    FileStatusPropertyFileStatus_SaveByFileStatus = 10204004
    FileStatusPropertyFileStatus_InUse = 10204005
    FileStatusPropertyFileStatus_LoadByFileStatusPropertyId = 10204006
    FileStatusPropertyFileStatus_Load = 10204007
    FileStatusPropertyFileStatus_LoadAll = 10204008
    FileStatusPropertyFileStatus_Last = 10204999

    '"MailListType"
    MailListType_First = 10205000
    MailListType_LoadById = 10205001
    MailListType_Save = 10205002
    MailListType_Delete = 10205003
    MailListType_InUse = 10205004
    MailListType_CheckName = 10205005
    MailListType_Create = 10205006
    MailListType_LoadAll = 10205007
    MailListType_Edit = 10205008
    ''' <summary>
    ''' The name is spelled MailLIstType. MailListTypeAnyExists, in the later block, is declared as
    ''' this member, so both spellings carry 10205009.
    ''' </summary>
    MailLIstType_AnyExists = 10205009
    MailListType_Last = 10205999

    '"DocumentMailList"
    DocumentMailList_First = 10206000
    ''' <summary>
    ''' "view reports" is a remark only. DocumentMailListDelete, Save, LoadByDocumentId and
    ''' LoadBySearchArgs are declared as jobs here. MoveDocument and Edit have no such alias.
    ''' </summary>
    DocumentMailList_LoadByDocumentId = 10206001
    DocumentMailList_Delete = 10206002
    DocumentMailList_Save = 10206003
    DocumentMailList_LoadBySearchArgs = 10206004 'view reports
    DocumentMailList_MoveDocument = 10206005
    DocumentMailList_Edit = 10206006
    DocumentMailList_Last = 10206999

    'DocumentMailListPart'
    DocumentMailListPart_First = 10207000
    ''' <summary>
    ''' All four DocumentMailListPart jobs have an alias in the later block without the underscore,
    ''' for example DocumentMailListPartSave = DocumentMailListPart_Save.
    ''' </summary>
    DocumentMailListPart_LoadByDocumentId = 10207001
    DocumentMailListPart_Delete = 10207002
    DocumentMailListPart_Save = 10207003
    DocumentMailListPart_LoadDailyMailByDocumentId = 10207004
    DocumentMailListPart_Last = 10207999

    '"DtSearchNoiseList"
    DtSearchNoiseList_First = 10208000
    ''' <summary>
    ''' DtSearchNoiseList holds five jobs. LoadDtSearchNoiseListByTableId through
    ''' ReindexDtSearchNoise (10724265 to 10724269) carry their own numbers.
    ''' </summary>
    DtSearchNoiseList_LoadAll = 10208001
    DtSearchNoiseList_LoadByTableId = 10208002
    DtSearchNoiseList_Save = 10208003
    DtSearchNoiseList_ClearChangedFlag = 10208004
    DtSearchNoiseList_ReindexByTableId = 10208005
    DtSearchNoiseList_Last = 10208999

    '"CustomSendTo"
    CustomSendTo_First = 10209000
    ''' <summary>
    ''' CustomSendTo_Command_Delete through _LoadAllByCurrentUserId (10723958 to 10723962) are
    ''' separate members outside these bounds.
    ''' </summary>
    CustomSendTo_Save = 10209001
    CustomSendTo_LoadAll = 10209002
    CustomSendTo_LoadByTypeId = 10209003
    CustomSendTo_Delete = 10209004
    CustomSendTo_LoadAllByCurrentUserId = 10209005
    CustomSendTo_Last = 10209999

    ' Workflow

    Workflow_First = 10210000
    ''' <summary>
    ''' Unassigned in this area: 10210008, 10210012 to 10210014 and 10210016.
    ''' </summary>
    Workflow_LoadById = 10210001
    ''' <summary>
    ''' Fifteen WorkflowXxx members in the later block are declared as Workflow jobs here, for
    ''' example WorkflowSave = Workflow_Save. Workflow_Execute, Workflow_ShowWFLog and
    ''' Workflow_ExecuteMultiple have no alias. ExecuteWorkflow (10723577) and ShowWFLog (10723578)
    ''' are separate numbers.
    ''' </summary>
    Workflow_LoadAll = 10210002
    Workflow_Save = 10210003
    Workflow_Delete = 10210004
    Workflow_Execute = 10210005
    Workflow_LoadByTableId = 10210006 ' metaform workflows
    Workflow_Start = 10210007
    Workflow_Copy = 10210009
    Workflow_CheckName = 10210010
    Workflow_LoadByLoadType = 10210011
    Workflow_LoadCheckedByRecordIdTableId = 10210015
    ''' <summary>
    ''' WorkflowLoadByExternalPublishSiteId, at 10725246, is not declared as this member, so it is a
    ''' different job from Workflow_LoadByExternalPublishId at 10210017.
    ''' </summary>
    Workflow_LoadByExternalPublishId = 10210017
    Workflow_LoadForExternalPublish = 10210018
    Workflow_ShowWFLog = 10210019
    Workflow_Disable = 10210020
    Workflow_LoadRelatedObjectTypeIds = 10210021
    Workflow_SaveRelatedObjectTypeIds = 10210022
    ''' <summary>
    ''' WorkflowCopyPermissionAndTypes, at 10725248, differs in name and number from
    ''' Workflow_CopyPermissionsAndTypes here.
    ''' </summary>
    Workflow_CopyPermissionsAndTypes = 10210023
    Workflow_LoadByTableIdListIDs = 10210024
    Workflow_ExecuteMultiple = 10210025
    Workflow_Last = 10210999

    '"Workflow Version"
    WorkflowVersion_First = 10211000
    ''' <summary>
    ''' 10211002 and 10211008 have no member.
    ''' </summary>
    WorkflowVersion_LoadById = 10211001
    WorkflowVersion_Save = 10211003
    WorkflowVersion_Delete = 10211004
    WorkflowVersion_LoadLatestVersion = 10211005
    WorkflowVersion_LoadLatestPublishedVersion = 10211006
    WorkflowVersion_LoadByWorkflowId = 10211007
    WorkflowVersion_LoadByPublishedFileName = 10211009
    WorkflowVersion_Last = 10211999

    '"Workflow Version Method"
    WorkflowVersionMethod_First = 10212000
    ''' <summary>
    ''' DeleteWorkflowVersionMethod, GetWorkflowVersionMethodListByWorkflowVersionId and
    ''' SaveWorkflowVersionMethod (10725296 to 10725298) are separate numbers.
    ''' </summary>
    WorkflowVersionMethod_LoadByWorkflowVersionId = 10212001
    WorkflowVersionMethod_Save = 10212002
    WorkflowVersionMethod_Delete = 10212003
    WorkflowVersionMethod_Last = 10212999

    '"Workflow Version Property"
    WorkflowVersionProperty_First = 10213000
    ''' <summary>
    ''' WorkflowVersionProperty_LoadByWrokflowVersion, at 10725299, is spelled Wrokflow and lies
    ''' outside these bounds despite its prefix.
    ''' </summary>
    WorkflowVersionProperty_LoadByWorkflowVersionId = 10213001
    WorkflowVersionProperty_Save = 10213002
    WorkflowVersionProperty_Delete = 10213003
    WorkflowVersionProperty_Last = 10213999

    '"WorkflowInstance"
    WorkflowInstance_First = 10214000
    ''' <summary>
    ''' 10214003, 10214005 and 10214006 have no member.
    ''' </summary>
    WorkflowInstance_LoadById = 10214001
    WorkflowInstance_Save = 10214002
    WorkflowInstance_LoadByGUID = 10214004
    WorkflowInstance_LoadNotStarted = 10214007
    WorkflowInstance_SaveStartedInformation = 10214008
    WorkflowInstance_SaveCompletedInformation = 10214009
    WorkflowInstance_LoadRunningNew = 10214010
    WorkflowInstance_Last = 10214999

    '"SystemEvent"
    SystemEvent_First = 10215000
    ''' <summary>
    ''' SystemEventDelete, SystemEventSave and SystemEventLoadAll are declared as this area's three
    ''' jobs.
    ''' </summary>
    SystemEvent_Save = 10215001
    SystemEvent_Delete = 10215002
    SystemEvent_LoadAll = 10215003
    SystemEvent_Last = 10215999

    '"WorkflowSystemEvent"
    WorkflowSystemEvent_First = 10216000
    ''' <summary>
    ''' WorkflowSystemEvent holds six consecutive jobs. The WorkflowSystemEvent-named members at
    ''' 10725279 to 10725284 are separate numbers.
    ''' </summary>
    WorkflowSystemEvent_Save = 10216001
    WorkflowSystemEvent_Delete = 10216002
    WorkflowSystemEvent_LoadByWorkflowId = 10216003
    WorkflowSystemEvent_LoadBySystemEventId = 10216004
    WorkflowSystemEvent_LoadByIds = 10216005
    WorkflowSystemEvent_LoadAll = 10216006
    WorkflowSystemEvent_Last = 10216999

    '"GartaniaObjectTree"
    GartaniaObjectTree_First = 10217000
    GartaniaObjectTree_LoadOutlookAddinTree = 10217001
    GartaniaObjectTree_LoadNodesByNumber = 10217002
    GartaniaObjectTree_LoadNodesByContact = 10217003
    GartaniaObjectTree_Last = 10217999

    '"SearchCriteria"
    SearchCriteria_First = 10218000
    ''' <summary>
    ''' SearchCriteria holds fourteen consecutive jobs. Eight Search_Criteria_ members in the later
    ''' block are declared as jobs here. Search_Criteria_LoadAllSharedForCurrentUser (10725090) and
    ''' Search_Crietria_LoadCompanyDefaultSearchCriteria (10725093) carry their own numbers.
    ''' </summary>
    SearchCriteria_Save = 10218001
    SearchCriteria_LoadAll = 10218002
    SearchCriteria_LoadMySearchCriteria = 10218003
    SearchCriteria_Delete = 10218004
    SearchCriteria_CheckName = 10218005
    SearchCriteria_LoadAllSharedForUser = 10218006
    SearchCriteria_LoadById = 10218007
    SearchCriteria_Search = 10218008
    SearchCriteria_Edit = 10218009
    SearchCriteria_Share = 10218010
    SearchCriteria_Create = 10218011
    SearchCriteria_LoadByType = 10218012
    SearchCriteria_LoadCompanyDefault = 10218013
    SearchCriteria_InUse = 10218014
    SearchCriteria_Last = 10218999

    '"SearchResultView"
    SearchResultView_First = 10219000
    ''' <summary>
    ''' SearchResultView_LoadSearchResultViewsForUser, at 10725100, is separate from
    ''' SearchResultView_LoadAllForUser at 10219005.
    ''' </summary>
    SearchResultView_Save = 10219001
    SearchResultView_Delete = 10219002
    SearchResultView_LoadAll = 10219003
    SearchResultView_CheckName = 10219004
    SearchResultView_LoadAllForUser = 10219005
    SearchResultView_LoadById = 10219006
    SearchResultView_Search = 10219007
    SearchResultView_Last = 10219999

    '"SearchResultViewColumn"
    SearchResultViewColumn_First = 10220000
    SearchResultViewColumn_LoadBySearchResultViewId = 10220001
    SearchResultViewColumn_Last = 10220999

    '"DtSearchLog"
    DtSearchLog_First = 10240000
    DtSearchLog_LoadByObject = 10240001
    DtSearchLog_Save = 10240002
    DtSearchLog_Last = 10240999

    ZipCode_First = 10250000
    ''' <summary>
    ''' Zipcode_DeleteByKey, at 10725300, is not in the ZipCode area, and it is a different
    ''' identifier from any ZipCode_ member.
    ''' </summary>
    ZipCode_LoadByZipCode = 10250001
    ZipCode_Save = 10250002
    ZipCode_LoadAll = 10250003
    ZipCode_Delete = 10250004
    ZipCode_SaveList = 10250005
    ZipCode_CheckName = 10250006
    ZipCode_Last = 10250999

    '-----------ICON ------
    Icon_First = 10251000
    ''' <summary>
    ''' Icon holds thirteen consecutive jobs. Icon_LoadByIconFolder (10724410) and Icon_SearchByName
    ''' (10724411) carry their own numbers.
    ''' </summary>
    Icon_CheckName = 10251001
    Icon_LoadByIconFolderId = 10251002
    Icon_LoadById = 10251003
    Icon_Save = 10251004
    Icon_Search = 10251005
    Icon_Edit = 10251006
    Icon_Delete = 10251007
    Icon_ChangeIcon = 10251008
    Icon_Move = 10251009
    Icon_InUse = 10251010
    Icon_Delete_Multiple = 10251011
    Icon_Move_Multiple = 10251012
    Icon_LoadAll = 10251013
    Icon_Last = 10251999

    IconFolder_First = 10252000
    IconFolder_CheckName = 10252001
    IconFolder_InUse = 10252002
    IconFolder_LoadByParentId = 10252003
    IconFolder_LoadById = 10252004
    IconFolder_Save = 10252005
    IconFolder_Create = 10252006
    IconFolder_Edit = 10252007
    IconFolder_Delete = 10252008
    IconFolder_UploadIcon = 10252009
    IconFolder_DownloadIcons = 10252010
    IconFolder_Last = 10252999

    '"Contact Position"
    ContactPosition_First = 10253000
    ''' <summary>
    ''' The ContactPosition-named members at 10723914 to 10723919 are separate numbers outside these
    ''' bounds.
    ''' </summary>
    ContactPosition_Delete = 10253001
    ContactPosition_Save = 10253002
    ContactPosition_LoadAll = 10253003
    ContactPosition_LoadById = 10253004
    ContactPosition_CheckName = 10253005
    ContactPosition_InUse = 10253006
    ContactPosition_Last = 10253999

    '"LogEntry"
    LogEntry_First = 10255000
    ''' <summary>
    ''' SaveLog through LoadUnsentLogBySubscriptionUserId (10724885 to 10724890), Log_Save
    ''' (10724670) and Log_Write (10725304) are all separate from these LogEntry jobs.
    ''' </summary>
    LogEntry_Save = 10255001
    LogEntry_LoadLog = 10255002
    LogEntry_Update = 10255003
    LogEntry_LoadBySubscriptionId = 10255004
    LogEntry_LoadUnsent = 10255005
    LogEntry_AddEntryDataToExistingLog = 10255006
    LogEntry_Cleanup = 10255007
    LogEntry_Last = 10255999

    '"PerfomanceTest"
    PerfomanceTest_First = 10257000
    ''' <summary>
    ''' This area is spelled Perfomance. The PerformanceTest… members in the later block (10724621
    ''' onward) use a different spelling and carry their own numbers.
    ''' </summary>
    PerfomanceTest_CreateRecords = 10257001
    PerfomanceTest_ReadRecords = 10257002
    PerfomanceTest_GetEmptyDataFromWebService = 10257003
    PerfomanceTest_GetHeavyDataFromWebService = 10257004
    PerfomanceTest_GetCountOfRecords = 10257005
    PerfomanceTest_CheckConnectionString = 10257006
    PerfomanceTest_RunFreeQuery = 10257007
    PerfomanceTest_PaintManyButtons = 10257008
    PerfomanceTest_Model_DataBaseClear = 10257009
    PerfomanceTest_Model_DataBaseInsert = 10257010
    PerfomanceTest_Model_DataBaseQueryLike = 10257011
    PerfomanceTest_Model_Save = 10257012
    PerfomanceTest_Model_DataBaseLoadAll = 10257013
    PerfomanceTest_Model_ABGetTheMostBigList = 10257014
    PerfomanceTest_Model_ABHeavySelect = 10257015
    PerfomanceTest_Model_GetUnsended = 10257016
    PerfomanceTest_Model_MarkAsSended = 10257017
    PerfomanceTest_Model_GetTestStatistics = 10257018
    PerfomanceTest_Model_DataBaseGetCountRecords = 10257019
    PerfomanceTest_Copy_CheckCopyBetweenHDandDS = 10257020
    PerfomanceTest_Copy_BetweenDocumentStoreHomeDirectory = 10257021
    PerfomanceTest_Copy_ClearTempDirectoryFromGuidFiles = 10257022
    PerfomanceTest_Last = 10257999

    '"ExternalPublishSite"
    ExternalPublishSite_First = 10258000
    ''' <summary>
    ''' Eight ExternalPublish_Site_ members in the later block are declared as jobs here.
    ''' ExternalPublish_Sites_LoadAll, with "Sites", is not: it carries 10724303, outside these
    ''' bounds.
    ''' </summary>
    ExternalPublishSite_Delete = 10258001
    ExternalPublishSite_Save = 10258002
    ExternalPublishSite_LoadAll = 10258003
    ExternalPublishSite_LoadById = 10258004
    ExternalPublishSite_LoadByElement = 10258005
    ExternalPublishSite_MoveUp = 10258006
    ExternalPublishSite_MoveDown = 10258007
    ExternalPublishSite_CheckName = 10258008
    ExternalPublishSite_TestConnection = 10258009
    ExternalPublishSite_Last = 10258999

    ''' <summary>
    ''' Only seven numbers are used here: 10259004, 10259006, 10259008 to 10259010, 10259012 and
    ''' 10259013.
    ''' </summary>
    ContactExclusion_First = 10259000
    ContactExclusion_Create = 10259004
    ContactExclusion_Edit = 10259006

    ContactExclusion_Model_LoadById = 10259008
    ContactExclusion_Model_LoadAll = 10259009
    ContactExclusion_Model_CheckName = 10259010
    ContactExclusion_Model_Save = 10259012
    ContactExclusion_Model_Delete = 10259013
    ContactExclusion_Last = 10259999

    '"ExternalPublishedElement"
    ExternalPublishedElement_First = 10260000
    ExternalPublishedElement_Delete = 10260001
    ExternalPublishedElement_Save = 10260002
    ExternalPublishedElement_LoadAll = 10260003
    ExternalPublishedElement_LoadById = 10260004
    ExternalPublishedElement_DeleteByElement = 10260005
    ExternalPublishedElement_LoadByElement = 10260006
    ExternalPublishedElement_LoadFiltered = 10260007
    ExternalPublishedElement_LoadByRecordId = 10260008
    ExternalPublishedElement_Publish = 10260009
    ExternalPublishedElement_Republish = 10260010
    ExternalPublishedElement_Unpublish = 10260011
    ExternalPublishedElement_ResolvePublishAsName = 10260012
    ExternalPublishedElement_Last = 10260999

    ' "FileReportObject"
    FileReportObject_First = 10261000
    FileReportObject_LoadStructure = 10261001
    FileReportObject_LoadDocuments = 10261002
    FileReportObject_LoadAllNotes = 10261003
    FileReportObject_LoadDocumentNotes = 10261004
    FileReportObject_LoadFileFolderNotes = 10261005
    FileReportObject_LoadTasks = 10261006
    FileReportObject_Last = 10261999

    '"ExternalPublishSearchQuery"
    ExternalPublishSearchQuery_First = 10262000
    ''' <summary>
    ''' ExternalPublish_SearchQuery_LoadByUserId and ExternalPublish_SearchQuery_Save are declared
    ''' as this area's two jobs.
    ''' </summary>
    ExternalPublishSearchQuery_Save = 10262001
    ExternalPublishSearchQuery_LoadByUserId = 10262002
    ExternalPublishSearchQuery_Last = 10262999

    '"Email"
    Email_First = 10263000
    ''' <summary>
    ''' PerformEmailMerge, at 10724277, is separate from Email_PerformMerge here.
    ''' </summary>
    Email_PerformMerge = 10263001
    Email_Last = 10263999

    '"ExternalPublishNode"
    ExternalPublishNode_First = 10264000
    ExternalPublishNode_GetRootFolder = 10264001
    ExternalPublishNode_GetChildFolderList = 10264002
    ExternalPublishNode_GetSharedRootFolderList = 10264003
    ExternalPublishNode_GetFolderListByName = 10264004
    ExternalPublishNode_CreateFolder = 10264005
    ExternalPublishNode_Last = 10264999

    '"FavouriteFolder"
    FavouriteFolder_First = 10265000
    FavouriteFolder_CheckName = 10265001
    FavouriteFolder_LoadById = 10265002
    FavouriteFolder_LoadByParentId = 10265003
    FavouriteFolder_Save = 10265004
    FavouriteFolder_Delete = 10265005
    FavouriteFolder_Create = 10265006
    FavouriteFolder_Edit = 10265007
    FavouriteFolder_LoadByUserId = 10265008
    ''' <summary>
    ''' 10265009 is unassigned.
    ''' </summary>
    FavouriteFolder_Move = 10265010
    FavouriteFolder_Clear = 10265011
    FavouriteFolder_Manage = 10265012
    FavouriteFolder_Last = 10265999

    '"FavouriteContent"
    FavouriteContent_First = 10266000
    ''' <summary>
    ''' FavouriteContent_DeleteItems, at 10724311, is separate from FavouriteContent_DeleteItem here
    ''' at 10266008.
    ''' </summary>
    FavouriteContent_LoadByFavouriteFolderId = 10266001
    FavouriteContent_Save = 10266002
    FavouriteContent_Delete = 10266003
    FavouriteContent_Add = 10266004
    FavouriteContent_DeleteByFavouriteFolderAndUserId = 10266005
    FavouriteContent_AddMultiple = 10266006
    ''' <summary>
    ''' The trailing "obsolete" is a remark only, so callers still build, and 10266007 stays live.
    ''' </summary>
    FavouriteContent_DeleteByIdAndParent = 10266007   ' obsolete
    FavouriteContent_DeleteItem = 10266008
    FavouriteContent_Last = 10266999

    '"FavouriteTab"
    FavouriteTab_First = 10267000
    FavouriteTab_LoadByUserId = 10267001
    FavouriteTab_Save = 10267002
    FavouriteTab_Delete = 10267003
    FavouriteTab_Create = 10267004
    FavouriteTab_LoadById = 10267005
    FavouriteTab_SaveSort = 10267006
    FavouriteTab_LoadAllowedByUserId = 10267007
    FavouriteTab_Last = 10267999

    '"Clipboard"
    Clipboard_First = 10268000
    ''' <summary>
    ''' AddItemToClipboard through SetContentToClipboard (10723530 to 10723533) are separate members
    ''' outside Clipboard bounds.
    ''' </summary>
    Clipboard_Add = 10268001
    Clipboard_ClearAndAdd = 10268002
    Clipboard_AddMultiple = 10268003
    Clipboard_ClearAndAddMultiple = 10268004
    Clipboard_Clear = 10268005
    Clipboard_Last = 10268999

    '"WorkflowAccess"
    WorkflowAccess_First = 10269000
    ''' <summary>
    ''' WorkflowAccessDelete, WorkflowAccessLoadById, WorkflowAccessLoadActive and
    ''' WorkflowAccessSave are declared as all four WorkflowAccess jobs.
    ''' </summary>
    WorkflowAccess_LoadById = 10269001
    WorkflowAccess_Save = 10269002
    WorkflowAccess_Delete = 10269003
    WorkflowAccess_LoadActive = 10269004
    WorkflowAccess_Last = 10269999

    '"FavouriteTemplate"
    FavouriteTemplate_First = 10270000
    FavouriteTemplate_Save = 10270001
    FavouriteTemplate_Delete = 10270002
    FavouriteTemplate_LoadByUserId = 10270003

    FavouriteTemplate_Create = 10270004
    FavouriteTemplate_CreateFromCreateDocumentFromTemplate = 10270005
    FavouriteTemplate_DeleteFromCreateDocumentFromTemplate = 10270006
    FavouriteTemplate_Last = 10270999

    ' workflowExternalSiteRelation
    WorkflowExternalSiteRelation_First = 10271000
    ''' <summary>
    ''' WorkflowExternalSiteRelationDeleteBySiteIdWorkflowIdType, at 10725261, is separate from
    ''' WorkflowExternalSiteRelation_DeleteRelation here. The other four jobs have aliases in the
    ''' later block.
    ''' </summary>
    WorkflowExternalSiteRelation_Save = 10271001
    WorkflowExternalSiteRelation_Delete = 10271002
    WorkflowExternalSiteRelation_LoadById = 10271003
    WorkflowExternalSiteRelation_LoadBySiteId = 10271004
    WorkflowExternalSiteRelation_DeleteRelation = 10271005
    WorkflowExternalSiteRelation_Last = 10271999

    '"AutomaticFileCreation"
    AutomaticFileCreation_First = 10272000
    ''' <summary>
    ''' IntegrationAutomaticFileCreation… (10724416 to 10724423) and AUTOMATIC_FILE_CREATION
    ''' (10723027) carry their own numbers outside these bounds.
    ''' </summary>
    AutomaticFileCreation_LoadById = 10272001
    AutomaticFileCreation_LoadAll = 10272002
    AutomaticFileCreation_Save = 10272003
    AutomaticFileCreation_Delete = 10272004
    AutomaticFileCreation_CheckName = 10272005
    AutomaticFileCreation_InUse = 10272006
    AutomaticFileCreation_LoadByName = 10272007
    AutomaticFileCreation_FindOrCreateArchiveStructureHierarchy = 10272008
    AutomaticFileCreation_Last = 10272999

    CopyCutPaste_First = 10273000
    CopyCutPaste_Copy = 10273001
    CopyCutPaste_Cut = 10273002
    ''' <summary>
    ''' Obsolete without a second argument only warns; the other paste members carry no attribute.
    ''' </summary>
    <Obsolete("MRO >> obsolete")> CopyCutPaste_Paste = 10273003
    CopyCutPaste_PasteShortcut = 10273004
    CopyCutPaste_PasteFromWindowsClipboard = 10273005
    CopyCutPaste_Last = 10273999

    '"OfflineObject"
    OfflineObject_First = 10274000
    OfflineObject_ChangeFullOfflineToMarked = 10274001
    OfflineObject_ExistsSomethingOffline = 10274002
    OfflineObject_LoadAllFullOfflineDocuments = 10274003
    OfflineObject_LoadAllFullOfflineFilesAndFolders = 10274004
    OfflineObject_LoadAllPermissionsForOfflineSyncronization = 10274005
    OfflineObject_LoadAllPermissionsOnRootsForOfflineSyncronization = 10274006
    OfflineObject_Last = 10274999

    '"MixedObjects"
    MixedObject_First = 10275000
    MixedObject_Move = 10275001
    MixedObject_CopyURL = 10275002
    MixedObject_Delete = 10275003
    MixedObject_Last = 10275999

    '"ModificationLog"
    ModificationLog_First = 10276000
    ''' <summary>
    ''' ModificationLogLoadAll and ModificationLogLoadByNodeType are declared as this area's two
    ''' jobs.
    ''' </summary>
    ModificationLog_LoadAll = 10276001
    ModificationLog_LoadByNodeType = 10276002
    ModificationLog_Last = 10276999

    'WEBSITE
    WebSite_First = 10277000
    ''' <summary>
    ''' Many WebSiteXxx members in the later block are declared as WebSite jobs here, for example
    ''' WebSiteSave = WebSite_Save, and share their numbers.
    ''' </summary>
    WebSite_LoadById = 10277001
    WebSite_LoadByUrl = 10277002
    WebSite_Save = 10277003
    WebSite_Delete = 10277004
    WebSite_LoadAll = 10277005
    WebSite_SelectCssById = 10277006
    WebSite_LoadByThemeId = 10277007
    WebSite_CheckUrl = 10277008
    WebSite_LoadByWebPartDesignId = 10277009
    WebSite_LoadByWebPartContentTemplateId = 10277010
    WebSite_CreateDraft = 10277011
    WebSite_DeleteDraft = 10277012
    WebSite_PublishDraft = 10277013
    WebSite_LoadByWebMenuDesignId = 10277014

    WebSite_LoadByLayoutId = 10277015
    WebSite_LoadByMasterPageId = 10277016
    WebSite_LoadByWebSiteThemeFontFamilyId = 10277017
    WebSite_LoadByWebSiteZoneTemplateId = 10277018

    WebSite_LoadWithUserPermission = 10277019
    WebSite_LoadByWebSiteType = 10277020
    WebSite_LoadSpaceOrSpaceTemplateById = 10277021

    WebSite_CreateDraftViaCopy = 10277022
    WebSite_CreateProjectSpaceFromTemplate = 10277023
    WebSite_LoadProjectSpacesWithUserPermission = 10277024
    WebSite_LoadByStyleSheetId = 10277015
    WebSite_LoadByObjectNubmerAndNodeType = 10277016
    WebSite_Last = 10277999

    '"ExplorerSorting"
    ExplorerSorting_First = 10280000
    ExplorerSorting_Save = 10280001
    ExplorerSorting_Delete = 10280002
    ExplorerSorting_Load = 10280003
    ExplorerSorting_Last = 10280999

    '"ExplorerItems"
    ExplorerItems_First = 10281000
    ''' <summary>
    ''' LoadExplorerItemsByParent, at 10724297, is separate from ExplorerItems_LoadByParent here.
    ''' </summary>
    ExplorerItems_LoadByParent = 10281001
    ExplorerItems_LoadByParentNext = 10281002
    ExplorerItems_LoadSpecificItem = 10281003
    ExplorerItems_Last = 10281999

    '"LinkedPicture"
    LinkedPicture_First = 10282000
    ''' <summary>
    ''' The linked-picture members at 10724878 to 10724884 are separate numbers outside
    ''' LinkedPicture bounds.
    ''' </summary>
    LinkedPicture_Save = 10282001
    LinkedPicture_SaveThumb = 10282002
    LinkedPicture_DeleteByRecordId = 10282003
    LinkedPicture_LoadByRecordId = 10282004
    LinkedPicture_LoadThumbByRecordId = 10282005

    LinkedPicture_GetUpdatedIds = 10282006

    LinkedPicture_GetListOfUserIdWithLinkedPicture = 10282007

    LinkedPicture_Last = 10282999

    ' --- SynonimGroup ----
    Synonym_First = 10283000
    Synonym_Save = 10283001
    Synonym_Delete = 10283002
    Synonym_LoadAll = 10283003
    Synonym_CheckName = 10283004
    Synonym_LoadByWord = 10283005
    Synonym_LoadById = 10283006
    Synonym_Last = 10283999
    '"WebSiteThemeLayout"
    WebSiteThemeLayout_First = 10284000
    ''' <summary>
    ''' WebSiteThemeLayout's CheckName, LoadAll, Delete and Save have aliases.
    ''' WebSiteThemeLayoutLoad instead carries its own number, 10725194.
    ''' </summary>
    WebSiteThemeLayout_LoadById = 10284001
    WebSiteThemeLayout_Save = 10284002
    WebSiteThemeLayout_Delete = 10284003
    WebSiteThemeLayout_LoadAll = 10284004
    WebSiteThemeLayout_CheckName = 10284005
    WebSiteThemeLayout_Last = 10284999
    'WebSiteTheme
    WebSiteTheme_First = 10285000
    WebSiteTheme_LoadById = 10285001
    WebSiteTheme_Save = 10285002
    WebSiteTheme_Delete = 10285003
    WebSiteTheme_LoadAll = 10285004
    ''' <summary>
    ''' 10285005 is unassigned.
    ''' </summary>
    WebSiteTheme_CheckName = 10285006
    WebSiteTheme_LoadByWebSiteThemeFontFamilyId = 10285007
    WebSiteTheme_Last = 10285999
    '"WebSiteThemeFontFamily"
    WebSiteThemeFontFamily_First = 10286000
    ''' <summary>
    ''' All six WebSiteThemeFontFamily jobs have aliases without the underscore in the later block.
    ''' </summary>
    WebSiteThemeFontFamily_LoadById = 10286001
    WebSiteThemeFontFamily_Save = 10286002
    WebSiteThemeFontFamily_Delete = 10286003
    WebSiteThemeFontFamily_LoadAll = 10286004
    WebSiteThemeFontFamily_CheckName = 10286005
    WebSiteThemeFontFamily_LoadByGuid = 10286006
    WebSiteThemeFontFamily_Last = 10286999

    '"WebSiteThemeBackgroundImage"
    WebSiteThemeBackgroundImage_First = 10287000
    WebSiteThemeBackgroundImage_LoadById = 10287001
    WebSiteThemeBackgroundImage_Save = 10287002
    WebSiteThemeBackgroundImage_Delete = 10287003
    WebSiteThemeBackgroundImage_LoadAll = 10287004
    WebSiteThemeBackgroundImage_LoadByParentId = 10287005
    WebSiteThemeBackgroundImage_Last = 10287999

    '"WebSiteThemePopular"
    WebSiteThemePopular_First = 10288000
    ''' <summary>
    ''' WebSiteThemePopularLoad, at 10725198, is not declared as WebSiteThemePopular_LoadById. The
    ''' other three Popular jobs are aliased.
    ''' </summary>
    WebSiteThemePopular_LoadById = 10288001
    WebSiteThemePopular_Save = 10288002
    WebSiteThemePopular_Delete = 10288003
    WebSiteThemePopular_LoadAll = 10288004
    WebSiteThemePopular_Last = 10288999

    '"LetterMailingList"
    LetterMailingList_First = 10290000
    ''' <summary>
    ''' LetterMailingList jobs run without a gap to 10290021. Eleven LetterMailingListXxx members in
    ''' the later block are declared as jobs here. LetterMailingListCopyContacts, at 10724435, is
    ''' separate.
    ''' </summary>
    LetterMailingList_LoadByUserId = 10290001
    LetterMailingList_Save = 10290002
    LetterMailingList_Delete = 10290003
    LetterMailingList_CheckName = 10290004
    LetterMailingList_Create = 10290005
    LetterMailingList_Edit = 10290006
    LetterMailingList_LoadById = 10290007
    LetterMailingList_InUse = 10290008
    LetterMailingList_SetPropertiesForContacts = 10290009
    LetterMailingList_SetPropertiesForContacts_SaveCompanies = 10290010
    LetterMailingList_SetPropertiesForContacts_SaveContacts = 10290011
    LetterMailingList_SetPropertiesForContacts_SavePersons = 10290012
    LetterMailingList_SetPropertiesForContacts_Cancel = 10290013
    LetterMailingList_LoadAllPersons = 10290014
    LetterMailingList_LoadAllCompanies = 10290015
    LetterMailingList_LoadAllContacts = 10290016
    LetterMailingList_Share = 10290017
    LetterMailingList_SendMailToContact = 10290018
    LetterMailingList_IsSharedByAnyUser = 10290019
    LetterMailingList_CopyMailingList = 10290020
    LetterMailingList_CopyMailingListContacts = 10290021
    LetterMailingList_Last = 10290999

    '"NoteProfile"
    NoteProfile_First = 10291000
    NoteProfile_Save = 10291001
    NoteProfile_Delete = 10291002
    NoteProfile_LoadAll = 10291003
    NoteProfile_CheckName = 10291004
    NoteProfile_UserCanSeeProfile = 10291005
    NoteProfile_Last = 10291999

    '"WorkflowActivityLogEntry"
    WorkflowActivityLogEntry_First = 10292000
    ''' <summary>
    ''' All seven WorkflowActivityLogEntry jobs have aliases without the underscore in the later
    ''' block.
    ''' </summary>
    WorkflowActivityLogEntry_Save = 10292001
    WorkflowActivityLogEntry_Delete = 10292002
    WorkflowActivityLogEntry_LoadById = 10292003
    WorkflowActivityLogEntry_LoadAll = 10292004
    WorkflowActivityLogEntry_LoadByDocumentVersion = 10292005

    WorkflowActivityLogEntry_LoadByTrackedItem = 10292006

    WorkflowActivityLogEntry_Exists = 10292007
    WorkflowActivityLogEntry_Last = 10292999

    '"LetterMailingListEntry"
    LetterMailingListEntry_First = 10293000
    ''' <summary>
    ''' SaveLetterMailingListEntry through CreateEntriesForContactList (10724436 to 10724439) are
    ''' separate numbers.
    ''' </summary>
    LetterMailingListEntry_LoadByLetterMailingListId = 10293001
    LetterMailingListEntry_LoadById = 10293002
    LetterMailingListEntry_Save = 10293003
    LetterMailingListEntry_Delete = 10293004
    LetterMailingListEntry_Create = 10293005
    LetterMailingListEntry_Edit = 10293006
    LetterMailingListEntry_Delete_Multiple = 10293007
    LetterMailingListEntry_CreateEntriesForContactList = 10293008
    LetterMailingListEntry_LocateContact = 10293009
    LetterMailingListEntry_EditContact = 10293010
    LetterMailingListEntry_EditParentCompany = 10293011
    LetterMailingListEntry_EditPrimaryPerson = 10293012
    LetterMailingListEntry_SendEmailToContact = 10293013
    LetterMailingListEntry_Last = 10293999

    '"Subscription"
    Subscription_First = 10294000
    ''' <summary>
    ''' Subscription has no 10294001, so this is its lowest job.
    ''' </summary>
    Subscription_LoadById = 10294002
    Subscription_Save = 10294003
    Subscription_Delete = 10294004
    Subscription_Create = 10294005
    Subscription_Edit = 10294006
    Subscription_CreateMultiple = 10294007
    Subscription_LoadByOwnerId = 10294008
    Subscription_LoadByObject = 10294009
    Subscription_DeleteByObject = 10294010
    Subscription_SaveMultiple = 10294011
    Subscription_LoadAll = 10294012
    Subscription_LoadReadyToSendMessage = 10294013
    Subscription_Manage = 10294014
    Subscription_LoadAllByObject = 10294015
    Subscription_GetSubscriptionIdByObjectAndSubscribedUserId = 10294016
    Subscription_Last = 10294999

    '"SubscriptionUser"
    SubscriptionUser_First = 10295000
    ''' <summary>
    ''' 10295001 and 10295002 are unassigned, so SubscriptionUser_Save is the lowest job.
    ''' </summary>
    SubscriptionUser_Save = 10295003
    SubscriptionUser_LoadBySubscriptionId = 10295004
    SubscriptionUser_NeedSendLog = 10295005
    SubscriptionUser_Last = 10295999

    '"PermissionLogEntry"
    PermissionLogEntry_First = 10296000
    ''' <summary>
    ''' PermissionLogLoadPermissionLog, at 10725216, is separate from PermissionLogEntry_LoadLog
    ''' here.
    ''' </summary>
    PermissionLogEntry_LoadLog = 10296001
    PermissionLogEntry_Last = 10296999

    '"MetaFormSkin"
    MetaFormSkin_First = 10297000
    ''' <summary>
    ''' MetaFormSkin__Delete, __IsUsed, __ApplyToMetaForms, __CheckName and __SetAsDefault (double
    ''' underscore) are declared as jobs here.
    ''' </summary>
    MetaFormSkin_LoadAll = 10297001
    MetaFormSkin_CheckName = 10297002
    MetaFormSkin_Save = 10297003
    MetaFormSkin_ApplyToMetaForms = 10297004
    MetaFormSkin_IsUsed = 10297005
    MetaFormSkin_Delete = 10297006
    MetaFormSkin_LoadById = 10297007
    MetaFormSkin_SetAsDefault = 10297008
    MetaFormSkin_LoadDefault = 10297009
    MetaFormSkin_Last = 10297999

    '"WebPartDesign"
    WebPartDesign_First = 10298000
    ''' <summary>
    ''' CheckWebPartDesignName through SaveWebPartDesign (10725130 to 10725134) carry their own
    ''' numbers.
    ''' </summary>
    WebPartDesign_LoadById = 10298001
    WebPartDesign_Save = 10298002
    WebPartDesign_Delete = 10298003
    WebPartDesign_LoadAll = 10298004
    WebPartDesign_CheckName = 10298005
    WebPartDesign_Last = 10298999

    '"WebPartAreaDesign"
    WebPartAreaDesign_First = 10299000
    WebPartAreaDesign_LoadById = 10299001
    WebPartAreaDesign_Save = 10299002
    WebPartAreaDesign_Delete = 10299003
    WebPartAreaDesign_LoadAll = 10299004
    WebPartAreaDesign_LoadByParentId = 10299005
    WebPartAreaDesign_Last = 10299999

    '"WebPartAreaSideDesign"
    WebPartAreaSideDesign_First = 10300000
    WebPartAreaSideDesign_LoadById = 10300001
    WebPartAreaSideDesign_Save = 10300002
    WebPartAreaSideDesign_Delete = 10300003
    WebPartAreaSideDesign_LoadAll = 10300004
    WebPartAreaSideDesign_LoadByWebPartAreaDesignId = 10300005
    WebPartAreaSideDesign_Last = 10300999

    '"WebFolder"
    WebFolder_First = 10301000
    WebFolder_LoadById = 10301001
    WebFolder_Save = 10301002
    WebFolder_Delete = 10301003
    WebFolder_LoadAll = 10301004
    WebFolder_LoadByParent = 10301005
    ''' <summary>
    ''' 10301006 is unassigned.
    ''' </summary>
    WebFolder_LoadByPath = 10301007
    WebFolder_GetPathById = 10301008
    WebFolder_LoadByGuid = 10301009
    WebFolder_Last = 10301999

    '"WebFile"
    WebFile_First = 10302000
    ''' <summary>
    ''' The WebFile area has two unassigned numbers, 10302006 and 10302009, in addition to the free
    ''' numbers after 10302011.
    ''' </summary>
    WebFile_LoadById = 10302001
    WebFile_Save = 10302002
    WebFile_Delete = 10302003
    WebFile_LoadAll = 10302004
    WebFile_LoadByParent = 10302005
    WebFile_LoadByPath = 10302007
    WebFile_LoadByGuid = 10302008
    WebFile_LoadDocumentStreamImagesByDocumentId = 10302010
    WebFile_LoadDocumentStreamImagesByDocumentIds = 10302011
    WebFile_Last = 10302999

    '"LogMerge"
    LogMerge_First = 10303000
    ''' <summary>
    ''' LogMergeSave is declared as this area's only job, LogMerge_Save.
    ''' </summary>
    LogMerge_Save = 10303001
    LogMerge_Last = 10303999

    '"LogException"
    LogException_First = 10304000
    ''' <summary>
    ''' LogExceptionSave, LogExceptionGetUnsended and LogExceptionMarkAsSended are declared as all
    ''' three jobs here.
    ''' </summary>
    LogException_Save = 10304001
    LogException_GetUnsended = 10304002
    LogException_MarkAsSended = 10304003
    LogException_Last = 10304999

    '"WebPartContentTemplate"
    WebPartContentTemplate_First = 10305000
    WebPartContentTemplate_LoadById = 10305001
    WebPartContentTemplate_Save = 10305002
    WebPartContentTemplate_Delete = 10305003
    WebPartContentTemplate_LoadAll = 10305004
    WebPartContentTemplate_LoadByType = 10305005
    WebPartContentTemplate_LoadByName = 10305006
    WebPartContentTemplate_CheckName = 10305007
    WebPartContentTemplate_Last = 10305999

    '"WorkflowSendEvent"
    WorkflowSendEvent_First = 10306000
    ''' <summary>
    ''' Jobs here are sparse: only 10306005, 10306008 to 10306010, 10306013 and 10306014 are used.
    ''' </summary>
    WorkflowSendEvent_HandleNotification = 10306005
    WorkflowSendEvent_LoadAll = 10306008
    WorkflowSendEvent_DeleteEvent = 10306009
    WorkflowSendEvent_ClearEvents = 10306010
    WorkflowSendEvent_LoadByInstanceId = 10306013
    WorkflowSendEvent_AddEventToQueue = 10306014
    WorkflowSendEvent_Last = 10306999

    ' 10307000 is deatleted

    '"WorkflowInstanceNode"
    WorkflowInstanceNode_First = 10308000
    WorkflowInstanceNode_LoadAll = 10308001
    WorkflowInstanceNode_Last = 10308999

    '"Configuration"
    Configuration_First = 10309000
    ''' <summary>
    ''' WebService_Configuration_Save through _LoadAllWithoutSharedCasheObject (10723841 to
    ''' 10723844) are separate numbers.
    ''' </summary>
    Configuration_LoadByType = 10309001
    Configuration_Save = 10309002
    Configuration_LoadAll = 10309003
    Configuration_LoadAllWithoutCashe = 10309004
    Configuration_Last = 10309999

    '"OfflineTemplateFolder"
    OfflineTemplateFolder_First = 10310000
    OfflineTemplateFolder_LoadAll = 10310001
    OfflineTemplateFolder_Last = 10310999

    '"OfflineRelatedTemplate"
    OfflineRelatedTemplate_First = 10311000
    OfflineRelatedTemplate_LoadAll = 10311001
    OfflineRelatedTemplate_Last = 10311999

    '"WebPart"
    WebPart_First = 10312000
    ''' <summary>
    ''' The WebPart-named members at 10725101 to 10725112 carry their own numbers, outside WebPart
    ''' bounds.
    ''' </summary>
    WebPart_LoadById = 10312001
    WebPart_Save = 10312002
    WebPart_Delete = 10312003
    WebPart_LoadAll = 10312004
    WebPart_LoadByZoneName = 10312005
    WebPart_LoadByWebSiteId = 10312006
    WebPart_SaveWebPartsPosition = 10312007
    WebPart_LoadByParentId = 10312008
    WebPart_BringToFront = 10312009
    WebPart_SendToBack = 10312010
    WebPart_CopyWebPartsFromPageToPage = 10312011
    WebPart_SavePublishedWebPartProperties = 10312012
    WebPart_Last = 10312999

    ''' <summary>
    ''' OfflineModificationLogLoadByUserId and OfflineModificationLogUpdateLastSync are declared as
    ''' this area's two jobs.
    ''' </summary>
    OfflineModificationLog_First = 10313000
    OfflineModificationLog_LoadByUserId = 10313001
    OfflineModificationLog_UpdateLastSync = 10313002
    OfflineModificationLog_Last = 10313999

    ''' <summary>
    ''' UserMobileLoadAll, UserMobileExpire, UserMobileGetCurrentConnectionCount,
    ''' UserMobileSavePlayerId and DeleteOldMobileDevices are declared as all five jobs here.
    ''' </summary>
    UserMobile_First = 10314000
    UserMobile_LoadAll = 10314001
    UserMobile_Expire = 10314002
    UserMobile_GetCurrentConnectionCount = 10314003
    UserMobile_SavePlayerId = 10314004
    UserMobile_DeleteOldMobileDevices = 10314005
    UserMobile_Last = 10314999

    ''' <summary>
    ''' WebSiteZoneTemplateLoad, at 10725202, stands apart from WebSiteZoneTemplate_LoadById. The
    ''' other four jobs are aliased.
    ''' </summary>
    WebSiteZoneTemplate_First = 10315000
    WebSiteZoneTemplate_LoadById = 10315001
    WebSiteZoneTemplate_Save = 10315002
    WebSiteZoneTemplate_Delete = 10315003
    WebSiteZoneTemplate_LoadAll = 10315004
    WebSiteZoneTemplate_CheckName = 10315005
    WebSiteZoneTemplate_Last = 10315999

    '"Explorer View"
    ExplorerView_First = 10316000
    ExplorerView_Save = 10316001
    ExplorerView_Delete = 10316002
    ExplorerView_CheckName = 10316003
    ExplorerView_LoadByType = 10316004
    ExplorerView_LoadByNodeType = 10316005
    ExplorerView_LoadById = 10316006
    ExplorerView_LoadAll = 10316007
    ExplorerView_IsInUse = 10316008
    ExplorerView_IsUsedByNodes = 10316009
    ExplorerView_LoadByNodeTypeWithoutColumnData = 10316010
    ExplorerView_Last = 10316999

    '"ExplorerColumnDescriptor"
    ExplorerColumnDescriptor_First = 10317000
    ExplorerColumnDescriptor_Save = 10317001
    ExplorerColumnDescriptor_Delete = 10317002
    ExplorerColumnDescriptor_LoadByExplorerViewId = 10317003
    ExplorerColumnDescriptor_CheckName = 10317004
    ExplorerColumnDescriptor_Last = 10317999

    '"ExplorerViewUserRelation"
    ExplorerViewUserRelation_First = 10318000
    ExplorerViewUserRelation_Save = 10318001
    ExplorerViewUserRelation_GetByUserAndNode = 10318002
    ExplorerViewUserRelation_Last = 10318999

    ''' <summary>
    ''' GetSettingsInfo_10319002 carries 10723977, not DebugInfo_GetSettingsInfo's 10319002.
    ''' </summary>
    DebugInfo_First = 10319000
    DebugInfo_GetConnectionString = 10319001
    DebugInfo_GetSettingsInfo = 10319002
    DebugInfo_GetWebServerIPAddress = 10319003
    DebugInfo_Last = 10319999

    ''' <summary>
    ''' All nine WebComment jobs have aliases without the underscore in the later block.
    ''' </summary>
    WebComment_First = 10320000
    WebComment_LoadById = 10320001
    WebComment_Save = 10320002
    WebComment_Delete = 10320003
    WebComment_LoadAll = 10320004
    WebComment_LoadByParentId = 10320005
    WebComment_LoadBranchById = 10320006
    WebComment_LoadByUrl = 10320007
    WebComment_CheckUrl = 10320008
    WebComment_LoadBranchByIds = 10320009
    WebComment_Last = 10320999

    ' "WebCommentAttachment"
    WebCommentAttachment_First = 10321000
    WebCommentAttachment_LoadById = 10321001
    WebCommentAttachment_Save = 10321002
    WebCommentAttachment_Delete = 10321003
    WebCommentAttachment_LoadAll = 10321004
    WebCommentAttachment_LoadByCommentId = 10321005
    WebCommentAttachment_LoadByWebCommentIds = 10321006
    WebCommentAttachment_LoadDocumentStreamImagesByDocumentIds = 10321007
    WebCommentAttachment_LoadDocumentStreamImagesByDocumentId = 10321008
    WebCommentAttachment_LoadByRecordId = 10321009
    WebCommentAttachment_LoadOld = 10321010
    WebCommentAttachment_Last = 10321999

    WebMenuDesign_First = 10322000
    WebMenuDesign_LoadById = 10322001
    WebMenuDesign_Save = 10322002
    WebMenuDesign_Delete = 10322003
    WebMenuDesign_LoadAll = 10322004
    WebMenuDesign_CheckName = 10322005
    WebMenuDesign_LoadBranchById = 10322006
    WebMenuDesign_Last = 10322999

    'CustomTimePeriod
    CustomTimePeriod_First = 10323000
    ''' <summary>
    ''' CustomTimePeriod_Command_… members (10723963 to 10723968) are separate numbers.
    ''' </summary>
    CustomTimePeriod_LoadAll = 10323001
    CustomTimePeriod_Save = 10323002
    CustomTimePeriod_Delete = 10323003
    CustomTimePeriod_LoadByName = 10323004
    CustomTimePeriod_CheckName = 10323005
    CustomTimePeriod_LoadByID = 10323006
    CustomTimePeriod_Last = 10323999

    ExplorerCellFormattingRule_First = 10324000
    ExplorerCellFormattingRule_Save = 10324001
    ExplorerCellFormattingRule_LoadByExplorerColumnDescriptorId = 10324002
    ExplorerCellFormattingRule_Delete = 10324003
    ExplorerCellFormattingRule_LoadByParent = 10324004
    ExplorerCellFormattingRule_Last = 10324999

    '"PropertyChangeRule"
    PropertyChangeRule_First = 10325000
    ''' <summary>
    ''' PropertyChangePropertyChangeRuleCheckName through Save_PropertyChangeRule (10724663 to
    ''' 10724668) are separate numbers.
    ''' </summary>
    PropertyChangeRule_Save = 10325001
    PropertyChangeRule_LoadById = 10325002
    PropertyChangeRule_LoadAll = 10325003
    PropertyChangeRule_CheckName = 10325004
    PropertyChangeRule_Delete = 10325005
    PropertyChangeRule_LoadEnabled = 10325006
    PropertyChangeRule_Last = 10325999

    ''' <summary>
    ''' FileTypeTemplateDocumentExists is declared as FileTypeTemplateDocument_Exists. The other
    ''' FileTypeTemplateDocument-named members at 10724371 to 10724375 are separate.
    ''' </summary>
    FileTypeTemplateDocument_First = 10326000
    FileTypeTemplateDocument_LoadByParent = 10326001
    FileTypeTemplateDocument_Save = 10326002
    FileTypeTemplateDocument_Delete = 10326003
    FileTypeTemplateDocument_Exists = 10326004
    FileTypeTemplateDocument_LoadById = 10326005
    FileTypeTemplateDocument_Last = 10326999

    WebLike_First = 10327000
    WebLike_LoadByRecord = 10327001
    WebLike_Like = 10327002
    WebLike_Unlike = 10327003
    WebLike_LoadAll = 10327004
    WebLike_GetCountByRecord = 10327005
    WebLike_Exists = 10327006
    WebLike_LoadStreamWebLikes = 10327007
    WebLike_Last = 10327999

    ''' <summary>
    ''' ImageRule_Save_List is declared as ImageRule_SaveList and shares 10328002.
    ''' </summary>
    ImageRule_First = 10328000
    ImageRule_Save = 10328001
    ImageRule_SaveList = 10328002
    ImageRule_Delete = 10328003
    ImageRule_LoadById = 10328004
    ImageRule_LoadAll = 10328005
    ImageRule_Last = 10328999

    AdMappingItem_First = 10329000
    AdMappingItem_LoadAll = 10329001
    AdMappingItem_Save = 10329002
    AdMappingItem_Last = 10329999

    Feature_First = 10330000
    Feature_MarkFeatureShown = 10330001
    Feature_NeedShowFeatureAd = 10330002
    Feature_LoadShownFeatures = 10330003
    Feature_Last = 10330999

    OutlookAppointment_First = 10331000
    OutlookAppointment_Save = 10331001
    OutlookAppointment_Load = 10331002
    OutlookAppointment_Delete = 10331003
    OutlookAppointment_Last = 10331999

    EnvironmentStatistics_First = 10332000
    EnvironmentStatistics_Save = 10332001
    EnvironmentStatistics_GetUnsended = 10332002
    EnvironmentStatistics_MarkAsSended = 10332003
    EnvironmentStatistics_LoadLastStatistics = 10332004
    EnvironmentStatistics_GetLatestDateSendReport = 10332005
    EnvironmentStatistics_SystemDisks_Save = 10332006
    EnvironmentStatistics_SystemDisks_Load = 10332007
    EnvironmentStatistics_Last = 10332999

    ''' <summary>
    ''' Log_Search_LoadLog, at 10725096, is separate from SearchLogItem_LoadLog here.
    ''' </summary>
    SearchLogItem_First = 10333000
    SearchLogItem_LoadLog = 10333001
    SearchLogItem_Last = 10333999

    WebProjectSpaceTemplate_First = 10334000
    WebProjectSpaceTemplate_LoadById = 10334001
    WebProjectSpaceTemplate_LoadAll = 10334002
    WebProjectSpaceTemplate_Delete = 10334003
    WebProjectSpaceTemplate_Save = 10334004
    WebProjectSpaceTemplate_LoadWebProjectSpaceTemplateById = 10334005
    WebProjectSpaceTemplate_CheckUrl = 10334006
    WebProjectSpaceTemplate_LoadByPageTemplateId = 10334007
    WebProjectSpaceTemplate_LoadByCompoundUrl = 10334008
    WebProjectSpaceTemplate_Last = 10334999

    ''' <summary>
    ''' Archiving_Period_… members (10723794 to 10723802) are separate numbers outside Period
    ''' bounds.
    ''' </summary>
    Period_First = 10335000
    Period_Save = 10335001
    Period_Delete = 10335002
    Period_LoadById = 10335003
    Period_LoadAll = 10335004
    Period_Validate = 10335005
    Period_LoadActive = 10335006
    Period_LoadStatistics = 10335007
    Period_SetApprovedState = 10335008
    Period_SetDeleteStatusByPeriod = 10335009
    Period_Last = 10335999

    PeriodDocument_First = 10336000
    PeriodDocument_LoadByDate = 10336001
    PeriodDocument_LoadYearsByPeriodId = 10336002
    PeriodDocument_LoadMonthByPeriodIdYear = 10336003
    PeriodDocument_LoadDayByPeriodIdYearMonth = 10336004
    PeriodDocument_LoadFailedDocuments = 10336005
    PeriodDocument_UploadDocument = 10336006
    PeriodDocument_MarkConvertedOrCancel = 10336007
    PeriodDocument_DownloadDocument = 10336008
    PeriodDocument_DeleteDocument = 10336009
    PeriodDocument_DownloadDocumentContent = 10336010
    PeriodDocument_Last = 10336999

    ''' <summary>
    ''' WebService_AutomaticDiscardingCode_… members (10723814 to 10723821) carry their own numbers.
    ''' </summary>
    AutomaticDiscardingCode_First = 10337000
    AutomaticDiscardingCode_LoadAll = 10337001
    AutomaticDiscardingCode_Save = 10337002
    AutomaticDiscardingCode_CheckName = 10337003
    AutomaticDiscardingCode_Delete = 10337004
    AutomaticDiscardingCode_LoadUnlimitedPredefined = 10337005
    AutomaticDiscardingCode_InUse = 10337006
    AutomaticDiscardingCode_LoadById = 10337007

    AutomaticDiscardingCode_CalculateItemsForDeletingFromDiscardingRecycleBin = 10337008
    AutomaticDiscardingCode_GetDiscardingDate = 10337009
    AutomaticDiscardingCode_LoadDocumentDateCode = 10337010

    AutomaticDiscardingCode_Last = 10337999

    ''' <summary>
    ''' LoadAutomaticDiscardingFolder, at 10723813, is separate from this area's only job.
    ''' </summary>
    AutomaticDiscardingArchiveFolder_First = 10338000
    AutomaticDiscardingArchiveFolder_LoadFolders = 10338001
    AutomaticDiscardingArchiveFolder_Last = 10338999

    ''' <summary>
    ''' The bounds of this area span ten thousand numbers, 10400000 to 10409999. A test on them also
    ''' accepts 10400004 to 10409998, none of which is a member.
    ''' </summary>
    CompanyPersonRelation_First = 10400000
    CompanyPersonRelation_LoadCompanyPersonRelationsByPersonId = 10400001
    CompanyPersonRelation_LoadCompanyPersonRelationsByCompanyId = 10400002
    CompanyPersonRelation_GetPrimaryCompanyRelationName = 10400003
    CompanyPersonRelation_Last = 10409999

    ''' <summary>
    ''' These bounds, 10560000 to 10569999, cover ten thousand numbers, but only 10560001 to
    ''' 10560003 are jobs.
    ''' </summary>
    SQLServerSystemInfo_First = 10560000
    SQLServerSystemInfo_GetCurrentServerInfo = 10560001
    SQLServerSystemInfo_GetCurrentDatabaseSize = 10560002
    SQLServerSystemInfo_GetSizeAllDocuments = 10560003
    SQLServerSystemInfo_Last = 10569999

    ''' <summary>
    ''' These bounds, 10570000 to 10579999, cover ten thousand numbers, but only 10570001 to
    ''' 10570003 are jobs. 10580000 to 10591999 hold nothing before SettingLog.
    ''' </summary>
    CustomImage_First = 10570000
    CustomImage_Save = 10570001
    CustomImage_Delete = 10570002
    CustomImage_LoadById = 10570003
    CustomImage_Last = 10579999

    '"SettingLog"
    SettingLog_First = 10592000
    SettingLog_LoadBySettingId = 10592001
    SettingLog_LoadListFromListId = 10592002
    SettingLog_Last = 10592999

    WebPasswordReset_First = 10595000
    WebPasswordReset_LoadById = 10595001
    WebPasswordReset_Save = 10595002
    WebPasswordReset_Delete = 10595003
    WebPasswordReset_LoadAll = 10595004
    WebPasswordReset_LoadByToken = 10595005
    WebPasswordReset_Last = 10595999

    WebEditedDocument_First = 10596000
    WebEditedDocument_Save = 10596001
    WebEditedDocument_Delete = 10596002
    WebEditedDocument_LoadObsolete = 10596003
    WebEditedDocument_LoadByToken = 10596004
    WebEditedDocument_LoadLatestByDocumentId = 10596005
    WebEditedDocument_Last = 10596999

    ''' <summary>
    ''' WebSiteSubscriptionLoad, at 10725172, is separate from WebSiteSubscription_LoadById. The
    ''' other three jobs are aliased.
    ''' </summary>
    WebSiteSubscription_First = 10597000
    WebSiteSubscription_LoadByRecordId = 10597001
    WebSiteSubscription_LoadById = 10597002
    WebSiteSubscription_Delete = 10597003
    WebSiteSubscription_Save = 10597004
    WebSiteSubscription_Last = 10597999

    ''' <summary>
    ''' General_CreateSmartSheetFromtemplate (10001033) and SmartSheet_CreateFromTemplate (10598001)
    ''' are different jobs in different areas.
    ''' </summary>
    SmartSheet_First = 10598000
    SmartSheet_CreateFromTemplate = 10598001
    SmartSheet_Open = 10598002
    SmartSheet_Last = 10598999

    ''' <summary>
    ''' WebStreamLoad, at 10725207, is separate from WebStream_LoadById. The other four jobs are
    ''' aliased.
    ''' </summary>
    WebStream_First = 10599000
    WebStream_LoadById = 10599001
    WebStream_Save = 10599002
    WebStream_Delete = 10599003
    WebStream_LoadAll = 10599004
    WebStream_UpdateByFileFolderId = 10599005
    WebStream_Last = 10599999

    '"AddressFormatCountry"
    AddressFormatCountry_First = 10601000
    AddressFormatCountry_LoadByAddressFormatId = 10601001
    AddressFormatCountry_LoadById = 10601002
    AddressFormatCountry_Save = 10601003
    AddressFormatCountry_Delete = 10601004
    AddressFormatCountry_Last = 10601999

    '"Country"
    Country_First = 10602000
    Country_Save = 10602001
    Country_Delete = 10602002
    Country_LoadById = 10602003
    Country_LoadAll = 10602004
    Country_InUse = 10602005
    Country_CheckName = 10602006
    Country_Last = 10602999

    '"CountryAlias"
    CountryAlias_First = 10603000
    CountryAlias_Save = 10603001
    CountryAlias_Delete = 10603002
    CountryAlias_LoadByCountryId = 10603003
    CountryAlias_Last = 10603999

    FileStatusTracking_First = 10605000
    FileStatusTracking_LoadByFileId = 10605001
    FileStatusTracking_Last = 10605999

    DocumentStatusTracking_First = 10606000
    DocumentStatusTracking_LoadByDocumentId = 10606001
    DocumentStatusTracking_Last = 10606999

    '"Subject"
    Subject_First = 10607000
    ''' <summary>
    ''' 10607006 is unassigned, so Subject jumps from Subject_Delete to 10607007. The JobSubject…
    ''' members at 10724973 to 10724981 are separate.
    ''' </summary>
    Subject_Save = 10607001
    Subject_LoadAll = 10607002
    Subject_LoadById = 10607003
    Subject_LoadMatching = 10607004
    Subject_Delete = 10607005

    Subject_SaveSubjectListForObject = 10607007
    Subject_LoadSubjectListForObject = 10607008

    Subject_CheckName = 10607009
    Subject_InUse = 10607010
    Subject_Last = 10607999

    '"Account"
    Account_First = 10608000
    ''' <summary>
    ''' 10608006 is unassigned, so Account jumps from Account_Delete to 10608007.
    ''' </summary>
    Account_Save = 10608001
    Account_LoadAll = 10608002
    Account_LoadById = 10608003
    Account_LoadMatching = 10608004
    Account_Delete = 10608005

    Account_SaveAccountListForObject = 10608007
    Account_LoadAccountListForObject = 10608008

    Account_CheckName = 10608009
    Account_InUse = 10608010
    Account_Last = 10608999

    '"DocumentBoxMaterial"
    <Obsolete("obsolete", True)> DocumentBoxMaterial_First = 10609000
    ''' <summary>
    ''' Every member of this area is a compile error to name, the bounds included, so no source can
    ''' name its bounds in a range test. The numbers 10609000 to 10609999 stay reserved. The same
    ''' holds for WebEmail, DocumentBoxSenderSystem, DocumentDistributionState and
    ''' DocumentDistributionRecipient below.
    ''' </summary>
    <Obsolete("obsolete", True)> DocumentBoxMaterial_LoadAll = 10609001
    <Obsolete("obsolete", True)> DocumentBoxMaterial_CheckName = 10609002
    <Obsolete("obsolete", True)> DocumentBoxMaterial_Save = 10609003
    <Obsolete("obsolete", True)> DocumentBoxMaterial_LoadById = 10609004
    <Obsolete("obsolete", True)> DocumentBoxMaterial_Delete = 10609005
    <Obsolete("obsolete", True)> DocumentBoxMaterial_InUse = 10609006
    <Obsolete("obsolete", True)> DocumentBoxMaterial_LoadByMaterialId = 10609007
    <Obsolete("obsolete", True)> DocumentBoxMaterial_SystemMaterial_LoadAll = 10609008
    <Obsolete("obsolete", True)> DocumentBoxMaterial_Last = 10609999
    '"MailRoomBatch"

    MailRoomBatchDocument_First = 10610000
    ''' <summary>
    ''' The MailRoomBatchDocument-named members at 10724444 to 10724450 are separate numbers.
    ''' </summary>
    MailRoomBatchDocument_Save = 10610001
    MailRoomBatchDocument_LoadUnassigned = 10610002
    MailRoomBatchDocument_Delete = 10610003
    MailRoomBatchDocument_SaveServiceActivity = 10610004
    MailRoomBatchDocument_GetServiceActivity = 10610005
    MailRoomBatchDocument_LoadDistributed = 10610006
    MailRoomBatchDocument_SaveException = 10610007
    MailRoomBatchDocument_Last = 10610999

    '"DatabaseConnection"
    DatabaseConnection_First = 10611000
    ''' <summary>
    ''' Load_DatabaseConnections_10611003 and the other DatabaseConnection-named members at 10723971
    ''' to 10723976 carry values unlike the digits in their names.
    ''' </summary>
    DatabaseConnection_Save = 10611001
    DatabaseConnection_LoadAll = 10611002
    DatabaseConnection_LoadById = 10611003
    DatabaseConnection_TestConnection = 10611004
    DatabaseConnection_Delete = 10611005
    DatabaseConnection_ExecuteQuery = 10611006
    DatabaseConnection_Last = 10611999

    '"Agenda"
    Agenda_First = 10612000
    ''' <summary>
    ''' Meeting, meeting-member and generated-document jobs have areas of their own at 10629000,
    ''' 10630000 and 10631000. A test between Agenda_First and Agenda_Last therefore does not match
    ''' them. AgendaItem, AgendaAttachment and AgendaNote are separate areas too.
    ''' </summary>
    Agenda_FolderSave = 10612001
    Agenda_FolderMove = 10612002
    Agenda_FolderDelete = 10612003
    Agenda_CommitteeSave = 10612004
    Agenda_CommitteeMove = 10612005
    Agenda_CommitteeDelete = 10612006
    Agenda_CommitteeLoadById = 10612007
    Agenda_CommitteeCheckName = 10612008
    Agenda_FolderCheckName = 10612009
    Agenda_CommitteeUpdateName = 10612010
    Agenda_FolderUpdateName = 10612011
    Agenda_FolderLoadById = 10612012
    Agenda_FolderSortAlphabetically = 10612013
    Agenda_FolderSortMoveUp = 10612014
    Agenda_FolderSortMoveDown = 10612015
    Agenda_CommitteeMemberSave = 10612016
    Agenda_CommitteeMemberLoadByCommitteeId = 10612017
    Agenda_CommitteeMemberLoadAllFunctions = 10612018
    Agenda_CommitteeMemberDelete = 10612019
    Agenda_CommitteeEdit = 10612020
    Agenda_FolderAdd = 10612021
    Agenda_CommitteeAdd = 10612022
    Agenda_PublishInternal = 10612023
    Agenda_PublishExternal = 10612024
    Agenda_CommitteeLoadAll = 10612025
    Agenda_CommitteeLoadAllAllowed = 10612026
    Agenda_FolderEdit = 10612027
    Agenda_Committee_ExternalRepublishing = 10612028
    Agenda_Committee_RecreateExternalFoldersStructure = 10612029
    Agenda_Committee_GenerateAndSaveExternalHtmlFile = 10612030
    Agenda_CommitteeMemberSaveSorting = 10612031
    Agenda_CommitteeMemberSaveSortingList = 10612032
    Agenda_Publish_FirstAgenda = 10612033
    Agenda_Committee_ViewLog = 10612034
    Agenda_Last = 10612999

    '"WebSubscribedAction"
    WebSubscribedAction_First = 10613000
    ''' <summary>
    ''' WebSubscribedActionLoad, at 10725212, is separate from WebSubscribedAction_LoadById. The
    ''' other three jobs are aliased.
    ''' </summary>
    WebSubscribedAction_LoadById = 10613001
    WebSubscribedAction_Delete = 10613002
    WebSubscribedAction_Save = 10613003
    WebSubscribedAction_LoadAvailable = 10613004
    WebSubscribedAction_Last = 10613999

    '"WebEmail"
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_First = 10614000
    ''' <summary>
    ''' As with DocumentBoxMaterial, the bounds here are compile errors as well, so this area cannot
    ''' be range-tested by name.
    ''' </summary>
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_LoadById = 10614001
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_LoadAll = 10614002
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_Save = 10614003
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_Delete = 10614004
    <Obsolete("Use EmailMessage_* instead", True)> WebEmail_Last = 10614999

    '"Report"
    Report_First = 10615000
    ''' <summary>
    ''' CheckReportName through ReportGenerate (10724891 to 10724898) are separate from these Report
    ''' jobs.
    ''' </summary>
    Report_LoadAll = 10615001
    Report_LoadById = 10615002
    Report_LoadByType = 10615003
    Report_Delete = 10615004
    Report_Save = 10615005
    Report_CheckName = 10615006
    Report_Execute = 10615007
    Report_GenerateAndSave = 10615008
    Report_LoadDefinitionsByTableId = 10615009
    Report_Last = 10615999

    '"ReportTypeRelation"
    ReportTypeRelation_First = 10616000
    ReportTypeRelation_LoadByReportId = 10616001
    ReportTypeRelation_Save = 10616002
    ReportTypeRelation_Delete = 10616003
    ReportTypeRelation_Last = 10616999

    '"MapOverlay"
    MapOverlay_First = 10617000
    ''' <summary>
    ''' All five MapOverlay jobs have aliases without the underscore in the later block.
    ''' </summary>
    MapOverlay_LoadAll = 10617001
    MapOverlay_LoadById = 10617002
    MapOverlay_CheckName = 10617003
    MapOverlay_Save = 10617004
    MapOverlay_Delete = 10617005
    MapOverlay_Last = 10617999

    '"OutlookExclusion"
    OutlookExclusion_First = 10618000
    OutlookExclusion_LoadAll = 10618001
    OutlookExclusion_Last = 10618999

    ''' <summary>
    ''' CensorDocument, at 10723544, is separate from PublicAccess_CensorDocument here.
    ''' </summary>
    PublicAccess_First = 10619000
    PublicAccess_JournalList = 10619001
    PublicAccess_CreatePACFile = 10619002
    PublicAccess_GetMaterials = 10619003
    PublicAccess_ConvertToPDF = 10619004
    PublicAccess_Zip = 10619005
    PublicAccess_CensorDocument = 10619006
    PublicAccess_CensorAllDocuments = 10619007
    PublicAccess_Last = 10619999

    '"AgendaItem"
    AgendaItem_First = 10620000
    ''' <summary>
    ''' AgendaItem jobs run without a gap from 10620001 to 10620039, so the next takes 10620040.
    ''' </summary>
    AgendaItem_Save = 10620001
    AgendaItem_LoadById = 10620002
    AgendaItem_Delete = 10620003
    AgendaItem_AddToCommittee = 10620004
    AgendaItem_WithdrawFromCommittee = 10620005
    AgendaItem_CopyToAdditionalCommittee = 10620006
    AgendaItem_MoveToQueue = 10620007
    AgendaItem_MoveToOtherCommitteeDraft = 10620008
    AgendaItem_MoveToOtherCommitteeQueue = 10620009
    AgendaItem_CopyToOtherCommitteeQueue = 10620010
    AgendaItem_ReturnToDraftFolder = 10620011
    AgendaItem_ReturnToFile = 10620012
    AgendaItem_MoveToMeeting = 10620013
    AgendaItem_ReturnToQueue = 10620014
    AgendaItem_CopyToOutbox = 10620015
    AgendaItem_SwitchSorting = 10620016
    AgendaItem_AddToCommittee_Multiple = 10620017
    AgendaItem_WithdrawFromCommittee_Multiple = 10620018
    AgendaItem_CopyToAdditionalCommittee_Multiple = 10620019
    AgendaItem_MoveToQueue_Multiple = 10620020
    AgendaItem_MoveToOtherCommitteeDraft_Multiple = 10620021
    AgendaItem_MoveToOtherCommitteeQueue_Multiple = 10620022
    AgendaItem_CopyToOtherCommitteeQueue_Multiple = 10620023
    AgendaItem_ReturnToDraftFolder_Multiple = 10620024
    AgendaItem_ReturnToFile_Multiple = 10620025
    AgendaItem_MoveToMeeting_Multiple = 10620026
    AgendaItem_ReturnToQueue_Multiple = 10620027
    AgendaItem_CopyToOutbox_Multiple = 10620028

    AgendaItem_LoadByDecisionId = 10620029
    AgendaItem_LoadFixedItemsForImport = 10620030
    AgendaItem_ImportFixedItem = 10620031
    AgendaItem_LoadOriginatedInCase = 10620032
    AgendaItem_JournalizeDecision = 10620033
    AgendaItem_MoveToCommitteeQueue = 10620034
    AgendaItem_MoveToCommitteeQueue_Multiple = 10620035

    AgendaItem_SaveSorting = 10620036
    AgendaItem_SaveSortingList = 10620037
    AgendaItem_CopyAndEdit = 10620038
    AgendaItem_CopyToSameCommittee = 10620039
    AgendaItem_Last = 10620999

    ' "AgendaItemHistory"
    AgendaItemHistory_First = 10621000
    AgendaItemHistory_Save = 10621001
    AgendaItemHistory_LoadByAgendaItemId = 10621002
    AgendaItemHistory_Last = 10621999

    ' "AgendaAttachment"
    AgendaAttachment_First = 10622000
    ''' <summary>
    ''' GartaNia_Fundamentals_Provider_AgendaAttachment_… members (10723693 to 10723703) carry their
    ''' own numbers, not those of these AgendaAttachment jobs.
    ''' </summary>
    AgendaAttachment_Save = 10622001
    AgendaAttachment_Delete = 10622002
    AgendaAttachment_LoadbyAgendaItemId = 10622003
    AgendaAttachment_UpdateAttachments = 10622004
    AgendaAttachment_SaveSorting = 10622005
    AgendaAttachment_DeleteEntirely = 10622006
    AgendaAttachment_LoadById = 10622007
    AgendaAttachment_SaveSortingList = 10622008
    AgendaAttachment_UpdateAttachmentToTheLatestVersion = 10622009
    AgendaAttachment_CreateAttachment = 10622010
    AgendaAttachment_SaveTitle = 10622011
    AgendaAttachment_Last = 10622999

    '"NoteType"
    NoteType_First = 10623000
    NoteType_Save = 10623001
    NoteType_Delete = 10623002
    NoteType_LoadById = 10623003
    NoteType_LoadAll = 10623004
    NoteType_InUse = 10623005
    NoteType_CheckName = 10623006
    NoteType_Create = 10623007
    NoteType_Edit = 10623008
    NoteType_Last = 10623999

    'DtSearchQueryValidationRules'
    DtSearchQueryValidationRule_First = 10624000
    DtSearchQueryValidationRule_LoadAll = 10624001
    DtSearchQueryValidationRule_Last = 10624999

    '"Currency"
    Currency_First = 10625000
    ''' <summary>
    ''' Currency_Command_… members (10723941 to 10723947) are separate numbers outside Currency
    ''' bounds.
    ''' </summary>
    Currency_LoadAll = 10625001
    Currency_LoadById = 10625002
    Currency_Save = 10625003
    Currency_Delete = 10625004
    Currency_Disable = 10625005
    Currency_CodeExists = 10625006
    Currency_CheckCode = 10625007
    Currency_Last = 10625999

    '"CurrencyRate"
    CurrencyRate_First = 10626000
    ''' <summary>
    ''' Currency_CurrencyRate_Command_… members (10723948 to 10723954) are separate numbers.
    ''' </summary>
    CurrencyRate_LoadById = 10626001
    CurrencyRate_LoadByDate = 10626002
    CurrencyRate_LoadByCurrencyIdAndDate = 10626003
    CurrencyRate_Disable = 10626004
    CurrencyRate_Delete = 10626005
    CurrencyRate_Save = 10626006
    CurrencyRate_LoadByCurrencyId = 10626007
    CurrencyRate_Last = 10626999

    '"Agenda"
    Agenda_Meeting_First = 10629000
    ''' <summary>
    ''' The Agenda_Meeting prefix does not put these jobs in the Agenda area. They fall between
    ''' Agenda_Meeting_First and Agenda_Meeting_Last.
    ''' </summary>
    Agenda_MeetingSave = 10629001
    Agenda_MeetingLoadAll = 10629002
    Agenda_MeetingLoadByStatus = 10629003
    Agenda_MeetingLoadUpcoming = 10629004
    Agenda_MeetingLoadCompleted = 10629005
    Agenda_MeetingLoadById = 10629006
    Agenda_MeetingCreate = 10629007
    Agenda_MeetingOpenProperties = 10629008
    Agenda_MeetingLoadAvailableForAgendaItemMovement = 10629009
    Agenda_MeetingSaveStatus = 10629010
    Agenda_MeetingLockAgenda = 10629011
    Agenda_MeetingRollbackAgenda = 10629012
    Agenda_MeetingGenerateAgenda = 10629013
    Agenda_MeetingLockAppendix = 10629014
    Agenda_MeetingGenerateAppendix = 10629015
    Agenda_MeetingStartmeeting = 10629016
    Agenda_MeetingStopMeeting = 10629017
    Agenda_MeetingLockMinutes = 10629018
    Agenda_MeetingGenerateMinutes = 10629019
    Agenda_MeetingRollbackMinutes = 10629020
    Agenda_MeetingRollbackAppendix = 10629021
    Agenda_MeetingOpenPresence = 10629022
    Agenda_MeetingDelete = 10629023
    Agenda_Meeting_GetFixedItems = 10629024
    Agenda_MeetingGenerateProformaAgenda = 10629025
    Agenda_MeetingJournalizeDecisions = 10629026
    Agenda_MeetingGenerateProformaAppendix = 10629027
    Agenda_MeetingGenerateProformaMinutes = 10629028
    Agenda_Meeting_OpenMeetingModeForm = 10629029
    Agenda_Meeting_EditProperties = 10629030
    Agenda_Meeting_LoadByCommitteeId = 10629031
    Agenda_Meeting_LoadByCommitteeIdWithInternalPublishData = 10629032
    Agenda_Meeting_PublishInternally = 10629033
    Agenda_Meeting_UnpublishInternally = 10629034
    Agenda_Meeting_GenerateInternalPublishedDocumentUpdatedAlerts = 10629035
    Agenda_Meeting_ManagePublish = 10629036
    Agenda_Meeting_UpdateExternalPublishState = 10629037
    Agenda_Meeting_LoadByCommitteeAndYear = 10629038
    Agenda_Meeting_LoadYearsByCommitteeId = 10629039
    Agenda_Meeting_CopyExternalPdfFilesAndAttachments = 10629040
    Agenda_Meeting_UpdateFirstAgendaPublishState = 10629041
    Agenda_Meeting_ViewLog = 10629042
    Agenda_Meeting_Last = 10629999

    '"Agenda"
    Agenda_MeetingMember_First = 10630000
    ''' <summary>
    ''' AgendaMeetingMemberSave, SaveList, LoadByMeetingId and Delete are declared as all four jobs
    ''' here.
    ''' </summary>
    Agenda_MeetingMemberSave = 10630001
    Agenda_MeetingMemberLoadByMeetingId = 10630002
    Agenda_MeetingMemberDelete = 10630003
    Agenda_MeetingMemberSaveList = 10630004
    Agenda_MeetingMember_Last = 10630999

    '"GeneratedDocument"
    Agenda_GeneratedDocument_First = 10631000
    ''' <summary>
    ''' GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_… members (10723709 to 10723717) are
    ''' separate numbers.
    ''' </summary>
    Agenda_GeneratedDocumentSave = 10631001
    Agenda_GeneratedDocumentLoadByMeetingId = 10631002
    Agenda_GeneratedDocument_CreateAgendaDocument = 10631003
    Agenda_GeneratedDocument_CreateAllDecisionsPdf = 10631004
    Agenda_GeneratedDocumentLoadFilteredByMeetingId = 10631005
    Agenda_GeneratedDocumentDelete = 10631006
    Agenda_GeneratedDocumentDeleteEntirely = 10631007
    Agenda_GeneratedDocumentLoadById = 10631008
    Agenda_GeneratedDocumentDeleteEntirelyByMeetingId = 10631009
    Agenda_GeneratedDocument_Last = 10631999

    AgendaItemForMerge_First = 10633000
    AgendaItemForMerge_Load = 10633001
    AgendaItemForMerge_LoadSortedList = 10633002
    AgendaItemForMerge_LoadAgendaAttachmentsForMerge = 10633003
    AgendaItemForMerge_LoadSortedListWithPdfDecisions = 10633004
    AgendaItemForMerge_LoadSortedListWithDecisions = 10633005
    AgendaItemForMerge_LoadAgendaAttachmentsForMerge_Internal = 10633006
    AgendaItemForMerge_LoadAgendaAttachmentsForMerge_External = 10633007
    AgendaItemForMerge_LoadAgendaAttachmentsByMeetingId_External = 10633008
    AgendaItemForMerge_Last = 10633999

    '"WebTrustedSites"
    WebTrustedSite_First = 10648000
    WebTrustedSite_LoadById = 10648001
    WebTrustedSite_Save = 10648002
    WebTrustedSite_Delete = 10648003
    WebTrustedSite_LoadAll = 10648004
    WebTrustedSite_CheckUrl = 10648005
    WebTrustedSite_Last = 10648999

    ' "AgendaAnnotatedDocument"
    AgendaAnnotatedDocument_First = 10652000
    ''' <summary>
    ''' AgendaAnnotatedDocument_DeleteByMeeting, at 10723692, is separate from
    ''' AgendaAnnotatedDocument_DeleteByMeetingId here.
    ''' </summary>
    AgendaAnnotatedDocument_Save = 10652001
    AgendaAnnotatedDocument_Delete = 10652002
    AgendaAnnotatedDocument_LoadByOriginal = 10652003
    AgendaAnnotatedDocument_LoadAllByOriginal = 10652004
    AgendaAnnotatedDocument_DeleteByMeetingId = 10652005
    AgendaAnnotatedDocument_Last = 10652999

    '"AgendaNote"
    AgendaNote_First = 10655000
    ''' <summary>
    ''' AgendaNoteSave and AgendaNoteDelete are declared as jobs here. AgendaNoteLoadByParentId
    ''' carries 10723740.
    ''' </summary>
    AgendaNote_Save = 10655001
    AgendaNote_Delete = 10655002
    AgendaNote_LoadByParent = 10655003
    AgendaNote_Last = 10655999

    '"Alert"
    Alert_First = 10659000
    ''' <summary>
    ''' Alert jobs run without a gap from 10659001 to 10659030, so the next takes 10659031.
    ''' Twenty-two AlertXxx members in the later block are declared as Alert jobs. AlertGetAlerts
    ''' (10723769) and AlertMarkDesktopAsViewed (10723788) are separate.
    ''' </summary>
    Alert_Save = 10659001
    Alert_Delete = 10659002
    Alert_Pin = 10659003
    Alert_Unpin = 10659004
    Alert_Complete = 10659005
    Alert_Reactivate = 10659006
    Alert_Snooze = 10659007
    Alert_LoadActive = 10659008
    Alert_LoadCompleted = 10659009
    Alert_LoadSnoozed = 10659010
    Alert_LoadById = 10659011
    Alert_GetActiveAlertsCount = 10659012
    Alert_Follow = 10659013
    Alert_CompleteGroup = 10659014
    Alert_GetNewAlertsCount = 10659015
    Alert_LoadNew = 10659016
    Alert_DeleteExpiredAlerts = 10659017
    Alert_GetActiveDesktopAlertsCount = 10659018
    Alert_LoadActiveDesktop = 10659019
    Alert_DeleteAlertsByEvent = 10659020
    Alert_LoadByEventAndUser = 10659021
    Alert_LoadForAlertExplorer = 10659022
    Alert_LoadNextForAlertExplorer = 10659023
    Alert_MarkDesktopAlertAsViewed = 10659024
    Alert_MarkDesktopAlertGroupAsViewed = 10659025
    Alert_DeleteAlertsByEventAndUser = 10659026
    Alert_MarkMobileAlertAsViewed = 10659027
    Alert_LoadActiveMobile = 10659028
    Alert_MarkGroupAsRead = 10659029
    Alert_DeleteObsoleteWarningsForExpirePassword = 10659030
    Alert_Last = 10659999

    '[DocumentFlowType]'
    DocumentFlowType_First = 10660000
    ''' <summary>
    ''' The DocumentFlowType-named members at 10724208 to 10724214 carry their own numbers.
    ''' </summary>
    DocumentFlowType_Create = 10660001
    DocumentFlowType_Edit = 10660002
    DocumentFlowType_Delete = 10660003
    DocumentFlowType_CheckName = 10660004
    DocumentFlowType_Save = 10660005
    DocumentFlowType_LoadAll = 10660006
    DocumentFlowType_InUse = 10660007
    DocumentFlowType_Copy = 10660008
    DocumentFlowType_CanBeDeleted = 10660009
    DocumentFlowType_Last = 10660999

    '[DocumentFlowPredefinedActor]'
    DocumentFlowPredefinedActor_First = 10661000
    DocumentFlowPredefinedActor_LoadByDocumentFlowTypeId = 10661001
    DocumentFlowPredefinedActor_Save = 10661002
    DocumentFlowPredefinedActor_Delete = 10661003
    DocumentFlowPredefinedActor_Last = 10661999

    '[DocumentFlowResponseType]'
    DocumentFlowResponseType_First = 10662000
    DocumentFlowResponseType_LoadByDocumentFlowTypeId = 10662001
    DocumentFlowResponseType_Save = 10662002
    DocumentFlowResponseType_Delete = 10662003
    DocumentFlowResponseType_SaveAll = 10662004
    DocumentFlowResponseType_LoadAll = 10662005
    DocumentFlowResponseType_Last = 10662999

    '[DocumentFlow]'
    DocumentFlow_First = 10664000
    ''' <summary>
    ''' GetDocumentFlow (10724179) and SaveDocumentFlow (10724181) are separate numbers from these
    ''' DocumentFlow jobs.
    ''' </summary>
    DocumentFlow_ViewDocumentActions = 10664001
    ''' <summary>
    ''' Referencing this member is a compile error. 10664002 stays reserved between
    ''' ViewDocumentActions and StartDocumentFlow.
    ''' </summary>
    <Obsolete("Not in use", True)> DocumentFlow_ShowDocumentFlows = 10664002
    DocumentFlow_StartDocumentFlow = 10664003
    DocumentFlow_Save = 10664004
    DocumentFlow_Delete = 10664005
    DocumentFlow_IsRunningOnDocumentOrAttachment = 10664006
    DocumentFlow_LoadByNotificationId = 10664007
    DocumentFlow_MarkDocumentVersionsAsApproved = 10664008
    DocumentFlow_LoadAllByUser = 10664009
    DocumentFlow_LoadUnsendedNotificationList = 10664010
    DocumentFlow_Cancel = 10664011
    DocumentFlow_LoadById = 10664012
    DocumentFlow_Last = 10664999

    '[DocumentFlowAction]'
    DocumentFlowAction_First = 10665000
    DocumentFlowAction_Save = 10665001
    DocumentFlowAction_LoadByDocumentFlowIdUserId = 10665002
    DocumentFlowAction_SaveResponse = 10665003
    DocumentFlowAction_LoadActiveByDocumentId = 10665004
    DocumentFlowAction_LoadActiveByDocumentFlowId = 10665005
    ''' <summary>
    ''' 10665006 is unassigned.
    ''' </summary>
    DocumentFlowAction_IsActiveExist = 10665007
    DocumentFlowAction_SetTaskIdForActions = 10665008
    DocumentFlowAction_LoadByDocumentFlowId = 10665009
    DocumentFlowAction_Withdraw = 10665010
    DocumentFlowAction_LoadByListDocumentFlowIds = 10665011
    DocumentFlowAction_LoadActiveByDocumentVersionId = 10665012
    DocumentFlowAction_ResendEmailNotification = 10665013
    DocumentFlowAction_LoadActiveByMD5HashDocumentVersionId = 10665014
    DocumentFlowAction_SaveBumpedDocumentVersionId = 10665015
    DocumentFlowAction_Last = 10665999

    '[NotificationFolder]'
    NotificationFolder_First = 10666000
    NotificationFolder_LoadFolders = 10666001
    NotificationFolder_LoadFolderByType = 10666002
    NotificationFolder_Last = 10666999

    '[AgendaFunction]'
    AgendaFunction_First = 10674000
    AgendaFunction_LoadAll = 10674001
    AgendaFunction_LoadById = 10674002
    AgendaFunction_Save = 10674003
    AgendaFunction_Delete = 10674004
    AgendaFunction_InUse = 10674005
    AgendaFunction_CheckName = 10674006
    AgendaFunction_Last = 10674999

    '[GarretraProduct]'
    GarretraProduct_First = 10675000
    GarretraProduct_LoadByFrameworkId = 10675001
    GarretraProduct_LoadAllLatest = 10675002
    GarretraProduct_Save = 10675003
    GarretraProduct_Last = 10675999

    '"DocumentFlowFolder"
    DocumentFlowFolder_First = 10676000
    DocumentFlowFolder_LoadFolders = 10676001
    DocumentFlowFolder_LoadFolderByType = 10676002
    DocumentFlowFolder_Last = 10676999

    '"FeatureTrack"
    FeatureTrack_First = 10678000
    FeatureTrack_Track = 10678001
    FeatureTrack_ExistPreviousWeeks = 10678002
    FeatureTrack_Delete = 10678003
    FeatureTrack_LoadAll = 10678004
    FeatureTrack_Last = 10678999

    '"Activities"
    Activities_First = 10679000
    Activities_LoadByDocumentId = 10679001
    Activities_Last = 10679999

    'DocumentBoxSenderSystem'
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_First = 10680000
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_Save = 10680001
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_Delete = 10680002
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_LoadById = 10680003
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_LoadAll = 10680004
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_InUse = 10680005
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_CheckName = 10680006
    <Obsolete("obsolete", True)> DocumentBoxSenderSystem_Last = 10680999

    '"CaseArchiveMapping"
    CaseArchiveMapping_First = 10681000
    ''' <summary>
    ''' LoadAllCaseArchiveMappings through GetDocumentFolderList (10723822 to 10723827) carry their
    ''' own numbers.
    ''' </summary>
    CaseArchiveMapping_CheckName = 10681001
    CaseArchiveMapping_Delete = 10681002
    CaseArchiveMapping_LoadAll = 10681003
    CaseArchiveMapping_LoadById = 10681004
    CaseArchiveMapping_Save = 10681005
    CaseArchiveMapping_GetDocumentFolderList = 10681006
    CaseArchiveMapping_Last = 10681999

    ' "ComposePdfOutputTab"
    ComposePdfOutputTab_First = 10682000
    ''' <summary>
    ''' WebService_ComposePdfOutputTab_… members (10723835 to 10723840) are separate numbers.
    ''' </summary>
    ComposePdfOutputTab_LoadAll = 10682001
    ComposePdfOutputTab_LoadById = 10682002
    ComposePdfOutputTab_Save = 10682003
    ComposePdfOutputTab_SaveSorting = 10682004
    ComposePdfOutputTab_Delete = 10682005
    ComposePdfOutputTab_DeleteMultiple = 10682006
    ComposePdfOutputTab_CheckName = 10682007
    ComposePdfOutputTab_SaveSortingList = 10682008
    ComposePdfOutputTab_Last = 10682999

    'DocumentDistributionState
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_First = 10683000
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_Save = 10683001
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_LoadByDocumentId = 10683002
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_Delete = 10683003
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_DeleteRecipients = 10683004
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_LoadRecipients = 10683005
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_LoadLatestInProgress = 10683006
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionState_Last = 10683999

    '[GarretraCustomField]'
    GarretraCustomField_First = 10684000
    GarretraCustomField_LoadAll = 10684001
    GarretraCustomField_Last = 10684999

    '"Envelope'
    Envelope_First = 10685000
    Envelope_LoadById = 10685001
    Envelope_Save = 10685002
    Envelope_Delete = 10685003
    Envelope_LoadActive = 10685004
    Envelope_SaveStatus = 10685005
    ''' <summary>
    ''' 10685006 is unassigned.
    ''' </summary>
    Envelope_CreateEnvelope = 10685007
    Envelope_UpdateEnvelope = 10685008
    Envelope_DeleteEnvelope = 10685009
    Envelope_VoidEnvelope = 10685010
    Envelope_ShowActivitiesEnvelope = 10685011
    Envelope_LoadBySearchQuery = 10685012
    Envelope_LoadByDocumentId = 10685013
    Envelope_LoadBySimpleSearch = 10685014
    Envelope_DeleteObsolete = 10685015
    Envelope_Last = 10685999

    '"EnvelopeDocument'
    EnvelopeDocument_First = 10686000
    EnvelopeDocument_Save = 10686001
    EnvelopeDocument_Delete = 10686002
    EnvelopeDocument_LoadByEnvelopeId = 10686003
    EnvelopeDocument_Last = 10686999

    '"Signer'
    Signer_First = 10687000
    Signer_LoadById = 10687001
    Signer_Save = 10687002
    Signer_Delete = 10687003
    Signer_SaveStatus = 10687004
    Signer_LoadByEnvelope = 10687005
    Signer_Last = 10687999

    '[SignerRoleType]'
    SignerRoleType_First = 10688000
    SignerRoleType_LoadById = 10688001
    SignerRoleType_Save = 10688002
    SignerRoleType_Delete = 10688003
    SignerRoleType_LoadAll = 10688004
    SignerRoleType_InUse = 10688005
    SignerRoleType_CheckName = 10688006
    SignerRoleType_Last = 10688999

    '[SignerRole]'
    SignerRole_First = 10689000
    SignerRole_LoadById = 10689001
    SignerRole_Save = 10689002
    SignerRole_Delete = 10689003
    SignerRole_LoadAll = 10689004
    SignerRole_CheckName = 10689005
    SignerRole_CheckLinkedPicker = 10689006
    SignerRole_LoadByRoleType = 10689007
    SignerRole_CheckRole = 10689008
    SignerRole_Last = 10689999

    '[SmsConfirmation]'
    SmsConfirmation_First = 10690000
    ''' <summary>
    ''' All five SmsConfirmation jobs have aliases without the underscore in the later block.
    ''' </summary>
    SmsConfirmation_LoadByPin = 10690001
    SmsConfirmation_Save = 10690002
    SmsConfirmation_Delete = 10690003
    SmsConfirmation_LoadAll = 10690004
    SmsConfirmation_LoadByPinAndAccount = 10690005
    SmsConfirmation_Last = 10690999

    '[ReplacementRule]'
    ReplacementRule_First = 10691000
    ReplacementRule_LoadAll = 10691001
    ReplacementRule_Last = 10691999

    '[DocumentDirection]'
    DocumentDirection_First = 10692000
    DocumentDirection_LoadAll = 10692001
    DocumentDirection_Save = 10692002
    DocumentDirection_Last = 10692999

    '[APIUser]'
    APIUser_First = 10693000
    ''' <summary>
    ''' APIUserSave, APIUserDelete and APIUserLoadAll are declared as jobs here.
    ''' APIUserLoadByUserIdandApplicationId carries 10723674.
    ''' </summary>
    APIUser_Save = 10693001
    APIUser_Delete = 10693002
    APIUser_LoadAll = 10693003
    APIUser_LoadByIdUserIdandApplicationId = 10693004
    APIUser_Last = 10693999

    '[APIApplication]'
    APIApplication_First = 10694000
    ''' <summary>
    ''' All four APIApplication jobs have aliases in the later block.
    ''' </summary>
    APIApplication_Save = 10694001
    APIApplication_Delete = 10694002
    APIApplication_LoadAll = 10694003
    APIApplication_LoadById = 10694004
    APIApplication_Last = 10694999

    '[RecycleBinQueueEntry]'
    RecycleBinQueueEntry_First = 10695000
    ''' <summary>
    ''' Seven RecycleBinQueueEntryXxx members are declared as jobs here.
    ''' RecycleBinQueueEntryLoadAllDocumentsInDeletionQueue carries 10724930.
    ''' </summary>
    RecycleBinQueueEntry_Save = 10695001
    RecycleBinQueueEntry_LoadAll = 10695002
    RecycleBinQueueEntry_LoadDocumentIdList = 10695003
    RecycleBinQueueEntry_LoadById = 10695004
    RecycleBinQueueEntry_AllDocumentsInDeletionQueue = 10695005
    RecycleBinQueueEntry_LoadDocumentIdListDeletedFromRecycleBin = 10695006
    RecycleBinQueueEntry_DeleteDocumentFromRecycleBinQueue = 10695007
    RecycleBinQueueEntry_AllDocumentsAreDeletedFromRB = 10695008
    RecycleBinQueueEntry_Last = 10695999

    '[FileRolloutHistory]'
    FileRolloutHistory_First = 10696000
    FileRolloutHistory_LoadByFileRolloutHistoryId = 10696001
    FileRolloutHistory_LoadByStatus = 10696002
    FileRolloutHistory_Save = 10696003
    FileRolloutHistory_LoadActiveByFileTypeId = 10696004
    FileRolloutHistory_LoadLastSuccessByFileTypeId = 10696005
    FileRolloutHistory_Last = 10696999

    '[Service]'
    Service_First = 10697000
    Service_LoadByName = 10697001
    Service_Last = 10697999

    '[DocumentDistributionRecipient]'
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionRecipient_First = 10698000
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionRecipient_Save = 10698001
    <Obsolete("obsolete since 6.3", True)> DocumentDistributionRecipient_Last = 10698999

    '[IPAddress]'
    IPAddress_First = 10699000
    ''' <summary>
    ''' IpAddressLoadAll and IpAddressSetLoginState, in different case, are declared as these two
    ''' jobs.
    ''' </summary>
    IPAddress_LoadAll = 10699001
    IPAddress_SetLoginState = 10699002
    IPAddress_Last = 10699999

    '[DocumentContent]'
    DocumentContent_First = 10700000
    DocumentContent_GetPackageContent = 10700001
    DocumentContent_UploadPackageContent = 10700002
    DocumentContent_Last = 10700999

    '[SigningMessage]'
    SigningMessage_First = 10701000
    SigningMessage_LoadAll = 10701001
    SigningMessage_Save = 10701002
    SigningMessage_Delete = 10701003
    SigningMessage_LoadByid = 10701004
    SigningMessage_IsUsed = 10701005
    SigningMessage_CheckName = 10701006
    SigningMessage_Last = 10701999

    '[WorkflowTracking]'
    WorkflowTracking_First = 10702000
    WorkflowTracking_LoadSqlTrackingWorkflowInstance = 10702001
    WorkflowTracking_DeleteWorkflowInstanceById = 10702002
    WorkflowTracking_DeleteWorkflowInstanceByIdGUID = 10702003
    WorkflowTracking_LoadWorkflowInstanceItems = 10702004
    WorkflowTracking_Last = 10702999

    '[WebHook]'
    WebHook_First = 10703000
    ''' <summary>
    ''' All seven WebHook jobs have aliases without the underscore in the later block.
    ''' </summary>
    WebHook_Save = 10703001
    WebHook_LoadAll = 10703002
    WebHook_Delete = 10703003
    WebHook_LoadAllHomogeneous = 10703004
    WebHook_IsValidName = 10703005
    WebHook_LoadById = 10703006
    WebHook_LoadByTableIdListIDs = 10703007
    WebHook_Last = 10703999

    '[WebHookEvent]'
    WebHookEvent_First = 10704000
    ''' <summary>
    ''' All four WebHookEvent jobs have aliases in the later block.
    ''' </summary>
    WebHookEvent_Save = 10704001
    WebHookEvent_LoadAllByWebHookId = 10704002
    WebHookEvent_LoadAllPending = 10704003
    WebHookEvent_DeleteObsolete = 10704004
    WebHookEvent_Last = 10704999

    '[EmailMessage]'
    EmailMessage_First = 10705000
    ''' <summary>
    ''' SaveEmailMessage through LoadEmailMessageWorkflowEmailsForSend (10724278 to 10724283) carry
    ''' their own numbers.
    ''' </summary>
    EmailMessage_Save = 10705001
    EmailMessage_LoadAll = 10705002
    EmailMessage_LoadForSend = 10705003
    EmailMessage_ExistScheduledMessages = 10705004
    EmailMessage_MarkScheduledReadyToSend = 10705005
    EmailMessage_LoadWorkflowEmailsForSend = 10705006
    EmailMessage_Last = 10705999

    '[DBUpdateTrack]'
    DBUpdateTrack_First = 10706000
    ''' <summary>
    ''' Insert_DBUpdateTrack_10706001 and Exist_DBUpdateTrack_10706002 carry 10723969 and 10723970.
    ''' </summary>
    DBUpdateTrack_Insert = 10706001
    DBUpdateTrack_Exist = 10706002
    DBUpdateTrack_Last = 10706999

    '[RuntimeMFRule]'
    RuntimeMFRule_First = 10707000
    RuntimeMFRule_Save = 10707001
    RuntimeMFRule_LoadById = 10707002
    RuntimeMFRule_LoadAll = 10707003
    RuntimeMFRule_CheckName = 10707004
    RuntimeMFRule_Delete = 10707005
    RuntimeMFRule_LoadEnabled = 10707006
    RuntimeMFRule_LoadForMapping = 10707007
    RuntimeMFRule_AddFormRelation = 10707008
    RuntimeMFRule_DeleteFormRelation = 10707009
    RuntimeMFRule_Last = 10707999

    '[PublishedToOneDriveItem]'
    PublishedToOneDriveItem_First = 10708000
    ''' <summary>
    ''' All five PublishedToOneDriveItem jobs have aliases without the underscore in the later
    ''' block.
    ''' </summary>
    PublishedToOneDriveItem_Save = 10708001
    PublishedToOneDriveItem_LoadById = 10708002
    PublishedToOneDriveItem_Delete = 10708003
    PublishedToOneDriveItem_LoadByIds = 10708004
    PublishedToOneDriveItem_LoadByRecord = 10708005
    PublishedToOneDriveItem_Last = 10708999

    '[OneDriveAction]'
    OneDriveAction_First = 10709000
    OneDriveAction_Folder_ImportToGartaNia = 10709001
    OneDriveAction_Folder_UpdateOneDrive = 10709002
    OneDriveAction_Folder_UpdateGartaNia = 10709003
    OneDriveAction_Folder_CreateNewFolder = 10709004
    OneDriveAction_Document_SaveToGartaNia = 10709005
    OneDriveAction_Document_CopyLinkToClipboard = 10709006
    OneDriveAction_Document_SendLinkByEmail = 10709007
    OneDriveAction_Document_UpdateOneDrive = 10709008
    OneDriveAction_Document_UpdateGartaNia = 10709009
    OneDriveAction_Document_Unpublish = 10709010
    OneDriveAction_Document_DeleteFromOneDrive = 10709011
    OneDriveAction_Document_LocateInOneDrive = 10709012
    OneDriveAction_Document_LocateInGartaNia = 10709013
    OneDriveAction_Refresh = 10709014
    OneDriveAction_Document_OpenLinkInOneDrive = 10709015
    OneDriveAction_Document_SaveLinkToGartaNia = 10709016
    OneDriveAction_Last = 10709999

    '[MS_Graph_API]'
    MS_Graph_API_First = 10710000
    MS_Graph_API_LoginAndCheckConnection = 10710001
    MS_Graph_API_SighOut = 10710002
    MS_Graph_API_LoadDriveItemById = 10710003
    MS_Graph_API_GetRootFilesAndFolders = 10710004
    MS_Graph_API_GetFilesAndFolders = 10710005
    MS_Graph_API_GetPath = 10710006
    MS_Graph_API_CreateLink = 10710007
    MS_Graph_API_CreateFolder = 10710008
    MS_Graph_API_CreateFolderInRoot = 10710009
    MS_Graph_API_EditFolder = 10710010
    MS_Graph_API_DeleteDriveItemById = 10710011
    MS_Graph_API_UploadFile = 10710012
    MS_Graph_API_UploadBigFile = 10710013
    MS_Graph_API_RecreateFile = 10710014
    MS_Graph_API_RecreateBigFile = 10710015
    MS_Graph_API_DownloadFile = 10710016
    MS_Graph_API_CheckIfItemIsChanged = 10710017
    MS_Graph_API_Last = 10710999

    '[DigitalPost_Shipment]'
    DigitalPost_Shipment_First = 10711000
    DigitalPost_Shipment_Save = 10711001
    ''' <summary>
    ''' Two Shipment members, this one and DigitalPost_Shipment_Overview at 10711007, are compile
    ''' errors to name; the jobs around them are live.
    ''' </summary>
    <Obsolete("Not is use", True)> DigitalPost_Shipment_LoadByDigitalPostNodeType = 10711002
    DigitalPost_Shipment_LoadById = 10711003
    DigitalPost_Shipment_ShowDocument = 10711004
    DigitalPost_Shipment_RetryErrored = 10711005
    DigitalPost_Shipment_New = 10711006
    <Obsolete("Not is use", True)> DigitalPost_Shipment_Overview = 10711007
    DigitalPost_Shipment_Start = 10711008
    DigitalPost_Shipment_Cancel = 10711009
    DigitalPost_Shipment_ShowReport = 10711010
    DigitalPost_Shipment_PrintUndelivered = 10711011
    DigitalPost_Shipment_Properties = 10711012
    DigitalPost_Shipment_Refresh = 10711013
    DigitalPost_Shipment_LoadByStatus = 10711014
    DigitalPost_Shipment_CheckNGDPSubcription = 10711015
    DigitalPost_Shipment_LoadSummary = 10711016
    DigitalPost_Shipment_PrintAll = 10711017
    DigitalPost_Shipment_LoadByDocumentId = 10711018
    DigitalPost_Shipment_MarkShipmentsAsCompleted = 10711019
    DigitalPost_Shipment_LoadBySearchQuery = 10711020
    DigitalPost_Shipment_GetContactData = 10711021
    DigitalPost_Shipment_Last = 10711999

    '[DigitalPost_Message]'
    DigitalPost_Message_First = 10712000
    DigitalPost_Message_Save = 10712001
    DigitalPost_Message_LoadByEmptyBusinessReceipts = 10712002
    DigitalPost_Message_UpdateBusinessReceipts = 10712003
    DigitalPost_Message_LoadAllByShipmentId = 10712004
    DigitalPost_Message_LoadByStatus = 10712005
    DigitalPost_Message_Delete = 10712006
    DigitalPost_Message_ShowBusinessReceiptData = 10712007
    DigitalPost_Message_LoadById = 10712008
    DigitalPost_Message_Retry = 10712009
    DigitalPost_Message_Retry_Errored = 10712010
    DigitalPost_Message_ShowDocument = 10712011
    DigitalPost_Message_LoadByDocumentId = 10712012
    DigitalPost_Message_Last = 10712999

    '[DigitalPost_Log]'
    DigitalPost_Log_First = 10713000
    DigitalPost_Log_Save = 10713001
    DigitalPost_Log_Last = 10713999

    '[DigitalPost_Attachment]'
    DigitalPost_Attachment_First = 10714000
    DigitalPost_Attachment_Save = 10714001
    DigitalPost_Attachment_LoadByShipmentId = 10714002
    DigitalPost_Attachment_Last = 10714999

    '[DtSearchHelper]'
    DtSearchHelper_First = 10715000
    DtSearchHelper_Prioritize = 10715001
    DtSearchHelper_Last = 10715999

    'DigitalPostSenderSystem'
    DigitalPost_SenderSystem_First = 10716000
    DigitalPost_SenderSystem_LoadAll = 10716001
    DigitalPost_SenderSystem_Save = 10716002
    DigitalPost_SenderSystem_LoadById = 10716003
    DigitalPost_SenderSystem_Delete = 10716004
    DigitalPost_SenderSystem_InUse = 10716005
    DigitalPost_SenderSystem_CheckName = 10716006
    DigitalPost_SenderSystem_Last = 10716999

    'DigitalPostReceiverSystem'
    DigitalPost_ReceiverSystem_First = 10717000
    DigitalPost_ReceiverSystem_LoadAll = 10717001
    DigitalPost_ReceiverSystem_Save = 10717002
    DigitalPost_ReceiverSystem_LoadById = 10717003
    DigitalPost_ReceiverSystem_Delete = 10717004
    DigitalPost_ReceiverSystem_InUse = 10717005
    DigitalPost_ReceiverSystem_CheckName = 10717006
    DigitalPost_ReceiverSystem_Last = 10717999

    '[DigitalPost_ReceivedMessage]'
    DigitalPost_ReceivedMessage_First = 10718000
    DigitalPost_ReceivedMessage_SaveMessageUUIdList = 10718001
    DigitalPost_ReceivedMessage_LoadBySystemId = 10718002
    DigitalPost_ReceivedMessage_RetryFailed = 10718003
    DigitalPost_ReceivedMessage_Last = 10718999

    'ObjectCustomFieldValue'
    ObjectCustomFieldValue_First = 10719000
    ObjectCustomFieldValue_LoadByObjectId = 10719001
    ObjectCustomFieldValue_Save = 10719002
    ObjectCustomFieldValue_Last = 10719999

    'Conversation'
    Conversation_First = 10720000
    ''' <summary>
    ''' ConversationV2_Command_… members (10723927 to 10723930) are separate numbers.
    ''' </summary>
    Conversation_Save = 10720001
    Conversation_LoadByParentAndPaging = 10720002
    Conversation_UpdateMentionedUsersIDs = 10720003
    Conversation_LoadAllByRecordIdAndType = 10720004
    Conversation_Last = 10720999

    'Survey'
    Survey_First = 10721000
    ''' <summary>
    ''' IsSurveyShown (10724901) and MarkSurveyAsShown (10724902) are separate numbers.
    ''' </summary>
    Survey_MarkAsShown = 10721001
    Survey_IsShown = 10721002
    Survey_Last = 10721999

    'AuthenticatorSession'
    AuthenticatorSession_First = 10722000
    ''' <summary>
    ''' This is the highest area, and its Last, 10722999, is the largest value in the enum. A new
    ''' area needs a thousand-number span that no First-to-Last pair already covers, for example
    ''' 10723000 to 10723999.
    ''' </summary>
    AuthenticatorSession_Track = 10722001
    AuthenticatorSession_GetLatestSession = 10722002
    AuthenticatorSession_Last = 10722999

    ' Further members that callers use, numbered after the last value in order of first use.
    NewFile = 10723000
    ''' <summary>
    ''' From NewFile, 10723000, members take values above AuthenticatorSession_Last, so no area's
    ''' bounds cover them. A new area therefore has to start at or above 10726000, or in an empty
    ''' span such as 10091000.
    ''' </summary>
    NewFileFolder = 10723001
    NewMediaFolder = 10723002
    NewEmailFolder = 10723003
    NewAgendaFolder = 10723004
    GartaNiaAnonymous = 10723005
    SysAdmin = 10723006
    ''' <summary>
    ''' NotSet is an ordinary number, 10723007, not 0. A Job that was never assigned still holds 0,
    ''' so a comparison with NotSet does not catch it.
    ''' </summary>
    NotSet = 10723007
    SERVER_FEVOUIRITE_ADD_MULTI = 10723008
    SERVER_FEVOUIRITE_ADD_CONTENT = 10723009
    CLIENT_EDIT_WEBSPACE = 10723010
    ADD_FOLDER_FAVOURITE = 10723011
    QUICK_APPLY_ACTIVITIES_FILTER = 10723012
    QUICK_APPLY_PROJECT_ACTIVITIES_FILTER = 10723013
    QUICK_APPLY_MAIL_FILTER = 10723014
    QUICK_APPLY_LAB_FILTER = 10723015
    QUICK_APPLY_TASK_FILTER = 10723016
    COPY_DOCUMENT = 10723017
    COPY_SEVERAL_DOCUMENTS = 10723018
    PASTE_FROM_WINDOWS_CLIPBOARD = 10723019
    ADD_TO_CLIPBOARD_AND_CUT = 10723020
    ADD_TO_CLIPBOARD = 10723021
    STD_PASTE_DOCUMENT = 10723022
    PASTE_SPECIFIC_DOCUMENT = 10723023
    Open = 10723024
    CreateNewFolder = 10723025
    ImportFiles = 10723026
    AUTOMATIC_FILE_CREATION = 10723027
    OpenNotificationWithConversation = 10723028
    ''' <summary>
    ''' All is one job value, 10723029. Job has no Flags attribute, so All does not combine other
    ''' members.
    ''' </summary>
    All = 10723029
    AgendaAddFolder = 10723030
    AgendaAddCommittee = 10723031
    AddToDictionaryDualNode = 10723032
    AgendaItemCheckOut = 10723033
    AgendaItemCheckIn = 10723034
    AgendaItemUndoCheckOut = 10723035
    AgendaItemForceUndoCheckOut = 10723036
    ''' <summary>
    ''' The eleven members from here to AgendaMoveCommittee take the values of area jobs. The
    ''' counter still advances over them, so 10723037 to 10723047 belong to no member, and
    ''' CreateDocumentFromTemplate resumes at 10723048. If an aliased job's number changes, the
    ''' alias follows it at compile time.
    ''' </summary>
    AgendaItemProperties = Document_Edit
    AgendaFolderProperties = Agenda_FolderEdit
    AgendaCommitteeProperties = Agenda_CommitteeEdit
    AgendaMeetingProperties = Agenda_MeetingOpenProperties
    DeleteDictionaryDualNode = Document_Delete
    DeleteDictionaryReferenceNode = Document_DeleteMultiple
    AgendaDeleteMeeting = Agenda_MeetingDelete
    AgendaDeleteCommittee = Agenda_CommitteeDelete
    AgendaDeleteFolder = Agenda_FolderDelete
    AgendaMoveFolder = Agenda_FolderMove
    AgendaMoveCommittee = Agenda_CommitteeMove
    CreateDocumentFromTemplate = 10723048
    AttachCompanyToContact = 10723049
    AttachContactsToCompany = 10723050
    EditPerson_ShowPropertyDialog = 10723051
    Delete_removeContactFromSearchFolder = 10723052
    CreateDetachCompanyFromPerson_ShowPropertyDialog = 10723053
    CreatedDetachCompanyFromPerson = 10723054
    CreateAssignCompanyToPerson_ShowPropertyDialog = 10723055
    EnableContactFromUserGroup = 10723056
    DisableContactFromUserGroup = 10723057
    EditCompany_ShowPropertyDialog = 10723058
    CreateAssignPersonToCompany_ShowPropertyDialog = 10723059
    LoadVcard = 10723060
    SendMailToContact = 10723061
    RemovePrimaryPerson = 10723062
    SetPrimaryPerson = 10723063
    ToggleViewUser = 10723064
    LoadUserVcard = 10723065
    ManageResponsible = 10723066
    AB_SendShortcutToFileButtonItem_Click = 10723067
    AB_SendShortcutToEmailButtonItem_Click = 10723068
    AB_SendShortcutToClipboardButtonItem_Click = 10723069
    AB_SendShortcutToURLButtonItem_Click = 10723070
    ''' <summary>
    ''' Agenda_FolderDelete, 10612003, now has four names: itself, AgendaDeleteFolder, this one and
    ''' AgendaFolderDelete. A Select Case listing two of them takes only the first.
    ''' </summary>
    BtnDeleteAgendaFolder = Agenda_FolderDelete
    BtnMoveAgendaFolder = Agenda_FolderMove
    BtnAgendaFolderProperties = Agenda_FolderEdit
    BtnDeleteAgendaMeeting = Agenda_MeetingDelete
    BtnAgendaMeetingProps = Agenda_MeetingOpenProperties
    ''' <summary>
    ''' The five Btn… aliases skip 10723071 to 10723075, so AddUserToGroup takes 10723076.
    ''' </summary>
    AddUserToGroup = 10723076
    DeleteUserFromGroup = 10723077
    DeleteGroup = 10723078
    AttachUserGroup = 10723079
    DetachUserGroup = 10723080
    ShowUserProperties = 10723081
    CreateLetterMailingList = 10723082
    EditLetterMailingList = 10723083
    DeleteLetterMailingList = 10723084
    DeleteSearchCriteria = 10723085
    ModifyLetterMailingListContactProperties = 10723086
    SendMailToContactsOfLetterMailingList = 10723087
    SendMailToLetterMailingListEntry = 10723088
    EditLetterMailingListEntry = 10723089
    DeleteLetterMailingListEntry = 10723090
    DeleteLetterMailingListEntries = 10723091
    DocumentShowDetail = 10723092
    SyncAllFileDirectories = 10723093
    CMD_MEETING_LOCK_AGENDA = 10723094
    CMD_MEETING_UNLOCK_AGENDA = 10723095
    CMD_MEETING_START_MEETING = 10723096
    CMD_MEETING_LOCK_APPENDIX = 10723097
    CMD_MEETING_UNLOCK_APPENDIX = 10723098
    CMD_MEETING_END_MEETING = 10723099
    CMD_MEETING_LOCK_MINUTES = 10723100
    CMD_MEETING_UNLOCK_MINUTES = 10723101
    CMD_MEETING_SHOW_DETAILS = 10723102
    CMD_MEETING_SHOW_MEETING_EDITOR = 10723103
    CMD_MEETING_GENERATE_AGENDA = 10723104
    CMD_MEETING_GENERATE_APPENDIX = 10723105
    CMD_MEETING_GENERATE_MINUTES = 10723106
    CMD_MEETING_GENERATE_PROFORMA_AGENDA = 10723107
    CMD_MEETING_GENERATE_PROFORMA_APPENDIX = 10723108
    CMD_MEETING_GENERATE_PROFORMA_MINUTES = 10723109
    CMD_CREATE_MEETING = 10723110
    CMD_MEETING_SET_PRESENCE = 10723111
    CMD_CREATE_AGENDA_ITEM = 10723112
    CMD_MEETING_ADD_FIXED_ITEMS = 10723113
    CMD_MEETING_JOURNALIZE_DECISIONS = 10723114
    CMD_MEETING_PUBLISH = 10723115
    CreateNote = 10723116
    CreateFolder = 10723117
    CreateJournal = 10723118
    CreateFile = 10723119
    CreateNewNoteObject = 10723120
    ShowTaskList = 10723121
    EditTask = 10723122
    EditTaskList = 10723123
    DeleteTask = 10723124
    SimpleDeleteTask = 10723125
    DeleteDocumentFlow = 10723126
    MoveTask = 10723127
    SimpleMoveTask = 10723128
    LocateDocument = 10723129
    ShowRelatedDocumentProperties = 10723130
    ShowRelatedDocument = 10723131
    LocateFile = 10723132
    ShowRelatedFileProperties = 10723133
    AddTask = 10723134
    Document_SignRequest = 10723135
    Task_Edit = 10723136
    Contract_Edit = 10723137
    ExportDocumentMail = 10723138
    ExportDocumentFolder = 10723139
    OUCreate = OU_Create
    FileCreate = File_Create
    ''' <summary>
    ''' OUCreate and FileCreate skip 10723140 and 10723141.
    ''' </summary>
    CreateShortCutForFile = 10723142
    CreateShortCutForDocument = 10723143
    OuFolderCreate = OUFolder_Create
    FileFolderCreate = FileFolder_Create
    MailExplorerFolderCreate = 10723146
    FileExplorerFolderCreate = 10723147
    FileCreateAgenda_folder = 10723148
    MediaExplorerFolderCreate = 10723149
    CreateDocumentConfirm = 10723150
    DocumentCreateScratch = 10723151
    ReplaceWithNewVersion = 10723152
    Create_Document_EMail = 10723153
    Create_Agenda_Item = 10723154
    CreateDocumentBlockLayoutOffice = 10723155
    CreateDocumentLetterMergeDocument = 10723156
    CreateDocumentImportPDF = 10723157
    CreateLinkedDocument = 10723158
    CreateFormFolder = 10723159
    VersionCreateEMailMessage = 10723160
    OUAction = 10723161
    OUFolderAction = 10723162
    FileAction = 10723163
    FileFolderAction = 10723164
    DocumentAction = 10723165
    FormFolderAction = 10723166
    FormDataAction = 10723167
    FavouriteFolderAction = 10723168
    OUActionMultipleDelete = 10723169
    OUActionDelete = 10723170
    OUFolderActionMultipleDelete = 10723171
    OUFolderActionDelete = 10723172
    FileActionMultipleDelete = 10723173
    FileActionDelete = 10723174
    ShortCutFileActionDelete = 10723175
    FileFolderActionMultipleDelete = 10723176
    FileFolderActionDelete = 10723177
    DeleteMixedFavouritesAction = 10723178
    DocumentActionMultipleDelete = 10723179
    DocumentActionDelete = 10723180
    ShortCutDocumentActionDelete = 10723181
    FormFolderActionMultipleDelete = 10723182
    FormFolderActionDelete = 10723183
    FormDataActionMultipleDelete = 10723184
    FormDataActionDelete = 10723185
    FavouriteFolderActionDelete = 10723186
    DocumentCheckIn = 10723187
    DocumentCancelCheckOut = 10723188
    DocumentCancelCheckOutForceful = 10723189
    DocumentVersions = 10723190
    DocumentUploadNewVersion = Document_UploadNewVersion
    DocumentPublishVersion = 10723192
    DocumentConvertToDraft = 10723193
    DocumentSignQualified = 10723194
    DocumentSignAdvanced = 10723195
    DocumentSignSimple = 10723196
    SendToDigitalMail = 10723197
    OpenReadOnlyDocumentInDailyBriefingPanel = 10723198
    NodeDelete_FileFolder = 10723199
    JournalItemEdit = 10723200
    JournalItemDelete = 10723201
    JournalCreate = 10723202
    FileFolderCopyZippedFolderAsEmailMessageShortcutToClipboard = 10723203
    FileFolderCopyZippedFolderAsEmailMessageShortcutToClipboardSelected = 10723204
    FileFolderCopyZippedFolderAsPdfShortcutToClipboard = 10723205
    FileFolderCopyZippedFolderAsPdfShortcutToClipboardSelected = 10723206
    FileFolderSendZippedFolderAsEmailMessage = 10723207
    FileFolderSendZippedFolderAsEmailMessageSelected = 10723208
    FileFolderSendZippedFolderAsPdf = 10723209
    FileFolderSendZippedFolderAsPdfSelected = 10723210
    UrlShortCut = 10723211
    OUFolderCopyZippedFolderAsEmailMessageShortcutToClipboard = 10723212
    OUFolderCopyZippedFolderAsEmailMessageShortcutToClipboardSelected = 10723213
    OUFolderCopyZippedFolderAsPdfShortcutToClipboard = 10723214
    OUFolderCopyZippedFolderAsPdfShortcutToClipboardSelected = 10723215
    OUFolderSendZippedFolderAsEmailMessage = 10723216
    OUFolderSendZippedFolderAsEmailMessageSelected = 10723217
    OUFolderSendZippedFolderAsPdf = 10723218
    OUFolderSendZippedFolderAsPdfSelected = 10723219
    OUCopyZippedFolderAsEmailMessageShortcutToClipboard = 10723220
    OUCopyZippedFolderAsEmailMessageShortcutToClipboardSelected = 10723221
    OUCopyZippedFolderAsPdfShortcutToClipboard = 10723222
    OUCopyZippedFolderAsPdfShortcutToClipboardSelected = 10723223
    OUSendZippedFolderAsEmailMessage = 10723224
    OUSendZippedFolderAsEmailMessageSelected = 10723225
    OUSendZippedFolderAsPdf = 10723226
    OUSendZippedFolderAsPdfSelected = 10723227
    DocumentSendAsPdfFile = 10723228
    DocumentSendAsPdfSelected = 10723229
    DocumentSendAsEMailMessage = 10723230
    DocumentSendAsEMailMessageSelected = 10723231
    DocumentCopyAsPdfShortcutToClipBoard = 10723232
    DocumentCopyAsPdfShortcutToClipBoardSelected = 10723233
    DocumentCopyAsEMailMessageShortcutToClipBoard = 10723234
    DocumentCopyAsEMailMessageShortcutToClipBoardSelected = 10723235
    TaxonomySendByEMail = 10723236
    TaxonomySendByEMailSelected = 10723237
    TaxonomySendShortcutByEmail = 10723238
    TaxonomySendShortcutByEmailSelected = 10723239
    TaxonomySendToPc = 10723240
    TaxonomySendToPcSelected = 10723241
    TaxonomySendShortcutToClipboard = 10723242
    MixedObjectSendShortcutToClipboardMultiSelection = 10723243
    Save_Document_To_Clipboard_Desc = 10723244
    Save_Documents_To_Clipboard_Desc = 10723245
    Save_Document_To_Email_Desc = 10723246
    Save_Documents_To_Email_Desc = 10723247
    Save_Document_To_File_Desc = 10723248
    Save_Documents_To_File_Desc = 10723249
    Save_Document_To_Email_With_Template_Desc = 10723250
    Save_Documents_To_Email_With_Template_Desc = 10723251
    Save_Document_To_Email_Desc_Garrazo = 10723252
    Save_Documents_To_Email_Desc_Garrazo = 10723253
    Save_Document_To_PDF_Clipboard_Desc_Numbered = 10723254
    Save_Documents_To_PDF_Clipboard_Desc_Numbered = 10723255
    Save_Document_To_PDF_Email_Desc_Numbered = 10723256
    Save_Documents_To_PDF_Email_Desc_Numbered = 10723257
    Save_Document_To_PDF_Clipboard_Desc = 10723258
    Save_Documents_To_PDF_Clipboard_Desc = 10723259
    Save_Document_To_PDF_Email_Desc = 10723260
    Save_Documents_To_PDF_Email_Desc = 10723261
    Save_Document_To_PDF_File_Desc = 10723262
    Save_Documents_To_PDF_File_Desc = 10723263
    Save_Document_To_PDF_File_Desc_Numbered = 10723264
    Save_Documents_To_PDF_File_Desc_Numbered = 10723265
    Save_Document_To_PDF_Contact_Desc = 10723266
    Save_Documents_To_PDF_Contact_Desc = 10723267
    Save_Document_To_PDF_Clipboard_Desc_NoTOC = 10723268
    Save_Documents_To_PDF_Clipboard_Desc_NoTOC = 10723269
    Save_Document_To_PDF_Email_Desc_NoTOC = 10723270
    Save_Documents_To_PDF_Email_Desc_NoTOC = 10723271
    Save_Document_To_PDF_File_Desc_NoTOC = 10723272
    Save_Documents_To_PDF_File_Desc_NoTOC = 10723273
    Save_Document_To_PDF_File_Desc_Numbered_NoTOC = 10723274
    Save_Documents_To_PDF_File_Desc_Numbered_NoTOC = 10723275
    Save_Document_To_PDF_Contact_Desc_NoTOC = 10723276
    Save_Documents_To_PDF_Contact_Desc_NoTOC = 10723277
    Save_Document_To_File_Desc__Advanced = 10723278
    Save_Document_To_File_Desc__Advanced__Picture = 10723279
    Save_Document_To_File_Desc__None = 10723280
    Save_Documents_To_Clipboard_Action_Desc = 10723281
    Send_Document_To_Email_Desc_Advanced = 10723282
    Send_Documents_To_Email_Desc_Advanced = 10723283
    OU_Document_CheckOut = 10723284
    OU_Pictures_ShowActiveVersion = 10723285
    OU_Documents_ShowActiveVersion = 10723286
    OU_OpenLinkedDocument = 10723287
    OU_Document_ShowActiveVersion = 10723288
    OU_Document_ShowSpecDocumentVersion = 10723289
    EMPTY_RECYCLEBIN = 10723290
    RESTORE_DOCUMENT_DAILYMAIL = 10723291
    RESTORE_DOCUMENT = 10723292
    RESTORE_NEW_DOCUMENT_VERSION_DAILYMAIL = 10723293
    RESTORE_NEW_DOCUMENT_VERSION = 10723294
    DELETE_DOCUMENT_FROM_RECYCLEBIN_DAILYMAIL = 10723295
    DELETE_DOCUMENT_FROM_RECYCLEBIN = 10723296
    SendDocumentToContact = 10723297
    UsersPendingComments = 10723298
    ''' <summary>
    ''' The digits in this name match Alert_Complete's 10659005, but the value is 10723299, so a
    ''' receiver sees a different job.
    ''' </summary>
    AlertExecute_10659005 = 10723299
    DigitalPostPrintUndelivered_10711011 = 10723300
    DigitalPostPrintAll_10711017 = 10723301
    DigitalPostSendSelected_10712009 = 10723302
    UserDefinedMenuAction = 10723303
    MoveToFolder = 10723304
    SendGartaNiaFile_contact = 10723305
    SendGartaNiaFileFolder_contact = 10723306
    SendGartaNiaFile_template = 10723307
    SendGartaNiaFileFolder_template = 10723308
    SendAsEmailWithGartaNiaAttachmentUsingTemplate = 10723309
    ImportPicasaPictures = 10723310
    ViewMultipleAsPdf = 10723311
    ViewAsPdf = 10723312
    CopyMultipleAsPdf = 10723313
    CopyAsPdf = 10723314
    ConvertToPdfa = 10723315
    CombineDocuments = 10723316
    ToPdfUA = 10723317
    OptimizePDF = 10723318
    Print = 10723319
    CreateAndSendForm = 10723320
    ''' <summary>
    ''' These six aliases skip 10723321 to 10723326.
    ''' </summary>
    RequestNemIDSigningOfDocument = Document_PrepareForSigningSingleNemID
    RequestNemIDSigningOfMultipleDocuments = Document_PrepareForSigningMultipleNemID
    RequestBankIDSigningOfDocument = Document_PrepareForSigningSingleBankId
    RequestBankIDSigningOfMultipleDocuments = Document_PrepareForSigningMultipleBankId
    RequestElectronicSigningOfDocument = Document_PrepareForSigningSingle
    RequestElectronicSigningOfMultipleDocuments = Document_PrepareForSigningMultiple
    CopyDocumentLinkForPDF = 10723327
    CopyDocumentLink = 10723328
    LinkToDocumentToContactForPDF = 10723329
    LinkToDocumentToContact = 10723330
    CopyPortalLocatorLink = 10723331
    CopyPortalLocatorLinkFileFolder = 10723332
    CopyPortalLocatorLinkFile = 10723333
    Document_LinkToContact_CopyPortalLocatorLink = 10723334
    FileFolder_LinkToFolder_CopyPortalLocatorLink = 10723335
    File_LinkToFile_CopyPortalLocatorLink = 10723336
    FileDetails = 10723337
    ''' <summary>
    ''' Undefined, Undefined_Job (10724671), NoJob (10723406) and NotInUse (-1) are four separate
    ''' values.
    ''' </summary>
    Undefined = 10723338
    TaskSendToFileButton = 10723339
    TaskSendToFileTasksButton = 10723340
    TaskSendToLinkButton = 10723341
    TaskSendToEmailButton = 10723342
    TaskSendToEmailTasksButton = 10723343
    TaskSendToClipBoardButton = 10723344
    TaskSendToClipBoardTasksButton = 10723345
    TaskSendMailwithDocumentButton = 10723346
    TaskSendLinkButton = 10723347
    SendEmailByTaskPreferences = 10723348
    SendEmailByTaskPreferencesAssignedTo = 10723349
    DialogProperties = 10723350
    VarSetEdit = 10723351
    WebSignUp = 10723352
    WebSignUpDelete = 10723353
    FieldPropertiesDialog = 10723354
    AddNewWebGroup = 10723355
    DesignerAttributes = 10723356
    DeleteDesigner = 10723357
    CopyDesigner = 10723358
    PublishDesigner = 10723359
    NewField = 10723360
    Properties = 10723361
    DeleteItem = 10723362
    SetDefaultForm = 10723363
    NewDesign = 10723364
    ExportForm = 10723365
    ImportDmsformToLatestDesign = 10723366
    RemoveHistory = 10723367
    RemoveHistoryDesignerVersions = 10723368
    ViewHistoryStructure = 10723369
    RollbackHistory = 10723370
    Test_HeavyWebServiceCall = 10723371
    Test_RunFreeQuery = 10723372
    HD_DS = 10723373
    DS_HD = 10723374
    HD_DS_Validate = 10723375
    UseMeetingMode = 10723376
    AdjustItems = 10723377
    MakeAgenda = 10723378
    AdjustMeeting = 10723379
    MakeAppendix = 10723380
    MakeMinutes = 10723381
    ManageAttachments = 10723382
    GenerateMeetingDocuments = 10723383
    CreateAppendix = 10723384
    Publish = 10723385
    UpdatePublish = 10723386
    CopyToOutbox = 10723387
    CreateMinutes = 10723388
    MakeAdhocItems = 10723389
    EditDecisions = 10723390
    ChangeEndedTime = 10723391
    NavigateToDirectives = 10723392
    FinalizeMinutes = 10723393
    SendToJournal = 10723394
    ChangeResponsible = 10723395
    UpdateVotes = 10723396
    RequestAssignTags = 10723397
    Delete = 10723398
    DeleteInnerDocByMeeting = 10723399
    EmptyMeeting = 10723400
    Alerts_OnDemand = 10723401
    PublishExternal = 10723402
    Committees_OnDemand = 10723403
    Minutes_TakeOver = 10723404
    Archive = 10723405
    NoJob = 10723406
    BUTTON_SINGLE_SIGN_ON = 10723407
    BUTTON_SINGLE_SIGN_ON_MULTIPLE = 10723408
    BUTTON_SINGLE_APPROVE = 10723409
    BUTTON_SINGLE_APPROVE_MULTIPLE = 10723410
    BUTTON_SINGLE_DELETE_SIGN = 10723411
    BUTTON_SINGLE_DELETE_SIGN_MULTIPLE = 10723412
    BUTTON_SINGLE_DELETE_APPROVE = 10723413
    BUTTON_SINGLE_DELETE_APPROVE_MULTIPLE = 10723414
    BUTTON_SINGLE_CANCEL_SIGN = 10723415
    BUTTON_SINGLE_CANCEL_SIGN_MULTIPLE = 10723416
    BUTTON_SINGLE_CANCEL_APPROVE = 10723417
    BUTTON_SINGLE_CANCEL_APPROVE_MULTIPLE = 10723418
    BUTTON_LISTING_VIEW = 10723419
    BUTTON_CATEGORY_SIGNING_SIGN_AND_SEND_FINISHED = 10723420
    BUTTON_CATEGORY_SIGNING_SIGN_AND_SEND_FINISHED_MULTIPLE = 10723421
    BUTTON_CATEGORY_SIGNING_SIGN_FINISHED = 10723422
    BUTTON_CATEGORY_SIGNING_SIGN_FINISHED_MULTIPLE = 10723423
    BUTTON_CATEGORY_APPROVE_CANCEL_APPROVE = 10723424
    BUTTON_CATEGORY_APPROVE_CANCEL_APPROVE_MULTIPLE = 10723425
    BUTTON_CATEGORY_APPROVE_CANCEL_SIGNING = 10723426
    BUTTON_CATEGORY_APPROVE_CANCEL_SIGNING_MULTIPLE = 10723427
    BUTTON_CATEGORY_APPROVE_SIGN_AND_SEND_FINISHED = 10723428
    BUTTON_CATEGORY_APPROVE_SIGN_AND_SEND_FINISHED_MULTIPLE = 10723429
    BUTTON_CATEGORY_APPROVE_SIGN_FINISHED = 10723430
    BUTTON_CATEGORY_APPROVE_SIGN_FINISHED_MULTIPLE = 10723431
    BUTTON_CATEGORY_DELETE_SIGN_SIGN_AGAIN = 10723432
    BUTTON_CATEGORY_DELETE_SIGN_SIGN_AGAIN_MULTIPLE = 10723433
    BUTTON_CATEGORY_DELETE_SIGN_CANCEL_APPROVE = 10723434
    BUTTON_CATEGORY_DELETE_SIGN_CANCEL_APPROVE_MULTIPLE = 10723435
    BUTTON_CATEGORY_DELETE_SIGN_CANCEL_SIGNING = 10723436
    BUTTON_CATEGORY_DELETE_SIGN_CANCEL_SIGNING_MULTIPLE = 10723437
    BUTTON_CATEGORY_DELETE_APPROVE_APPROVE_AGAIN = 10723438
    BUTTON_CATEGORY_DELETE_APPROVE_APPROVE_AGAIN_MULTIPLE = 10723439
    BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_APPROVE = 10723440
    BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_APPROVE_MULTIPLE = 10723441
    ''' <summary>
    ''' MOVE_DOCUMENT sits among the BUTTON_CATEGORY members, so their numbers are not one unbroken
    ''' run.
    ''' </summary>
    MOVE_DOCUMENT = 10723442
    BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_SIGNING = 10723443
    BUTTON_CATEGORY_DELETE_APPROVE_CANCEL_SIGNING_MULTIPLE = 10723444
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_DELETE_SIGN = 10723445
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_DELETE_SIGN_MULTIPLE = 10723446
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_APPROVE = 10723447
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_APPROVE_MULTIPLE = 10723448
    DOCUMENT_DELETE_MULTI = 10723449
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_SIGNING = 10723450
    BUTTON_CATEGORY_CANCEL_SIGN_CANCEL_SIGNING_MULTIPLE = 10723451
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_DELETE_APPROVE = 10723452
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_DELETE_APPROVE_MULTIPLE = 10723453
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_APPROVE = 10723454
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_APPROVE_MULTIPLE = 10723455
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_SIGNING = 10723456
    BUTTON_CATEGORY_CANCEL_APPROVE_CANCEL_SIGNING_MULTIPLE = 10723457
    DOCUMENT_COPY_MULTI = 10723458
    BUTTON_SINGLE_FORWARD = 10723459
    BUTTON_SINGLE_FORWARD_MULTIPLE = 10723460
    Agenda_CaseManagement_TransferToInbox = 10723461
    Agenda_CaseManagement_EditDocumentInOffice = 10723462
    Agenda_CaseManagement_EditDocumentInGartaNia = 10723463
    Agenda_Committees_CopyItemsToOtherCommittee = 10723464
    Agenda_Inbox_TransferToCaseManagement = 10723465
    Agenda_Agenda_EditDecisionDocumentInOffice = 10723466
    Agenda_Agenda_EditDecisionDocumentInGartaNia = 10723467
    Agenda_Agenda_AtDesktop = 10723468
    Agenda_Agenda_EnterDecisions = 10723469
    CreateDocumentFromTemplateReference = 10723470
    ViewReferencedTemplate = 10723471
    OpenDocument = 10723472
    OpenDocumentWith = 10723473
    CheckOutDocument = 10723474
    CheckinDocument = 10723475
    ForceCheckInDocument = 10723476
    UndoCheckoutDocument = 10723477
    UndoCheckoutDocumentOfAnotherUser = 10723478
    DeleteDocumentFromFolder = 10723479
    DeleteObjects = 10723480
    DeleteMenuItemBookmark = 10723481
    DeleteFavouriteContent = 10723482
    RemovePDFPassword = 10723483
    SaveDocumentLinkInClipboard = 10723484
    SaveDocumentLinkToFile = 10723485
    SendLinkToDocumentByEmail = 10723486
    SendLinkToDocumentUsingTemplate = 10723487
    SendLinkToDocumentWithGartaNiaReader = 10723488
    SendLinkToDocumentWithGartaNiaReaderUsingTemplate = 10723489
    CopySelectionToClipboard = 10723490
    CopySelectionToClipboardUsingTemplate = 10723491
    SendDocumentURLToContact = 10723492
    CopyNodeReference = 10723493
    CustomSendToShortcut = 10723494
    CustomSendToMultipleShortcuts = 10723495
    SaveDocumentToFile = 10723496
    SaveDocumentToFileUsingTemplate = 10723497
    SaveDocumentToEmail = 10723498
    SaveDocumentToEmailUsingTemplate = 10723499
    SendToEmailUsingTemplate = 10723500
    SendToMultipleEmailOutputChannelsUsingTemplate = 10723501
    SaveDocumentToClipboard = 10723502
    SaveDocumentToClipboardUsingTemplate = 10723503
    SendDocumentToProcess = 10723504
    SendDocumentToMultipleProcesses = 10723505
    PrintDocument = 10723506
    PrintDocumentUsingPrintSet = 10723507
    CreateLinkToDocument = 10723508
    CustomSendToDocument = 10723509
    CustomSendToMultipleDocuments = 10723510
    PrepareSigningDocument = 10723511
    PrepareSigningMultipleDocuments = 10723512
    SavePDFToFile = 10723513
    SavePDFToFileUsingTemplate = 10723514
    SavePDFToEmail = 10723515
    SavePDFToEmailUsingTemplate = 10723516
    SavePDFToClipboard = 10723517
    SavePDFToClipboardUsingTemplate = 10723518
    SendPDFToProcess = 10723519
    SendPDFToMultipleProcesses = 10723520
    RepublishExternal = 10723521
    UnpublishExternal = 10723522
    StartDocumentFlow = 10723523
    ViewDocumentActions = 10723524
    ShowActiveDocumentVersion = 10723525
    ShowActiveDocumentActionVersion = 10723526
    GetDocumentVersionsList = 10723527
    AddFavouriteContentItem = 10723528
    AddFavouriteContentItemByKeyPhrase = 10723529
    AddItemToClipboard = 10723530
    AddContentToClipboard = 10723531
    SetItemToClipboard = 10723532
    SetContentToClipboard = 10723533
    CopyItems = 10723534
    CutItems = 10723535
    PasteItemsFromClipboard = 10723536
    PasteAsReferenceFromClipboard = 10723537
    ChangeDocumentListStatus = 10723538
    ChangeObjectStatus = 10723539
    LockDocument = 10723540
    LockObject = 10723541
    UnlockDocument = 10723542
    UnlockObject = 10723543
    CensorDocument = 10723544
    ShowActiveDocumentActionPdfVersion = 10723545
    ShowActiveDocumentPdfVersion = 10723546
    CopyNode = 10723547
    CopyNewDocumentOnly = 10723548
    CopyNodeToPdf = 10723549
    CopyNewDocumentOnlyToPdf = 10723550
    MoveDocumentStep1 = 10723551
    MoveObjectsStep1 = 10723552
    InsertNewDocumentShortcutStep1 = 10723553
    MoveLocationRefInsertNewDocumentStep1 = 10723554
    GetShortcutLocations = 10723555
    AddNotification = 10723556
    GetNotificationList = 10723557
    ShowNoteList = 10723558
    EditThumbnail = 10723559
    ConvertDocumentActionToOffice2007 = 10723560
    BatchConvertDocumentActionToOffice2007 = 10723561
    GetPermissions = 10723562
    ArchiveDocumentsToZipToFileLocate = 10723563
    ArchiveHierarchyToZipToFileLocate = 10723564
    ArchiveDocumentsToZipToEmailLocate = 10723565
    ArchiveHierarchyToZipToEmailLocate = 10723566
    ArchiveDocumentsToZipToClipboardLocate = 10723567
    ArchiveHierarchyToZipToClipboardLocate = 10723568
    ArchiveDocumentsToZipToProcessLocate = 10723569
    ArchiveHierarchyToZipToProcessLocate = 10723570
    CreateMeeting = 10723571
    CreateOutlookTask = 10723572
    ChangeDocumentType = 10723573
    ChangeObjectType = 10723574
    ExecuteReport = 10723575
    ExecuteCustomButtonScript = 10723576
    ExecuteWorkflow = 10723577
    ShowWFLog = 10723578
    GetPermissionList = 10723579
    GetRolesForItem = 10723580
    GetSystemInformation = 10723581
    ViewDocumentLog = 10723582
    GetPermissionLog = 10723583
    UseAsSource = 10723584
    ShowSubscriptions = 10723585
    OpenNodeForDocument = 10723586
    DeleteFromJournal = 10723587
    ComposePDF = 10723588
    ShowSpecificVersion = 10723589
    ''' <summary>
    ''' A strict test between adjacent bounds 10723590 and 10723591 matches nothing.
    ''' </summary>
    SearchResultViewListFirst = 10723590
    SearchResultViewListLast = 10723591
    PivotTableViewsViewFirst = 10723592
    PivotTableViewsViewLast = 10723593
    SearchCriteriaViewFirst = 10723594
    SearchCriteriaViewLast = 10723595
    SearchViewFirst = 10723596
    SearchViewLast = 10723597
    DocumentTemplateFirst = 10723598
    DocumentTemplateLast = 10723599
    MailMergesFirst = 10723600
    MailMergesLast = 10723601
    ''' <summary>
    ''' These two are declared as DocumentType bounds, spanning 10015000 to 10015999.
    ''' </summary>
    DocumentTypeFirst = DocumentType_First
    DocumentTypeLast = DocumentType_Last
    ProfileGroupFirst = 10723604
    ProfileGroupLast = 10723605
    FileRetentionSchemeTypeFirst = 10723606
    FileRetentionSchemeTypeLast = 10723607
    WorkflowViewFirst = 10723608
    WorkflowViewLast = 10723609
    MetadataSetFirst = 10723610
    MetadataSetLast = 10723611
    DocumentTypeGroupFirst = 10723612
    DocumentTypeGroupLast = 10723613
    MetadataSetGroupFirst = 10723614
    MetadataSetGroupLast = 10723615
    MetadataCardFirst = 10723616
    MetadataCardLast = 10723617
    MetadataSetGroupTypeFirst = 10723618
    MetadataSetGroupTypeLast = 10723619
    DocumentTypeGroupTypeFirst = 10723620
    DocumentTypeGroupTypeLast = 10723621
    RetentionPolicyFirst = 10723622
    RetentionPolicyLast = 10723623
    SubareaFirst = 10723624
    SubareaLast = 10723625
    SubareaSelectRecordFirst = 10723626
    SubareaSelectRecordLast = 10723627
    UserOutOfOfficeFirst = 10723628
    UserOutOfOfficeLast = 10723629
    DataEntryFormFirst = 10723630
    DataEntryFormLast = 10723631
    DataEntryTemplateFirst = 10723632
    DataEntryTemplateLast = 10723633
    ''' <summary>
    ''' These two are declared as RuntimeMFRule bounds, spanning 10707000 to 10707999.
    ''' </summary>
    RuntimeMfRuleFirst = RuntimeMFRule_First
    RuntimeMfRuleLast = RuntimeMFRule_Last
    TemplatePackageFirst = 10723636
    TemplatePackageLast = 10723637
    ProfilePackageFirst = 10723638
    ProfilePackageLast = 10723639
    GeneratedXMLMetadataStructureDefinitionFirst = 10723640
    GeneratedXMLMetadataStructureDefinitionLast = 10723641
    MailMergeWizardFirst = 10723642
    MailMergeWizardLast = 10723643
    ProjectGroupFirst = 10723644
    ProjectGroupLast = 10723645
    ProjectViewFirst = 10723646
    ProjectViewLast = 10723647
    DocumentTypeFolderFirst = 10723648
    DocumentTypeFolderLast = 10723649
    ProjectExplorerViewFirst = 10723650
    ProjectExplorerViewLast = 10723651
    ProjectGroupTypeFirst = 10723652
    ProjectGroupTypeLast = 10723653
    ManualCommissionFolderFirst = 10723654
    ManualCommissionFolderLast = 10723655
    SchemeWithManualCommissionReferenceFirst = 10723656
    SchemeWithManualCommissionReferenceLast = 10723657
    ManualCommissionReferenceFirst = 10723658
    ManualCommissionReferenceLast = 10723659
    CPRPersonRegisterFirst = 10723660
    CPRPersonRegisterLast = 10723661
    UnitOfMeasurementFirst = 10723662
    UnitOfMeasurementLast = 10723663
    DocumentTypeGroupFolderFirst = 10723664
    DocumentTypeGroupFolderLast = 10723665
    WorkplaceFirst = 10723666
    WorkplaceLast = 10723667
    APIApplicationSave = APIApplication_Save
    APIApplicationDelete = APIApplication_Delete
    APIApplicationLoadById = APIApplication_LoadById
    APIApplicationLoadAll = APIApplication_LoadAll
    APIUserSave = APIUser_Save
    APIUserDelete = APIUser_Delete
    APIUserLoadByUserIdandApplicationId = 10723674
    APIUserLoadAll = APIUser_LoadAll
    Activity_LoadActivitiesByFiletId = 10723676
    ''' <summary>
    ''' AddressFormatSave through AddressFormat_CheckName take eight-digit values, outside the
    ''' seven-digit AddressFormat bounds.
    ''' </summary>
    AddressFormatSave = 10723677
    AddressFormat_LoadById = 10723678
    AddressFormat_LoadAll = 10723679
    AddressFormat_InUse = 10723680
    AddressFormat_CheckName = 10723681
    AddressFormatDel = 10723682
    AddressFormatCountry_Del = 10723683
    AddressFormatCountry_LoadbyFormat = 10723684
    AddressTypeLoadAll = AddressType_LoadAll
    AddressTypeSave = AddressType_Save
    AddressTypeSaveList = 10723687
    AddressTypeDel = 10723688
    AddressTypeCheckNameLoad = 10723689
    AddressType_CheckOutlookTypeLoad = 10723690
    AddressTypeInUse = 10723691
    AgendaAnnotatedDocument_DeleteByMeeting = 10723692
    GartaNia_Fundamentals_Provider_AgendaAttachment_Save = 10723693
    GartaNia_Fundamentals_Provider_AgendaAttachment_Delete = 10723694
    GartaNia_Fundamentals_Provider_AgendaAttachment_DeleteEntirely = 10723695
    GartaNia_Fundamentals_Provider_AgendaAttachment_SaveSorting = 10723696
    GartaNia_Fundamentals_Provider_AgendaAttachment_SaveSortingList = 10723697
    GartaNia_Fundamentals_Provider_AgendaAttachment_LoadById = 10723698
    GartaNia_Fundamentals_Provider_AgendaAttachment_LoadByAgendaItemId = 10723699
    GartaNia_Fundamentals_Provider_AgendaAttachment_UpdateAttachments = 10723700
    GartaNia_Fundamentals_Provider_AgendaAttachment_UpdateAttachmentToTheLatestVersion = 10723701
    GartaNia_Fundamentals_Provider_AgendaAttachment_CreateAttachment = 10723702
    GartaNia_Fundamentals_Provider_AgendaAttachment_SaveTitle = 10723703
    GartaNia_Fundamentals_Provider_AgendaFunction_LoadAll = 10723704
    GartaNia_Fundamentals_Provider_AgendaFunction_Save = 10723705
    GartaNia_Fundamentals_Provider_AgendaFunction_Delete = 10723706
    GartaNia_Fundamentals_Provider_AgendaFunction_InUse = 10723707
    GartaNia_Fundamentals_Provider_AgendaFunction_CheckName = 10723708
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_Save = 10723709
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_Delete = 10723710
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_DeleteEntirely = 10723711
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_DeleteEntirelyByMeetingId = 10723712
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadById = 10723713
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadFilteredByMeetingId = 10723714
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_LoadByMeetingId = 10723715
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_CreateAgendaDocument = 10723716
    GartaNia_Fundamentals_Provider_AgendaGeneratedDocument_CreateAllDecisionsPdf = 10723717
    ''' <summary>
    ''' These twelve Agenda_Meeting aliases skip 10723718 to 10723729.
    ''' </summary>
    AgendaMeetingSave = Agenda_MeetingSave
    AgendaMeetingSaveStatus = Agenda_MeetingSaveStatus
    AgendaMeetingDelete = Agenda_MeetingDelete
    AgendaMeetingLoadAll = Agenda_MeetingLoadAll
    AgendaMeetingLoadUpcoming = Agenda_MeetingLoadUpcoming
    AgendaMeetingLoadCompleted = Agenda_MeetingLoadCompleted
    AgendaMeetingLoadYearsByCommitteeId = Agenda_Meeting_LoadYearsByCommitteeId
    AgendaMeetingLoadByCommitteeId = Agenda_Meeting_LoadByCommitteeId
    AgendaMeetingLoadByCommitteeIdWithInternalPublishData = Agenda_Meeting_LoadByCommitteeIdWithInternalPublishData
    AgendaMeetingLoadByCommitteeAndYear = Agenda_Meeting_LoadByCommitteeAndYear
    AgendaMeetingLoadById = Agenda_MeetingLoadById
    AgendaMeetingLoadAvailableForAgendaItemMovement = Agenda_MeetingLoadAvailableForAgendaItemMovement
    AgendaGenerateInternalPublishedDocumentUpdatedAlerts = 10723730
    AgendaMeetingUpdateExternalPublishState = Agenda_Meeting_UpdateExternalPublishState
    AgendaMeetingCopyExternalPdfFilesAndAttachments = Agenda_Meeting_CopyExternalPdfFilesAndAttachments
    AgendaMeetingUpdateFirstPublishState = 10723733
    AgendaMeetingMemberSave = Agenda_MeetingMemberSave
    AgendaMeetingMemberSaveList = Agenda_MeetingMemberSaveList
    AgendaMeetingMemberLoadByMeetingId = Agenda_MeetingMemberLoadByMeetingId
    AgendaMeetingMemberDelete = Agenda_MeetingMemberDelete
    AgendaNoteSave = AgendaNote_Save
    AgendaNoteDelete = AgendaNote_Delete
    AgendaNoteLoadByParentId = 10723740
    AgendaCommitteeDelete = Agenda_CommitteeDelete
    AgendaCommitteeSave = Agenda_CommitteeSave
    AgendaCommitteeLoadById = Agenda_CommitteeLoadById
    AgendaCommitteeCheckName = Agenda_CommitteeCheckName
    AgendaCommitteeUpdateName = Agenda_CommitteeUpdateName
    AgendaCommitteeLoadAll = Agenda_CommitteeLoadAll
    AgendaCommitteeLoadAllAllowed = Agenda_CommitteeLoadAllAllowed
    AgendaCommitteeRepublishExternally = 10723748
    AgendaCommitteeRecreateExternalFoldersStructure = Agenda_Committee_RecreateExternalFoldersStructure
    AgendaCommitteeGenerateAndSaveExternalHtmlFile = Agenda_Committee_GenerateAndSaveExternalHtmlFile
    AgendaCommitteeMemberLoadByCommitteeId = Agenda_CommitteeMemberLoadByCommitteeId
    AgendaCommitteeMemberSave = Agenda_CommitteeMemberSave
    AgendaCommitteeMemberDelete = Agenda_CommitteeMemberDelete
    AgendaCommitteeMemberSaveSorting = Agenda_CommitteeMemberSaveSorting
    ''' <summary>
    ''' This member has its own number, 10723755, unlike the Agenda_CommitteeMember aliases around
    ''' it.
    ''' </summary>
    AgendaCommitteeMemberSaveSorting_All = 10723755
    AgendaFolderDelete = Agenda_FolderDelete
    AgendaFolderSave = Agenda_FolderSave
    AgendaFolderLoadById = Agenda_FolderLoadById
    AgendaFolderCheckNameAvailability = 10723759
    AgendaFolderUpdateName = Agenda_FolderUpdateName
    AgendaFolderSortAlphabetically = Agenda_FolderSortAlphabetically
    AgendaFolderSortMoveUp = Agenda_FolderSortMoveUp
    AgendaFolderSortMoveDown = Agenda_FolderSortMoveDown
    AlertDelete = Alert_Delete
    AlertDeleteExpiredAlerts = Alert_DeleteExpiredAlerts
    AlertDeleteAlertsByEvent = Alert_DeleteAlertsByEvent
    AlertDeleteAlertsByEventAndUser = Alert_DeleteAlertsByEventAndUser
    AlertSave = Alert_Save
    AlertGetAlerts = 10723769
    AlertGetActiveAlertsCount = Alert_GetActiveAlertsCount
    AlertGetActiveDesktopAlertsCount = Alert_GetActiveDesktopAlertsCount
    AlertLoadById = Alert_LoadById
    AlertLoadNew = Alert_LoadNew
    AlertLoadActiveDesktopAlerts = 10723774
    AlertLoadActiveMobileAlert = 10723775
    AlertLoadForAlertExplorer = Alert_LoadForAlertExplorer
    AlertLoadNextForAlertExplorer = Alert_LoadNextForAlertExplorer
    AlertLoadActive = Alert_LoadActive
    AlertLoadSnoozed = Alert_LoadSnoozed
    AlertLoadCompleted = Alert_LoadCompleted
    AlertLoadByEventAndUser = Alert_LoadByEventAndUser
    AlertPin = Alert_Pin
    AlertUnpin = Alert_Unpin
    AlertComplete = Alert_Complete
    AlertCompleteGroup = Alert_CompleteGroup
    AlertReactivate = Alert_Reactivate
    AlertSnooze = Alert_Snooze
    AlertMarkDesktopAsViewed = 10723788
    AlertMarkDesktopGroupAsViewed = 10723789
    AlertMarkMobileAsViewed = 10723790
    AlertMarkGroupAsRead = Alert_MarkGroupAsRead
    AlertDeleteObsoleteWarningsForPasswordExpiration = 10723792
    LoadArchiveFolders = 10723793
    Archiving_Period_Delete = 10723794
    Archiving_Period_LoadAll = 10723795
    Archiving_Period_LoadAllStatistics = 10723796
    Archiving_Period_LoadActivePeriod = 10723797
    Archiving_Period_LoadById = 10723798
    Archiving_Period_Save = 10723799
    Archiving_Period_ValidatePeriodNew = 10723800
    Archiving_Period_SetApprovedState = 10723801
    Archiving_Period_SetDeleteStatusByPeriod = 10723802
    Archiving_PeriodDocument_SaveAs = 10723803
    Archiving_PeriodDocument_UploadConvertedDocumentContent = 10723804
    Archiving_PeriodDocument_DownloadConvertedDocument = 10723805
    Archiving_PeriodDocument_DownloadConvertedDocumentContent = 10723806
    Archiving_PeriodDocument_DeleteConvertedDocument = 10723807
    Archiving_PeriodDocument_LoadDocumentsByState = 10723808
    Archiving_PeriodDocument_LoadYearsByPeriodId = 10723809
    Archiving_PeriodDocument_LoadMonthByPeriodIdYear = 10723810
    Archiving_PeriodDocument_LoadDayByPeriodIdYearMonth = 10723811
    Archiving_PeriodDocument_LoadByDate = 10723812
    LoadAutomaticDiscardingFolder = 10723813
    WebService_AutomaticDiscardingCode_LoadAll = 10723814
    WebService_AutomaticDiscardingCode_Save = 10723815
    WebService_AutomaticDiscardingCode_Delete = 10723816
    WebService_AutomaticDiscardingCode_InUse = 10723817
    WebService_AutomaticDiscardingCode_LoadDocumentDateCode = 10723818
    WebService_AutomaticDiscardingCode_CheckName = 10723819
    WebService_AutomaticDiscardingCode_CalculateItemsForDeletingFromDiscardingRecycleBin = 10723820
    WebService_AutomaticDiscardingCode_GetDiscardingDate = 10723821
    LoadAllCaseArchiveMappings = 10723822
    CheckCaseArchiveMappingName = 10723823
    SaveCaseArchiveMapping = 10723824
    LoadCaseArchiveMappingById = 10723825
    DeleteCaseArchiveMapping = 10723826
    GetDocumentFolderList = 10723827
    WebService_Check_CheckSpeedIndexIsStarted = 10723828
    WebService_Check_CheckWebService = 10723829
    LoadByIdCompanyPart = 10723830
    GetAllCompanyPart = 10723831
    LoadCompanyPersonRelationsByPersonId = 10723832
    LoadCompanyPersonRelationsByCompanyId = 10723833
    GetPrimaryCompanyRelationName = 10723834
    WebService_ComposePdfOutputTab_Save = 10723835
    WebService_ComposePdfOutputTab_Delete = 10723836
    WebService_ComposePdfOutputTab_LoadAll = 10723837
    WebService_ComposePdfOutputTab_CheckName = 10723838
    WebService_ComposePdfOutputTab_SaveSorting = 10723839
    WebService_ComposePdfOutputTab_SaveList = 10723840
    WebService_Configuration_Save = 10723841
    WebService_Configuration_LoadConfigurationByType = 10723842
    WebService_Configuration_LoadAll = 10723843
    WebService_Configuration_LoadAllWithoutSharedCasheObject = 10723844
    ''' <summary>
    ''' These ten Contact aliases skip 10723845 to 10723854.
    ''' </summary>
    ContactCheckName = Contact_CheckName
    ContactLoadById = Contact_LoadById
    ContactLoadByName = Contact_LoadByName
    ContactLoadByAccount = Contact_LoadByAccount
    ContactLoadByContactTypeIdLastEdited = Contact_LoadByContactTypeIdLastEdited
    ContactLoadPersonsByCompanyId = Contact_LoadPersonsByCompanyId
    ContactLoadPersonsByCompanyIdList = Contact_LoadPersonsByCompanyIdList
    ContactLoadCompaniesByPersonId = Contact_LoadCompaniesByPersonId
    ContactLoadRelatedPersonsByCompanyId = Contact_LoadRelatedPersonsByCompanyId
    ContactLoadByContactTypeId = Contact_LoadByContactTypeId
    LoadStandaloneContactsByContactTypeId = 10723855
    ContactLoadChildContactsByParentIds = Contact_LoadChildContactsByParentIds
    LoadPartsByContactTypeId = 10723857
    ContactSave = Contact_Save
    ContactDelete = Contact_Delete
    DisableContact = 10723860
    EnableContact = 10723861
    ContactMultipleDelete = Contact_MultipleDelete
    ContactCreateFromAddressShortcut = 10723863
    ContactCreateFromAddress_LocationsShortcut = 10723864
    ContactCreateFromAsset_LocationsShortcut = 10723865
    ContactRemoveShortcut = Contact_RemoveShortcut
    ContactMove = Contact_Move
    ContactSearch = Contact_Search
    ContactSearchCompanyWithPersons = Contact_SearchCompanyWithPersons
    ContactLoadPartsByParent = Contact_LoadPartsByParent
    ContactLoadChildrenForExplorer = Contact_LoadChildrenForExplorer
    ContactLoadFiltered = Contact_LoadFiltered
    ContactInUse = Contact_InUse
    ContactCheckAccount = Contact_CheckAccount
    ContactCheckCVR = Contact_CheckCVR
    ContactCheckPNumber = Contact_CheckPNumber
    ContactMerge = 10723877
    EnablePrimaryContact = 10723878
    DisablePrimaryContact = 10723879
    GetFirstLetters = 10723880
    ContactLoadPartsCountByContactTypeId = Contact_LoadPartsCountByContactTypeId
    ContactLoadPrimaryPersonByCompanyId = Contact_LoadPrimaryPersonByCompanyId
    ContactLoadPrimaryCompanyByPersonId = Contact_LoadPrimaryCompanyByPersonId
    LoadListIdsByContactId = 10723884
    LoadContactsByIds = 10723885
    LoadAllReferences = 10723886
    AttachPersonToCompany = 10723887
    AttachCompanyToPerson = 10723888
    DeleteCompanyPersonRelation = 10723889
    UpdateParentCompanies = 10723890
    UpdateRelatedPersons = 10723891
    LoadByCVR = 10723892
    LoadAllVendors = 10723893
    LoadShortcutsByContactTypeId = 10723894
    LoadShortcutsByContactId = 10723895
    SaveCpr = 10723896
    LoadCpr = 10723897
    CheckCpr = 10723898
    LoadContactByCpr = 10723899
    LoadContactByCprCvr = 10723900
    GetDistributionArchiveLocation = 10723901
    GetDistributionArchiveLocations = 10723902
    LoadRecentUsedContacts = 10723903
    SaveRecentUsedContact = 10723904
    LoadContactBySynchronizeSourceAndId = 10723905
    LoadNextContactsBySynchronizeSource = 10723906
    LoadContactByIdWithColumnView = 10723907
    LoadContactsByEmail = 10723908
    CheckContactExclusionName = 10723909
    DeleteContactExclusion = 10723910
    LoadAllContactExclusion = 10723911
    LoadContactExclusionById = 10723912
    SaveContactExclusion = 10723913
    DeleteContactPosition = 10723914
    LoadAllContactPosition = 10723915
    LoadContactPositionById = 10723916
    SaveContactPosition = 10723917
    CheckContactPositionPosition = 10723918
    CheckContactPosition = 10723919
    LoadAllContactType = 10723920
    LoadAllInUseContactType = 10723921
    SaveContactType = 10723922
    CheckContactTypeName = 10723923
    CheckContactType = 10723924
    DeleteContactType = 10723925
    LoadAllReferencedContactType = 10723926
    ConversationV2_Command_Save = 10723927
    ConversationV2_Command_UpdateMentionedUsersIDs = 10723928
    ConversationV2_Command_LoadByParent = 10723929
    ConversationV2_Command_LoadByParentAndPaging = 10723930
    CopyCutPaste_Command_Paste_Shortcut = 10723931
    CheckCountry = 10723932
    SaveCountry = 10723933
    DeleteCountry = 10723934
    LoadCountryById = 10723935
    LoadAllCountry = 10723936
    CheckCountryName = 10723937
    SaveCountryAlias = 10723938
    DeleteCountryAlias = 10723939
    LoadCountryAliasByCountryId = 10723940
    Currency_Command_Delete = 10723941
    Currency_Command_Disable = 10723942
    Currency_Command_LoadAll = 10723943
    Currency_Command_LoadById = 10723944
    Currency_Command_Save = 10723945
    Currency_Command_CodeExists = 10723946
    Currency_Command_CheckCode = 10723947
    Currency_CurrencyRate_Command_Delete = 10723948
    Currency_CurrencyRate_Command_Disable = 10723949
    Currency_CurrencyRate_Command_LoadByCurrencyIdAndDate = 10723950
    Currency_CurrencyRate_Command_LoadByCurrencyId = 10723951
    Currency_CurrencyRate_Command_LoadByDate = 10723952
    Currency_CurrencyRate_Command_LoadById = 10723953
    Currency_CurrencyRate_Command_Save = 10723954
    CustomImage_Command_Delete = 10723955
    CustomImage_Command_Save = 10723956
    CustomImage_Command_LoadById = 10723957
    CustomSendTo_Command_Delete = 10723958
    CustomSendTo_Command_LoadAll = 10723959
    CustomSendTo_Command_LoadByTypeId = 10723960
    CustomSendTo_Command_Save = 10723961
    CustomSendTo_Command_LoadAllByCurrentUserId = 10723962
    CustomTimePeriod_Command_LoadAll = 10723963
    CustomTimePeriod_Command_Save = 10723964
    CustomTimePeriod_Command_Delete = 10723965
    CustomTimePeriod_Command_LoadByName = 10723966
    CustomTimePeriod_Command_LoadById = 10723967
    CustomTimePeriod_Command_CheckName = 10723968
    Insert_DBUpdateTrack_10706001 = 10723969
    Exist_DBUpdateTrack_10706002 = 10723970
    Load_DatabaseConnections_10611003 = 10723971
    Save_DatabaseConnection_10611001 = 10723972
    Load_DatabaseConnections_10611002 = 10723973
    Delete_DatabaseConnection_10611005 = 10723974
    TestConnection_10611004 = 10723975
    ExecuteQuery_10611006 = 10723976
    GetSettingsInfo_10319002 = 10723977
    Load_Diagnostics_10076001 = 10723978
    Save_DigitalPostAttachment_10714001 = 10723979
    Load_DigitalPostAttachment_10714002 = 10723980
    Save_DigitalPostLog_10713001 = 10723981
    FindDigitalPostMessagesByDocumentId = 10723982
    RetryMessage = 10723983
    RetryShipmentMessages = 10723984
    SaveMessage = 10723985
    DeleteMessage = 10723986
    LoadMessagesByEmptyBusinessReceipts = 10723987
    UpdateMessageBusinessReceiptState = 10723988
    LoadMessagesByShipmentId = 10723989
    LoadMessageById = 10723990
    Load_DigitalPostReceivedMessages_10718002 = 10723991
    Retry_DigitalPostFailedMessages_10718003 = 10723992
    Load_DigitalPostReceiverSystems_10717001 = 10723993
    Save_DigitalPostReceiverSystem_10717002 = 10723994
    Load_DigitalPostReceiverSystem_10717003 = 10723995
    Delete_DigitalPostReceiverSystem_10717004 = 10723996
    CheckName_DigitalPostReceiverSystem_10717006 = 10723997
    Load_DigitalPostSenderSystems_10716001 = 10723998
    Save_DigitalPostSenderSystem_10716002 = 10723999
    Load_DigitalPostSenderSystem_10716003 = 10724000
    Delete_DigitalPostSenderSystem_10716004 = 10724001
    CheckName_DigitalPostSenderSystem_10716006 = 10724002
    MarkShipmentsAsCompleted = 10724003
    SaveShipment = 10724004
    GetShipmentSummary = 10724005
    LoadSearchQuery = 10724006
    LoadShipmentById = 10724007
    FindDigitalPostShipmentsByDocumentId = 10724008
    LoadDigitalPostShipmentsByStatus = 10724009
    WebServiceCopy = 10724010
    WebServiceCopyTemplate = 10724011
    EmptyRecycleBinDoc = 10724012
    EmptyRecycleBinDocConcurrently = 10724013
    GetPathListForEmptyRecycleBinDocConcurrently = 10724014
    EmptyTemplateRecycleBinDoc = 10724015
    WebServiceRestoreDocument = 10724016
    ServerCacheDocumentSave = 10724017
    ServerCacheMRUUpdate = 10724018
    ServerCacheMarkDocumentAsViewed = 10724019
    ServerCacheMarkDocumentAsViewedByUser = 10724020
    GetDocumentContent = 10724021
    GetDocumentImage = 10724022
    SearchRetriveGetDocument = 10724023
    SearchRetriveGetDocumentImageDataPath = 10724024
    GetSearchDataCompleteById = 10724025
    LoadDocumentsByNumber = 10724026
    LoadDocumentByNumber = 10724027
    LoadDocumentById = 10724028
    LoadByIdWithSearchData = 10724029
    LoadWordDocuments = 10724030
    SaveDocumentHtmlVersion = 10724031
    SaveDocumentPdfVersion = 10724032
    DoCheckOut = 10724033
    SaveCheckOutInfo = 10724034
    SaveCheckOutPath = 10724035
    UndoCheckOut = 10724036
    DeleteDocument = 10724037
    DeletePermanentlyDocument = 10724038
    ServerDoCheckIn = 10724039
    PublishDocumentByUser = 10724040
    ShowDraft = 10724041
    ShowActive = 10724042
    CopyActiveVersion = 10724043
    CopyLatestVersion = 10724044
    ShowActiveReadOnly = 10724045
    ShowActiveAsPdf = 10724046
    ServerCacheShowDocumentActiveAsTif = 10724047
    CreateDocumentFromUploadFileServer = 10724048
    DocumentImportCreateFromEmailAttachment = 10724049
    DocumentImportCreateFromOfficeFile = 10724050
    CreateExternalDocumentLink = 10724051
    CreateDocumentFromTemplateServer = 10724052
    CreateDecisionDocumentFromTemplate = 10724053
    CreateDecisionDocumentFromFile = 10724054
    CreateDocumentRegistration = 10724055
    CreateTemplateFromFileServer = 10724056
    DocumentCreateCreatedInOffline = 10724057
    WebServiceDocumentInUse = 10724058
    IsTemplateUsedInFileTypes = 10724059
    IsTemplateUsedInAgendaCommittee = 10724060
    GetDocumentListFromIdList = 10724061
    LoadAllOnlineDocumentsInFile = 10724062
    LoadAllMarkedOfflineInFile = 10724063
    DocumentExistsInDocumentStore = 10724064
    DocumentExistsInDocumentStoreUrl = 10724065
    LoadUserEntryIds = 10724066
    LoadFromDocumentListByFileId = 10724067
    ExistDocumentByEntryId = 10724068
    IsCreatedInDocumentStore = 10724069
    WebServiceDocumentMove = 10724070
    MoveTemplate = 10724071
    GetDocumentAttachmentsCount = 10724072
    GetIsDocumentDeleted = 10724073
    GetIsDocumentDeletedMultiple = 10724074
    GetDocumentsByCheckBox = 10724075
    UpdateAllMarked = 10724076
    LoadTemplatesByParentId = 10724077
    LoadReportTemplatesByFileTypeId = 10724078
    LoadRelatedTemplatesByFileTypeId = 10724079
    LoadRelatedTemplates = 10724080
    LoadAllRelatedTemplates = 10724081
    LoadFavouriteTemplates = 10724082
    LoadTemplateByTitle = 10724083
    ServerCacheSavePDFForVersion = 10724084
    ServerCacheGetPDFForVersion = 10724085
    ServerCacheGetPDFForVersionDSPath = 10724086
    IsConvertedToPdf = 10724087
    ArchiveToZip = 10724088
    ConvertToOffice2007 = 10724089
    LoadDocumentsForUpdate = 10724090
    LoadNativeDocuments = 10724091
    LoadDeletedNativeDocuments = 10724092
    LoadDeletedAgendaItems = 10724093
    LoadStreamDocumentsByParent = 10724094
    LoadDocumentListWebPartDocumentsByParent = 10724095
    LoadCheckedOutFromWebClient = 10724096
    LoadByWebCommentAttachmentId = 10724097
    LoadByOneDriveIds = 10724098
    LoadDocumentListByDocumentIds = 10724099
    SaveDocumentExtension = 10724100
    SaveDocumentStatus = 10724101
    VerifyPhraseMergeOptions = 10724102
    CopyThumbnailsAndPreviewsToHomeDirectory = 10724103
    CopyThumbnailsToHomeDirectory = 10724104
    CopyPreviewsToHomeDirectory = 10724105
    DeleteThumbnailsFromHomeDirectory = 10724106
    GetThumbnailPathList = 10724107
    GetPreviewPathList = 10724108
    DocumentDeleteAllVersions = Document_DeleteAllVersions
    SaveDocumentsStatus = 10724110
    ChangeDocumentUseAsSource = 10724111
    Lock = 10724112
    UnLock = 10724113
    LockMultiple = 10724114
    UnlockMultiple = 10724115
    ChangeDocumentTypeMultiple = 10724116
    ShowActiveVersionForPictures = 10724117
    CreateLetterMergeDocumentFromTemplate = 10724118
    LoadLetterMergeSource = 10724119
    CheckInEx = 10724120
    UpdateLetterMergeSource = 10724121
    ImplementMSOPproperties = 10724122
    ImplementMSOPpropertiesMultiple = 10724123
    ImplementMSOPpropertiesFromFile = 10724124
    ImplementMSOPpropertiesFromFileMultiple = 10724125
    ReExtract = 10724126
    ReExtractById = 10724127
    CheckDocumentNameUsingCreationPath = 10724128
    CheckPictureFoldersInCreationPath = 10724129
    UpdateExcelReferences = 10724130
    LoadExcelReferences = 10724131
    GetDocumentCountByParent = 10724132
    GetDocumentCountByParentIds = 10724133
    LoadImages = 10724134
    LoadThumbnailImages = 10724135
    LoadPreviewImages = 10724136
    AddToNeededToConvertVideo = 10724137
    CreateThumbnailFromUploadedFile = 10724138
    SaveUploadedByUserPreviewThumbnail = 10724139
    GetUploadedByUserThumbnailPath = 10724140
    MakeThumbnailDefault = 10724141
    RemoveFromDailyMail = 10724142
    GetDailyMailDocumentsCount = 10724143
    CanViewDailyMailDocument = 10724144
    EditDocumentConfidential = 10724145
    SaveDailyMailParts = 10724146
    LoadDocumentsByIdentity = 10724147
    LoadAllDocumentsInFile = 10724148
    ShowPdfPreview = 10724149
    SavePdfPreview = 10724150
    SaveDocumentPdfPreview = 10724151
    GetDocumentSize = 10724152
    LoadAllFromFileWithoutPermissions = 10724153
    SavePreviewThumbnailPathes = 10724154
    UndoCheckOutOfAnotherUser = 10724155
    LoadPhrasesByCustomFieldNameList = 10724156
    LoadPhrasesByIdList = 10724157
    LoadPhrasesByMergeType = 10724158
    MailMergeCreateDistributionDocument = 10724159
    SigningCreateDistributionDocument = 10724160
    PreviewDispatchedDocument = 10724161
    GetDocumentsInformationByName = 10724162
    SigningSaveRoleTypeId = 10724163
    IsUsedInActiveEnvelope = 10724164
    AreUsedInActiveEnvelope = 10724165
    GenerateThumbnail = 10724166
    CheckInLock = 10724167
    CheckInUnLock = 10724168
    GetCheckInLock = 10724169
    RestoreFromAutomaticDiscardingRecycleBin = 10724170
    IsNativeDocument = 10724171
    LoadTitlesByParent = 10724172
    LoadByNodeId = 10724173
    GetDocumentContentPackageContent = 10724174
    UploadDocumentContentPackageContent = 10724175
    GetDocumentDirectionList = 10724176
    SaveDocumentDirection = 10724177
    GetDocumentFlowByNotificationId = 10724178
    GetDocumentFlow = 10724179
    IsRunningOnDocumentOrAttachment = 10724180
    SaveDocumentFlow = 10724181
    MarkDocumentVersionsAsApproved = 10724182
    CancelDocumentFlow = 10724183
    GetDocumentFlowList = 10724184
    GetUnsendedNotificationList = 10724185
    SaveDocumentFlowAction = 10724186
    SaveDocumentFlowActionResponse = 10724187
    GetDocumentFlowActionByUserId = 10724188
    GetActiveDocumentFlowAction = 10724189
    GetActiveDocumentFlowActionListByDocumentId = 10724190
    GetActiveDocumentFlowActionListByDocumentVersionId = 10724191
    GetDocumentFlowActions = 10724192
    IsActiveExist = 10724193
    SetTaskIdForDocFlowActions = 10724194
    WithdrawDocumentFlowAction = 10724195
    ResendEmailNotification = 10724196
    SaveBumpedDocumentVersionId = 10724197
    GetDocumentFlowActionsByListDocumentFlowIds = 10724198
    LoadDocumentFlowFolderByType = 10724199
    LoadDocumentFlowFolders = 10724200
    GetDocumentFlowPredefinedActor = 10724201
    DeleteDocumentFlowPredefinedActor = 10724202
    SaveDocumentFlowPredefinedActor = 10724203
    GetDocumentFlowResponseTypeList = 10724204
    DeleteDocumentFlowResponseType = 10724205
    SaveDocumentFlowResponseType = 10724206
    SaveDocumentFlowResponseTypeList = 10724207
    GetDocumentFlowTypeList = 10724208
    IsDocumentFlowTypeInUse = 10724209
    DeleteDocumentFlowType = 10724210
    SaveDocumentFlowType = 10724211
    CheckDocumentFlowTypeName = 10724212
    CopyDocumentFlowType = 10724213
    CanDocumentFlowTypeBeDeleted = 10724214
    DocumentFormat_ChekName = 10724215
    DocumentFormatExtension_LoadByFormatId = 10724216
    SaveDocumentShortCut = 10724217
    DeleteDocumentShortCut = 10724218
    LoadDocumentShortCutById = 10724219
    MoveDocumentShortCut = 10724220
    CopyDocumentShortCut = 10724221
    LoadShortCutId = 10724222
    LoadShortCutListByIdList = 10724223
    LoadDocumentShortCutByParent = 10724224
    ResetUniqueDocumentStatus = 10724225
    DeleteDocumentStatus = 10724226
    DocumentStatusInUse = DocumentStatus_InUse
    CheckDocumentStatusName = 10724228
    LoadAllDocumentStatus = 10724229
    LoadAllDocumentStatusProperty = 10724230
    SaveDocumentStatusProperty = 10724231
    DeleteDocumentStatusPropertyDocumentStatus = 10724232
    SaveDocumentStatusPropertyDocumentStatus = 10724233
    SaveListDocumentStatusPropertyDocumentStatusByDocumentStaus = 10724234
    DocumentStatusPropertyDocumentStatusInUseByOtherDocumentStatus = 10724235
    LoadAllDocumentStatusPropertyDocumentStatus = 10724236
    LoadDocumentStatusTrackingByDocumentId = 10724237
    LoadDocumentStoreByIdWithoutPassword = 10724238
    LoadDocumentStoreById = 10724239
    DocumentStoreInUse = DocumentStore_InUse
    CheckDocumentStoreName = 10724241
    DeleteDocumentStore = 10724242
    SaveDocumentStore = 10724243
    LoadAllDocumentStores = 10724244
    ValidateDocumentStore = 10724245
    ValidateDocumentStoreHomeDirectory = 10724246
    ValidateDocumentStoreAll = 10724247
    DocumentStoreGetDefault = 10724248
    DocumentType_LoadWithMailList = 10724249
    DocumentType_LoadWithDailyMail = 10724250
    DocumentVersion_MakeActive = 10724251
    DocumentVersion_LoadActive = 10724252
    DocumentVersion_LoadLatest = 10724253
    DocumentVersion_GetNextVersion = 10724254
    DocumentVersion_LoadDraft = 10724255
    DocumentVersion_LoadAll = 10724256
    DocumentVersion_Delete = 10724257
    DocumentVersion_VerifyDocumentVersion = 10724258
    DocumentVersion_MakeDraft1 = 10724259
    DocumentVersion_MakeDraft2 = 10724260
    DocumentVersion_Publish = 10724261
    DocumentVersion_Rollback = 10724262
    LoadDtSearchLogByObject = 10724263
    SaveDtSearchLog = 10724264
    LoadDtSearchNoiseListByTableId = 10724265
    LoadDtSearchNoiseListAll = 10724266
    SaveDtSearchNoiseList = 10724267
    ClearChangedFlagDtSearchNoise = 10724268
    ReindexDtSearchNoise = 10724269
    LoadDtSearchQueryValidationRuleAll = 10724270
    LoadExactMatchEmailDestinationLog = 10724271
    LoadSimilarEmailDestinationLogs = 10724272
    SaveEmailDestinationLog = 10724273
    LoadExactMatchEmailDestinationLogList = 10724274
    LoadEmailDestinationLogByEmailKey = 10724275
    DeleteObsoleteEmailDestinationLog = 10724276
    PerformEmailMerge = 10724277
    SaveEmailMessage = 10724278
    LoadAllEmailMessage = 10724279
    LoadEmailMessageForSend = 10724280
    CheckExistEmailMessagesByCaller = 10724281
    MarkAllEmailMessagesAsReadyToSend = 10724282
    LoadEmailMessageWorkflowEmailsForSend = 10724283
    EmailAddressType_SaveList = 10724284
    EmailAddressType_DeleteById = 10724285
    EmailAddressType_Name_Check = 10724286
    EmailAddressType_OutlookType_Check = 10724287
    EmailAddressType_InUse = 10724288
    Load_Events_10074002 = 10724289
    Save_Event_10074001 = 10724290
    SaveExplorerCellFormattingRule = 10724291
    LoadExplorerCellFormattingRuleByExplorerColumnDescriptorId = 10724292
    LoadExplorerCellFormattingRuleByParent = 10724293
    DeleteExplorerCellFormattingRule = 10724294
    CheckExplorerColumnDescriptorName = 10724295
    LoadExplorerColumnDescriptorByExplorerViewId = 10724296
    LoadExplorerItemsByParent = 10724297
    SaveExplorerSorting = 10724298
    DeleteExplorerSortingById = 10724299
    LoadExplorerSorting = 10724300
    ExplorerViewUserRelation_GetRelationForUserAndNode = 10724301
    ExternalPublish_Site_Delete = ExternalPublishSite_Delete
    ExternalPublish_Sites_LoadAll = 10724303
    ExternalPublish_Site_LoadById = ExternalPublishSite_LoadById
    ExternalPublish_Site_LoadByElement = ExternalPublishSite_LoadByElement
    ExternalPublish_Site_Save = ExternalPublishSite_Save
    ExternalPublish_Site_CheckName = ExternalPublishSite_CheckName
    ExternalPublish_Site_MoveUp = ExternalPublishSite_MoveUp
    ExternalPublish_Site_MoveDown = ExternalPublishSite_MoveDown
    ExternalPublish_Site_TestConnection = ExternalPublishSite_TestConnection
    FavouriteContent_DeleteItems = 10724311
    FeatureTrack_DeletePreviousWeeks = 10724312
    FeatureTrack_LoadPreviousWeeks = 10724313
    UpdateFileMRU = 10724314
    LoadFilesByNumber = 10724315
    GetFileCountByParent = 10724316
    LoadFileById = 10724317
    LoadFileNodeById = 10724318
    LoadFileByMetaformField = 10724319
    ExecuteChangeFileType = 10724320
    ''' <summary>
    ''' Save is an ordinary job at 10724321. It is not an alias of any area's Save.
    ''' </summary>
    Save = 10724321
    DeleteFileById = 10724322
    IsFileCheckOut = 10724323
    IsFileChild = 10724324
    ValidateFileNumber = 10724325
    ExecuteMoveFile = 10724326
    IsExistsFile = 10724327
    IsExistsMultipleFile = 10724328
    CreateReport = 10724329
    LoadFilesByPartOfNumber = 10724330
    ChangeChildrenByFileTypeFolderStruct = 10724331
    DeleteMultipleFile = 10724332
    SaveFileStatus = 10724333
    SaveStatusFiles = 10724334
    TryFindFileByName = 10724335
    RestoreFileFromAutomaticDiscardingRecycleBin = 10724336
    UpdateFileJournalDate = 10724337
    LoadFilesByRegardingIdentity = 10724338
    LoadMyOpenFiles = 10724339
    LoadOthersOpenFiles = 10724340
    LoadFilesByOrganizationalUnit = 10724341
    LoadDepartmentFiles = 10724342
    SavePACFileToNoteRelation = 10724343
    DeletePACFileToNoteRelation = 10724344
    SavePACFileToNoteRelationByIdString = 10724345
    DeletePACFileToNoteRelationByIdString = 10724346
    LoadNoteIdByPACFileId = 10724347
    PacToZip = 10724348
    LockFile = 10724349
    UnlockFile = 10724350
    DiscardFile = 10724351
    GetFileSortingOrder = 10724352
    LoadFileBySynchronizeIdAndSource = 10724353
    GetFilesDocumentsPathToZIP = 10724354
    LoadFilesByPartId = 10724355
    FileFolder_TryFindFolderByName = 10724356
    FileFolder_LoadById = 10724357
    FileFolder_LoadStreams = 10724358
    FileFolder_Save = 10724359
    ''' <summary>
    ''' This name is declared as FileFolder_Restore_FromAutomaticDiscardingRecycleBin.
    ''' </summary>
    FileFolder_RestoreFromAutomaticDiscardingRecycleBin = FileFolder_Restore_FromAutomaticDiscardingRecycleBin
    FileStatus_LoadAvailableStatusList = 10724361
    FileStatusPropertyFileStatus_SaveListByFileStatus = 10724362
    FileStatusPropertyFileStatus_InUseByOtherFileStatus = 10724363
    FileType_UpdateArchivingActionForExistedItems = 10724364
    DeleteFileTypeFolder = 10724365
    InUseFileTypeFolder = 10724366
    LoadByIdFileTypeFolder = 10724367
    LoadByParentIdFileTypeFolder = 10724368
    SaveFileTypeFolder = 10724369
    CheckNameFileTypeFolder = 10724370
    SaveFileTypeTemplateDocument = 10724371
    DeleteFileTypeTemplateDocument = 10724372
    LoadByParentFileTypeTemplateDocument = 10724373
    FileTypeTemplateDocumentExists = FileTypeTemplateDocument_Exists
    LoadByIdFileTypeTemplateDocument = 10724375
    FormDataCheckName = FormData_CheckName
    FormDataDelete = FormData_Delete
    FormDataLoad = 10724378
    FormDataMove = FormData_Move
    FormDataSave = FormData_Save
    FormDataGetNextFormId = FormData_GetNextFormId
    FormFolderDelete = FormFolder_Delete
    FormFolderInUse = FormFolder_InUse
    FormFolderLoad = 10724384
    FormFolderMove = FormFolder_Move
    FormFolderSave = FormFolder_Save
    Load_GartaniaTrackings_10202002 = 10724387
    Save_GartaniaTrackings_10202001 = 10724388
    Find_GartaniaTracking_10202003 = 10724389
    Find_GartaniaTrackingsByUserId_10202004 = 10724390
    WebServiceProviderGeneral_ShutdownAdminMode = 10724391
    WebServiceProviderGeneral_ResetAdminMode = 10724392
    Invariant_Check_ServerFileVersion = 10724393
    Invariant_Check_ServerVersion = 10724394
    Invariant_GetCountOtherActiveUsers = 10724395
    Invariant_Security_Logout = 10724396
    Invariant_Security_Login = 10724397
    ClientCheck_SigningApiStatus = 10724398
    ClientCheck_SigningPortalStatus = 10724399
    LoadGeneralNotificationLinkById = 10724400
    CheckGeneralNotificationLinkName = 10724401
    DeleteGeneralNotificationLink = 10724402
    SaveGeneralNotificationLink = 10724403
    LoadGeneralNotificationTypeById = 10724404
    LoadGeneralNotificationTypes = 10724405
    CheckGeneralNotificationTypeName = 10724406
    DeleteGeneralNotificationType = 10724407
    CheckGeneralNotificationTypeInUse = 10724408
    SaveGeneralNotificationType = 10724409
    Icon_LoadByIconFolder = 10724410
    Icon_SearchByName = 10724411
    ImageRule_Save_List = ImageRule_SaveList
    Indexing_UnusedIndexes_RunAnalyzer = 10724413
    Indexing_UnusedIndexes_SetSent = 10724414
    Indexing_UnusedIndexes_SaveUsedIndexes = 10724415
    IntegrationAutomaticFileCreationLoadById = 10724416
    IntegrationAutomaticFileCreationLoadByName = 10724417
    IntegrationAutomaticFileCreationLoadAll = 10724418
    IntegrationAutomaticFileCreationSave = 10724419
    IntegrationAutomaticFileCreationDelete = 10724420
    IntegrationAutomaticFileCreationCheckName = 10724421
    IntegrationAutomaticFileCreationInUse = 10724422
    IntegrationAutomaticFileCreationFindOrCreateArchiveStructureHierarchy = 10724423
    LetterMailingListDelete = LetterMailingList_Delete
    LetterMailingListSave = LetterMailingList_Save
    LetterMailingListLoadByUserId = LetterMailingList_LoadByUserId
    LetterMailingListLoadById = LetterMailingList_LoadById
    LetterMailingListInUse = LetterMailingList_InUse
    LetterMailingListCheckName = LetterMailingList_CheckName
    LetterMailingListSetPropertiesForContacts = LetterMailingList_SetPropertiesForContacts
    LetterMailingListLoadAllPersons = LetterMailingList_LoadAllPersons
    LetterMailingListLoadAllCompanies = LetterMailingList_LoadAllCompanies
    LetterMailingListLoadAllContacts = LetterMailingList_LoadAllContacts
    LetterMailingListIsSharedByAnyUser = LetterMailingList_IsSharedByAnyUser
    LetterMailingListCopyContacts = 10724435
    SaveLetterMailingListEntry = 10724436
    LoadLetterMailingListEntryByLetterMailingListId = 10724437
    LoadLetterMailingListEntryById = 10724438
    CreateEntriesForContactList = 10724439
    LogExceptionSave = LogException_Save
    LogExceptionGetUnsended = LogException_GetUnsended
    LogExceptionMarkAsSended = LogException_MarkAsSended
    LogMergeSave = LogMerge_Save
    SaveMailRoomBatchDocument = 10724444
    LoadUnassignedMailRoomBatchDocument = 10724445
    DeleteMailRoomBatchDocument = 10724446
    SaveServiceActivityMailRoomBatchDocument = 10724447
    GetServiceActivityMailRoomBatchDocument = 10724448
    LoadDistributedMailRoomBatchDocument = 10724449
    SaveExceptionMailRoomBatchDocument = 10724450
    MapOverlayLoadAll = MapOverlay_LoadAll
    MapOverlayCheckName = MapOverlay_CheckName
    MapOverlaySave = MapOverlay_Save
    MapOverlayLoadById = MapOverlay_LoadById
    MapOverlayDelete = MapOverlay_Delete
    ContextMenuLoadContextMenu = 10724456
    ContextMenuGetToolStrip = 10724457
    ''' <summary>
    ''' These double-underscore names take seven-digit values, so Enum.GetValues lists them among
    ''' the low values.
    ''' </summary>
    UserDefinedMenu__CheckName = UserDefinedMenu_CheckName
    UserDefinedMenu__InUse = UserDefinedMenu_InUse
    UserDefinedMenu_LoadByTypeIdAndType = 10724460
    UserDefinedMenu__ReplaceTagsWithCustomDataValues = UserDefinedMenu_ReplaceTagsWithCustomDataValues
    MetaFormSkin__Delete = MetaFormSkin_Delete
    MetaFormSkin__IsUsed = MetaFormSkin_IsUsed
    MetaFormSkin__ApplyToMetaForms = MetaFormSkin_ApplyToMetaForms
    MetaFormSkin__CheckName = MetaFormSkin_CheckName
    MetaFormSkin__SetAsDefault = MetaFormSkin_SetAsDefault
    ModificationLogLoadAll = ModificationLog_LoadAll
    ModificationLogLoadByNodeType = ModificationLog_LoadByNodeType
    LoadMostRecentlyUsedFileFoldersOutlook = 10724469
    LoadMostRecentlyMoveFileDocumentFolderLocation = 10724470
    LoadDraftDocuments = 10724471
    LoadCheckedOutDocuments = 10724472
    LoadMostRecentlyMoveOULocation = 10724473
    LoadMostRecentlyUsedDocumentsAndFiles = 10724474
    LoadMostRecentlyUsedDocuments = 10724475
    LoadMostRecentlyUsedDocumentsByDocumentFormat = 10724476
    LoadMostFrequentlyUsedDocumentsAndFiles = 10724477
    LoadFavouriteDocumentsAndFiles = 10724478
    LoadMRUByType = 10724479
    LoadMRUByTypeId = 10724480
    LogUsage = 10724481
    LogUsageIntMRU = 10724482
    DeleteMRU = 10724483
    DeleteFromMRU = 10724484
    LogUsageByList = 10724485
    LoadMostRecentlyUsedFileTypes = 10724486
    LoadMostRecentlyUsedSearchCriterias = 10724487
    LoadMostRecentlyUsedTemplates = 10724488
    LoadMostRecentlyUsedFavouriteFolders = 10724489
    LoadMostRecentlyKeywordAttachFileDocument = 10724490
    LogUsageString = 10724491
    LoadMostRecentlyUsedSubject = 10724492
    LoadMostFrequentlyUsedSubject = 10724493
    LoadMostRecentlyUsedSearchTitle = 10724494
    LoadMostRecentlyUsedSearchFreeText = 10724495
    NodeBase_GetTreeToNode = 10724496
    NodeBase_LoadTreeLevel = 10724497
    NodeBase_GetTreePath = 10724498
    NodeBase_LoadTreeLevelPart = 10724499
    NodeBase_OutlookSearchByNumber = 10724500
    NodeBase_OutlookSearchByContact = 10724501
    NodeBase_LoadMixedObjectsMoveRootLevel = 10724502
    NodeBase_LoadMixedObjectsKeywordAttachRootLevel = 10724503
    NodeBase_SearchFileFolders = 10724504
    NodeBase_SearchOuFolders = 10724505
    NodeBase_CheckMixedObjectsMoveAllowed = 10724506
    NodeBase_MixedObjectsMove = 10724507
    NodeBase_LoadByIdAndType = 10724508
    Note_LoadList = 10724509
    Note_LoadById = 10724510
    Send_EmailReminderNotificationCreated = 10724511
    Send_EmailReminderNotificationCompleted = 10724512
    Send_EmailReminderNotificationDue = 10724513
    LoadAllNotificationsByType = 10724514
    LoadAllNotificationsByTypeAndUser = 10724515
    LoadNotificationById = 10724516
    LoadNotificationWorkflowTask = 10724517
    SaveNotification = 10724518
    DeleteNotification = 10724519
    SendEmailTaskAssignedTo = 10724520
    SendEmailTaskCompleted = 10724521
    LoadAllNotificationsByList = 10724522
    DisableWorkflowTasks = 10724523
    ReassignNotification = 10724524
    LoadLastEmailSentDates = 10724525
    SaveNotificationEmailSentDates = 10724526
    LoadNotificationFolderByType = 10724527
    LoadNotificationFolders = 10724528
    LoadNotificationReferenceById = 10724529
    SaveNotificationReference = 10724530
    DeleteNotificationReference = 10724531
    LoadAllNotificationReferencesByNotification = 10724532
    LoadAllNotificationReferencesByParentObject = 10724533
    LoadReminderByNotificationId = 10724534
    LoadReminderById = 10724535
    DeleteReminder = 10724536
    SaveNotificationReminder = 10724537
    NotificationReminderLogSave = NotificationReminderLog_Save
    NotificationReminderLogLoadAll = NotificationReminderLog_LoadAll
    LoadByTypeNumberSeries = 10724540
    DeleteNumberSeries = 10724541
    LoadByIdNumberSeries = 10724542
    SaveNumberSeries = 10724543
    CheckNameNumberSeries = 10724544
    CheckNameEquationNumberSeries = 10724545
    IsUseNumberSeries = 10724546
    LoadByNumberSeriesNumberSeriesYear = 10724547
    LoadByNumberSeriesAndYearNumberSeriesYear = 10724548
    IncrementNextNumberNumberSeriesYear = 10724549
    DeleteOUFolder = 10724550
    CheckIfOUFolderIsInUse = 10724551
    SearchByTitleOUFolder = 10724552
    LoadByIdOUFolder = 10724553
    MoveOUFolder = 10724554
    SaveOUFolder = 10724555
    SaveImportOUFolder = 10724556
    OfflineModificationLogLoadByUserId = OfflineModificationLog_LoadByUserId
    OfflineModificationLogUpdateLastSync = OfflineModificationLog_UpdateLastSync
    PublishedToOneDriveItemSave = PublishedToOneDriveItem_Save
    PublishedToOneDriveItemLoadById = PublishedToOneDriveItem_LoadById
    PublishedToOneDriveItemLoadByRecord = PublishedToOneDriveItem_LoadByRecord
    PublishedToOneDriveItemLoadByIds = PublishedToOneDriveItem_LoadByIds
    PublishedToOneDriveItemDelete = PublishedToOneDriveItem_Delete
    GetOrganizationHierachyByItemId = 10724564
    GetOrganizationHierachyById = 10724565
    GetOrganizationHierachyByIdList = 10724566
    GetOrganizationHierachyByParent = 10724567
    GetDailyMailAttachmentsByParent = 10724568
    GetAgendaAttachmentsByParent = 10724569
    GetOrganizationHierachyTemplatesByTitle = 10724570
    LoadOrganizationHierachyTemplatesByTitleAndRoot = 10724571
    GetDuplicateDocumentNamesCountByParent = 10724572
    GetDocumentsByParent = 10724573
    GetAttachmentsByParents = 10724574
    GetOrganizationRoot = 10724575
    GetOrganizationHierachyItemsForContact = 10724576
    GetOrganizationHierachySearch = 10724577
    SaveName_OrganizationItem = 10724578
    GetTemplatesFavoriteTop = 10724579
    GetFavouritePhraseLibraryTemplates = 10724580
    GetAllAgendaTemplates = 10724581
    GetTemplatesByParent = 10724582
    ShortcutExists = ShortCut_Exists
    GetSharedToOneDriveDocuments = 10724584
    ApplyPropertiesToHierarchyItem = 10724585
    OrganizationalUnitLoadById = 10724586
    OrganizationalUnitIsNeedsIndexing = 10724587
    OrganizationalUnitLoadRoot = 10724588
    OrganizationalUnitInUse = 10724589
    OrganizationalUnitCheckName = 10724590
    OrganizationalUnitCheckNameLikeInWindows = 10724591
    OrganizationalUnitSearchByTitle = 10724592
    OrganizationalUnitDelete = 10724593
    OrganizationalUnitMove = 10724594
    OrganizationalUnitSave = 10724595
    OrganizationalUnitLoadLevel = 10724596
    OrganizationalUnitSaveSorting = 10724597
    OrganizationalUnitIsParentDiscarded = 10724598
    OrganizationalUnitFolder_InUse = 10724599
    SaveOutlookAppointment = 10724600
    DeleteOutlookAppointment = 10724601
    LoadOutlookAppointment = 10724602
    GetAllOutlookExclusion = 10724603
    SavePart = 10724604
    MergePart = 10724605
    DeletePart = 10724606
    GetPartsByParent = 10724607
    SearchAllPart = 10724608
    ResetAddressMergeProperties = 10724609
    LoadByIdListFieldNameList = 10724610
    LoadByEmailList = 10724611
    ReplaceResponsible = 10724612
    GetPathPathElement = 10724613
    GetTreePathPathElement = 10724614
    GetUnsendedEnvironmentStatistics = 10724615
    MarkEnvironmentStatisticsAsSended = 10724616
    SaveEnvironmentStatistics = 10724617
    SaveSystemDisks = 10724618
    LoadLastEnvironmentStatistics = 10724619
    GetLatestDateSendReport = 10724620
    PerformanceTestDataBaseClear = 10724621
    PerformanceTestDataBaseInsert = 10724622
    PerformanceTestDataBaseGetCountRecords = 10724623
    PerformanceTestDataBaseQueryLike = 10724624
    SavePerfomanceTestResult = 10724625
    PerformanceTestDataBaseLoadAll = 10724626
    AddressBookGetTheMostBigContactListIdAndLetter = 10724627
    AddressBookHeavySelect = 10724628
    WSGetEmptyData = 10724629
    WSGetHeavyData = 10724630
    GetUnsendedPerfomanceTestResult = 10724631
    MarkPerfomanceTestResultAsSended = 10724632
    GetStatisticsPerfomanceTestResult = 10724633
    SQLServerGetCurrentServerInfo = 10724634
    SQLServerGetCurrentDatabaseSize = 10724635
    CalculateSizeAllDocuments = 10724636
    GetTheUsersAdministrativeFunctions = 10724637
    HasPermission = 10724638
    HasPermissionOnObject = 10724639
    SavePermission = 10724640
    DeletePermission = 10724641
    DisallowOrganizationalPermission = 10724642
    AllowOrganizationalPermission = 10724643
    DisallowAllowablePermission = 10724644
    AllowAllowablePermission = 10724645
    LoadGroupPermissionById = 10724646
    LoadUserPermissionById = 10724647
    LoadPermission = 10724648
    LoadPermissionOnRoot = 10724649
    LoadPermissionForNode = 10724650
    LoadPermissionByNodeIdAndType = 10724651
    LoadPermissionByUserTableAndRecordId = 10724652
    GetUserRoles = 10724653
    IsObjectDisconnected = 10724654
    Disconnect = 10724655
    Connect = 10724656
    Unroot = 10724657
    LoadPermissionRootForObject = 10724658
    PhoneType_SaveList = 10724659
    PhoneType_DeleteById = 10724660
    PhoneType_InUse = 10724661
    PhoneType_OutlookType_Check = 10724662
    PropertyChangePropertyChangeRuleCheckName = 10724663
    DeletePropertyChangeRule = 10724664
    LoadAllPropertyChangeRule = 10724665
    LoadEnabledPropertyChangeRule = 10724666
    LoadPropertyChangeRuleById = 10724667
    Save_PropertyChangeRule = 10724668
    User_Authenticate = 10724669
    Log_Save = 10724670
    Undefined_Job = 10724671
    Document_CreateSearchIndexBatch = 10724672
    Signature_GetSignatureData = 10724673
    Settings_SetConversionSettings = 10724674
    Category_OperationsWithDocumentCategory = 10724675
    Document_GetCurrentVersionPage = 10724676
    Document_FinishDocumentEditing = 10724677
    Document_LockDocument = 10724678
    Document_UnLockDocument = 10724679
    Document_Save_AfterSaveUXEvent = 10724680
    Cpr_Get_CprScheduleList = 10724681
    Cpr_CloneCprSchedule = 10724682
    LicenseServer_GetFeature = 10724683
    LicenseServer_MakeReservation = 10724684
    LicenseServer_GetReservationToken = 10724685
    LicenseServer_ReleaseReservation = 10724686
    LicenseParser_Request = 10724687
    Workflow_WorkflowProcessRequest = 10724688
    Parser_ChangingDocType = 10724689
    ConverterQueue_Add = 10724690
    AzureBlobStorage_CopyBlobs = 10724691
    Category_LockCapturedContract = 10724692
    Category_CopyCategoryPermissions = 10724693
    Category_GetCategoryAttributesForDocumentList = 10724694
    Category_GetCategoryAttributeGroups_v4 = 10724695
    Document_CopyExpressKeys = 10724696
    Document_GetLockedDocumentsListState = 10724697
    Document_GetAttributeConfigurations = 10724698
    Category_GetLegacyPermissions = 10724699
    UserPermission_GetAllPermissions = 10724700
    AppIntegration_GetEncryptedLoginResults = 10724701
    AppIntegration_GetSsoSettings = 10724702
    DocumentReports_GetDocumentReportsFromWorkspace = 10724703
    WorkspaceReports_GetWorkspaceReportsForUser = 10724704
    WorkspaceReports_SaveReportTasksCount = 10724705
    Document_ClearThumbs = 10724706
    Document_Preview_Cache = 10724707
    Document_TriggerAccessEvent = 10724708
    SecurityImprovement_SetResult = 10724709
    Task_GetTaskRelatedObjects = 10724710
    Task_AttachFromMultipleSources = 10724711
    Task_AttachFromMultipleSourcesSave = 10724712
    Task_GetCreatorSuggestionList = 10724713
    Task_GetAssigneeSuggestionList = 10724714
    Update_GetUpdateInfo = 10724715
    Settings_UpdateGartaNia = 10724716
    Framework_ReconvertFrameworkSignatureAsJSON = 10724717
    Framework_ReconvertWorkflowFrameworkDocument = 10724718
    AppWorkSpaces_GetWorkspacePageInfo = 10724719
    Category_MoveCategoryRecord = 10724720
    Category_MoveCategoryRecordsToRootAndDeleteTheirParent = 10724721
    Framework_GetFrameworkSublistInfoForCapturedContract = 10724722
    Document_LockCapturedContract = 10724723
    Category_ReconvertCapturedContractIfNeeded = 10724724
    Category_GetCaseList = 10724725
    Settings_GetClassificationPredictLimits = 10724726
    Events_GetEvent = 10724727
    Download_Convert_Live_Documents_DisplaySetting = 10724728
    Contract_GetLastWorkflowApprovalInfo = 10724729
    Document_ConversionFiles = 10724730
    Document_CheckConversionSettingsOnPageLimit = 10724731
    Document_CopyDocument = 10724732
    Document_SaveDocumentsWithWorkflowStarting = 10724733
    Document_UploadNewDocumentsWithAutoIndex = 10724734
    Document_ClearDocumentFromCache = 10724735
    Document_UploadNewDocumentsWithAutoIndexSaveAs = 10724736
    Document_UploadVersionNewDocumentsWithAutoIndex = 10724737
    Document_UploadVersionNewDocumentsWithAutoIndexSaveAs = 10724738
    OCR_UseOCRConversion = 10724739
    OCR_CreateOCRJobForDocumentList = 10724740
    OCR_OCR_CreateOCRJobForCategory = 10724741
    AppWorkspaces_CaptureContract = 10724742
    Document_Save_AfterSaveUXEventForMacros = 10724743
    Document_CheckLocalBlobCreateTimeForNewPageBlobs = 10724744
    ESCIDOCGetDetails = 10724745
    ESCIDOCQuery = 10724746
    ESCIDOCRetrieveResponsible = 10724747
    MasterDataEK_GetEinheitenListen1 = 10724748
    ESCIDOCDeleteContent = 10724749
    BatchGetEntity = 10724750
    BatchGetEntityByExternalIdentifier = 10724751
    BatchGetEntityByOriginalGWGID = 10724752
    BatchGetEntityByOriginalGWGIDENVMS = 10724753
    CategoryGetCategoryByGuid = 10724754
    CategoryGetCategoryByGuidWithoutUnreviewed = 10724755
    DocumentGetDocumentByGuid = 10724756
    DocumentGetDocumentByGuidWithoutUnreviewed = 10724757
    GartaNiaFundamentalsGetOrganizationInfo = 10724758
    GartaNiaFundamentalsGetServerInfo = 10724759
    GartaNiaFundamentalsGetServerInfoWithoutException = 10724760
    GartaNiaFundamentalsLicensingGET = 10724761
    GartaNiaFundamentalsLicensingPOST = 10724762
    ESCIDOCGetContent = 10724763
    FindDocumentsByBarcode = 10724764
    FolderGetFolderByGuid = 10724765
    FolderGetFolderByGuidWithoutUnreviewed = 10724766
    GroupGetGroupByGuid = 10724767
    GroupGetGroupByGuidWithoutUnreviewed = 10724768
    HoldingGetHoldingByGuid = 10724769
    HoldingGetHoldingByGuidWithoutUnreviewed = 10724770
    MasterDataBasicData_GetLogo = 10724771
    MasterDataCommon_GetEinheitenListen = 10724772
    ProfileGetListById = 10724773
    RecordScheduleGetRecordScheduleByGuid = 10724774
    RecordSchedulePhaseGetRecordSchedulePhaseByGuid = 10724775
    SecurityGetGuidById = 10724776
    SecurityGetIdIdentifiers = 10724777
    SignFile_GetTerminalAccessCode = 10724778
    SubFileGetSubFileByGuid = 10724779
    SubFileGetSubFileByGuidWithoutUnreviewed = 10724780
    UserExistsUserByLogonName = 10724781
    UserGetUserByGuid = 10724782
    UserGetUserByGuidWithoutUnreviewed = 10724783
    RequestTokenURL_ShowCertificate = 10724784
    AddFileToVirtualFileList = 10724785
    AddFileToVirtualFileListENVMS = 10724786
    AddFileToVirtualFileListPG = 10724787
    AktenanlegungEinerSammelmappeLesFirstLead = 10724788
    BasicSecurityCheckIn = 10724789
    BasicSecurityCheckInUrlaub = 10724790
    BasicSecurityCheckInUrlaubPG = 10724791
    GartaNiaFundamentalsLicense = 10724792
    Enquiry = 10724793
    EnquiryPG = 10724794
    External = 10724795
    ExternalPG = 10724796
    LegalEntity = 10724797
    LegalEntityPG = 10724798
    MergeDocuments = 10724799
    MergeDocumentsPG = 10724800
    PostJobRequestToJobCenterLES = 10724801
    StadtCalrafenCategory = 10724802
    Task = 10724803
    TaskPG = 10724804
    WBSIntegrationAddFolderToDocumentNoteEK = 10724805
    WBSIntegrationAddFolderToDocumentNotePG = 10724806
    WBSIntegrationAddFolderToDocumentNoteSG = 10724807
    WBSIntegrationUpdateDocumentNoteCustomerFolder = 10724808
    WBSIntegrationUpdateDocumentNoteCustomerFolderPG = 10724809
    WBSIntegrationUpdateDocumentNoteCustomerFolderSG = 10724810
    E_Rechnung = 10724811
    DocumentStorageManagement_MoveDocumentHolding = 10724812
    DocumentStorageManagement_MoveDocumentHoldingEK1 = 10724813
    UpdateSW = 10724814
    SaveDocumentFromDesigner = 10724815
    GartaniaFundamentalsSignFile = 10724816
    GartaniaFundamentalsSignFilesWithPDFExportInformation = 10724817
    ESCIDOCCreateBinaryContent = 10724818
    GartaniaFundamentalsSignOrEmail = 10724819
    EventArchiveOfFile = 10724820
    EventReestablishFile = 10724821
    EventDeleteBookmark = 10724822
    EventMoveFile = 10724823
    SubFileMoveToVirtualFile = 10724824
    EventDeleteRelation = 10724825
    EventRelateFile = 10724826
    EventCreateEventTypeFirstVisit = 10724827
    EventCreateEventTypeSecondVisit = 10724828
    EventCreateUrlaub = 10724829
    EventCreateKrankheit = 10724830
    EventCreateDienstreiseAufArbeitszeit = 10724831
    EventCreateDienstreiseAufBereitschaftszeit = 10724832
    EventCreateDienstreiseAufRufbereitschaftszeit = 10724833
    EventCreateBereitschaftNormalerDienst = 10724834
    EventCreateBereitschaftErhoehtenDienst = 10724835
    CreateNewEventSecurityCheckIn = 10724836
    EventCreateKrankmeldungEinesKindes = 10724837
    ESCIDOCCreateContent = 10724838
    IncreaseProtocolCounter = 10724839
    EventCreateCustomSecurityEvent = 10724840
    ESCIDOCUpdateContent = 10724841
    GartaNiaFundamentalsSaveServerInfo = 10724842
    CategoryCreateNewCategory = 10724843
    CategoryUpdateCategory = 10724844
    CategoryDeleteCategory = 10724845
    DeleteSignatureAndThumbnail = 10724846
    DocumentSaveFileToDocument = 10724847
    DocumentCheckInDocumentVersion = 10724848
    DocumentStorageManagement_SaveDocumentToDocuManager = 10724849
    SaveDocumentToGartaNia = 10724850
    DocumentCreateNewDocument = 10724851
    SaveDocumentToDocuManager = 10724852
    DocumentUpdateDocument = 10724853
    DocumentDeleteDocument = 10724854
    FolderUpdateFolder = 10724855
    FolderCreateNewFolder = 10724856
    FolderDeleteFolder = 10724857
    GroupCreateNewGroup = 10724858
    GroupUpdateGroup = 10724859
    GroupDeleteGroup = 10724860
    HoldingCreateNewHolding = 10724861
    HoldingUpdateHolding = 10724862
    HoldingDeleteHolding = 10724863
    ProfileCreateProfileFromXml = 10724864
    SecurityLogOffUser = 10724865
    SubFileCreateNewSubFile = 10724866
    SubFileUpdateSubFile = 10724867
    AddFileToVirtualFileList2 = 10724868
    WBSIntegrationAddFolderToDocumentNoteEK2 = 10724869
    StartFirstKIApplicationFirst6 = 10724870
    StartFirstKIApplicationSecond6 = 10724871
    UserCreateNewUser = 10724872
    UserUpdateUser = 10724873
    DOCUgateAddDocument = 10724874
    QueueProcessFiles = 10724875
    ReloadLicense = 10724876
    GetCountOtherActiveUser = 10724877
    DeleteLinkedPictureByRecordId = 10724878
    LoadLinkedPictureByRecordId = 10724879
    LoadThumbLinkedPictureByRecordId = 10724880
    SaveLinkedPicture = 10724881
    SaveThumbLinkedPicture = 10724882
    GetUpdatedLinkedPictureIds = 10724883
    GetListOfUserIdWithLinkedPicture = 10724884
    SaveLog = 10724885
    LoadLog = 10724886
    UpdateLogEntry = 10724887
    CleanupLog = 10724888
    LoadLogBySubscriptionId = 10724889
    LoadUnsentLogBySubscriptionUserId = 10724890
    CheckReportName = 10724891
    LoadAllReports = 10724892
    LoadReportDefinitionsByTableId = 10724893
    LoadReportById = 10724894
    SaveReport = 10724895
    DeleteReport = 10724896
    LoadReportsByType = 10724897
    ReportGenerate = 10724898
    LoadReportTypeRelationsByReportId = 10724899
    SaveReportTypeRelation = 10724900
    IsSurveyShown = 10724901
    MarkSurveyAsShown = 10724902
    LocalizationCustomLabelItemsDeleteItem = 10724903
    LocalizationCustomLabelItemsDeleteList = 10724904
    LocalizationCustomLabelItemsLoadByLanguage = 10724905
    LocalizationCustomLabelItemChangeLogLoadByLabelItem = 10724906
    LocalizationLabelLoadAll = 10724907
    LocalizationLabelLoadCustomized = 10724908
    LocalizationLabelLoadByAlias = 10724909
    LocalizationLabelSearchByAliasOrText = 10724910
    LocalizationLabelSearchShowAll = 10724911
    LocalizationLabelSearchAlias = 10724912
    LocalizationLabelCheckName = 10724913
    LocalizationLabelDeleteLabel = 10724914
    LocalizationLabelDeleteCustoms = 10724915
    LocalizationLabelInUse = 10724916
    LocalizationLabelSaveAllManualLabel = 10724917
    LocalizationLabelSaveByAlias = 10724918
    LocalizationLabelSynchronizeXMLAndDataBaseLabels = 10724919
    LocalizationLabelDeleteCustomsByListAndLanguage = 10724920
    LocalizationLabelDeleteCustomByLabelAndLanguage = 10724921
    LocalizationLabelItemSave = 10724922
    LocalizationLabelItemSaveList = 10724923
    RecycleBinQueueEntrySave = RecycleBinQueueEntry_Save
    RecycleBinQueueEntryLoadAll = RecycleBinQueueEntry_LoadAll
    RecycleBinQueueEntryLoadDocumentIdList = RecycleBinQueueEntry_LoadDocumentIdList
    RecycleBinQueueEntryLoadDocumentIdListDeletedFromRecycleBin = RecycleBinQueueEntry_LoadDocumentIdListDeletedFromRecycleBin
    RecycleBinQueueEntryDeleteDocumentFromRecycleBinQueue = RecycleBinQueueEntry_DeleteDocumentFromRecycleBinQueue
    RecycleBinQueueEntryLoadById = RecycleBinQueueEntry_LoadById
    RecycleBinQueueEntryLoadAllDocumentsInDeletionQueue = 10724930
    RecycleBinQueueEntryAllDocumentsAreDeletedFromRB = RecycleBinQueueEntry_AllDocumentsAreDeletedFromRB
    LoadDtSearchReplacementRules = 10724932
    LoadSQLViewByParent = 10724933
    LoadSQLViewById = 10724934
    LoadSQLViewAll = 10724935
    SaveSQLView = 10724936
    DeleteSQLView = 10724937
    CheckNameSQLView = 10724938
    SaveSQLViewList = 10724939
    ExternalPublish_SearchQuery_LoadByUserId = ExternalPublishSearchQuery_LoadByUserId
    ExternalPublish_SearchQuery_Save = ExternalPublishSearchQuery_Save
    Load_Service_10697001 = 10724942
    Load_ServiceStatuss_10075002 = 10724943
    Save_ServiceStatus_10075001 = 10724944
    JobEnvelopeDocumentSave = 10724945
    JobEnvelopeDocumentDelete = 10724946
    JobEnvelopeDocumentLoadByEnvelopeId = 10724947
    JobSignerSave = 10724948
    JobSignerSaveStatus = 10724949
    JobSignerDelete = 10724950
    JobSignerLoadById = 10724951
    JobSignerLoadByEnvelope = 10724952
    JobSignerRoleSave = 10724953
    JobSignerRoleDelete = 10724954
    JobSignerRoleLoadById = 10724955
    JobSignerRoleLoadAll = 10724956
    JobSignerRoleLoadByRoleType = 10724957
    JobSignerRoleCheckName = 10724958
    JobSignerRoleCheckLinkedPicker = 10724959
    JobSignerRoleCheckRole = 10724960
    JobSignerRoleTypeSave = 10724961
    JobSignerRoleTypeDelete = 10724962
    JobSignerRoleTypeLoadById = 10724963
    JobSignerRoleTypeLoadAll = 10724964
    JobSignerRoleTypeInUse = 10724965
    JobSignerRoleTypeCheckName = 10724966
    JobSigningMessageSave = 10724967
    JobSigningMessageLoadAll = 10724968
    JobSigningMessageDelete = 10724969
    JobSigningMessageLoadById = 10724970
    JobSigningMessageInUse = 10724971
    JobSigningMessageCheckName = 10724972
    JobSubjectCheckName = 10724973
    JobSubjectSave = 10724974
    JobSubjectLoadAll = 10724975
    JobSubjectLoadById = 10724976
    JobSubjectLoadMatching = 10724977
    JobSubjectDelete = 10724978
    JobSubjectSaveSubjectListForObject = 10724979
    JobSubjectLoadSubjectListForObject = 10724980
    JobSubjectInUse = 10724981
    JobSubscriptionDelete = 10724982
    JobSubscriptionLoadById = 10724983
    JobSubscriptionSave = 10724984
    JobSubscriptionLoadByOwnerId = 10724985
    JobSubscriptionDeleteByObject = 10724986
    JobSubscriptionLoadByObject = 10724987
    JobSubscriptionSaveMultiple = 10724988
    JobSubscriptionLoadAll = 10724989
    JobSubscriptionLoadReadyToSend = 10724990
    JobSubscriptionGetAllByObject = 10724991
    JobSubscriptionGetIdByObjectAndSubscribedUserId = 10724992
    DigitalPost_CheckNGDPSubscription = 10724993
    GetContactData = 10724994
    SystemEventDelete = SystemEvent_Delete
    SystemEventSave = SystemEvent_Save
    SystemEventLoadAll = SystemEvent_LoadAll
    ''' <summary>
    ''' Task… aliases point into the TaskList area.
    ''' </summary>
    TaskLoadAll = TaskList_LoadAll
    TaskCheckName = TaskList_CheckName
    TaskDelete = TaskList_Delete
    TaskInUse = TaskList_InUse
    TaskSave = TaskList_Save
    TaskTypeLoadAll = TaskType_LoadAll
    TaskTypeCheckName = TaskType_CheckName
    TaskTypeDelete = TaskType_Delete
    TaskTypeInUse = TaskType_InUse
    TaskTypeSave = TaskType_Save
    Taxonomy_SaveSelection = 10725008
    Taxonomy_Search = 10725009
    Taxonomy_LoadByAlias = 10725010
    Taxonomy_LoadById = 10725011
    Taxonomy_LoadByParent = 10725012
    Taxonomy_LoadAll = 10725013
    Taxonomy_RemoveItemSelection = 10725014
    Taxonomy_LoadSelection = 10725015
    Taxonomy_InUse = 10725016
    Taxonomy_ImportXMlFile = 10725017
    Taxonomy_Save = 10725018
    Taxonomy_DeleteList = 10725019
    Taxonomy_Delete = 10725020
    Taxonomy_CheckDependence = 10725021
    Taxonomy_DeleteDependence = 10725022
    Taxonomy_CheckName = 10725023
    TaxonomyType_Remove = 10725024
    LoadFoldersTemplateArchiveFolder = 10725025
    TemplateFolder_InUse = 10725026
    TemplateFolder_LoadById = 10725027
    ''' <summary>
    ''' User_LoadById lies outside User bounds despite its prefix.
    ''' </summary>
    User_LoadById = 10725028
    User_LoadUsersByUserIdList = 10725029
    User_LoadAll = 10725030
    User_LoadAllForSubstitution = 10725031
    User_LoadWebUsers = 10725032
    User_LoadMarkedAsWebUsers = 10725033
    User_LoadDisabled = 10725034
    User_LoadBlocked = 10725035
    User_LoadHidden = 10725036
    User_LoadUsersByGroupId = 10725037
    User_LoadUsersByGroupIdList = 10725038
    User_LoadByGroupId = 10725039
    User_LoadActive = 10725040
    User_SearchLikeBtnStringAndIsFileAccess = 10725041
    User_SearchLikeBtnStringAndIsFileAccessByUserGroupIdList = 10725042
    User_HideUnhide = 10725043
    User_GetGroupIdsForUser = 10725044
    User_LoadByAccount = 10725045
    User_LoadAllByAccount = 10725046
    User_LoadByNemIdPid = 10725047
    User_LoadByCpr = 10725048
    User_LoadByAccountAndDomainAndPassword = 10725049
    User_ValidateEntraIdUser = 10725050
    User_SetPassword = 10725051
    User_SetPasswordIsTemporary = 10725052
    User_SetHomeDirectory = 10725053
    User_LoadAllowedViewObjectUsers = 10725054
    User_ClearSynchronizedData = 10725055
    User_LoadBySID = 10725056
    User_SaveSID = 10725057
    User_SaveType = 10725058
    User_WebUsersExist = 10725059
    User_UpdateParentGroups = 10725060
    User_GetUsersCount = 10725061
    User_SaveCpr = 10725062
    User_LoadCpr = 10725063
    User_CheckCpr = 10725064
    ''' <summary>
    ''' This member carries 10725065, separate from User_GetCurrentWebConnectionCount.
    ''' </summary>
    Connection_GetCurrentWebConnectionCount = 10725065
    User_LoadUsersByAccessRelation = 10725066
    User_SetLoginState = 10725067
    User_GetUserGuid = 10725068
    User_LoadEntraId = 10725069
    User_LoadByPrimaryEmail = 10725070
    User_SetAuthenticatorState = 10725071
    LoadLastUsedNodesForAUser = 10725072
    LoadPreferencesByUserIdNew = 10725073
    Save_PreferencesPerUser = 10725074
    LoadAllByUserId = 10725075
    CheckNameView = 10725076
    InUseView = 10725077
    DeleteView = 10725078
    LoadAllView = 10725079
    SaveView = 10725080
    DeleteViewStatus = 10725081
    SaveViewStatus = 10725082
    SaveListByViewViewStatus = 10725083
    LoadByViewViewStatus = 10725084
    Search_PerformSearch = 10725085
    Search_Criteria_CheckName = SearchCriteria_CheckName
    Search_Criteria_Delete = SearchCriteria_Delete
    Search_Criteria_LoadAll = SearchCriteria_LoadAll
    Search_Criteria_LoadMySearchCriteria = SearchCriteria_LoadMySearchCriteria
    Search_Criteria_LoadAllSharedForCurrentUser = 10725090
    Search_Criteria_Save = SearchCriteria_Save
    Search_Criteria_LoadById = SearchCriteria_LoadById
    Search_Crietria_LoadCompanyDefaultSearchCriteria = 10725093
    Search_Criteria_LoadByType = SearchCriteria_LoadByType
    Search_Criteria_InUse = SearchCriteria_InUse
    Log_Search_LoadLog = 10725096
    Search_Preferences_Save = SearchPreferences_Save
    Search_Preferences_GetLastByUserId = SearchPreferences_GetLastByUserId
    Search_Preferences_GetById = SearchPreferences_GetById
    SearchResultView_LoadSearchResultViewsForUser = 10725100
    LoadWebPartById = 10725101
    LoadAllWebParts = 10725102
    LoadAllWebPartsByWebSiteId = 10725103
    LoadAllWebPartsByParentId = 10725104
    LoadAllWebPartsByZoneName = 10725105
    DeleteWebPart = 10725106
    SaveWebPart = 10725107
    SavePublishedWebPartProperties = 10725108
    SaveWebPartsPosition = 10725109
    BringWebPartToFront = 10725110
    CopyWebPartsFromWebSiteToWebSite = 10725111
    SendWebPartToBack = 10725112
    LoadWebPartAreaDesignById = 10725113
    LoadAllWebPartAreaDesign = 10725114
    DeleteWebPartAreaDesign = 10725115
    SaveWebPartAreaDesign = 10725116
    WebLoadWebPartAreaDesignByParentId = 10725117
    LoadWebPartAreaSideDesignById = 10725118
    LoadAllWebPartAreaSideDesign = 10725119
    DeleteWebPartAreaSideDesign = 10725120
    SaveWebPartAreaSideDesign = 10725121
    LoadWebPartAreaSideDesignByWebPartAreaDesignId = 10725122
    LoadWebPartContentTemplateById = 10725123
    LoadWebPartContentTemplateByName = 10725124
    LoadAllWebPartContentTemplates = 10725125
    LoadAllWebPartContentTemplatesByType = 10725126
    DeleteWebPartContentTemplate = 10725127
    SaveWebPartContentTemplate = 10725128
    CheckWebPartContentTemplateName = 10725129
    CheckWebPartDesignName = 10725130
    LoadWebPartDesignById = 10725131
    LoadAllWebPartDesign = 10725132
    DeleteWebPartDesign = 10725133
    SaveWebPartDesign = 10725134
    LoadWebPasswordResetById = 10725135
    LoadWebPasswordResetByToken = 10725136
    LoadAllWebPasswordResets = 10725137
    DeleteWebPasswordReset = 10725138
    SaveWebPasswordReset = 10725139
    LoadWebProjectSpaceTemplateById = 10725140
    LoadWebProjectSpaceTemplateByCompoundUrl = 10725141
    LoadWebProjectSpaceTemplateByPageTemplateId = 10725142
    LoadAllWebProjectSpaceTemplates = 10725143
    DeleteWebProjectSpaceTemplate = 10725144
    SaveWebProjectSpaceTemplate = 10725145
    LoadWebProjectSpaceTemplateChildItemsById = 10725146
    CheckWebProjectSpaceTemplateName = 10725147
    WebSiteLoadById = WebSite_LoadById
    WebSiteCreateDraftViaCopy = WebSite_CreateDraftViaCopy
    WebSiteLoadByUrl = WebSite_LoadByUrl
    WebSiteLoadByWebPartDesignId = WebSite_LoadByWebPartDesignId
    WebSiteLoadByWebMenuDesignId = WebSite_LoadByWebMenuDesignId
    WebSiteLoadByWebSiteZoneTemplateId = WebSite_LoadByWebSiteZoneTemplateId
    WebSiteLoadByWebPartContentTemplateId = WebSite_LoadByWebPartContentTemplateId
    WebSiteLoadAll = WebSite_LoadAll
    WebSiteDelete = WebSite_Delete
    WebSiteSave = WebSite_Save
    WebSiteSelectCssById = WebSite_SelectCssById
    WebSiteLoadByThemeId = WebSite_LoadByThemeId
    WebSiteLoadByLayoutId = WebSite_LoadByLayoutId
    WebSiteLoadByMasterPageId = WebSite_LoadByMasterPageId
    WebSiteLoadByWebSiteThemeFontFamilyId = WebSite_LoadByWebSiteThemeFontFamilyId
    WebSiteLoadByWebSiteType = WebSite_LoadByWebSiteType
    WebSiteLoadSpaceOrSpaceTemplateById = WebSite_LoadSpaceOrSpaceTemplateById
    WebSiteLoadWithUserPermission = WebSite_LoadWithUserPermission
    WebSiteLoadProjectSpacesWithUserPermission = WebSite_LoadProjectSpacesWithUserPermission
    WebSiteCheckUrl = WebSite_CheckUrl
    WebSiteCreateDraft = WebSite_CreateDraft
    WebSiteDeleteDraft = WebSite_DeleteDraft
    WebSitePublishDraft = WebSite_PublishDraft
    WebSiteCreateProjectSpaceFromTemplate = WebSite_CreateProjectSpaceFromTemplate
    WebSiteSubscriptionLoad = 10725172
    WebSiteSubscriptionLoadByRecordId = WebSiteSubscription_LoadByRecordId
    WebSiteSubscriptionDelete = WebSiteSubscription_Delete
    WebSiteSubscriptionSave = WebSiteSubscription_Save
    WebSiteThemeCheckName = WebSiteTheme_CheckName
    WebSiteThemeLoadById = WebSiteTheme_LoadById
    WebSiteThemeLoadAll = WebSiteTheme_LoadAll
    WebSiteThemeLoadByWebSiteThemeFontFamilyId = WebSiteTheme_LoadByWebSiteThemeFontFamilyId
    WebSiteThemeDelete = WebSiteTheme_Delete
    WebSiteThemeSave = WebSiteTheme_Save
    WebSiteThemeBackgroundImageLoadById = WebSiteThemeBackgroundImage_LoadById
    WebSiteThemeBackgroundImageLoadAll = WebSiteThemeBackgroundImage_LoadAll
    WebSiteThemeBackgroundImageDelete = WebSiteThemeBackgroundImage_Delete
    WebSiteThemeBackgroundImageSave = WebSiteThemeBackgroundImage_Save
    WebSiteThemeBackgroundImageLoadByParentId = WebSiteThemeBackgroundImage_LoadByParentId
    WebSiteThemeFontFamilyCheckName = WebSiteThemeFontFamily_CheckName
    WebSiteThemeFontFamilyLoadById = WebSiteThemeFontFamily_LoadById
    WebSiteThemeFontFamilyLoadByGuid = WebSiteThemeFontFamily_LoadByGuid
    WebSiteThemeFontFamilyLoadAll = WebSiteThemeFontFamily_LoadAll
    WebSiteThemeFontFamilyDelete = WebSiteThemeFontFamily_Delete
    WebSiteThemeFontFamilySave = WebSiteThemeFontFamily_Save
    WebSiteThemeLayoutCheckName = WebSiteThemeLayout_CheckName
    WebSiteThemeLayoutLoad = 10725194
    WebSiteThemeLayoutLoadAll = WebSiteThemeLayout_LoadAll
    WebSiteThemeLayoutDelete = WebSiteThemeLayout_Delete
    WebSiteThemeLayoutSave = WebSiteThemeLayout_Save
    WebSiteThemePopularLoad = 10725198
    WebSiteThemePopularLoadAll = WebSiteThemePopular_LoadAll
    WebSiteThemePopularDelete = WebSiteThemePopular_Delete
    WebSiteThemePopularSave = WebSiteThemePopular_Save
    WebSiteZoneTemplateLoad = 10725202
    WebSiteZoneTemplateLoadAll = WebSiteZoneTemplate_LoadAll
    WebSiteZoneTemplateDelete = WebSiteZoneTemplate_Delete
    WebSiteZoneTemplateSave = WebSiteZoneTemplate_Save
    WebSiteZoneTemplateCheckName = WebSiteZoneTemplate_CheckName
    WebStreamLoad = 10725207
    WebStreamLoadAll = WebStream_LoadAll
    WebStreamDelete = WebStream_Delete
    WebStreamUpdateByFileFolderId = WebStream_UpdateByFileFolderId
    WebStreamSave = WebStream_Save
    WebSubscribedActionLoad = 10725212
    WebSubscribedActionDelete = WebSubscribedAction_Delete
    WebSubscribedActionSave = WebSubscribedAction_Save
    WebSubscribedActionLoadAvailable = WebSubscribedAction_LoadAvailable
    PermissionLogLoadPermissionLog = 10725216
    DocumentMailListDelete = DocumentMailList_Delete
    DocumentMailListSave = DocumentMailList_Save
    DocumentMailListLoadByDocumentId = DocumentMailList_LoadByDocumentId
    DocumentMailListLoadBySearchArgs = DocumentMailList_LoadBySearchArgs
    DocumentMailListPartDelete = DocumentMailListPart_Delete
    DocumentMailListPartSave = DocumentMailListPart_Save
    DocumentMailListPartLoadByDocumentId = DocumentMailListPart_LoadByDocumentId
    DocumentMailListPartLoadDailyMailByDocumentId = DocumentMailListPart_LoadDailyMailByDocumentId
    MailListTypeLoadById = MailListType_LoadById
    MailListTypeLoadAll = MailListType_LoadAll
    MailListTypeSave = MailListType_Save
    MailListTypeDelete = MailListType_Delete
    MailListTypeInUse = MailListType_InUse
    ''' <summary>
    ''' This name is declared as MailLIstType_AnyExists.
    ''' </summary>
    MailListTypeAnyExists = MailLIstType_AnyExists
    MailListTypeCheckName = MailListType_CheckName
    WorkflowDelete = Workflow_Delete
    WorkflowDisable = Workflow_Disable
    WorkflowLoadAll = Workflow_LoadAll
    WorkflowLoadById = Workflow_LoadById
    WorkflowLoadCheckedByRecordIdTableId = Workflow_LoadCheckedByRecordIdTableId
    WorkflowLoadRelatedObjectTypeIds = Workflow_LoadRelatedObjectTypeIds
    WorkflowLoadByTableIdListIDs = Workflow_LoadByTableIdListIDs
    WorkflowSaveRelatedObjectTypeIds = Workflow_SaveRelatedObjectTypeIds
    WorkflowSave = Workflow_Save
    WorkflowCopy = Workflow_Copy
    WorkflowStart = Workflow_Start
    WorkflowLoadByTableId = Workflow_LoadByTableId
    WorkflowCheckName = Workflow_CheckName
    WorkflowLoadByLoadType = Workflow_LoadByLoadType
    WorkflowLoadByExternalPublishSiteId = 10725246
    WorkflowLoadForExternalPublish = Workflow_LoadForExternalPublish
    WorkflowCopyPermissionAndTypes = 10725248
    WorkflowAccessDelete = WorkflowAccess_Delete
    WorkflowAccessLoadById = WorkflowAccess_LoadById
    WorkflowAccessLoadActive = WorkflowAccess_LoadActive
    WorkflowAccessSave = WorkflowAccess_Save
    WorkflowActivityLogEntryDelete = WorkflowActivityLogEntry_Delete
    WorkflowActivityLogEntryLoadById = WorkflowActivityLogEntry_LoadById
    WorkflowActivityLogEntryLoadAll = WorkflowActivityLogEntry_LoadAll
    WorkflowActivityLogEntryLoadByDocumentVersion = WorkflowActivityLogEntry_LoadByDocumentVersion
    WorkflowActivityLogEntryLoadByTrackedItem = WorkflowActivityLogEntry_LoadByTrackedItem
    WorkflowActivityLogEntrySave = WorkflowActivityLogEntry_Save
    WorkflowActivityLogEntryExists = WorkflowActivityLogEntry_Exists
    WorkflowExternalSiteRelationDelete = WorkflowExternalSiteRelation_Delete
    WorkflowExternalSiteRelationDeleteBySiteIdWorkflowIdType = 10725261
    WorkflowExternalSiteRelationLoadById = WorkflowExternalSiteRelation_LoadById
    WorkflowExternalSiteRelationLoadBySiteId = WorkflowExternalSiteRelation_LoadBySiteId
    WorkflowExternalSiteRelationSave = WorkflowExternalSiteRelation_Save
    GetWorkflowInstanceById = 10725265
    SaveWorkflowInstance = 10725266
    GetWorkflowInstanceByGUID = 10725267
    LoadNotStartedWorkflowInstance = 10725268
    LoadRunningNewWorkflowInstance = 10725269
    SaveWorkflowStartedInformation = 10725270
    SaveWorkflowCompletedInformation = 10725271
    LoadAllWorkflowInstanceNodes = 10725272
    AddEventToWorkflowSendEventQueue = 10725273
    GetWorkflowSendEventList = 10725274
    GetSendEventsByInstanceId = 10725275
    DeleteWorkflowSendEvent = 10725276
    ClearWorkflowSendEventList = 10725277
    HandleWorkflowSendEventNotification = 10725278
    DeleteWorkflowSystemEvent = 10725279
    SaveWorkflowSystemEvent = 10725280
    GetWorkflowSystemEventsByWorkflowId = 10725281
    GetWorkflowSystemEventBySystemEvent = 10725282
    GetWorkflowSystemEventByIds = 10725283
    GetAllWorkflowSystemEvents = 10725284
    LoadSqlTrackingWorkflowInstance = 10725285
    DeleteTrackingWorkflowInstance = 10725286
    DeleteTrackingWorkflowInstanceByGuid = 10725287
    GetTrackingWorkflowInstance = 10725288
    GetWorkflowVersionsByWorkflowId = 10725289
    GetLatestWorkflowVersionByIdWorkflowId = 10725290
    GetLatestWorkflowPublishVersionByIdWorkflowId = 10725291
    DeleteWorkflowVersion = 10725292
    GetWorkflowVersionById = 10725293
    SaveWorkflowVersion = 10725294
    GetWorkflowVersionByPublishedFileName = 10725295
    DeleteWorkflowVersionMethod = 10725296
    GetWorkflowVersionMethodListByWorkflowVersionId = 10725297
    SaveWorkflowVersionMethod = 10725298
    WorkflowVersionProperty_LoadByWrokflowVersion = 10725299
    Zipcode_DeleteByKey = 10725300
    dtSearchPrioritizeIndex = 10725301
    FindPdfOperationAllowed = 10725302
    ''' <summary>
    ''' The Image_ values are declared out of order. Values come from their initializers, not from
    ''' source order.
    ''' </summary>
    Image_GetCompressedDataResMinimized = 10725310
    Image_GetUnCompressedDataRes = 10725307
    UserTokenGetUserId = 10725303
    Image_GetCompressedData = 10725306
    Role_LoadAllOrganizationalRoleRoles = Role_Model_LoadAllOrganizationalRoleRoles
    WebHookIsValidName = WebHook_IsValidName
    UserMobileSavePlayerId = UserMobile_SavePlayerId
    PropertyProfile_Load = 10725311
    AuthenticatorSessionTrack = AuthenticatorSession_Track
    WebHookLoadAll = WebHook_LoadAll
    WebCommentLoadById = WebComment_LoadById
    WebHookEventLoadAllByWebHookId = WebHookEvent_LoadAllByWebHookId
    Role_LoadAllDigitalPostReceiverSystemRoles = Role_Model_LoadAllDigitalPostReceiverSystemRoles
    Role_LoadAllDocumentTypeRoles = Role_Model_LoadAllDocumentTypeRoles
    Role_LoadAllExplorerViewRoles = Role_Model_LoadAllExplorerViewRoles
    Role_LoadAllMailingListRoles = Role_Model_LoadAllMailingListRoles
    WebCommentDelete = WebComment_Delete
    SmsConfirmationSave = SmsConfirmation_Save
    UserInformationLoadById = UserInformation_LoadById
    WebHookEventLoadAllPending = WebHookEvent_LoadAllPending
    Image_GetCompressedDataRes = 10725309
    WebHookSave = WebHook_Save
    Image_GetCompressedDataWithoutResize = 10725305
    Designer_MetaFormConfig_LoadByParentId = MetaForm_FormLoadByParentId
    MetaForm_LoadByMFRuleId = 10725312
    Role_LoadAllMetaformFieldRoles = Role_Model_LoadAllMetaformFieldRoles
    Designer_MetaFormConfig_Save = MetaForm_Save
    UserMobileGetCurrentConnectionCount = UserMobile_GetCurrentConnectionCount
    IpAddressLoadAll = IPAddress_LoadAll
    WebCommentLoadByParentId = WebComment_LoadByParentId
    Role_LoadAllNoteProfileRoles = Role_Model_LoadAllNoteProfileRoles
    WebHookEventDeleteObsolete = WebHookEvent_DeleteObsolete
    SmsConfirmationLoadAll = SmsConfirmation_LoadAll
    Role_LoadAllAccountRoles = Role_Model_LoadAllAccountRoles
    ''' <summary>
    ''' This member is declared as Designer_Model_DeleteForm.
    ''' </summary>
    Designer_MetaFormConfig_Delete = Designer_Model_DeleteForm
    Role_LoadAllFavouriteTabViewRoles = Role_Model_LoadAllFavouriteTabViewRoles
    Role_LoadAllowedAgendaRoles = Role_Model_LoadAllowedAgendaRoles
    Role_LoadFunctionsInRole = Role_Model_LoadFunctionsInRole
    IpAddressSetLoginState = IPAddress_SetLoginState
    DeleteOldMobileDevices = UserMobile_DeleteOldMobileDevices
    MetaForm_UserForm_Load = MetaForm_LoadUserForm
    Role_LoadAllExternalPublishSiteRoles = Role_Model_LoadAllExternalPublishSiteRoles
    Image_GetCompressedDataWithoutResizeMinimized = 10725308
    WebHookDelete = WebHook_Delete
    Designer_MetaFormConfig_LoadByMainFormId = MetaForm_FormLoadByMainFormId
    Designer_MetaFormVersionConfig_RemoveOldDesignerVerisons = Designer_RemoveOldDesignerVersions
    Designer_MetaFormConfig_LoadByIdVersionId = MetaForm_FormLoadByFormIdVersionId
    Role_LoadAll = Role_Model_LoadAll
    Designer_PropertyProfile_LoadPrimaryProfiles = PropertyProfile_LoadPrimaryProfiles
    WebCommentCheckUrl = WebComment_CheckUrl
    Role_LoadAllSubjectRoles = Role_Model_LoadAllSubjectRoles
    Role_LoadAllOrganizationalRoles = Role_Model_LoadAllOrganizationalRoles
    Role_SaveFunction = Role_Model_SaveFunction
    Designer_MetaFormVersionConfig_Load = MetaForm_FormVersionLoadById
    Role_LoadAllABRoles = Role_Model_LoadAllABRoles
    Designer_MetaFormConfig_CheckName = Designer_Model_FormCheckName
    WebCommentLoadByUrl = WebComment_LoadByUrl
    UserMobileExpire = UserMobile_Expire
    Designer_MetaFormConfig_LoadByTypeAndKind = MetaForm_FormLoadByTypeAndKind
    Role_LoadAllMailListNotificationAtArrivalRoles = Role_Model_LoadAllMailListNotificationAtArrivalRoles
    UserMobileLoadAll = UserMobile_LoadAll
    ''' <summary>
    ''' Log_Write fills 10725304 in the run from 10725302 to 10725318.
    ''' </summary>
    Log_Write = 10725304
    AuthenticatorSessionGetLatestSession = AuthenticatorSession_GetLatestSession
    Role_LoadAllWorkflowRoles = Role_Model_LoadAllWorkflowRoles
    Role_LoadAllReportRoles = Role_Model_LoadAllReportRoles
    WebCommentLoadBranchById = WebComment_LoadBranchById
    WebCommentLoadAll = WebComment_LoadAll
    Designer_MetaFormConfig_InUse = MetaForm_InUse
    Role_Save = Role_Model_Save
    MetaForm_UserForm_Exist = MetaForm_ExistUserForm
    MetaForm_SetFormAsStarted = MetaForm_FormSetAsStartForm
    Role_RemoveFunction = Role_Model_RemoveFunction
    Role_LoadAllCustomSendToRoles = Role_Model_LoadAllCustomSendToRoles
    WebCommentSave = WebComment_Save
    SmsConfirmationLoadByPin = SmsConfirmation_LoadByPin
    UserInformationLoadUserId = UserInformation_GetUserId
    WebHookLoadById = WebHook_LoadById
    WebHookLoadAllHomogeneous = WebHook_LoadAllHomogeneous
    Role_LoadAllAgendaRoles = Role_Model_LoadAllAgendaRoles
    Designer_MetaFormConfig_LoadByName = MetaForm_FormLoadByName
    WebCommentLoadBranchByIds = WebComment_LoadBranchByIds
    Role_LoadAllMailingListDistributeRoles = Role_Model_LoadAllMailingListDistributeRoles
    WebHookEventSave = WebHookEvent_Save
    Role_LoadAllFavouriteRoles = Role_Model_LoadAllFavouriteRoles
    Designer_MetaFormConfig_Load = MetaForm_FormLoadByFormId
    Role_LoadAllProjectTypeRoles = Role_Model_LoadAllProjectTypeRoles
    Role_LoadAllDocumentFlowTypeRoles = Role_Model_LoadAllDocumentFlowTypeRoles
    SmsConfirmationDelete = SmsConfirmation_Delete
    Role_LoadAllDocumentBoxSenderSystemRoles = Role_Model_LoadAllDocumentBoxSenderSystemRoles
    Designer_MetaFormConfig_LoadAllNewDesign = MetaForm_LoadAllNewDesign
    Role_LoadAllTemplateRoles = Role_Model_LoadAllTemplateRoles
    Role_LoadAllSharedLMLRoles = Role_Model_LoadAllSharedLMLRoles
    Role_LoadByRoleId = Role_Model_LoadByRoleId
    Role_LoadAllAllowedOrganizationalRoles = Role_Model_LoadAllAllowedOrganizationalRoles
    Designer_MetaFormVersionConfig_LoadByFormId = MetaForm_FormVersionLoadByFormId
    Designer_MetaFormConfig_LoadByTypeWithTitle = MetaForm_FormLoadByTypeWithTitle
    Role_LoadAllDigitalPostSenderSystemRoles = Role_Model_LoadAllDigitalPostSenderSystemRoles
    Role_LoadAllFavouriteTabRoles = Role_Model_LoadAllFavouriteTabRoles
    WebHookLoadByTableIdListIDs = WebHook_LoadByTableIdListIDs
    Designer_MetaFormVersionConfig_RollbackVersion = Designer_RollbackVersion
    Role_LoadAllSavedSearchRoles = Role_Model_LoadAllSavedSearchRoles
    Designer_MetaFormVersionConfig_RemoveHistory = Designer_RemoveHistory
    Role_LoadAllSearchResultViewRoles = Role_Model_LoadAllSearchResultViewRoles
    Role_LoadAllAutomaticFileCreationRoles = Role_Model_LoadAllAutomaticFileCreationRoles
    Designer_MetaFormConfig_LoadByType = MetaForm_FormLoadByType
    Role_Delete = Role_Model_Delete
    Role_LoadAllAdministrativeRoles = Role_Model_LoadAllAdministrativeRoles
    SmsConfirmationLoadByPinAndAccount = SmsConfirmation_LoadByPinAndAccount
    ' Further members that callers use, numbered after the last value in order of first use.
    OpenCommonReport = 10725313
    RetryFailedShipment = 10725314
    CreateNewTemplateDocument = 10725315
    RegisterDocumentToFileFromGallery = 10725316
    RetrieveReceipt = 10725317
    ''' <summary>
    ''' This is the highest value, 10725318.
    ''' </summary>
    AttachmentType_LoadAll = 10725318
End Enum
End Namespace
