Namespace Fundamentals.Enums
    ''' <summary>
    ''' Link between two condition rows. An empty link is stored as 0, which has no member, so AND
    ''' is 1 and OR is 2. ORR is another name of OR.
    ''' </summary>
    Public Enum RowOperators
        [AND] = 1
        [OR] = 2
        ORR = 2 ' another name of OR
    End Enum
End Namespace
