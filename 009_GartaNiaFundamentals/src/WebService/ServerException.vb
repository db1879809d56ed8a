' The name the client (008) reads the server's exception of a ServerException by.
Namespace WebService
    Partial Public Class ServerException
        ''' <summary>The exception the server reported (the same object as cpn).</summary>
        Public ReadOnly Property ServerException As Objects.ExceptionObject
            Get
                Return cpn
            End Get
        End Property
    End Class
End Namespace
