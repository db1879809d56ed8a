' Represents a search hit for a file folder record. The constructor tags the result type as
' FileFolder, and the FileFolder property loads the folder by RecordId through the provider on
' first read and caches it.
Namespace Model
Public Class FileFolderSearchResult : Inherits SearchResult
    Private _FileFolder As FileFolder
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.Type = GartaNia.Fundamentals.Model.SearchResultType.FileFolder
    End Sub
    Public Property FileFolder() As FileFolder
        Get
            If _FileFolder Is Nothing Then
                _FileFolder = Me.Provider.FileFolder.LoadById(RecordId, False)
            End If

            Return _FileFolder
        End Get
        Set(ByVal value As FileFolder)
            _FileFolder = value
        End Set
    End Property
End Class
End Namespace
