' Message-only exception nested in the partial Document class, passing its text unchanged to
' Exception.
Namespace Exceptions
Partial Public Class Document
 Public Class CannotCheckOutDeletedDocumentException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
 End Class
End Class
End Namespace
