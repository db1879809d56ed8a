/*
 * Represents one recipient of an envelope: contact and language details, access code and salt,
 * status and the timestamp of each step, validation levels, download identifiers and the signer's
 * tabs. Besides these properties, it exposes public fields for the signature and initials image
 * streams and for icon strings in several sizes and variants.
 */
using SigningEnums;
using System;
using System.Collections.Generic;
using System.IO;

namespace SigningModel
{
    public class SignerEntity
    {
        /// <summary>
        /// These MemoryStream fields are filled and released by outside code; this class neither
        /// creates nor disposes them.
        /// </summary>
        public MemoryStream SignatureStream;
        public MemoryStream InitialsStream;
        public string Icon16x16;
        public string SigantureIcon32x32;
        public string SigantureWithDateIcon32x32;
        public string InitialsIcon32x32;
        public string SignatureIcon;
        public string SignatureWithDateIcon;
        public string InitialsIcon;
        public string SignatureWithLineIcon;
        public string SignatureWithLineIcon32x32;
        public string SignatureWithDateAndLineIcon;
        public string SignatureWithDateAndLineIcon32x32;
        public string SignatureWithDateAndLineAndUserNameIcon;
        public string SignatureWithDateAndLineAndUserNameIcon32x32;

        public Guid SignerId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public string Email { get; set; }
        public string Name { get; set; }
        public string MobilePhone { get; set; }
        public int Sorting { get; set; }
        public LanguageType Language { get; set; }
        /// <summary>
        /// Nullable flags such as SkipDisclosure, SkipSigningRequestEmail and ReminderPaused tell
        /// an unset value apart from an explicit false.
        /// </summary>
        public bool? SkipDisclosure { get; set; }
        public string RecipientId { get; set; }
        public string AccessCode { get; set; }
        public string AccessCodeSalt { get; set; }
        public string Note { get; set; }
        public bool? SkipSigningRequestEmail { get; set; }
        public DateTime? ReminderNextDate { get; set; }
        public SignerStatus Status { get; set; }
        public DateTime? StatusDateTime { get; set; }
        public string RejectedReason { get; set; }
        public SignerType SignerType { get; set; }
        public string Ipnumber { get; set; }
        public DateTime? Signed { get; set; }
        public string Platform { get; set; }
        public DateTime? EmailSent { get; set; }
        public DateTime? EnvelopeOpened { get; set; }
        public DateTime? SignatureDisclosureAccepted { get; set; }
        public string CPR { get; set; }
        public string CVR { get; set; }
        public SecurityLevelType? Validation { get; set; }
        public SecurityLevelType? ValidationDownload { get; set; }
        public SignerRole? SignerRole { get; set; }
        /// <summary>
        /// PortalValidationId, DownloadId and DownloadValidationId are non-nullable Guids and stay
        /// Guid.Empty until they are assigned.
        /// </summary>
        public Guid PortalValidationId { get; set; }
        public Guid DownloadId { get; set; }
        public Guid DownloadValidationId { get; set; }
        public string UrlHash { get; set; }
        public bool IsInternalUser { get; set; }
        public string OnBehalfOf { get; set; }
        public bool? ReminderPaused { get; set; }
        public Guid UniqueId { get; set; }
        public string MessageSubject { get; set; }
        public string MessageBody { get; set; }
        public string ExternalSignerId { get; set; }
        /// <summary>
        /// SignerTabs is not initialized, so it is null until assigned; check it before iterating.
        /// </summary>
        public List<EnvelopeDocumentTabEntity> SignerTabs { get; set; }
    }
}
