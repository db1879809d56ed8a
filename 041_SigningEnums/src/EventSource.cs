/*
 * Event origin; Unknown is -1, so WSME, Portal and Api implicitly take 0, 1 and 2.
 */
namespace SigningEnums
{
    public enum EventSource
    {
        Unknown = -1,
        WSME,
        Portal,
        Api,
    }
}
