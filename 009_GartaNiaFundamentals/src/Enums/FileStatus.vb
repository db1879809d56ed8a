' File statuses start at 1 with Active, so zero matches no member.
Namespace Enums
public enum FileStatus
    Active = 1
    Suspended = 2
    Closed = 3
    Locked = 4
End Enum
End Namespace
