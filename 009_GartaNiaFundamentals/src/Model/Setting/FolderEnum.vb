' Numbers settings folders 2 to 10, with 1 unused after Unknown at zero.
Namespace Model.Setting 
    Public Enum FolderEnum As Integer
        Unknown = 0

        General = 2
        Outlook = 3
        Task = 4
        WorkFlow = 5
        LicenseService = 6
        Mobile = 7
        DNWE = 8
        Invoice = 9
        Agenda = 10

    End Enum
End Namespace
