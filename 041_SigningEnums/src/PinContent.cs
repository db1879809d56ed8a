/*
 * PIN character sets; Numbers is 0 and the default, Letters 1, Mixed 2.
 */
namespace SigningEnums
{
    public enum PinContent
    {
        Numbers = 0,
        Letters,
        Mixed,
    }
}
