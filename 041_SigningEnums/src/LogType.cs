/*
 * Numbered log entry kinds for email, envelope, signer, store, account, editor and form activity,
 * grouped by value range as the region headers state. Members inside a range mostly carry explicit
 * values, so adding one means picking a free number in its region rather than appending at the
 * end. System.ComponentModel supplies the Description attributes on members 94 to 98.
 */
using System.ComponentModel;

namespace SigningEnums
{
    public enum LogType
    {
        #region EnvelopeSendEmailWorkerRole [0-98]

        /// <summary>
        /// Generated and sent email entries run 0 to 13 without gaps; the error members below jump
        /// to 94, leaving 14 to 93 unassigned in this region.
        /// </summary>
        RequestEmailGenerated = 0,
        ReminderEmailGenerated = 1,
        CompletedEmailGenerated = 2,
        OtherEmailGenerated = 3,
        RequestEmailSent = 4,
        ReminderEmailSent = 5,
        CompletedEmailSent = 6,
        OtherEmailSent = 7,
        SimpleEmailSent = 8,
        RejectedEmailGenerated = 9,
        RejectedEmailSent = 10,
        NotificationEmailGenerated = 11,
        NotificationEmailSent = 12,
        ExpiredEmailGenerated = 13,
        /// <summary>
        /// Api erorr [94]
        /// </summary>
        [Description("API Error")]
        SigningAPIError = 94,
        /// <summary>
        /// WSME erorr [95]
        /// </summary>
        [Description("WSME Error. Start signing")]
        SigningMarkerEditorError = 95,
        /// <summary>
        /// API erorr with Documents [96]
        /// </summary>
        [Description("API Error. Create documents")]
        SigningAPICreateDocumentError = 96,
        /// <summary>
        /// Signing portal erorr [97]
        /// </summary>
        [Description("Signing Portal. Finishing failed")]
        SigningPortalError = 97,
        /// <summary>
        ///  API erorr with Envelope[98]
        /// </summary>
        [Description("API Error. Update envelope")]
        SigningAPIUpdateEnvelopeError = 98,
        #endregion

        #region EnvelopeCreationService [99-199]
        /// <summary>
        /// WebJobError takes 99, the lowest value of this region, just below EnvelopeReceived at
        /// 100; creation events then run without gaps to 122.
        /// </summary>
        WebJobError = 99,
        EnvelopeReceived = 100,
        EnvelopeCreated = 101,
        EnvelopeSignersCreated = 102,
        EnvelopeDocumentCreated = 103,
        EnvelopeStatusChanged = 104,
        EnvelopeSubStatusChanged = 105,
        EnvelopeDocumentTabsCreated = 106,
        EnvelopeSigned = 107,
        Envelope_ContentDeleted = 108,
        Envelope_PagesDeleted = 109,
        Envelope_CombinedPdfWithOriginalDocumentsCreated = 110,
        Envelope_ZipWithOriginalDocumentsCreated = 111,
        Envelope_CombinedPdfWithSignedDocumentsCreated = 112,
        Envelope_ZipWithSignedDocumentsCreated = 113,
        Envelope_SignedDocumentsCreated = 114,
        Envelope_CertificateCreated = 115,
        Envelope_SignedWithCertificate = 116,
        EnvelopeDeleted = 117,
        Envelope_CombinedPdfWithOriginalImagesCreated = 118,
        EnvelopeExpired = 119,
        EnvelopeReminderSent = 120,
        EnvelopeReactivated = 121,
        EnvelopeSigningExpireDateExtended = 122,

        /// <summary>
        /// The exception member takes 199, the top of the range, so new envelope events can count
        /// up from 123 without colliding with it.
        /// </summary>
        EnvelopeCreateException = 199,
        #endregion

        #region SignerCreationService [200-299]
        /// <summary>
        /// Signer events run 200 to 217 consecutively; plain and Activity variants, such as
        /// SignerSigned 201 and SignerSignedActivity 215, are separate values.
        /// </summary>
        SignerStatusChanged = 200,
        SignerSigned = 201,
        SignerEnvelopeOpened = 202,
        SignerEnvelopeNotFound = 203,
        SignerReminderNextDateUpdated = 204,
        SignerApproved = 205,
        SignerFormSent = 206,
        SignerAssignToAnother = 207,
        SignerReplaced = 208,
        SignerDeleted = 209,
        SignerEmailChanged = 210,
        SignerEnvelopeSentActivity = 211,
        SignerDisclosureAcceptedActivity = 212,
        SignerEnvelopeOpenedActivity = 213,
        SignerAssignToAnotherActivity = 214,
        SignerSignedActivity = 215,
        SignerRejectedActivity = 216,
        SignerReminderSentActivity = 217,
        /// <summary>
        /// Placed at 299, the top of the signer range, apart from SignerDisclosureAcceptedActivity
        /// at 212.
        /// </summary>
        SignerSignatureDisclosureAccepted = 299,
        #endregion

        #region SignerRememberLogin [300-399]
        SignerRememberSignatureChanged = 300,
        #endregion


        #region EnvelopeStore [500-599]
        /// <summary>
        /// No region here covers 400 to 499, so this one begins at 500.
        /// </summary>
        EnvelopeStoreDocumentUploaded = 500,
        /// <summary>
        /// These four have no explicit value and count on from 500, giving 501, 502, 503 and 504;
        /// inserting a member above them would shift their numbers.
        /// </summary>
        EnvelopeStoreEnvelopeDeleted,
        EnvelopeStoreDocumentPagesExtracted,
        EnvelopeStoreDocumentThumbnailsExtracted,
        EnvelopeStoreCreatePdfForNemIdSigning,
        /// <summary>
        /// Store exceptions take 598 and 599 at the top of the range, like the exception member of
        /// the creation region.
        /// </summary>
        EnvelopeStoreDeleteEnvelopeException = 598,
        EnvelopeStoreUploadDocumentException = 599,
        #endregion
        #region Accounts [600=699]
        /// <summary>
        /// Account entries start at 601; 600 is not assigned.
        /// </summary>
        FreeCredits_AccountUpdated = 601,
        Recharging_AccountUpdated = 602,
        Recharging_AccountTypeChanged = 603,
        Portal_AccountUpdateFailed = 604,
        #endregion

        #region WSME [700-799]
        /// <summary>
        /// Envelope has opened in WSME [701]
        /// </summary>
        EnvelopeOpenedInWsme = 701,
        /// <summary>
        /// Envelope signing started from WSME [702]
        /// </summary>
        EnvelopeSigningStartedFromWsme = 702,
        /// <summary>
        /// Envelope voided from WSME [703]
        /// </summary>
        EnvelopeVoidedFromWsme = 703,
        #endregion

        #region SigningForm [800-899]
        /// <summary>
        /// SigningForm XML Validation fails [800]
        /// </summary>
        SigningFormXMLValidationFailed = 800,
        #endregion
    }
}
