' Holds a shared, lazily created dictionary of files by id; LoadFileById returns a stored file or
' loads it, adding only non-Nothing results under the loaded file's Id.
Imports GartaNia.Fundamentals.Model

Public Class FileCache

    Private Shared _FileCache As GartaNiaDictionary(Of Integer, File)
    Public Shared Property Cache As GartaNiaDictionary(Of Integer, File)
        Get
            If _FileCache Is Nothing Then
                _FileCache = New GartaNiaDictionary(Of Integer, File)()
            End If
            Return _FileCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, File))
            _FileCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        ' Setting the field to Nothing drops every entry, and the next access of Cache creates an
        ' empty dictionary.
        _FileCache = Nothing
    End Sub

    Public Shared Function LoadFileById(provider As Provider, fileId As Integer) As File
        If Cache.ContainsKey(fileId) Then
            Return Cache(fileId)
        Else
            Dim loadedFile As File = File.LoadById(provider, fileId, False, False, True, True, False, False)
            If loadedFile IsNot Nothing Then
                Cache.Add(loadedFile.Id, loadedFile)
            End If
            Return loadedFile
        End If
    End Function

End Class
