Namespace Fundamentals.Enums
Public Enum ImportState
    NotStarted = 0
    InProgress = 1
    Finished = 2
    ''' <summary>
    ''' FinishedWithWarnings takes 4 implicitly, and a member added above it would shift that value.
    ''' </summary>
    Failed = 3

    ''' <summary>
    ''' Used to distinguish if a task finished OK....but there was something
    ''' to watch out for, Or focus on. 
    ''' </summary>
    FinishedWithWarnings
End Enum
End Namespace
