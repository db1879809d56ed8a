' Wraps one string in an object with a single settable Value property.
Namespace Model.Common
    Public Class APISingleStringValue
        Public Property Value As String
    End Class
End Namespace
