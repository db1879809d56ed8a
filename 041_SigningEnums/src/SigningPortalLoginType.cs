/*
 * Portal login purpose; Access is 0, Download 1.
 */
namespace SigningEnums
{
    public enum SigningPortalLoginType
    {
        Access,
        Download
    }
}
