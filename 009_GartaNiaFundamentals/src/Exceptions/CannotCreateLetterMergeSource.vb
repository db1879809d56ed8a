' Document-nested exception without the Exception suffix; it still derives from Exception and
' takes a message.
Namespace Exceptions
Partial Public Class Document
    Public Class CannotCreateLetterMergeSource
        Inherits Exception


        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Class

End Namespace
