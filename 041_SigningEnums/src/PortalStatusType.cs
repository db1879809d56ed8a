/*
 * Portal availability; Operational is 0 and therefore the default value.
 */
namespace SigningEnums
{
    public enum PortalStatusType
    {
        Operational,
        NotAvailable,
        PartlyOperational,
    }
}
