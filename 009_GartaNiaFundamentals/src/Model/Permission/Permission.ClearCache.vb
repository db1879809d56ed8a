Namespace Model.Permission

  Partial Public MustInherit Class Permission

    ''' <summary>
    ''' Called by CacheCleaner (035) among the other cache clears. Permission keeps no shared
    ''' cache of its own: LoadPermission asks the provider each time, and the loaded tables are
    ''' cached by the callers (P, AgendaPemissionCache), which CacheCleaner clears itself. So there
    ''' is nothing to drop here.
    ''' </summary>
    Public Shared Sub ClearCache()
    End Sub

  End Class

End Namespace
