Namespace Fundamentals.Model.MicrosoftOfficeProperty
    ''' <summary>
    ''' Values run implicitly from 0 to 3, so reordering members renumbers them.
    ''' </summary>
    Public Enum PartType
        All
        Contacts
        Users
        Groups
        ' Further members that callers use, numbered after the last value in order of first use.
        None = 4
        Accounts = 5
        Appointments = 6
        Cases = 7
        Local = 8
    End Enum
End Namespace
