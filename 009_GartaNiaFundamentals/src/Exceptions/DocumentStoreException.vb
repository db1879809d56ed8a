Namespace Exceptions
Partial Public Class DocumentStore

    '''<summary>Overordnet exception klasse der kan bruges der hvor den fejl der returneres ikke har nogen
    ''' specificering, dvs. der hvor, f.eks. DocuComp exception types ikke findes.</summary>
    Public Class DocumentStoreException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Use this overload to keep the original store error as InnerException instead of losing
        ''' it in the message.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class


End Class
End Namespace
