' Declares the abstract provider for temporary licenses: loading all, by id, by ticket or by
' request, saving, and deleting.
Namespace Model.Providers
Public MustInherit Class TemporaryLicense
    Inherits ProviderBase(Of Model.LicenseManager.TemporaryLicense)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.TemporaryLicense)
    Public MustOverride Function LoadById(ByVal temporaryLicenseId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.TemporaryLicense
    ''' <summary>
    ''' Looks up a single license by ticket String.
    ''' </summary>
    Public MustOverride Function LoadActiveByTicket(ByVal ticket As String) As GartaNia.Fundamentals.Model.LicenseManager.TemporaryLicense
    ''' <summary>
    ''' Looks up a single license by the combination of customer id and consultant id.
    ''' </summary>
    Public MustOverride Function LoadRequested(ByVal customerId As Integer, ByVal consultantId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.TemporaryLicense
    Public MustOverride Function Save(ByVal temporaryLicense As GartaNia.Fundamentals.Model.LicenseManager.TemporaryLicense) As Integer
    Public MustOverride Sub Delete(ByVal temporaryLicenseId As Integer)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
