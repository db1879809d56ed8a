/*
 * Carries an envelope id together with its status, a non-nullable sub-status and the status text.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class EnvelopeStatusDescriptor
    {
        public Guid EnvelopeId { get; set; }
        public EnvelopeStatus Status { get; set; }
        public EnvelopeSubStatus SubStatus { get; set; }
        public string StatusText { get; set; }
    }
}
