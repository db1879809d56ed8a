''' <summary>
''' Keeps file folders in a shared dictionary so that LoadById hits the loader only the first time
''' an id is asked for. The folder is stored under its own Id. Nothing results are not stored and
''' are retried on every call. ClearCache or assigning Nothing drops the dictionary, and the getter
''' lazily recreates it empty. Entries have no timed expiry.
''' </summary>
Public Class FileFolderCache
    Private Shared _FileFolderCache As Model.GartaNiaDictionary(Of Integer, Model.FileFolder)
    Public Shared Property FileFolderCache() As Model.GartaNiaDictionary(Of Integer, Model.FileFolder)
        Get
            If _FileFolderCache Is Nothing Then
                _FileFolderCache = New Model.GartaNiaDictionary(Of Integer, Model.FileFolder)()
            End If
            Return _FileFolderCache
        End Get
        Set(ByVal value As Model.GartaNiaDictionary(Of Integer, Model.FileFolder))
            _FileFolderCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        _FileFolderCache = Nothing
    End Sub

    Public Shared Function LoadById(provider As Model.Provider, fileFolderId As Integer) As Model.FileFolder
        If FileFolderCache.ContainsKey(fileFolderId) Then
            Return FileFolderCache(fileFolderId)
        Else
            Dim fileFolder = Model.FileFolder.LoadById(provider, fileFolderId, False)
            If fileFolder IsNot Nothing Then
                FileFolderCache.Add(fileFolder.Id, fileFolder)
            End If
            Return fileFolder
        End If
    End Function
End Class
