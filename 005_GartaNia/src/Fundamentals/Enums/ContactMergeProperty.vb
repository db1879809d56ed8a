' Contact and company fields addressed by number: name parts, addresses, phones, emails, identity
' numbers and company details. The primary and other-type pairs sit side by side, for example
' Phone_Primary at 11 and Phone_OtherType at 12.
Namespace Fundamentals.Enums
    Public Enum ContactMergeProperty
        FirstName = 0
        LastName = 1
        DisplayName = 2
        URL = 3
        Street = 4
        Region = 5
        ZipCode = 6
        City = 7
        Country = 8
        Address_Primary = 9
        Address_OtherType = 10
        Phone_Primary = 11
        Phone_OtherType = 12
        Email_Primary = 13
        Email_OtherType = 14
        Office = 15
        Initials = 16
        Description = 17
        Title = 18
        Department = 19
        Company = 20
        Position = 21
        GroupName = 22
        Account = 23
        Relation = 24
        Cpr = 25
        Identity = 26
        Cvr = 27
        ' Further members that callers use, numbered after the last value in order of first use.
        IdentityValue = 28
        NameFreeFormat = 29
        CompanyCombinded = 30
        CompanyUrl = 31
        CompanyAddressLine1 = 32
        CompanyAddressLine2 = 33
        CompanyZipCode = 34
        CompanyCity = 35
        CompanyCountry = 36
        CompanyPhone = 37
        CompanySpecificPhone = 38
        CompanyEMail = 39
        CompanySpecificEmail = 40
        BeneficiaryAccount = 41
        ''' <summary>
        ''' These seven names reuse earlier values. Note that Email maps to Email_OtherType (14),
        ''' while PrimaryEmail maps to Email_Primary (13), so Email is not the primary address.
        ''' </summary>
        WebPage = URL
        PhoneNumber = Phone_Primary
        OtherPhoneNumber = Phone_OtherType
        PrimaryEmail = Email_Primary
        Email = Email_OtherType
        Address = Address_Primary
        OtherAddress = Address_OtherType
        ''' <summary>
        ''' No member holds 42 to 48; Entity and CompanyAddress continue at 49 and 50.
        ''' </summary>
        Entity = 49
        CompanyAddress = 50
    End Enum
End Namespace
