' Lock suggestions, numbered implicitly from 0 (NoLock) up to 3 (ForcedLock).
Namespace Enums
public enum DocumentDirectionLockSuggestion
    NoLock
    NotRecommendedLock
    RecommendedLock
    ForcedLock
End Enum
End Namespace
