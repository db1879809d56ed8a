' Message-only exception nested in the partial Document class, with one constructor forwarding to
' Exception.
Namespace Exceptions
Partial Public Class Document
  Public Class DocumentLockedByAnotherUserException
    Inherits Exception


    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
