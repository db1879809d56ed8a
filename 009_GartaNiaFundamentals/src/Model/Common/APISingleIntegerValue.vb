' Wraps one integer in an object with a single settable Value property.
Namespace Model.Common
    Public Class APISingleIntegerValue
        Public Property Value As Integer
    End Class
End Namespace
