''' <summary>
''' Exception type with only a parameterless constructor, signalling a locked resource.
''' </summary>
Public Class ResourceLockedException
    Inherits System.Exception
    Public Sub New()
        MyBase.New()
    End Sub
End Class
