' Exception with only a parameterless constructor, so it carries the framework's default message.
Namespace Exceptions
Public Class ObjectIsUsed
    Inherits Exception


    Public Sub New()
        MyBase.New()
    End Sub


End Class
End Namespace
