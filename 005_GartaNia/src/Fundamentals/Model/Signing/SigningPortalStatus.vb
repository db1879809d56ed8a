Namespace Fundamentals.Model.Signing
''' <summary>
''' Specifies the status of a signature portal.
''' </summary>
Public Enum SigningPortalStatus
    ''' <summary>
    ''' Signature portal is operational.
    ''' </summary>
    Operational
    ''' <summary>
    ''' Signature portal is not operational.
    ''' </summary>
    NotOperational
    ''' <summary>
    ''' Signature portal is partially operational.
    ''' </summary>
    PartlyOperational
End Enum
End Namespace
