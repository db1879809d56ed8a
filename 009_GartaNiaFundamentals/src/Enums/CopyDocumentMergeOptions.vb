' Merge choices when copying documents; AlwaysMerge is 3, so 2 matches no member.
Namespace Enums
public enum CopyDocumentMergeOptions
    NoMerge = 0
    AskUser = 1
    AlwaysMerge = 3
End Enum
End Namespace
