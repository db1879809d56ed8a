Namespace Model.WebHook
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class WebHook
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
