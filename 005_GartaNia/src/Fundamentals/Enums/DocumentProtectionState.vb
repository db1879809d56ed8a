' Normal is 0, and Protected and Signed take 1 and 2 implicitly. Protected is bracketed because it
' is a Visual Basic keyword.
Namespace Fundamentals.Enums
    Public Enum DocumentProtectionState
        Normal = 0
        [Protected]
        Signed
    End Enum
End Namespace
