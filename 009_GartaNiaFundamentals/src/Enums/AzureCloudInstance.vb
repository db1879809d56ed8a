Namespace Enums
    ''' <summary>
    ''' Azure cloud a Microsoft sign-in goes to; written from the members its callers name.
    ''' </summary>
    Public Enum AzureCloudInstance
        None = 0
        AzureChina = 1
        AzureGermany = 2
        AzurePublic = 3
        AzureUsGovernment = 4
    End Enum
End Namespace
