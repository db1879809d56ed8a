' Tracks whether an item was visited or updated since, with Unknown as zero.
Namespace Model.Web
    Public Enum VisitStatus As Integer
        Unknown = 0
        NotVisited = 1
        Visited = 2
        UpdatedSinceLastVisit = 3
    End Enum
End Namespace
