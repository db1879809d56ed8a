Namespace Fundamentals.Enums
    ''' <summary>
    ''' DoNotArchive = 0 is what an unset value holds.
    ''' </summary>
    Public Enum ArchivingActions
        DoNotArchive = 0
        Archive = 1
        InheritedFromParent = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        InheritFromParent = InheritedFromParent
    End Enum
End Namespace
