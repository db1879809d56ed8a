' Message-only exception nested in the partial Server class.
Namespace Exceptions
Partial Public Class Server
 Public Class InternalServerException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
