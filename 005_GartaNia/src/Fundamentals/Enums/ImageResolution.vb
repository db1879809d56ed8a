Namespace Fundamentals.Enums
    ''' <summary>
    ''' Stored in a Byte, with members taking 0 to 3, so r16x16 is the default.
    ''' </summary>
    Public Enum ImageResolution As Byte
        r16x16
        r24x24
        r32x32
        r48x48
    End Enum
End Namespace
