' Caches document version update information for each combination of name, extension, file id,
' parent node, parent type and relative path, in a shared dictionary that the Cache getter creates
' lazily. GetDocumentsInformationByName normalises its text inputs, builds a "#"-joined key with
' GetCacheKey, and only calls the loader on a miss.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentImport

Public Class DocumentVersionUpdateInfoCache

    Private Shared _Cache As GartaNiaDictionary(Of String, DocumentVersionUpdateInfo)
    Public Shared Property Cache As GartaNiaDictionary(Of String, DocumentVersionUpdateInfo)
        Get
            If _Cache Is Nothing Then
                _Cache = New GartaNiaDictionary(Of String, DocumentVersionUpdateInfo)()
            End If
            Return _Cache
        End Get
        Set(value As GartaNiaDictionary(Of String, DocumentVersionUpdateInfo))
            _Cache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        _Cache = Nothing
    End Sub

    Public Shared Function GetDocumentsInformationByName(provider As Provider, documentName As String, extension As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As DocumentVersionUpdateInfo
        ' Nothing and empty text are treated alike, so both produce the same key and the loader
        ' receives empty strings rather than Nothing.
        documentName = If(documentName Is Nothing, String.Empty, documentName)
        extension = If(extension Is Nothing, String.Empty, extension)
        relativePath = If(relativePath Is Nothing, String.Empty, relativePath)

        Dim cacheKey = GetCacheKey(documentName, extension, fileId, parentNodeId, parentType, relativePath)
        If Cache.ContainsKey(cacheKey) Then
            Return Cache(cacheKey)
        End If
        Dim loadedDocumentVersionUpdateInfo As DocumentVersionUpdateInfo = Document.GetDocumentsInformationByName(provider, documentName, extension, fileId, parentNodeId, parentType, relativePath)
        ' A Nothing result is not stored, so that lookup repeats on the next call; the second key
        ' check keeps Add from being given a key that is already present.
        If loadedDocumentVersionUpdateInfo IsNot Nothing AndAlso Not Cache.ContainsKey(cacheKey) Then
            Cache.Add(cacheKey, loadedDocumentVersionUpdateInfo)
        End If
        Return loadedDocumentVersionUpdateInfo
    End Function

    Private Shared Function GetCacheKey(documentName As String, extension As String, fileId As Integer, parentNodeId As Integer, parentType As NodeType, relativePath As String) As String
        ' For example name "report", extension "pdf", file 7, parent node 3 and relative path
        ' "a/b" give "report#pdf#7#3#<parentType name>#a/b".
        Return documentName & "#" & extension & "#" & fileId.ToString() & "#" & parentNodeId.ToString() & "#" & parentType.ToString() & "#" & relativePath.ToString()
    End Function

End Class
