' Mandatory is 1 and NotMandatory is 2, so 0 names neither member.
Namespace Fundamentals.Enums
    Public Enum ConditionRowMandatoryAction
        Mandatory = 1
        NotMandatory
    End Enum

End Namespace
