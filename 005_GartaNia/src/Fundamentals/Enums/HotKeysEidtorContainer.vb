' Editor containers. Unknown is 0, and the other three take 1 to 3 implicitly.
Namespace Fundamentals.Enums
    Public Enum HotKeysEidtorContainer
        Unknown = 0
        HotKeysListEditor_UserPreferences
        HotKeysListEditor_Settings
        ExternalPublishSiteEditField
    End Enum
End Namespace
