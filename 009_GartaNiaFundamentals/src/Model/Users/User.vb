Namespace Model.Users
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class User
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
