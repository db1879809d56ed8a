Namespace Fundamentals.Enums
    ''' <summary>
    ''' Stored in a Byte, with members taking 0 to 3, so r16x16 is the default.
    ''' </summary>
    Public Enum ImageResolution As Byte
        r16x16
        r24x24
        r32x32
        r48x48
        ' Further members that callers use, numbered after the last value in order of first use.
        IR_16x16 = 4
        IR_24x24 = 5
        [Default] = 6
        Small = 7
        Normal = 8
        ImageResolution16 = 9
        Ressource16 = 10
        I16x16 = 11
        size16px = 12
        Large32 = 13
        _24x24 = 14
        IconResolution16 = 15
        High = 16
        x32 = 17
        DefaultResolution = 18
        Large = 19
        medium = 20
        _32 = 21
        Size16X16 = 22
        Default16X16 = 23
        Resolution32x32 = 24
        _16x16 = 25
        _32x32 = 26
        dpi_48_48 = 27
        dpi_64_64 = 28
        dpi_96_96 = 29
        dpi_120_120 = 30
        ExtraLarge = 31
        Size_16 = 32
    End Enum
End Namespace
