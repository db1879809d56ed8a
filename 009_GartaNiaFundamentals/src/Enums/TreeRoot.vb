Namespace Enums

    ''' <summary>
    ''' The parent ids of the virtual root nodes of the client's trees (the node's Parent). Each
    ''' root has its own id; the numbers only tell the roots apart.
    ''' </summary>
    Public Enum TreeRoot
        AddressBook = 1
        Document = 2
        Filter = 3
        Settings = 4
        Task = 5
        TaskListMove = 6
    End Enum

End Namespace
