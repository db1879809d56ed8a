' Wraps a failure together with a ServerExceptionType category, built either from a caught
' exception or from a message. The category is fixed at construction and exposed read-only.
Imports GartaNia.Fundamentals.Enums

Namespace Fundamentals.Exceptions
    Partial Public Class ServerException
        Inherits System.Exception


#Region "Fields"
        Private _InnerException As Exception
        Private _ServerExceptionType As ServerExceptionType
#End Region 'Fields

#Region "Constructor(s)"

        ''' <summary>
        ''' The wrapped exception is kept in this class's own field and not passed to the base
        ''' constructor, so Message stays the base default here.
        ''' </summary>
        Public Sub New(innerException As Exception, serverExceptionType As ServerExceptionType)
            _InnerException = innerException
            _ServerExceptionType = serverExceptionType
        End Sub

        Public Sub New(message As String, serverExceptionType As ServerExceptionType)
            MyBase.New(message)
            _ServerExceptionType = serverExceptionType
        End Sub

#End Region 'Constructor(s)

#Region "Properties"

        ''' <summary>
        ''' Shares its name with System.Exception.InnerException, so this value is reached only
        ''' through a ServerException-typed reference; the message constructor leaves it Nothing.
        ''' </summary>
        Public ReadOnly Property InnerException As Exception
            Get
                Return _InnerException
            End Get
        End Property

        Public ReadOnly Property ServerExceptionType As ServerExceptionType
            Get
                Return _ServerExceptionType
            End Get
        End Property

#End Region 'Properties

    End Class
End Namespace
