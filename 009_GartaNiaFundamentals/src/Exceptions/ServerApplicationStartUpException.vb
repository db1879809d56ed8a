' Server-nested exception whose single constructor requires both a message and the inner exception
' behind it.
Namespace Exceptions
Partial Public Class Server
  Public Class ServerApplicationStartUpException
    Inherits Exception


    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class
End Class
End Namespace
