' The start's own steps that MyApplication.vb calls and no file holds, written from those calls and
' from the client's start (the same server and licence steps): the custom (cloud) server read from
' the configuration, the licence read at log-on and the offline provider made again for a new user.
Namespace My

    Partial Friend Class MyApplication

        ''' <summary>The custom (cloud) web server named in the configuration; empty when none.</summary>
        Private CustomWebServerUrlFromSettings As String = String.Empty

        ''' <summary>
        ''' Reads the licence key from the server's settings and, when the server accepts it, the
        ''' licence into LicenseLic. A missing or refused key is told to the user and leaves
        ''' LicenseLic empty (the caller then ends the program).
        ''' </summary>
        Private Sub CheckLicense()
            Try
                Dim licenseKeySetting As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Value.GetValueNew(Provider, GartaNia.Fundamentals.Model.Setting.SettingEnum.Setting45_LicenseKey)
                Dim licenseKeyValue = TryCast(licenseKeySetting, GartaNia.Fundamentals.Model.Setting.StringValue)
                LicenseKey = If(licenseKeyValue Is Nothing, String.Empty, licenseKeyValue.ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting))

                Dim errMsg As String = String.Empty
                If String.IsNullOrEmpty(LicenseKey) Then
                    errMsg = "The license key doesn't contain any data."
                Else
                    Dim typeCorrectLicenseKey As GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.IsCorrectLicenseKey(Provider, LicenseKey, errMsg)
                    If typeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.IsCorrect Then
                        Dim aLicense = GartaNia.Fundamentals.Model.License.License.GetLicense(Provider, LicenseKey, typeCorrectLicenseKey, errMsg, True)
                        If aLicense IsNot Nothing AndAlso typeCorrectLicenseKey = GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.IsCorrect Then
                            LicenseLic = aLicense
                        End If
                    End If
                End If

                If LicenseLic Is Nothing Then
                    GartaNia.Client.SplashScreen.DoHideSplashScreen()
                    MsgBox(String.Format("Error reading license key! {0}", errMsg), MsgBoxStyle.Critical, "License management")
                End If
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromClient(Provider, ex)
            End Try
        End Sub

        ''' <summary>Makes the offline provider again (for the user now logged on).</summary>
        Public Sub RecreateOfflineProvider()
            OfflineProvider = GartaNia.Fundamentals.Model.Providers.Offline.Provider.Create(New IO.DirectoryInfo(OfflinePath), New IO.DirectoryInfo(CachePath))
        End Sub

    End Class

End Namespace
