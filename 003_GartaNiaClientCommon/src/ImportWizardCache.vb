''' <summary>
''' Caches File, FileFolder and Document model objects by integer id in three shared dictionaries
''' that last until ClearCache, so repeated lookups do not reload from MyApplication.Provider. Each
''' GetTarget function checks its dictionary first. On a miss it calls that type's LoadById, stores
''' the result under the requested id and returns it. Files can also be replaced or evicted one at a
''' time. Folders and documents are dropped only by ClearCache, which empties all three
''' dictionaries.
''' </summary>
Public Class ImportWizardCache
    ''' <summary>
    ''' Shared, so every caller in the process reads and fills the same entries.
    ''' </summary>
    Private Shared _CacheLoadedFilesDict As Dictionary(Of Integer, Fundamentals.Model.File) = New Dictionary(Of Integer, Fundamentals.Model.File)

    Private Shared _CacheLoadedFileFoldersDict As Dictionary(Of Integer, Fundamentals.Model.FileFolder) = New Dictionary(Of Integer, Fundamentals.Model.FileFolder)

    Private Shared _CacheLoadedDocumentsDict As Dictionary(Of Integer, Fundamentals.Model.Document) = New Dictionary(Of Integer, Fundamentals.Model.Document)

    ''' <summary>
    ''' Returns the live dictionary, so Friend code can add or remove entries directly, outside the
    ''' methods below.
    ''' </summary>
    Friend Shared ReadOnly Property CacheLoadedFilesDict As Dictionary(Of Integer, Fundamentals.Model.File)
        Get
            Return _CacheLoadedFilesDict
        End Get
    End Property

    Friend Shared ReadOnly Property CacheLoadedFileFoldersDict As Dictionary(Of Integer, Fundamentals.Model.FileFolder)
        Get
            Return _CacheLoadedFileFoldersDict
        End Get
    End Property

    Friend Shared ReadOnly Property CacheLoadedDocumentsDict As Dictionary(Of Integer, Fundamentals.Model.Document)
        Get
            Return _CacheLoadedDocumentsDict
        End Get
    End Property

    Public Shared Sub ClearCache()
        _CacheLoadedFilesDict.Clear()
        _CacheLoadedFileFoldersDict.Clear()
        _CacheLoadedDocumentsDict.Clear()
    End Sub

    Friend Shared Function GetTargetFileById(fileId As Integer) As Fundamentals.Model.File
        If CacheLoadedFilesDict.ContainsKey(fileId) Then
            Return CacheLoadedFilesDict.Item(fileId)
        Else
            Dim reloadFileSelected As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(MyApplication.Provider, fileId, False, False, True, True, False, False)
            ' The load result is added even when it is Nothing, so later calls for this id return
            ' Nothing from the cache without loading again, until the entry is cleared.
            CacheLoadedFilesDict.Add(fileId, reloadFileSelected)
            Return reloadFileSelected
        End If
    End Function

    Friend Shared Function GetTargetDocumentById(documentId As Integer) As Fundamentals.Model.Document
        If CacheLoadedDocumentsDict.ContainsKey(documentId) Then
            Return CacheLoadedDocumentsDict.Item(documentId)
        Else
            Dim document As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(MyApplication.Provider, documentId, True, False, False, True, True, True, False)
            CacheLoadedDocumentsDict.Add(documentId, document)
            Return document
        End If
    End Function

    ''' <summary>
    ''' The node is rebuilt from the cached File on each call and is not itself cached. A Nothing
    ''' file gives a Nothing node.
    ''' </summary>
    Friend Shared Function GetTargetFileNodeById(fileId As Integer) As Fundamentals.Model.Nodes.File
        Dim file As Fundamentals.Model.File = GetTargetFileById(fileId)

        If Not file Is Nothing Then
            Return Fundamentals.Model.Nodes.File.Create(file)
        Else
            Return Nothing
        End If
    End Function

    Friend Shared Function GetTargetFileFolderById(fileFolderId As Integer) As Fundamentals.Model.FileFolder
        If CacheLoadedFileFoldersDict.ContainsKey(fileFolderId) Then
            Return CacheLoadedFileFoldersDict.Item(fileFolderId)
        Else
            Dim fileFolder As Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(MyApplication.Provider, fileFolderId, False)
            CacheLoadedFileFoldersDict.Add(fileFolderId, fileFolder)
            Return fileFolder
        End If
    End Function

    ''' <summary>
    ''' Keyed by file.Id rather than a separate id argument, so a reloaded file replaces the stale
    ''' entry. A Nothing argument is ignored.
    ''' </summary>
    Friend Shared Sub UpdateCacheLoadedFilesDict(file As Fundamentals.Model.File)
        If Not file Is Nothing Then
            If CacheLoadedFilesDict.ContainsKey(file.Id) Then
                CacheLoadedFilesDict.Item(file.Id) = file
            Else
                CacheLoadedFilesDict.Add(file.Id, file)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing for an id that is not cached. After removal, the next GetTargetFileById call
    ''' for this id loads the file again.
    ''' </summary>
    Friend Shared Sub ClearFileFromCacheLoadedFilesDict(fileId As Integer)
        If CacheLoadedFilesDict.ContainsKey(fileId) Then
            CacheLoadedFilesDict.Remove(fileId)
        End If
    End Sub
End Class
