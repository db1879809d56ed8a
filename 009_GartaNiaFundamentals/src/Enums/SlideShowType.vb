Namespace Enums
    ''' <summary>
    ''' Layout of the slide show; written from the members its callers name.
    ''' </summary>
    Public Enum SlideShowType
        TermStructure = 0
    End Enum
End Namespace
