Namespace Model
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class PathElement
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
