' Declares the abstract provider that loads every country as one list.
Namespace Model.Providers.LicenseManager
Public MustInherit Class Country
    Inherits ProviderBase(Of Model.LicenseManager.Country)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Country)
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
