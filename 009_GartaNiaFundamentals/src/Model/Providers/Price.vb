' Declares the abstract provider that loads and saves price data.
Namespace Model.Providers
Public MustInherit Class Price
    Inherits ProviderBase(Of Model.LicenseManager.Price)

    ''' <summary>
    ''' LoadPrices returns one Price object, not a list.
    ''' </summary>
    Public MustOverride Function LoadPrices() As GartaNia.Fundamentals.Model.LicenseManager.Price
    Public MustOverride Function Save(ByVal price As GartaNia.Fundamentals.Model.LicenseManager.Price) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
