Namespace Fundamentals.Enums
    ''' <summary>
    ''' Language of the user interface and of the labels. The values 1 to 20 follow the order of the
    ''' culture and display-name lists (Danish first). Zero is the operating system's language and 10000,
    ''' the account default, has no member. The short names (Uk, Us, DK, da_DK, en_GB, Slovak, ...) are
    ''' other names of the same values.
    ''' Within one value the names stand in the order that makes ToString (under Mono) give the main name,
    ''' the one without the "another name of" remark; adding members can change that, so check it again.
    ''' </summary>
    Public Enum Languages
        CurrentOSLanguage = 0
        DanishDk = 1 ' another name of Danish
        DK = 1 ' another name of Danish
        Danish = 1
        da_DK = 1 ' another name of Danish
        Uk = 2 ' another name of English
        en_GB = 2 ' another name of English
        English = 2
        Us = 3 ' another name of EnglishUS
        EnglishUS = 3
        English_US = 3 ' another name of EnglishUS
        Swedish = 4
        Norwegian = 5
        Finnish = 6
        Polish = 7
        Czech = 8
        German = 9
        French = 10
        Hungarian = 11
        Slovak = 12 ' another name of Slovakian
        Slovakian = 12
        Nederland = 13 ' another name of Dutch
        Dutch = 13
        Russia = 14 ' another name of Russian
        Russian = 14
        Faroese = 15
        Latvia = 16
        Latvian = 16 ' another name of Latvia
        Slovenian = 17
        Estonian = 18
        Lithuanian = 19
        Ukrainian = 20
        Legal = 21
    End Enum
End Namespace
