''' <summary>
''' The part of LicenseManagement that merges a licence key entered in the installer into the key
''' stored in the database. Merging would write a new licence key, and no key is made here: the
''' merge refuses, as a licence service does that cannot be reached. The caller then reports the
''' key as not accepted (typeCorrectLicenseKey 0) and nothing is stored.
''' </summary>
Partial Public Class LicenseManagement

    Public Shared Function MergeInsertedLicenseWithExistedLicense(ByVal localProvider As GartaNia.Fundamentals.Model.Provider, ByVal insertedLicenseHash As String, ByRef errorText As String, ByRef changed As Boolean) As String
        changed = False
        errorText = "The licence key cannot be merged: no licence service is available."
        Return String.Empty
    End Function

End Class
