/*
 * Client platform; Unknown is 0 and so the default, the rest 1 to 4.
 */
namespace SigningEnums
{
    public enum PlatformType
    {
        Unknown = 0,
        Android,
        Ios,
        WindowsPhone,
        PC,
    }
}
