Namespace Enums
''' <summary>
''' Zero is LogonOK; every other value is a failure reason.
''' </summary>
Public Enum AdministratorLogonResult As Integer
    LogonOK = 0
    WrongPassword = 1
    WrongOldPassword = 2
    PasswordAlreadyExist = 3
    PasswordNotSet = 4
    ' Further members that callers use, numbered after the last value in order of first use.
    Admin = LogonOK
    ' Further members that callers use, numbered after the last value in order of first use.
    AdministratorPasswordNotSet = PasswordNotSet
    WrongAdminPassword = WrongPassword
    AdministratorPasswordSet = PasswordAlreadyExist
End Enum
End Namespace
