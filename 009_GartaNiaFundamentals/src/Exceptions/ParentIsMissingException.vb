' Message-only exception nested in the partial Document class, forwarding its text to Exception.
Namespace Exceptions
Partial Public Class Document
  Public Class ParentIsMissingException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
