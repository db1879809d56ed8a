' Numbers the merge fields for contact letters. Contact_FirstItem (0) and Contact_LastItem (99)
' bracket the real fields, which run from 1 to 15, so values 16 to 98 match no member.
Namespace Enums
Public Enum BaseLetterMergeFiled As Integer

        Contact_FirstItem = 0

        Contact_SourceContactList = 1
        Contact_Account = 2
        Contact_CompanyName = 3
        Contact_Name = 4
        Contact_Address = 5
        Contact_Street = 6
        Contact_Region = 7
        Contact_Zipcode = 8
        Contact_City = 9
        Contact_Country = 10
        Sender = 11
        Contact_URL = 12
        Contact_PrimaryPhone = 13
        Contact_PrimaryEmail = 14
        Contact_Relation = 15

        Contact_LastItem = 99
End Enum
End Namespace
