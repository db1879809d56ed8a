Namespace Model.Alert
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class Alert
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
