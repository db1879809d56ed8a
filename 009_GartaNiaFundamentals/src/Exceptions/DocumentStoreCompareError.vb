' Five exceptions nested in the partial DocumentStore class, all prefixed DocuComp and told apart
' only by their type. Each has a single constructor that requires both a message and an inner
' exception, so none of them can be raised without an already-caught exception to wrap.
Namespace Exceptions
Partial Public Class DocumentStore
 Public Class DocuCompIsError
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class


  Public Class DocuCompIsVerbose
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class


  Public Class DocuCompCompare
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class

  Public Class DocuCompOpenOfficeNotRunning
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class

  Public Class DocuCompProgramMissing
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal innerException As Exception)
      MyBase.New(message, innerException)
    End Sub
  End Class

End Class
End Namespace
