Namespace Enums

    ''' <summary>
    ''' Scanner category records the code names. Email is the category the daily mail folder stands
    ''' for: its id, 84, is the daily mail folder's (Nodes.Document.IsNotJournalizedDailyMailDocument),
    ''' and an e-mail destination in this category is the daily mail.
    ''' </summary>
    Public Enum ScannerCategoryId
        Email = 84
    End Enum

End Namespace
