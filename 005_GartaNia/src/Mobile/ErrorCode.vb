Imports GartaNia.Localization

Namespace Mobile
''' <summary>
''' Specifies the error messages.
''' </summary>
Public Enum ErrorCode

    ''' <summary>
    ''' Operation succeeded. No error.
    ''' </summary>
    <Label("@General_OperationSucceeded")>
    Success

    ''' <summary>
    ''' Operation failed as the token is expired.
    ''' </summary>
    <Label("@General_TokenExpired")>
    TokenExpired
    ''' <summary>
    ''' Operation failed due to insufficient license.
    ''' </summary>
    <Label("@General_NoSufficientLicense")>
    NoLicense

    ''' <summary>
    ''' Operation failed due to invalid username or password.
    ''' </summary>
    <Label("@ConnectionString_InvalidUsernamOrPassword")>
    InvalidUserNameOrPassword

    ''' <summary>
    ''' Operation failed as the specified parent object does not exists.
    ''' </summary>
    <Label("@General_ObjectDoesNotExist")>
    IncorrectParent

    ''' <summary>
    ''' Operation failed due to insufficient license.
    ''' </summary>
    <Label("@General_NoSlotsAvailable")>
    NoLicenseSlot

    ''' <summary>
    ''' Operation failed due to invalid parameters.
    ''' </summary>
    <Label("@General_InvalidParameters")>
    InvalidParemeter

    ''' <summary>
    ''' General error occurred during the operation which stops or fails the operation.
    ''' </summary>
    <Label("@General_OperationFailed")>
    Exception

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to read information/ Organizational Units.
    ''' </summary>
    <Label("@General_NoPermissionsForRequestedInformation")>
    NoPermissionToReadLevel

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to read the requested saved search.
    ''' </summary>
    <Label("@General_SavedSearchInaccessible")>
    NoPermissionsForSavedSearch

    ''' <summary>
    ''' Operation failed as the selected object type is not supported. E.g. FileFolder.
    ''' </summary>
    <Label("@General_ObjectTypeNotSupported")>
    NotSupportedObjectType

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to create folder.
    ''' </summary>
    <Label("@General_NoSufficientPermissions")>
    NoPermissionToCreateFolder

    ''' <summary>
    ''' Operation failed as the user does not have a user account in GartaNia.
    ''' </summary>
    <Label("@General_UserNotRegisteredInGartaNia")>
    NotGartaNiauser

    ''' <summary>
    ''' Operation failed as the document is not found or the user does not have the required permission to view it.
    ''' </summary>
    <Label("@General_NoPermissionsViewDocument")>
    DocumentNotFound

    ''' <summary>
    ''' Operation failed as the document is not available in DocumentStore.
    ''' </summary>
    <Label("@General_DocumentNotFoundInDocumentStore")>
    NoDocumentInDocumentStore

    ''' <summary>
    ''' Operation failed as the selected destination does not exists.
    ''' </summary>
    <Label("@General_ObjectDoesNotExist")>
    IncorrectDestination

    ''' <summary>
    ''' Operation failed as the selected parent type is not supported.
    ''' </summary>
    <Label("@General_DestinationTypeNotSupported")>
    NotSupportedDestinationType

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to upload.
    ''' </summary>
    <Label("@General_NoPermissionsToUpload")>
    NoPermissionToUploadFile

    ''' <summary>
    ''' Operation failed as the selected language is not available. E.g. "it".
    ''' </summary>
    <Label("@General_NoLabelsForLanguage")>
    NoLanguageForSpecifiedId

    ''' <summary>
    ''' Operation failed as it is not allowed to create document folder inside Pictures folder.
    ''' </summary>
    <Label("@General_NoDocumentFolderInsidePictureFolder")>
    DocumentFolderInImageFolderNotAllowed

    ''' <summary>
    ''' Operation failed as folder with the same name already exists.
    ''' </summary>
    <Label("@General_FolderAlreadyExistInDestinationSpecified")>
    FolderWithNameExists

    ''' <summary>
    ''' Operation failed as the document is encrypted.
    ''' </summary>
    <Label("@General_DocumentEncrypted")>
    DocumentIsEncrypted

    ''' <summary>
    ''' Operation failed as the no preview is available for the selected document.
    ''' </summary>
    <Label("@General_NoPreviewForDocument")>
    NoPreviewForDocument

    ''' <summary>
    ''' Operation failed as the no license key is registered.
    ''' </summary>
    <Label("@LicensKey_FieldHasToBefilled")>
    LicenseKeyIsEmpty

    ''' <summary>
    ''' Operation failed as the license key is corrupted.
    ''' </summary>
    <Label("@LicenseKey_CorruptOrNotvalid")>
    LicenseKeyIsCorrupted

    ''' <summary>
    ''' Operation failed as the license is expired.
    ''' </summary>
    <Label("@License_LicenseIsExpired")>
    LicenseIsExpired

    ''' <summary>
    ''' Operation failed due to a license language error.
    ''' </summary>
    <Label("@License_ErrorLanguages")>
    LicenseErrorLanguages

    ''' <summary>
    ''' Operation failed as the number of allowed concurrent users exceeds.
    ''' </summary>
    <Label("@License_InformatinoAboutUsersNumbers")>
    LicenseNoModuleConcurentUsers

    ''' <summary>
    ''' Operation failed as no language is selected.
    ''' </summary>
    <Label("@License_ContainAtleastOneLanguage")>
    LicenseNoLanguages

    ''' <summary>
    ''' Operation failed as the document is already loaded to Pictures folder.
    ''' </summary>
    <Label("@General_FailedLoadDocumentToPictureFolder")>
    DocumentInPictureFolder
    ''' <summary>
    ''' Operation failed as the permission profile for note is not found.
    ''' </summary>
    <Label("@General_MandatoryPermissionProfileSet")>
    NotesProfileMissing
    ''' <summary>
    ''' Operation failed as the document is not in native format.
    ''' </summary>
    <Label("@General_DocumentNotNative")>
    DocumentNotNative

    ''' <summary>
    ''' Operation failed as the document version is not found.
    ''' </summary>
    <Label("@General_DocumentVersionNotFound")>
    DocumentVersionNotFound

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to edit a document.
    ''' </summary>
    <Label("@General_NoPermissionEditDocument")>
    NoPermissionToEditDocument

    ''' <summary>
    ''' Operation failed as the document is checked-out by another user.
    ''' </summary>
    <Label("@General_DocumentCheckedOutByAnotherUser")>
    DocumentIsLockedByAnotherUser

    ''' <summary>
    ''' Operation failed as the document is not checked-out.
    ''' </summary>
    <Label("@General_DocumentNotCheckedOut")>
    DocumentIsNotCheckedOut

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to undo check-out.
    ''' </summary>
    <Label("@General_NoPermissionsUndoCheckout")>
    NoPermissionToUndoCheckOut

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to create document version.
    ''' </summary>
    <Label("@General_NoPermissionsToCreateDocumentVersion")>
    NoPermissionToCreateDocumentVersion

    ''' <summary>
    ''' Operation failed as default document type for a file folder is not set.
    ''' </summary>
    <Label("@General_DefaultDocTypeNotFound")>
    DefaultDocumentTypeNotFound

    ''' <summary>
    ''' Operation failed as the note is not found.
    ''' </summary>
    <Label("@General_NoteNotFound")>
    NoteNotFound

    ''' <summary>
    ''' Operation failed as the parent file is locked by another user.
    ''' </summary>
    <Label("@General_ParentFileLocked")>
    ParentFileIsLocked

    ''' <summary>
    ''' Operation failed as the document is deleted.
    ''' </summary>
    <Label("@General_DocumentDeleted")>
    DocumentIsDeleted

    ''' <summary>
    ''' Operation failed as the document status is read-only.
    ''' </summary>
    <Label("@General_DocumentStatusReadOnly")>
    DocumentStatusIsReadOnly

    ''' <summary>
    ''' Operation failed as the note is locked by another user.
    ''' </summary>
    <Label("@General_NoteLocked")>
    NoteIsLocked

    ''' <summary>
    ''' Operation failed as the note profile is not found.
    ''' </summary>
    <Label("@General_NoteProfileNotAvailable")>
    NoteProfileIsNotAvailable

    ''' <summary>
    ''' Operation failed as the document with the same name already exists.
    ''' </summary>
    <Label("@General_DocumentAlreadyExists")>
    DocumentWithSameNameAlreadyExists

    ''' <summary>
    ''' Operation failed as selected object is not found.
    ''' </summary>
    <Label("@General_ObjectNotFound")>
    ObjectNotFound

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to read contact lists.
    ''' </summary>
    <Label("@General_NoPermissionsForRequestedContactList")>
    NoPermissionForContactList

    ''' <summary>
    ''' Operation failed as the selected image is not found.
    ''' </summary>
    <Label("@General_ImageHasNotBeenFound")>
    ImageNotFound

    ''' <summary>
    ''' Operation failed as the selection document is not an image.
    ''' </summary>
    <Label("@General_DocumentNotImage")>
    DocumentNotImage
    ''' <summary>
    ''' Operation failed as it is not allowed to create document folder inside Videos folder.
    ''' </summary>
    <Label("@General_NoDocumentFolderInsideVideoFolder")>
    DocumentFolderInVideoFolderNotAllowed

    ''' <summary>
    ''' Operation failed as the document is already loaded to Videos folder.
    ''' </summary>
    <Label("@General_FailedLoadDocumentToVideoFolder")>
    DocumentInVideoFolder

    ''' <summary>
    ''' Operation failed as the document is already loaded to Emails folder.
    ''' </summary>
    <Label("@General_FailedLoadDocumentToEmailFolder")>
    DocumentInEmailFolder

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to see committees in agenda.
    ''' </summary>
    <Label("@Agenda_NoPermissionViewCommittee")>
    NoPermissionToSeeAgendaCommittee

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to see meetings in agenda.
    ''' </summary>
    <Label("@Agenda_NoPermissionsViewMeetings")>
    NoPermissionToSeeAgendaMeetings

    ''' <summary>
    ''' Operation failed as the meeting can not be started.
    ''' </summary>
    <Label("@Agenda_MeetingCannotBeStarted")>
    MeetingCannotBeStarted

    ''' <summary>
    ''' Operation failed as the meeting can not be stopped.
    ''' </summary>
    <Label("@Agenda_MeetingCannotBeStopped")>
    MeetingCannotBeStopped

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to enter decision(s).
    ''' </summary>
    <Label("@Agenda_NotAllowedEnterDecision")>
    NoPermissionToEditDecisions

    ''' <summary>
    ''' Operation failed as the decision is locked by another user.
    ''' </summary>
    <Label("@Agenda_DecisionLockedByUser")>
    DecisionIsLockedByAnotherUser

    ''' <summary>
    ''' Operation failed as the selected decision is not found.
    ''' </summary>
    <Label("@Agenda_DecisionNotFound")>
    DecisionIsNotFound

    ''' <summary>
    ''' Operation failed as the meeting status does not allow entering decisions.
    ''' </summary>
    <Label("@Agenda_DecisionEnteringDisallowed")>
    MeetingStatusDisallowEnteringDecisions

    ''' <summary>
    ''' Operation failed as the parent file of a selection document does not allow editing.
    ''' </summary>
    <Label("@General_CaseStatusPreventsFromEditing")>
    ParentFileNotAllowToEditDocuments

    ''' <summary>
    ''' Operation failed as the committee is not found.
    ''' </summary>
    <Label("@Agenda_CommitteeNotFound")>
    AgendaCommitteeNotFound

    ''' <summary>
    ''' Operation failed as the decision template is not set.
    ''' </summary>
    <Label("@Agenda_DecisionTemplateNotSet")>
    AgendaDecisionTemplateNotSet

    ''' <summary>
    ''' Operation failed as the decision template is not found.
    ''' </summary>
    <Label("@Agenda_DecisionTemplateNotFound")>
    AgendaDecisionTemplateNotFound

    ''' <summary>
    ''' Operation failed as the decision is not saved.
    ''' </summary>
    <Label("@Agenda_DecisionNotSaved")>
    AgendaDecisionNotSaved

    ''' <summary>
    ''' Operation failed as the document store initialization is failed.
    ''' </summary>
    <Label("@Agenda_DSInitializionFailed")>
    FailedToInitializeDocumentStore

    ''' <summary>
    ''' Operation failed as the selected document is not a pdf file.
    ''' </summary>
    <Label("@Agenda_OnlyPDFAllowed")>
    UploadedDocumentIsNotPdf

    ''' <summary>
    ''' Operation failed as the selection document is empty.
    ''' </summary>
    <Label("@Agenda_UploadedDocEmpty")>
    UploadedDocumentIsEmpty

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to edit note(s).
    ''' </summary>
    <Label("@Agenda_NoPermissionEditNote")>
    NoPermissionToEditNote

    ''' <summary>
    ''' Operation failed as the selected note is not found.
    ''' </summary>
    <Label("@Agenda_NoteCannotBeFound")>
    AgendaNoteNotFound

    ''' <summary>
    ''' Operation failed as the pdf is not available.
    ''' </summary>
    <Label("@DNWE_PDFNotAvailable")>
    PDFNotAvailable

    ''' <summary>
    ''' Operation failed as the selected document can not be converted.
    ''' </summary>
    <Label("@DNWE_DocumentCannotBeConverted")>
    DocumentCannotBeConverted

    ''' <summary>
    ''' Operation failed as the search query is invalid.
    ''' </summary>
    <Label("@Search_InvalidQuery")>
    InvalidSearchQuery

    ''' <summary>
    ''' Operation failed as no decision is entered during the meeting.
    ''' </summary>
    <Label("@Agenda_CannotEndMeeting")>
    MeetingNoDecisionsYet

    ''' <summary>
    ''' Operation failed as the meeting status disallows changing member status. E.g. "Completed/Closed" meetings.
    ''' </summary>
    <Label("@Agenda_MeetingStatusForbidsMemberStatusChange")>
    MemberStatusCannotBeChanged

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to change member status.
    ''' </summary>
    <Label("@Agenda_NoPermissionChangeMemberStatus")>
    NoPermissionChangeMemberStatus

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to view agenda item.
    ''' </summary>
    <Label("@Agenda_NoPermissionToViewItem")>
    Agenda_NoPermissionViewAgendaItem

    ''' <summary>
    ''' Operation failed as the agenda is not published.
    ''' </summary>
    <Label("@Agenda_NotPublished")>
    AgendaIsNotPublished

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to edit folder properties.
    ''' </summary>
    <Label("@dnwe_nopermissionseditfolderproperties")>
    NoPermissionToEditFolderProperties

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to view users and groups.
    ''' </summary>
    <Label("@dnwe_nopermissionstoviewuserslist")>
    NoPermissionViewUsersAndGroups

    ''' <summary>
    ''' Operation failed as the user does not have the required permission to view contacts.
    ''' </summary>
    <Label("@ErrorCode_NoPermissionToViewContacts")>
    NoPermissionViewContacts

    ''' <summary>
    ''' Operation failed as the user crosses the number of allowed failed login attempts.
    ''' </summary>
    <Label("@General_LoginCountExceed")>
    LoginCountExceed

    ''' <summary>
    ''' Operation failed as the user account is blocked.
    ''' </summary>
    <Label("@ErrorCode_UserIsBlocked")>
    UserIsBlocked

    ''' <summary>
    ''' Operation failed due to entering incorrect SMS code.
    ''' </summary>
    <Label("@General_MobileLoginFailed")>
    LoginFailedAttemptsRemaining

    ''' <summary>
    ''' Operation failed as the user has not configured mobile number in GartaNia Web User Client.
    ''' </summary>
    <Label("@General_SMSValidationRequired")>
    SmsValidationRequired

    ''' <summary>
    '''    Mobile phone number is missing in GartaNia User Client
    ''' </summary>
    <Label("@General_MobileNumberMissing")>
    MobilePhoneNumberIsMissing

    ''' <summary>
    '''    Country code is missing in the specified phone number
    ''' </summary>
    <Label("@General_IncorrectCountryCode")>
    CountryCodeIsIncorrect

    ''' <summary>
    '''    Mobile phone number is not a number
    ''' </summary>
    <Label("@General_IncorrectMobileNumber")>
    MobilePhoneNumberIsIncorrect

    ''' <summary>
    '''    Error during sending the SMS to mobile phone
    ''' </summary>
    <Label("@General_ErrorSendingSMS")>
    ErrorSendingSms

    ''' <summary>
    '''   The pin code is incorrect
    ''' </summary>
    <Label("@General_IncorrectPin")>
    PinCodeIsIncorrect

    ''' <summary>
    '''   The pin code is obsolete (time exceeded)
    ''' </summary>
    <Label("@General_PinCodeObsolete")>
    PinCodeIsObsolete

    ''' <summary>
    ''' User crosses the maximum number of tries for entering PIN Code.
    ''' </summary>
    <Label("@General_WrongPinTriesExceeded")>
    NumberEnteringPinExceeded

    ''' <summary>
    ''' User crosses the maximum number of tries for generating PIN Code.
    ''' </summary>
    <Label("@General_PINGenerationTriesExceeded")>
    NumberGeneratingPinExceeded

    ''' <summary>
    ''' Account is not available for GartaNia Mobile
    ''' </summary>
    <Label("@General_AccNotAvailableInDNMobile")>
    NotAvailableInMobile
    ''' <summary>
    ''' Operation failed as it is not allowed to create document folder inside Emails folder.
    ''' </summary>
    <Label("@General_NoDocumentFolderInsideEmailFolder")>
    DocumentFolderInEmailFolderNotAllowed
    ''' <summary>
    ''' Operation failed as it is not allowed to create document folder inside Media folder.
    ''' </summary>
    <Label("@General_NoDocumentFolderInsideMediaFolder")>
    DocumentFolderInMediaFolderNotAllowed

    ''' <summary>
    ''' Operation failed as the selected document type is not supported on the device. E.g. "Contacts" on Android device.
    ''' </summary>
    <Label("@General_ItemsUnsupportedOnDevice")>
    ItemsNotSupportedOnDevice
    ''' <summary>
    ''' Operation failed as the document is already loaded to Media folder.
    ''' </summary>
    <Label("@General_FailedLoadDocumentToMediaFolder")>
    DocumentInMediaFolder
End Enum
End Namespace
