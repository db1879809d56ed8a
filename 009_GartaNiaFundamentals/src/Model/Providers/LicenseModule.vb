' Declares the abstract provider for license modules: loading by id, by license and module pair,
' or by license, saving singly or in bulk, deleting, and listing allowed modules.
Namespace Model.Providers
Public MustInherit Class LicenseModule
    Inherits ProviderBase(Of Model.LicenseManager.License)

    Public MustOverride Function LoadById(ByVal licenseModuleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule
    ''' <summary>
    ''' Looks up one LicenseModule by the combination of license id and module id.
    ''' </summary>
    Public MustOverride Function LoadByLicenseIdModuleId(ByVal licenseId As Integer, ByVal moduleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.LicenseModule
    Public MustOverride Function LoadByLicenseId(ByVal licenseId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.LicenseModule)
    Public MustOverride Sub Save(ByVal licenseModule As Model.LicenseManager.LicenseModule)
    ''' <summary>
    ''' Both save methods are Subs, so neither hands an id back.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal licenseModuleList As Model.GartaNiaObjectList(Of Model.LicenseManager.LicenseModule))
    Public MustOverride Sub Delete(ByVal licenseModuleId As Integer)

    ''' <summary>
    ''' Returns Module objects rather than LicenseModule objects, selected by a license id together
    ''' with a module id.
    ''' </summary>
    Public MustOverride Function LoadAllowedModules(ByVal licenseId As Integer, ByVal moduleId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
