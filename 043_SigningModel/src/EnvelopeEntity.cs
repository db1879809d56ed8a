/*
 * Represents one signing envelope: sender reply details, signing options, expiry and reminder
 * settings, status, and child collections of documents, events, logs and signers. Members marked
 * ScriptIgnore, such as storage settings and email fields, stay out of JavaScriptSerializer
 * output. ExpiredAfter defaults to 30 and ignores negative values, and SubStatusForLog turns a
 * missing sub-status into a fixed value for logging.
 */
using SigningEnums;
using System;
using System.Collections.Generic;
using System.Web.Script.Serialization;

namespace SigningModel
{
    public class EnvelopeEntity
    {
        /// <summary>
        /// Backing field for ExpiredAfter; it keeps 30 until a non-negative value is assigned.
        /// </summary>
        [ScriptIgnore]
        private int expiredAfter = 30;

        /// <summary>
        /// Collections start as empty HashSets, so callers can add children without a null check; a
        /// later assignment can still replace a collection with null.
        /// </summary>
        public EnvelopeEntity()
        {
            Documents = new HashSet<EnvelopeDocumentEntity>();
            Events = new HashSet<EventEntity>();
            Logs = new HashSet<LogEntity>();
            Signers = new HashSet<SignerEntity>();
        }

        public Guid EnvelopeId { get; set; }
        public int Account { get; set; }
        public string ReplyEmail { get; set; }
        public string ReplyFullName { get; set; }
        public string ReplyCompany { get; set; }
        public byte[] ReplyPicture { get; set; }
        public LanguageType ReplyLanguage { get; set; }
        public string ReplyMobilePhone { get; set; }
        public SecurityLevelType? ReplyValidation { get; set; }
        public Guid ReplyDownloadId { get; set; }
        public Guid ReplyDownloadValidationId { get; set; }
        public string TransactionId { get; set; }
        public string Note { get; set; }
        public SigningOrder SigningOrder { get; set; }
        public int ComletedEnvelopeExpire { get; set; }
        public DateTime? CompletedEnvelopeExpireDate { get; set; }
        public DateTime? SignExpireDate { get; set; }
        public int ReminderDelay { get; set; }
        public int ReminderFrequency { get; set; }
        public EnvelopeStatus Status { get; set; }
        public EnvelopeSubStatus? SubStatus { get; set; }
        public DateTime? StatusDateTime { get; set; }
        public string StatusText { get; set; }
        public int? CriticalErrorLogId { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? DistributionStarted { get; set; }
        public DateTime? Signed { get; set; }
        public bool? IsSignedWithCertificate { get; set; }
        public string ReplyUrlHash { get; set; }
        public bool DedicatedTemplateForInternalUsers { get; set; }
        public bool SkipWsme { get; set; }
        public SigningType SigningType { get; set; }
        public bool HideGoogleFontSignatures { get; set; }
        public Guid UniqueId { get; set; }
        public LanguageType SigningLanguage { get; set; }
        public string MessageSubject { get; set; }
        public string MessageBody { get; set; }
        public bool Delegation { get; set; }
        public bool ShowApproversNames { get; set; }

        [ScriptIgnore]
        public string EmailBody { get; set; }
        [ScriptIgnore]
        public int EmailSubject { get; set; }

        [ScriptIgnore]
        public int ExpiredAfter
        {
            get { return expiredAfter; }
            // A negative value is silently ignored instead of raising an error: setting -5 when
            // the value is 30 leaves 30, while setting 0 stores 0.
            set { expiredAfter = (value >= 0) ? value : expiredAfter; }
        }

        [ScriptIgnore]
        public int CompletedExpireAfter { get; set; }

        [ScriptIgnore]
        public string EnvelopeStorePath { get; set; }
        [ScriptIgnore]
        public StorageEntity BlobStorage { get; set; }
        [ScriptIgnore]
        public StorageEntity GeneralStorage { get; set; }

        [ScriptIgnore]
        public EnvelopeSubStatus SubStatusForLog
        {
            // A null SubStatus maps to (EnvelopeSubStatus)(-1), so callers always get a
            // non-nullable value and must compare against that cast to spot the missing case.
            get { return SubStatus.HasValue ? SubStatus.Value : ((EnvelopeSubStatus)(-1)); }
        }

        public virtual ICollection<EnvelopeDocumentEntity> Documents { get; set; }
        public virtual ICollection<EventEntity> Events { get; set; }
        public virtual ICollection<LogEntity> Logs { get; set; }
        public virtual ICollection<SignerEntity> Signers { get; set; }
    }
}
