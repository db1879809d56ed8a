' Lists the address priority choices, numbered 0 to 2, with Unknown set to -1.
Namespace Enums
public enum AddressPriority
    Unknown = -1
    CompanyContact = 0
    Company = 1
    ContactCompany = 2
End Enum
End Namespace
