' Message-only exception nested in the partial File class; no extra state is kept.
Namespace Exceptions
Partial Public Class File
 Public Class CannotLockFileException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub


  End Class
End Class
End Namespace
