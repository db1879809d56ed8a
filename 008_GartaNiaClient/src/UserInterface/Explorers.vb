' The explorers that the main window places, written from their callers in this part.
' (GartaniaTreeView, the base of the trees, stands in 003: 003/src/GartaNia/Client/UI/GartaniaTreeView/GartaniaTreeView.vb.)

Namespace UserInterface.Task

    Partial Public Class TaskExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

    Partial Public Class NotificationExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface

    Partial Public Class MediaExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

    Partial Public Class AgendaExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface.Contact

    Partial Public Class ContactGroupExplorer
        Inherits BaseClasses.ExplorerBase
    End Class

End Namespace

Namespace UserInterface.Search

    Partial Public Class SearchResults
        Inherits BaseClasses.ItemGridExplorer(Of Fundamentals.Model.SearchResult)
    End Class

End Namespace
