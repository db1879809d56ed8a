' Caches File objects by id for the whole process. LoadFileById and ClearCache take the same lock,
' so checking, loading and adding happen as one step and a clear cannot interleave with them.
Imports GartaNia.Fundamentals.Model


Public Class FileCache


#Region "Private members"

  Private Shared _FileCache As GartaNiaDictionary(Of Integer, Fundamentals.Model.File)
  Private Shared ReadOnly _CacheLock As New Object()

#End Region


#Region "Properties"

  Public Shared Property FileCache As GartaNiaDictionary(Of Integer, Fundamentals.Model.File)
    Get
      If _FileCache Is Nothing Then _FileCache = New GartaNiaDictionary(Of Integer, Fundamentals.Model.File)()
      Return _FileCache
    End Get
    Set(ByVal value As GartaNiaDictionary(Of Integer, Fundamentals.Model.File))
      _FileCache = value
    End Set
  End Property

#End Region


#Region "Public Methods"

  Public Shared Sub ClearCache()
    SyncLock _CacheLock
      _FileCache = Nothing
    End SyncLock
  End Sub

  Public Shared Function LoadFileById(ByVal provider As Provider, ByVal fileId As Integer) As Fundamentals.Model.File

    Dim loadedFile As Fundamentals.Model.File

    SyncLock _CacheLock
      If FileCache.ContainsKey(fileId) Then
        loadedFile = FileCache(fileId)
      Else
        ' The load runs inside the lock, so a concurrent caller asking for any file waits until
        ' this load finishes instead of loading the same file twice.
        loadedFile = Fundamentals.Model.File.LoadById(provider, fileId, False, False, True, True, False, False)
        ' Entries are keyed by the loaded file's Id. A Nothing result is not stored, so that id is
        ' loaded again on the next request.
        If loadedFile IsNot Nothing Then FileCache.Add(loadedFile.Id, loadedFile)
      End If
    End SyncLock

    Return loadedFile

  End Function

#End Region

End Class
