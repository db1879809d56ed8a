' Icon sizes stored as a Byte. The four base sizes take 0 to 3 implicitly, r16x16 being 0 and
' r48x48 being 3.
Namespace Fundamentals.Enums
    Public Enum ImageResolution As Byte
        r16x16
        r24x24
        r32x32
        r48x48
        ' Further members that callers use, numbered after the last value in order of first use.
        IR_16x16 = r16x16
        IR_24x24 = r24x24
        ''' <summary>
        ''' [Default] (6) and DefaultResolution (18) are separate values that match no base size.
        ''' </summary>
        [Default] = 6
        Small = r16x16
        Normal = r24x24
        ImageResolution16 = r16x16
        Ressource16 = r16x16
        I16x16 = r16x16
        size16px = r16x16
        Large32 = r32x32
        _24x24 = r24x24
        IconResolution16 = r16x16
        High = 16
        x32 = r32x32
        DefaultResolution = 18
        Large = 19
        medium = 20
        _32 = r32x32
        Size16X16 = r16x16
        Default16X16 = r16x16
        Resolution32x32 = r32x32
        _16x16 = r16x16
        _32x32 = r32x32
        dpi_48_48 = 27
        dpi_64_64 = 28
        dpi_96_96 = 29
        dpi_120_120 = 30
        ExtraLarge = 31
        Size_16 = r16x16
    End Enum
End Namespace
