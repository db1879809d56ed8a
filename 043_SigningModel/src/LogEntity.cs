/*
 * One log entry for an envelope and optionally a signer, with type, timestamp and text, and a
 * navigation property back to the envelope only.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class LogEntity
    {
        public int LogEntryId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public Guid? SignerId { get; set; }
        public LogType LogType { get; set; }
        public DateTime? LogDateTime { get; set; }
        public string LogText { get; set; }
        public virtual EnvelopeEntity Envelope { get; set; }
    }
}
