Namespace Model

    ''' <summary>
    ''' What a search result row is: a document, a file or a folder of a file (SearchResult.Type);
    ''' numbered in the order the result classes name them.
    ''' </summary>
    Public Enum SearchResultType
        Document = 0
        File = 1
        FileFolder = 2
    End Enum

End Namespace
