Partial Public Class MenuLoader

    ''' <summary>Whether the menus serve a workflow of the second generation (set before the system properties menu is added).</summary>
    Public Property UseWf20Menu As Boolean

End Class
