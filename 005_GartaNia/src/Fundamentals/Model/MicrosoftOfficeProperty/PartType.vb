Namespace Fundamentals.Model.MicrosoftOfficeProperty
    ''' <summary>
    ''' Values run implicitly from 0 to 3, so reordering members renumbers them.
    ''' </summary>
    Public Enum PartType
        All
        Contacts
        Users
        Groups
    End Enum
End Namespace
