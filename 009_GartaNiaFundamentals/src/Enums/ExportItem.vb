Namespace Enums

    ''' <summary>
    ''' The bookmarks a PDF export from Word creates (the numbers of Word's export-bookmark choice):
    ''' HeadingOnWord makes bookmarks from the headings, RefreshBEX from the document's own bookmarks.
    ''' </summary>
    Public Enum ExportItem
        HeadingOnWord = 1
        RefreshBEX = 2
    End Enum

End Namespace
