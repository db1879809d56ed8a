''' <summary>
''' Keeps files in a process-wide dictionary keyed by id, so LoadFileById loads each file once and
''' then serves it from memory. A load that returns Nothing is not stored, so that id is queried
''' again on the next call. Entries never expire on their own. ClearCache or assigning Nothing drops
''' the dictionary, and the getter recreates it empty on next use.
''' </summary>
Public Class FileCache
    Private Shared _FileCache As Model.GartaNiaDictionary(Of Integer, Model.File)
    Public Shared Property FileCache() As Model.GartaNiaDictionary(Of Integer, Model.File)
        Get
            If _FileCache Is Nothing Then
                _FileCache = New Model.GartaNiaDictionary(Of Integer, Model.File)()
            End If
            Return _FileCache
        End Get
        Set(ByVal value As Model.GartaNiaDictionary(Of Integer, Model.File))
            _FileCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        _FileCache = Nothing
    End Sub


    Public Shared Function LoadFileById(provider As Model.Provider, fileId As Integer) As Model.File
        If FileCache.ContainsKey(fileId) Then
            Return FileCache(fileId)
        Else
            Dim file = Model.File.LoadById(provider, fileId, False, False, True, True, False, False)
            If file IsNot Nothing Then
                FileCache.Add(file.Id, file)
            End If
            Return file
        End If
    End Function
End Class
