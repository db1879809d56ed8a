Namespace Model.LicenseManager
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class [Module]
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
