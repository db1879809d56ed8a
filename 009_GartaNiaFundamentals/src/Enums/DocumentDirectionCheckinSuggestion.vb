' Unknown is -1, so the implicit numbering gives RecommendedDraft 0 through ForcedPublish 3.
Namespace Enums
public enum DocumentDirectionCheckinSuggestion
    Unknown = -1
    RecommendedDraft
    RecommendedPublish
    ForcedDraft
    ForcedPublish
End Enum
End Namespace
