' A search hit for an OU folder: it marks itself as result type 1 and fetches its folder by
' RecordId on first read.
Namespace Model

    Public Class OuFolderSearchResult
        Inherits SearchResult

        Private _OuFolder As OUFolder

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = 1
        End Sub

        Public Property OuFolder As OUFolder

            Get
                ' The folder is loaded only once; after that, or after a set, the cached value is
                ' returned.
                If _OuFolder Is Nothing Then
                    _OuFolder = Provider.OUFolder.LoadById(RecordId, True)
                End If
                Return _OuFolder
            End Get
            Set(value As OUFolder)
                _OuFolder = value
            End Set

        End Property

    End Class

End Namespace
