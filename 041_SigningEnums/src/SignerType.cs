/*
 * Recipient kind, numbered 0 to 3; Signer is the default.
 */
namespace SigningEnums
{
    public enum SignerType
    {
        Signer = 0,
        CarbonCopies,
        CopyWhenCompleted,
        CertifiedDeliveries,
    }
}
