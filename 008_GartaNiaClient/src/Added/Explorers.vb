' The explorers that the main window places, written from their callers in this part.
Namespace UI.GartaniaTreeView

    ''' <summary>
    ''' The client's tree view.
    ''' </summary>
    Public Class GartaniaTreeView
        Inherits DevComponents.AdvTree.AdvTree
    End Class

End Namespace

Namespace UserInterface.Task

    Public Class TaskExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

    Public Class NotificationExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface

    Public Class MediaExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

    Public Class AgendaExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface.Contact

    Public Class ContactGroupExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface.Search

    Public Class SearchResults
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace
