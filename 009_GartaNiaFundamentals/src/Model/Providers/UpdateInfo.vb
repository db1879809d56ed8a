' Declares the abstract provider that loads update info for a version String and a customer name.
Namespace Model.Providers
Public MustInherit Class UpdateInfo
    Inherits ProviderBase(Of Model.LicenseManager.UpdateInfo)

    Public MustOverride Function LoadByVersion(ByVal version As String, ByVal customerName As String) As Model.LicenseManager.UpdateInfo

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
