' Declares the abstract provider for version records: loading, saving, deleting, name and usage
' checks, and a newer-version query.
Namespace Model.Providers
Public MustInherit Class Version
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.Version)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Reporting.Version)
    Public MustOverride Function LoadById(ByVal versionId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Version
    Public MustOverride Function Save(ByVal version As GartaNia.Fundamentals.Model.LicenseManager.Reporting.Version) As Integer
    Public MustOverride Function CheckName(ByVal versionId As Integer, ByVal name As String) As Boolean
    Public MustOverride Function InUse(ByVal versionId As Integer) As Boolean
    Public MustOverride Sub Delete(ByVal versionId As Integer)
    ''' <summary>
    ''' Takes a version as a String and returns a String; what comes back when no newer version
    ''' exists is up to the implementation.
    ''' </summary>
    Public MustOverride Function CheckIfNewerVersionExists(ByVal version As System.String) As String

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
