Namespace Enums
''' <summary>
''' Unknown is -1, so the default value 0 means CompanyAddress.
''' </summary>
public enum AddressType
    Unknown = -1
    CompanyAddress = 0
    PersonAddress = 1
    PrimaryPersonAddress = 2
    ParentCompanyAddress = 3
    ' Further members that callers use, numbered after the last value in order of first use.
    Business = 4
End Enum
End Namespace
