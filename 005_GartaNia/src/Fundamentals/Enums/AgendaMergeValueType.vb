Namespace Fundamentals.Enums
    ''' <summary>
    ''' String is bracketed because it is a Visual Basic keyword; Unknown = 0 is the default.
    ''' </summary>
    Public Enum AgendaMergeValueType
        Unknown = 0
        [String] = 1
        Document = 2
        Table_of_contents = 3
        Page_break = 4
        ItemsHolder = 5
        Hyperlinks = 6
        ' Further members that callers use, numbered after the last value in order of first use.
        SimpleField = 7
        LoopBasedOnProperiesList = 8
        LoopBasedOnCollection = 9
        ReplaceItemWithContent = 10
        NotInUse = 11
        Label = 12
        HtmlString = 13
        AttendeeString = 14
        List = 15
        None = Unknown
        SingleValue = 17
        ItemList = 18
        Table = 19
        Link = Hyperlinks
        PageBreak = Page_break
    End Enum
End Namespace
