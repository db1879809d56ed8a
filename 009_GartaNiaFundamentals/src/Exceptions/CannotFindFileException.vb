' Message-only exception nested in the partial File class, forwarding its text to Exception.
Namespace Exceptions
Partial Public Class File
  Public Class CannotFindFileException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
