Namespace Fundamentals.Exceptions
    Partial Public Class ServerException

        ''' <summary>
        ''' What the server reported: the name of the exception type it raised (e.g.
        ''' "ParentIsMissingException") and its message. Taken from the exception this one wraps,
        ''' or from this one when it was built from a message.
        ''' </summary>
        Public ReadOnly Property ServerException As ServerExceptionDetail
            Get
                Return New ServerExceptionDetail(If(_InnerException, CType(Me, Exception)))
            End Get
        End Property

        ''' <summary>The type name and message of the exception the server raised.</summary>
        Public Class ServerExceptionDetail
            Private ReadOnly _Exception As Exception

            Public Sub New(exception As Exception)
                _Exception = exception
            End Sub

            Public ReadOnly Property ExceptionType As String
                Get
                    Return _Exception.GetType().Name
                End Get
            End Property

            Public ReadOnly Property Message As String
                Get
                    Return _Exception.Message
                End Get
            End Property
        End Class

    End Class
End Namespace
