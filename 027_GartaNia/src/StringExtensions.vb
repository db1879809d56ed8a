' Adds a null-safe check that a string is empty after trimming whitespace.
Option Explicit On
Option Strict On
Option Infer On

Module StringExtensions
    Function IsNullOrWhiteSpaceExt(value As String) As Boolean
        If value Is Nothing Then Return True
        Return String.IsNullOrEmpty(value.Trim())
    End Function
End Module
