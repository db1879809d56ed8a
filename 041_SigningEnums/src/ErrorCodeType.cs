using System;
using System.ComponentModel;

namespace SigningEnums
{
    /// <summary>
    /// Numeric values are grouped into per-area ranges, accounts 1000-1099, envelope documents
    /// 1100-1199, envelopes 1200-1299, general 1300 and up, signing portal 1400-1499, signers
    /// 1500-1599, so the code alone tells which area raised it. Description holds the
    /// developer-facing message and Label holds the localisation key the portal resolves. Several
    /// members share one Label, so a changed key text shows up on every code that uses it. Codes
    /// are sent to clients and may be stored, so existing numbers must never be renumbered or
    /// reused; add new codes in a free slot inside the matching range. UnknownException sits at
    /// 999, below every range, so it cannot collide with an area code.
    /// </summary>
    public enum ErrorCodeType
    {
        /// <summary>
        /// Unknown exception
        /// </summary>
        [Description("Unknown Exception")]
        UnknownException = 999,
        #region Error Codes

        #region Accounts: Errors 1000 - 1099

        /// <summary>
        /// Account get by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Get account by Id")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountGetByIdBadRequest = 1000,
        /// <summary>
        /// Account not found
        /// </summary>
        [Description("NOT FOUND: Account not found")]
        [Label("@ErrorCodeType_CannotFindAccount")]
        AccountNotFound = 1001,
        /// <summary>
        /// Account create BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Create account")]
        [Label("@ErrorCodeType_CannotCreateAccount")]
        AccountCreateBadRequest = 1002,
        /// <summary>
        /// Account exists for current api key
        /// </summary>
        [Description("BAD REQUEST: Account for Current APIkey already exists")]
        [Label("@ErrorCodeType_AccountWithAPIExists")]
        AccountWithApiKeyExists = 1003,
        /// <summary>
        /// Account update BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Update account")]
        [Label("@ErrorCodeType_CannotUpdateAccount")]
        AccountUpdateBadRequest = 1004,
        /// <summary>
        /// Account update wrong apikey
        /// </summary>
        [Description("BAD REQUEST: Update account wrong apikey")]
        [Label("@ErrorCodeType_CannotUpdateAccountWrongAPI")]
        AccountUpdateWrongApiKey = 1005,
        /// <summary>
        /// Account delete BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Delete account")]
        [Label("@ErrorCodeType_CannotDeleteAccount")]
        AccountDeleteBadRequest = 1006,
        /// <summary>
        /// Account get list BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Account get all")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountGetAllBadRequest = 1007,
        /// <summary>
        /// Account get by id exception
        /// </summary>
        [Description("EXCEPTION: Get account by Id")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountGetByIdException = 1008,
        /// <summary>
        /// Account create exception
        /// </summary>
        [Description("EXCEPTION: Create account")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountCreateException = 1009,
        /// <summary>
        /// Account update exception
        /// </summary>
        [Description("EXCEPTION: Update account")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountUpdateException = 1010,
        /// <summary>
        /// Account delete exception
        /// </summary>
        [Description("EXCEPTION: Delete account")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountDeleteException = 1011,
        /// <summary>
        /// Account get all exception
        /// </summary>
        [Description("EXCEPTION: Account get all")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountGetAllException = 1012,
        /// <summary>
        /// Account update by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Update account by Id")]
        [Label("@ErrorCodeType_BadRequest")]
        AccountUpdateByIdBadRequest = 1099,
        #endregion

        #region EnvelopeDocument: Errors 1100 - 1199

        /// <summary>
        /// EnvelopeDocument get by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Get EnvelopeDocument by Id")]
        [Label("@ErrorCodeType_EnvelopeDocBadRequest")]
        EnvelopeDocumentGetByIdBadRequest = 1100,
        /// <summary>
        /// EnvelopeDocument do not exists
        /// </summary>
        [Description("NOT FOUND: EnvelopeDocument not found")]
        [Label("@ErrorCodeType_EnvelopeDocCannotBeFound")]
        EnvelopeDocumentNotFound = 1101,
        /// <summary>
        /// EnvelopeDocument create BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Create EnvelopeDocument")]
        [Label("@ErrorCodeType_CannotCreateEnvelopeDoc")]
        EnvelopeDocumentCreateBadRequest = 1102,
        /// <summary>
        /// EnvelopeDocument delete BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Delete EnvelopeDocument")]
        [Label("@ErrorCodeType_EnvelopeDocBadRequest")]
        EnvelopeDocumentDeleteBadRequest = 1103,
        /// <summary>
        /// EnvelopeDocument get GetSignedDocumentBlobUrl for Id BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Get GetSignedDocumentBlobUrl by Id")]
        [Label("@ErrorCodeType_CannotGetSignedDocURL")]
        EnvelopeDocumentGetSignedDocumentBlobUrlBadRequest = 1104,
        /// <summary>
        /// EnvelopeDocument get by id exception
        /// </summary>
        [Description("EXCEPTION: Get EnvelopeDocument by Id")]
        [Label("@ErrorCodeType_EnvelopeDocException")]
        EnvelopeDocumentGetByIdException = 1105,
        /// <summary>
        /// EnvelopeDocument get GetDocumentBlobUrl by id exception
        /// </summary>
        [Description("EXCEPTION: Get GetDocumentBlobUrl by Id")]
        [Label("@ErrorCodeType_CannotGetURLToDoc")]
        EnvelopeDocumentGetDocumentBlobUrlException = 1106,
        /// <summary>
        /// EnvelopeDocument create exception
        /// </summary>
        [Description("EXCEPTION: Create EnvelopeDocument")]
        [Label("@ErrorCodeType_CannotCreateEnvelopeDoc")]
        EnvelopeDocumentCreateException = 1107,
        /// <summary>
        /// EnvelopeDocument delete exception
        /// </summary>
        [Description("EXCEPTION: Delete EnvelopeDocument")]
        [Label("@ErrorCodeType_EnvelopeDocException")]
        EnvelopeDocumentDeleteException = 1108,
        /// <summary>
        /// EnvelopeDocument get GetSignedDocumentBlobUrl by id exception
        /// </summary>
        [Description("EXCEPTION: Get GetSignedDocumentBlobUrl by Id")]
        [Label("@ErrorCodeType_CannotGetSignedDocURL")]
        EnvelopeDocumentGetSignedDocumentBlobUrlException = 1109,
        /// <summary>
        /// EnvelopeDocument update by id exception
        /// </summary>
        [Description("EXCEPTION: Update EnvelopeDocument by Id")]
        [Label("@ErrorCodeType_EnvelopeDocException")]
        EnvelopeDocumentUpdateByIdException = 1110,
        /// <summary>
        /// EnvelopeDocument signing form format is not valid BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Signing Form format is not valid")]
        [Label("@errorcodetype_envelopedocbadrequest")]
        EnvelopeDocumentSigningFormIsNotValidBadRequest = 1111,
        /// <summary>
        /// EnvelopeDocument get GetDocumentBlobUrl for Id BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Get GetDocumentBlobUrl by Id")]
        [Label("@ErrorCodeType_CannotGetURLToDoc")]
        EnvelopeDocumentGetDocumentBlobUrlBadRequest = 1112,
        /// <summary>
        /// EnvelopeDocument create (Document chunk check sum has incorrect format) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Document chunk check sum has incorrect format")]
        [Label("@ErrorCodeType_ChunkChecksumDiffersFromOriginal")]
        EnvelopeDocumentChunkCheckSumNotValidBadRequest = 1113,
        /// <summary>
        /// EnvelopeDocument(SaveDocument) (Document check sum has incorrect format) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Save document")]
        [Label("@ErrorCodeType_DocumentChecksumDiffersFromOriginal")]
        EnvelopeDocumentCheckSumNotValidBadRequest = 1114,
        /// <summary>
        /// EnvelopeDocument create (Document chunk was already saved) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Document chunk was already saved")]
        [Label("@ErrorCodeType_DocumentChunkWasAlreadySaved")]
        EnvelopeDocumentChunkDuplicateBadRequest = 1115,

        /// <summary>
        /// EnvelopeDocument create (Uploading document exception)
        /// </summary>
        [Description("EXCEPTION: Create EnvelopeDocument")]
        [Label("@ErrorCodeType_DocumentCannotBeUploaded")]
        EnvelopeDocumentChunkUploadException = 1116,

        /// <summary>
        /// EnvelopeDocument create (Document chunk was not saved)
        /// </summary>
        [Description("EXCEPTION: Document chunk was not saved")]
        [Label("@ErrorCodeType_DocumentChunkWasNotSaved")]
        EnvelopeDocumentChunkNotSavedException = 1117,
        /// <summary>
        /// EnvelopeDocument create (Document chunk content range is not valid ) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Document chunk content range is invalid")]
        [Label("@ErrorCodeType_DocumentChunkContentRangeIsInvalid")]
        EnvelopeDocumentChunkRangeInvalidBadRequest = 1118,
        /// <summary>
        /// EnvelopeDocument Pdf Document has password protection
        /// </summary>
        [Description("BAD REQUEST: PDF document is password protected")]
        [Label("@Signing_PDFPasswordProtected")]
        EnvelopeDocumentPdfPasswordProtected = 1119,
        /// <summary>
        /// EnvelopeDocument Pdf has digital signatures
        /// </summary>
        [Description("BAD REQUEST: PDF document already signed")]
        [Label("@Signing_DocumentAlreadySigned")]
        EnvelopeDocumentPdfHasSignature = 1120,
        /// <summary>
        /// EnvelopeDocument update by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Update EnvelopeDocument by Id")]
        [Label("@ErrorCodeType_EnvelopeDocBadRequest")]
        EnvelopeDocumentUpdateByIdBadRequest = 1199,

        #endregion

        #region Envelope: Errors 1200 - 1299

        /// <summary>
        /// Envelope get by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Get Envelope by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelope")]
        EnvelopeGetByIdBadRequest = 1200,
        /// <summary>
        /// Envelope do not exists
        /// </summary>
        [Description("NOT FOUND: Envelope not found")]
        [Label("@ErrorCodeType_CannotFindEnvelope")]
        EnvelopeNotFound = 1201,
        /// <summary>
        /// Envelope create BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Create Envelope")]
        [Label("@ErrorCodeType_CannotCreateEnvelop")]
        EnvelopeCreateBadRequest = 1202,
        /// <summary>
        /// Envelope delete BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Delete Envelope")]
        [Label("@ErrorCodeType_CannotDeleteEnvelope")]
        EnvelopeDeleteBadRequest = 1203,
        /// <summary>
        /// Envelope get by Id for destination (Status) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Get Envelope status by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelopeStatus")]
        EnvelopeGetStatusByIdBadRequest = 1204,
        /// <summary>
        /// Envelope get by Id for destination (Activity) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Get Envelope activity by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelopeActivityList")]
        EnvelopeGetActivityByIdBadRequest = 1205,
        /// <summary>
        /// Envelope update by Id for destination (Status) BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Update Envelope status")]
        [Label("@ErrorCodeType_CannotUpdateEnvelopeStatus")]
        EnvelopeUpdateStatusBadRequest = 1206,

        /// <summary>
        /// Envelope get signed document blob url
        /// </summary>
        [Description("BAD REQUEST: Envelope GetSignedPdfBlobUrl")]
        [Label("@ErrorCodeType_CannotGetSignedEnvelopeURL")]
        EnvelopeGetSignedPdfBlobUrlBadRequest = 1207,
        /// <summary>
        /// Envelope void, already voided
        /// </summary>
        [Description("BAD REQUEST: Envelope already voided")]
        [Label("@ErrorCodeType_VoidedEnvelope")]
        EnvelopeVoidAlreadyVoided = 1208,
        /// <summary>
        /// Envelope void, wrong Status
        /// </summary>
        [Description("BAD REQUEST: Envelope has wrong status for void")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        EnvelopeVoidWrongStatus = 1209,
        /// <summary>
        /// EnvelopeEntity void, wrong Status
        /// </summary>
        [Description("BAD REQUEST: EnvelopeEntity has wrong status for void")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        EnvelopeEntityVoidWrongStatus = 1210,
        /// <summary>
        /// Envelope get status by ids 
        /// </summary>
        [Description("BAD REQUEST: Get Envelopes statuses by Ids")]
        [Label("@ErrorCodeType_CannotGetEnvelopeStatuses")]
        EnvelopeGetStatusByIdsBadRequest = 1211,

        /// <summary>
        /// EnvelopeEntity get by Id exception
        /// </summary>
        [Description("EXCEPTION: Get Envelope by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelopes")]
        EnvelopeGetByIdException = 1212,
        /// <summary>
        /// EnvelopeEntity create exception
        /// </summary>
        [Description("EXCEPTION: Create Envelope")]
        [Label("@ErrorCodeType_CannotCreateEnvelop")]
        EnvelopeCreateException = 1213,
        /// <summary>
        /// EnvelopeEntity delete exception
        /// </summary>
        [Description("EXCEPTION: Delete Envelope")]
        [Label("@ErrorCodeType_CannotDeleteEnvelope")]
        EnvelopeDeleteException = 1214,
        /// <summary>
        /// EnvelopeEntity get by id for destination (status) exception
        /// </summary>
        [Description("EXCEPTION: Get Envelope status by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelope")]
        EnvelopeGetStatusByIdException = 1215,
        /// <summary>
        /// EnvelopeEntity get by id for destination (activity) exception
        /// </summary>
        [Description("EXCEPTION: Get Envelope activity by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelopeActivityList")]
        EnvelopeGetActivityByIdException = 1216,
        /// <summary>
        /// EnvelopeEntity update by id for destination (status) exception
        /// </summary>
        [Description("EXCEPTION: Update Envelope status")]
        [Label("@ErrorCodeType_CannotUpdateEnvelopeStatus")]
        EnvelopeUpdateStatusException = 1217,
        /// <summary>
        /// Envelope get signed document blob url exception
        /// </summary>
        [Description("EXCEPTION: Envelope GetSignedPdfBlobUrl")]
        [Label("@ErrorCodeType_CannotGetSignedEnvelopeURL")]
        EnvelopeGetSignedPdfBlobUrlException = 1218,
        /// <summary>
        /// Envelope GetAll exception
        /// </summary>
        [Description("EXCEPTION: Envelope GetAll")]
        [Label("@ErrorCodeType_CannotGetEnvelopesList")]
        EnvelopeGetAllException = 1219,
        /// <summary>
        /// Envelope get status by ids exception
        /// </summary>
        [Description("EXCEPTION: Get Envelopes statuses by Ids")]
        [Label("@ErrorCodeType_CannotGetEnvelopeStatuses")]
        EnvelopeGetStatusByIdsException = 1220,
        /// <summary>
        /// Envelope update by Id exception
        /// </summary>
        [Description("EXCEPTION: Update Envelope by Id")]
        [Label("@ErrorCodeType_CannotGetEnvelopeStatuses")]
        EnvelopeUpdateByIdException = 1221,
        /// <summary>
        /// EnvelopeEntity Size limit is exceeded
        /// </summary>
        [Description("BAD REQUEST: Envelope size limit is exceeded")]
        [Label("@ErrorCodeType_EnvelopeSizeExceeded")]
        EnvelopeSizeLimitExceededBadRequest = 1222,
        /// <summary>
        /// EnvelopeEntity failed to create 'NO CREDITS'
        /// </summary>
        [Description("BAD REQUEST: Create Envelope: NO CREDITS")]
        [Label("@ErrorCodeType_CannotCreateEnvelop")]
        EnvelopeCreateBadRequestNoCredits = 1223,
        /// <summary>
        /// EnvelopeEntity не задано тело письма
        /// </summary>
        [Description("BAD REQUEST: Envelope MessageBody is not set")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequestNoMessageBody = 1224,
        /// <summary>
        /// EnvelopeEntity не задана тему письма
        /// </summary>
        [Description("BAD REQUEST: Envelope MessageSubject is not set")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequestNoMessageSubject = 1225,
        /// <summary>
        /// EnvelopeEntity не задано тело письма для Signer
        /// </summary>
        [Description("BAD REQUEST: Signer MessageBody is not set")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequestNoSignerMessageBody = 1226,
        /// <summary>
        /// EnvelopeEntity не задана тему письма для Signer
        /// </summary>
        [Description("BAD REQUEST: Signer MessageSubject is not set")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequestNoSignerMessageSubject = 1227,
        /// <summary>
        /// EnvelopeEntity не задана email адрес Signer
        /// </summary>
        [Description("BAD REQUEST: Signer Email is not set")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequestSignerHasNoEmail = 1228,
        /// <summary>
        /// EnvelopeEntity days for Reactivate
        /// </summary>
        [Description("BAD REQUEST: Amount of days to reactivate envelope is incorrect")]
        [Label("@Sign_DaysShoulBeGreater0")]
        EnvelopeReactivateDaysIncorrectBadRequest = 1229,
        /// <summary>
        /// EnvelopeEntity to reactivate wrong status
        /// </summary>
        [Description("BAD REQUEST: Envelope has wrong status/sub-status to be reactivated")]
        [Label("@Sign_EnvelopHasWrongStatus")]
        EnvelopeToReactivateWrongStatus = 1230,
        /// <summary>
        /// EnvelopeEntity to extend wrong status
        /// </summary>
        [Description("BAD REQUEST: Envelope has wrong status to be extended")]
        [Label("@Sign_EnvelopHasWrongStatusExtension")]
        EnvelopeToExtendWrongStatus = 1231,
        /// <summary>
        /// Envelope reactivate exception
        /// </summary>
        [Description("EXCEPTION: Reactivate Envelope")]
        [Label("@Sign_EnvelopCantReactivate")]
        EnvelopeReactivateException = 1232,
        /// <summary>
        /// Envelope extend exception
        /// </summary>
        [Description("EXCEPTION: Extend Envelope deadline")]
        [Label("@Sign_EnvelopCantExtend")]
        EnvelopeExtendDeadlineException = 1233,
        /// <summary>
        /// EnvelopeEntity days for Extend
        /// </summary>
        [Description("BAD REQUEST: Amount of days to extend envelope deadline is incorrect")]
        [Label("@Sign_ExtendDaysMoreThan0")]
        EnvelopeExtendDeadlineDaysIncorrectBadRequest = 1234,
        /// <summary>
        /// EnvelopeEntity activate error for BankId discontinued feature
        /// </summary>
        [Description("BankID stöds inte längre")]
        [Label("BankID is no longer supported")]
        EnvelopeBankIdDiscontinueBadRequest = 1235,
        /// <summary>
        /// EnvelopeEntity update by Id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Update Envelope by Id")]
        [Label("@ErrorCodeType_CannotUpdateEnvelope")]
        EnvelopeUpdateByIdBadRequest = 1299,
        #endregion

        #region General 1300-1400
        /// <summary>
        /// Emty sring parameter 
        /// </summary>
        [Description("Emty argument")]
        EmptyArgument = 1300,
        /// <summary>
        /// Wrong sring parameter 
        /// </summary>
        [Description("Wrong argument")]
        WrongArgument = 1301,
        /// <summary>
        /// Request limit is exceeded
        /// </summary>
        [Description("FORBIDDEN: Request limit is exceeded")]
        [Label("@ErrorCodeType_RequestLimitExceeded")]
        Forbidden = 1302,
        #endregion


        #region Access
        /// <summary>
        /// Access error  
        /// </summary>
        [Description("Unauthorized")]
        [Label("@ErrorCodeType_UnathorizedRequest")]
        Unauthorized = 1399,
        #endregion

        #region Signing portal and Web Signing Marker Editor
        /// <summary>
        /// Signing portal url get exception
        /// </summary>
        [Description("EXCEPTION: Get Signing Portal URL")]
        [Label("@ErrorCodeType_CannotGetSignPortalURL")]
        SettingsGetSigningPortalUrlException = 1400,
        /// <summary>
        /// WSME url get exception
        /// </summary>
        [Description("EXCEPTION: Get WSME URL")]
        [Label("@ErrorCodeType_CannotGetSigningEditorURL")]
        SettingsGetWebSigningMarkerEditorUrlException = 1401,
        /// <summary>
        /// GartaNia version not supported BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Not supported GartaNia version")]
        [Label("@ErrorCodeType_NotSupportedGartaniaVersion")]
        SigningGartaNiaVersionNotSupported = 1402,
        /// <summary>
        /// GartaNia. remote name not resolved BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: The remote name could not be resolved")]
        [Label("@ErrorCodeType_RemoteNameNotResolved")]
        RemoteNameCouldNotResolved = 1403,
        #endregion

        #region Portal status
        /// <summary>
        /// Signing portal get status exception
        /// </summary>
        [Description("EXCEPTION: Get Portal Status")]
        [Label("@ErrorCodeType_CannotGetPortalStatus")]
        SigningGetPortalStatusException = 1499,
        #endregion

        #region Signer: Errors 1500 - 1599
        /// <summary>
        /// Signer update exception
        /// </summary>
        [Description("EXCEPTION: Signer Update")]
        [Label("@ErrorCodeType_CannotUpdateSigner")]
        SignerUpdateException = 1501,
        /// <summary>
        /// Signer update BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Signer update")]
        [Label("@ErrorCodeType_CannotUpdateSigner")]
        SignerUpdateBadRequest = 1502,
        /// <summary>
        /// Update reminders state exception 
        /// </summary>
        [Description("EXCEPTION: Update reminders status")]
        [Label("@ErrorCodeType_NoPauseOrStartReminders")]
        SignerReminderStateUpdateException = 1503,
        /// <summary>
        /// Update reminders state BAD REQUEST  
        /// </summary>
        [Description("BAD REQUEST: Update reminders status")]
        [Label("@ErrorCodeType_NoPauseOrStartReminders")]
        SignerReminderStateUpdateBadRequest = 1504,
        /// <summary>
        /// Signer not found
        /// </summary>
        [Description("NOT FOUND: Signer not found")]
        [Label("@ErrorCodeType_CannotFindTheEnvelope")]
        SignerNotFound = 1505,
        /// <summary>
        /// Signer resend reminder BAD REQUEST  
        /// </summary>
        [Description("BAD REQUEST: Resend reminder")]
        [Label("@ErrorCodeType_CannotResendReminder")]
        SignerResendReminderBadRequest = 1506,
        /// <summary>
        /// Signer resend reminder Exception  
        /// </summary>
        [Description("EXCEPTION: Resend reminder")]
        [Label("@ErrorCodeType_CannotResendReminder")]
        SignerResendReminderException = 1507,
        /// <summary>
        /// Signer get by id BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Signer GetById")]
        [Label("@ErrorCodeType_CannotFindSigner")]
        SignerGetByIdBadRequest = 1508,
        /// <summary>
        /// Signer get by id exception  
        /// </summary>
        [Description("EXCEPTION: Signer GetById")]
        [Label("@ErrorCodeType_CannotFindSigner")]
        SignerGetByIdException = 1509,
        /// <summary>
        /// Signer replace BAD REQUEST 
        /// </summary>
        [Description("BAD REQUEST: Signer replace")]
        [Label("@Sign_CannotReplaceSigner")]
        SignerReplaceBadRequest = 1510,
        /// <summary>
        /// Signer replace exception
        /// </summary>
        [Description("EXCEPTION: Signer replace")]
        [Label("@Sign_CannotReplaceSigner")]
        SignerReplaceException = 1511,
        /// <summary>
        /// Signer delete exception
        /// </summary>
        [Description("EXCEPTION: Signer delete")]
        [Label("@Sign_CannotDeleteSigner")]
        SignerDeleteException = 1512,
        /// <summary>
        /// Signer delete BAD REQUEST
        /// </summary>
        [Description("BAD REQUEST: Signer delete")]
        [Label("@Sign_CannotDeleteSigner")]
        SignerDeleteBadRequest = 1513,
        /// <summary>
        /// Signer delete BAD REQUEST (Envelope has one signer)
        /// </summary>
        [Description("BAD REQUEST: Signer delete")]
        [Label("@Sign_EnvelopHasOneSigner")]
        SignerDeleteEnvelopeHasOneSignerBadRequest = 1514,
        /// <summary>
        /// Signer delete BAD REQUEST (signer siged)
        /// </summary>
        [Description("BAD REQUEST: Signer delete")]
        [Label("@Sign_SignerSigned")]
        SignerDeleteSignerSignedBadRequest = 1515,
        #endregion



        #endregion

        // Further members that callers use, numbered after the last value in order of first use.
        [Description("EXCEPTION: Signing API web request")]
        APIErrorWebException = 1303,
        [Description("OFFLINE: The remote name could not be resolved")]
        [Label("@ErrorCodeType_RemoteNameNotResolved")]
        OfflineMode = 1304,
        [Description("FORBIDDEN: Signing API account")]
        ApiAccountForbidden = 1305,
        [Description("Unauthorized")]
        [Label("@ErrorCodeType_UnathorizedRequest")]
        APIUnauthorized = Unauthorized,
        [Description("Signing server is not available")]
        SigningServerIsNotAvailable = 1306,
        [Description("BAD REQUEST: EnvelopeEntity has wrong status for void")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        WrongStatusEntityForVoid = EnvelopeEntityVoidWrongStatus,
        [Description("EXCEPTION: Void Envelope: EnvelopeEntity is null")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        VoidToResponseIsNull = 1236,
        [Description("EXCEPTION: Void Envelope: envelope not found on the signing server")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        VoidToAccountIsNull = 1237,
        [Description("EXCEPTION: Void Envelope: removed envelope entity is null")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        VoidToRemoveEntityIsNull = 1238,
        [Description("EXCEPTION: Void Envelope: server envelope entity is null")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        VoidToAjureEntityIsNull = 1239,
        [Description("EXCEPTION: Void Envelope")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        VoidEnvelopeException = 1240,
        [Description("BAD REQUEST: Server envelope has wrong status for void")]
        [Label("@ErrorCodeType_CannotVoidEnvelope")]
        WrongStatusAjureEntityForVoid = EnvelopeVoidWrongStatus
    }
}
