Namespace Fundamentals.Enums
    ''' <summary>
    ''' CompanyContact = 3 is a value of its own, since the type has no Flags attribute.
    ''' </summary>
    Public Enum AddressFormatType
        Unknown = 0
        Contact = 1
        Company = 2
        CompanyContact = 3
    End Enum
End Namespace
