' Outcome codes for an action; Unknown is -1, just below Succeeded at 0.
Namespace Fundamentals.Enums
    Public Enum ActionResult
        Unknown = -1
        Succeeded = 0
        Cancelled = 1
        Failed = 2
        Deleted = 3
        Unpublished = 4
        UnpublishedAndDeleted = 5
    End Enum
End Namespace
