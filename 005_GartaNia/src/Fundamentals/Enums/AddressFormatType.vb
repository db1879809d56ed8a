Namespace Fundamentals.Enums
    ''' <summary>
    ''' CompanyContact = 3 is a value of its own, since the type has no Flags attribute.
    ''' </summary>
    Public Enum AddressFormatType
        Unknown = 0
        Contact = 1
        Company = 2
        CompanyContact = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        None = Unknown
        CompanyOnly = Company
        CompanyWithContact = CompanyContact
        ContactOnly = Contact
        Undefined = Unknown
    End Enum
End Namespace
