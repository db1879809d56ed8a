' Tracks a password reset through created, visited and reset states, from zero.
Namespace Model.Web
    Public Enum WebPasswordResetState
        Created = 0
        Visited = 1
        Reset = 2
    End Enum
End Namespace
