/*
 * Billing transaction kinds numbered implicitly from Unknown at 0; the fee members run from
 * ElectronicSigningFee 9 to BankIdNorwaySigningFee 13.
 */
namespace SigningEnums
{
    public enum TransactionType
    {
        Unknown,
        Charging,
        EnvelopeFee,
        Rejected,
        Voided,
        Expired,
        Error,
        SmsFee,
        ScriptExecuted,
        ElectronicSigningFee,
        MitIdSigningFee,
        FormSigningFee,
        BankIdSwedishSigningFee,
        BankIdNorwaySigningFee
    }
}
