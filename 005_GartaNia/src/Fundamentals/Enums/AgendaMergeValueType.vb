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
    End Enum
End Namespace
