/*
 * Records one event type against an optional envelope and an optional signer, with virtual
 * navigation properties to both.
 */
using SigningEnums;
using System;

namespace SigningModel
{
    public class EventEntity
    {
        public int EventId { get; set; }
        public Guid? EnvelopeId { get; set; }
        public Guid? SignerId { get; set; }
        public EventType Event { get; set; }
        public virtual EnvelopeEntity Envelope { get; set; }
        public virtual SignerEntity Signer { get; set; }
    }
}
