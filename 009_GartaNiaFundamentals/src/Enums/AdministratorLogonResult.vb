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
End Enum
End Namespace
