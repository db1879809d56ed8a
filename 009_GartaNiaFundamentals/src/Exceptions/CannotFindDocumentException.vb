' Message-only exception nested in the partial Document class; nothing beyond the base text is
' stored.
Namespace Exceptions
Partial Public Class Document
  Public Class CannotFindDocumentException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub


  End Class
End Class
End Namespace
