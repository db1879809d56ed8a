' Declares the abstract provider for the languages attached to a license: load, save and delete,
' one at a time or in bulk, with each entry identified by a license id and a Languages value.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers
Public MustInherit Class LicenseLanguage
    Inherits ProviderBase(Of Model.LicenseManager.LicenseLanguage)

    ''' <summary>
    ''' The pair of license id and Languages value identifies one entry, and the same pair is used
    ''' by Delete.
    ''' </summary>
    Public MustOverride Function LoadByLicenseIdLanguage(ByVal licenseId As Integer, ByVal language As Languages) As GartaNia.Fundamentals.Model.LicenseManager.LicenseLanguage
    Public MustOverride Function LoadByLicenseId(ByVal licenseId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.LicenseLanguage)
    Public MustOverride Sub Save(ByVal licenseLanguage As Model.LicenseManager.LicenseLanguage)
    ''' <summary>
    ''' The list-based Save and Delete are Subs with no return value, so they give no count or id
    ''' back to the caller.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal licenseLanguageList As Model.GartaNiaObjectList(Of Model.LicenseManager.LicenseLanguage))
    Public MustOverride Sub Delete(ByVal licenseId As Integer, ByVal language As Languages)
    ''' <summary>
    ''' The languages come as an array, so one call can remove several languages from a single
    ''' license.
    ''' </summary>
    Public MustOverride Sub DeleteList(ByVal licenseId As Integer, ByVal languageArr() As Languages)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

End Class
End Namespace
