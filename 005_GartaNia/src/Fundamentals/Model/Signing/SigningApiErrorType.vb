Namespace Fundamentals.Model.Signing
''' <summary>
''' Specifies the errors in document signature.
''' </summary>
Public Enum SigningApiErrorType
    ''' <summary>
    ''' No Error.
    ''' </summary>
    NoError = 0
    ''' <summary>
    ''' Any other error.
    ''' </summary>
    OtherError = 1
    ''' <summary>
    ''' Error connecting the signature portal.
    ''' </summary>
    UnableToConnect = 2
    ''' <summary>
    ''' Used for unauthorized errors.
    ''' </summary>
    Unauthorized = 3
    ''' <summary>
    ''' Object is not found in the signature portal.
    ''' </summary>
    ObjectNotFound = 4
    ''' <summary>
    ''' Used for conflict errors. 
    ''' </summary>
    Conflict = 5
    ''' <summary>
    ''' Used for bad request errors.
    ''' </summary>
    BadRequest = 6
    ' Further members that callers use, numbered after the last value in order of first use.
    UnknownError = OtherError
    NoInternet_ConnectionFailure = UnableToConnect
    BadRequest_400 = BadRequest
    Unauthorized_401 = Unauthorized
    NotFound_404 = ObjectNotFound
    Conflict_409 = Conflict
End Enum
End Namespace
