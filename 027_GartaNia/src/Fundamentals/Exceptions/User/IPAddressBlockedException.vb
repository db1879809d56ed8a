Namespace Fundamentals.Exceptions.User

    ''' <summary>
    ''' Throws if user have IP address  witch was blocked
    ''' </summary>
    Public Class IPAddressBlockedException
        Inherits System.Exception

#Region "Methods"

        ''' <summary>
        ''' Initializes a new instance of the IPAddressBlockedException class with a specified error message.
        ''' </summary>
        ''' <param name="message"></param>
        Public Sub New(message As String)
            ' Only the message is passed on; there is no constructor taking an inner exception, so
            ' a cause cannot be chained.
            MyBase.New(message)
        End Sub

#End Region 'Methods

    End Class

End Namespace
