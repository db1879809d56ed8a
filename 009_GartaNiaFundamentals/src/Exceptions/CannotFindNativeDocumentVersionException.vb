' Message-only exception nested in the partial Document class; its constructor forwards the text
' unchanged.
Namespace Exceptions
Partial Public Class Document
  Public Class CannotFindNativeDocumentVersionException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
  End Class
End Class
End Namespace
