' Declares the abstract provider for license records: loading by id or installation, saving,
' deleting, usage and module checks, encrypted license loading and reloading, and counting other
' active users.
Namespace Model.Providers
Public MustInherit Class License
    Inherits ProviderBase(Of Model.LicenseManager.License)

    Public MustOverride Function LoadById(ByVal licenseId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.License
    Public MustOverride Function LoadByInstallationId(ByVal installationId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.License)
    Public MustOverride Function Save(ByVal license As Model.LicenseManager.License) As Integer
    Public MustOverride Sub Delete(ByVal licenseId As Integer)

    Public MustOverride Function InUse(ByVal licenseId As Integer) As Boolean
    Public MustOverride Function ExistsAllowedModules(ByVal licenseId As Integer) As Boolean
    ''' <summary>
    ''' Takes no arguments and returns the encrypted license as a String.
    ''' </summary>
    Public MustOverride Function LoadEncriptedLicense() As String
    Public MustOverride Sub ReloadLicense()
    ''' <summary>
    ''' The guid arrives as a String, and the count comes back as a String rather than a number.
    ''' </summary>
    Public MustOverride Function GetCountOtherActiveUsers(ByVal guid As String) As String
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
