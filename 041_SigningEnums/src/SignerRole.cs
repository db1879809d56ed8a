/*
 * Recipient role; Undefined is -1, so the default zero is Signer.
 */
namespace SigningEnums
{
    public enum SignerRole
    {
        Undefined = -1,
        Signer = 0,
        Approver,
        FinalCopy,
        DistributionList
    }
}
