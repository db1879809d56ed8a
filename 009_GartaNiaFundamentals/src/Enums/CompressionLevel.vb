' Compression levels are numbered implicitly from 0, so Low is 0 and NoCompression is 3.
Namespace Enums
Public Enum CompressionLevel
    Low
    Medium
    High
    NoCompression
End Enum
End Namespace
