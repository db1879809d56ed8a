' Friend-only enum naming three source kinds: none, legacy, and an async variant.
Namespace UserInterface.Forms
Friend Enum OutlookSourceType
    None
    Legacy
    NewAsync
End Enum
End Namespace
