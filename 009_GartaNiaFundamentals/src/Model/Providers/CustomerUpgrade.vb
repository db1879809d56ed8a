' Declares the abstract provider for customer upgrade records: saving, loading all or by id, and
' listing the application types available for an account.
Namespace Model.Providers
Public MustInherit Class CustomerUpgrade
    Inherits ProviderBase(Of Model.LicenseManager.CustomerUpgrade)

    ''' <summary>
    ''' The parameter is named upgradeTimeSlot, but its type is CustomerUpgrade.
    ''' </summary>
    Public MustOverride Function Save(ByVal upgradeTimeSlot As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade) As Integer
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.CustomerUpgrade)
    Public MustOverride Function LoadById(ByVal customerUpgradeId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.CustomerUpgrade
    ''' <summary>
    ''' The account is a free String, and the result is a list of ApplicationType rather than of
    ''' CustomerUpgrade.
    ''' </summary>
    Public MustOverride Function LoadAvailableApplicationTypes(ByVal maconomyAccount As String) As GartaNiaObjectList(Of Model.LicenseManager.ApplicationType)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
