' Declares the abstract provider for module records: loading by id, all or by license, saving,
' deleting, and usage and name checks.
Namespace Model.Providers
''' <summary>
''' Module is a VB keyword, so the class name and model type appear in brackets where they would
''' otherwise be read as the keyword.
''' </summary>
Public MustInherit Class [Module]
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])

    Public MustOverride Function LoadById(ByVal moduleId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Module
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
    Public MustOverride Function LoadByLicenseId(ByVal licenseId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.[Module])
    ''' <summary>
    ''' The parameter is bracketed for the same keyword reason.
    ''' </summary>
    Public MustOverride Function Save(ByVal [module] As GartaNia.Fundamentals.Model.LicenseManager.Module) As Integer
    Public MustOverride Sub Delete(ByVal moduleId As Integer)
    Public MustOverride Function InUse(ByVal moduleId As Integer) As Boolean
    Public MustOverride Function CheckName(ByVal moduleId As Integer, ByVal name As String) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
