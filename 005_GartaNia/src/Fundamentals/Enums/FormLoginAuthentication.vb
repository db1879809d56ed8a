' Login methods numbered implicitly, from Normal at 0 to Authenticator at 3.
Namespace Fundamentals.Enums
    Public Enum FormLoginAuthentication
        Normal
        TwoFactor
        OneTime
        Authenticator
    End Enum
End Namespace
