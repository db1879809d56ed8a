Namespace Model.LicenseManager.Reporting
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Public Class Report
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class
End Namespace
