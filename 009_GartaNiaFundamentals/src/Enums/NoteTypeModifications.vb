Namespace Enums
    ''' <summary>
    ''' How long a note stays modifiable; written from the members its callers name.
    ''' </summary>
    Public Enum NoteTypeModifications
        None = 0
        Always = 1
        FourHours = 2
        FourtyEightHours = 3
        Never = 4
        Next24Hour = 5
        Next2Hour = 6
        Next48Hour = 7
        Next4Hour = 8
        Next72Hour = 9
        NextHour = 10
        NoModify = 11
        OneHour = 12
        SeventyTwoHours = 13
        Today = 14
        TwentyFourHours = 15
        TwoHours = 16
    End Enum
End Namespace
