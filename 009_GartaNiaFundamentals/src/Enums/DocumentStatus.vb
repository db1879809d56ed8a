' Document statuses start at 1 with Draft, so zero matches no member.
Namespace Enums
public enum DocumentStatus
    Draft = 1
    Locked = 2
    Published = 3
    Obsolete = 4
    Signed = 5
End Enum
End Namespace
