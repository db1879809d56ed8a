Namespace Model.Setting
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class Value
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
