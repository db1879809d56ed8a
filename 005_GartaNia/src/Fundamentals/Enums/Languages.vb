Namespace Fundamentals.Enums
    ''' <summary>
    ''' Language of the user interface and of the labels. The values 1 to 20 follow the order of the
    ''' culture and display-name lists (Danish first). Zero is the operating system's language and 10000,
    ''' the account default, has no member. The short names (Uk, Us, DK, da_DK, en_GB, Slovak, ...) are
    ''' other names of the same values.
    ''' </summary>
    Public Enum Languages
        CurrentOSLanguage = 0
        Danish = 1
        DanishDk = Danish
        DK = Danish
        da_DK = Danish
        English = 2
        Uk = English
        en_GB = English
        EnglishUS = 3
        Us = EnglishUS
        English_US = EnglishUS
        Swedish = 4
        Norwegian = 5
        Finnish = 6
        Polish = 7
        Czech = 8
        German = 9
        French = 10
        Hungarian = 11
        Slovakian = 12
        Slovak = Slovakian
        Dutch = 13
        Nederland = Dutch
        Russian = 14
        Russia = Russian
        Faroese = 15
        Latvia = 16
        Latvian = Latvia
        Slovenian = 17
        Estonian = 18
        Lithuanian = 19
        Ukrainian = 20
        Legal = 21
    End Enum
End Namespace
