' Declares an empty class with no members and no base type other than Object.
Option Strict On
Option Explicit On

Namespace Objects.AD
Public Class Domain

End Class
End Namespace
