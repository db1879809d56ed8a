/*
 * Envelope and signer lifecycle events with explicit values 0 to 12; Unknown sits at -1, so a
 * default zero means OnEnvelopeStatusCreated, not Unknown.
 */
namespace SigningEnums
{
    public enum EventType
    {
        Unknown = -1,
        OnEnvelopeStatusCreated = 0,
        OnEnvelopeStatusReady = 1, 
        OnSignerCompleted = 2,
        OnEnvelopeStatusSigned = 3, 
        OnEnvelopeStatusCompleted = 4, 
        OnSignerRejected = 5, 
        OnEnvelopeExpired = 6,
        OnEnvelopeCleanUpload = 7,
        OnEnvelopeCleanStore = 8, 
        OnEnvelopeDelete = 9, 
        OnEnvelopeVoided = 10, 
        OnSignerAccessLink = 11,
        OnSignerDisclosureAccept = 12,
    }
}
