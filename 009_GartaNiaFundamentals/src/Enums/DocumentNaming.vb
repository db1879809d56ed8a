Namespace Enums
''' <summary>
''' Byte-backed, so values must lie between 0 and 255.
''' </summary>
Public Enum DocumentNaming As Byte
    Year = 0
End Enum
End Namespace
