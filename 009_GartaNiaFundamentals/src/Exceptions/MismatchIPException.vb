' Nests a message-only exception in a plain, non-partial Security class.
Namespace Exceptions
Public Class Security
  Public Class MismatchIPException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
