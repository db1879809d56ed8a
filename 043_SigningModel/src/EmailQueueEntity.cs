/*
 * Describes one queued outgoing email: addresses, subject and body, reply identity, optional
 * delay, optional links to a signer, envelope and blob, and a retry counter.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class EmailQueueEntity
    {
        public Guid EmailId { get; set; }
        public EmailType EmailType { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public string MailTo { get; set; }
        public string MailCc { get; set; }
        public string MailBcc { get; set; }
        public DateTime? DelayUntil { get; set; }
        public string ReplyEmail { get; set; }
        public string ReplyFullName { get; set; }
        public Guid? SignerId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public string BlobName { get; set; }
        public int RetryNumber { get; set; }

        /// <summary>
        /// Every new instance starts with RetryNumber 1 instead of the int default of 0.
        /// </summary>
        public EmailQueueEntity()
        {
            RetryNumber = 1;
        }
    }
}
