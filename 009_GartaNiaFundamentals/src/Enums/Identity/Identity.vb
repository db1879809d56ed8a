Namespace Enums.Identity

    ''' <summary>
    ''' What an identity number on a file or document identifies. The numbers are those the
    ''' identity control stores: 0 none, 1 a project id, 2 a company (CVR), 3 a person (CPR).
    ''' </summary>
    Public Enum IdentityType
        Unknown = 0
        ProjectId = 1
        CVR = 2
        CPR = 3
    End Enum

End Namespace
