/*
 * Languages with explicit values 1 to 20 and None at 0, the default; since each value is written
 * out, reordering members leaves every number unchanged.
 */
namespace SigningEnums
{
    public enum LanguageType
    {
        None = 0,
        Danish = 1,
        English = 2,
        UnitedStates = 3,
        Swedish = 4,
        Norwegian = 5,
        Finnish = 6,
        Polish = 7,
        Czech = 8,
        German = 9,
        French = 10,
        Hungary = 11,
        Slovakian = 12,
        Dutch = 13,
        Russian = 14,
        Faroese = 15,
        Latvia = 16,
        Slovenian = 17,
        Estonian = 18,
        Lithuanian = 19,
        Ukrainian = 20
    }
}
