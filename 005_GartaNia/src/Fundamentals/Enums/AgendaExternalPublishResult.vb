' Outcomes of external agenda publishing, numbered implicitly from Succeed at 0 to 5.
Namespace Fundamentals.Enums
    Public Enum AgendaExternalPublishResult
        Succeed
        Failed
        TimeOut
        ExternalPublishingPathIsNotValidated
        ExternalFoldersStructureIsNotCreated
        ImpossibleToCopyFiles
    End Enum
End Namespace
