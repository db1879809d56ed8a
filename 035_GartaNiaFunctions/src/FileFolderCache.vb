' Caches file folders by id for the whole process. Lookups and clearing share one lock object, so
' a miss loads the folder and stores it before any other caller can check or clear the dictionary.
Imports GartaNia.Fundamentals.Model


Public Class FileFolderCache


#Region "Private members"

  Private Shared _FileFolderCache As GartaNiaDictionary(Of Integer, Fundamentals.Model.FileFolder)
  Private Shared ReadOnly _CacheLock As New Object()

#End Region


#Region "Properties"

  Public Shared Property FileFolderCache As GartaNiaDictionary(Of Integer, Fundamentals.Model.FileFolder)
    Get
      If _FileFolderCache Is Nothing Then _FileFolderCache = New GartaNiaDictionary(Of Integer, Fundamentals.Model.FileFolder)()
      Return _FileFolderCache
    End Get
    Set(ByVal value As GartaNiaDictionary(Of Integer, Fundamentals.Model.FileFolder))
      _FileFolderCache = value
    End Set
  End Property

#End Region


#Region "Public Methods"

  Public Shared Sub ClearCache()
    SyncLock _CacheLock
      _FileFolderCache = Nothing
    End SyncLock
  End Sub

  Public Shared Function LoadFileFolderById(ByVal provider As Provider, ByVal fileFolderId As Integer) As Fundamentals.Model.FileFolder

    Dim loadedFolder As Fundamentals.Model.FileFolder

    SyncLock _CacheLock
      If FileFolderCache.ContainsKey(fileFolderId) Then
        loadedFolder = FileFolderCache(fileFolderId)
      Else
        ' The folder is loaded inside the lock, so concurrent callers block until this load
        ' completes rather than loading the same folder twice.
        loadedFolder = Fundamentals.Model.FileFolder.LoadById(provider, fileFolderId, False)
        ' The entry is stored under the folder's own Id. A Nothing result is not stored and will
        ' be loaded again next time.
        If loadedFolder IsNot Nothing Then FileFolderCache.Add(loadedFolder.Id, loadedFolder)
      End If
    End SyncLock

    Return loadedFolder

  End Function

#End Region

End Class
