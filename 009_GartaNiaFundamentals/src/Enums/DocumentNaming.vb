Namespace Enums
''' <summary>
''' Byte-backed, so values must lie between 0 and 255.
''' </summary>
Public Enum DocumentNaming As Byte
    Year = 0
    ' Further members that callers use, numbered after the last value in order of first use.
    ImageNames = 1
End Enum
End Namespace
