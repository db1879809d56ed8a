Namespace Fundamentals.Exceptions.User

    ''' <summary>
    ''' Throws if the user license is exceeded
    ''' </summary>
    Public Class UserLicenseExceeded
        Inherits System.Exception

#Region "Methods"

        ''' <summary>
        ''' Only a message is kept; no inner exception can be attached.
        ''' </summary>
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub

#End Region 'Methods

    End Class

End Namespace
