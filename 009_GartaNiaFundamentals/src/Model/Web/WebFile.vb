Namespace Model.Web
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class WebFile
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
