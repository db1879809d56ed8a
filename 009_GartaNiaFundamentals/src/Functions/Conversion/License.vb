' Checks whether a license key grants a given module; any exception along the way yields False.
Namespace Functions.Conversion

    Public Class License

        Public Shared Function CheckLicense(licenseKey As String, licenseType As GartaNia.Fundamentals.Model.License.LicenseType) As Boolean
            Try
                ' A key that contains the text "no license" is accepted without being decoded.
                If licenseKey IsNot Nothing AndAlso licenseKey.Contains("no license") Then Return True

                Dim myLicense As GartaNia.Fundamentals.Model.License.License
                Dim typeOfKey As GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown
                Dim correctedLicenseKey As String = String.Empty
                myLicense = GartaNia.Fundamentals.Model.License.License.GetLicenseByEncryptedLicenseKey(licenseKey, typeOfKey, correctedLicenseKey)

                ' typeOfKey is set by the decode call; a missing license or any status other than
                ' IsCorrect refuses the key before its modules are checked.
                If myLicense Is Nothing OrElse Not typeOfKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.IsCorrect Then Return False
                Return myLicense.HasModule(licenseType)
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

End Namespace
