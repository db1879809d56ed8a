Namespace Fundamentals.Model.Signing
''' <summary>
''' Specifies the signature types.
''' </summary>
Public Enum SignerType
    ''' <summary>
    ''' Undefined signer type in a signature qualification.
    ''' </summary>
    Unknown = -1
    ''' <summary>
    '''  Accepts any type of signature.
    ''' </summary>
    Any = 0
    ''' <summary>
    '''  Signatures with internal certificates e.g. issued by the organization's certificate.
    ''' </summary>
    InternalSigner = 1
    ''' <summary>
    ''' External signatures e.g. BankID certificates.
    ''' </summary>
    ExternalSigner = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    Undefined = Unknown
    Internal = InternalSigner
    External = ExternalSigner
End Enum
End Namespace
