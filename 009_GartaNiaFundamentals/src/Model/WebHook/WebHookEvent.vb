Namespace Model.WebHook
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class WebHookEvent
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
