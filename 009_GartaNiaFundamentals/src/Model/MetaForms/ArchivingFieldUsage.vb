' Names three places an archiving field can be used, numbered from one.
Namespace Model.MetaForms
    Public Enum ArchivingFieldUsage
        OnDocument = 1
        OnProjects = 2
        OnContacts = 3
    End Enum
End Namespace
