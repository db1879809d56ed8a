' Decides whether a license-dependent setting is loaded from the database and shown in the UI,
' given its dependence rule and whether the license is present. GetAllowedAction combines
' IsNeedLoadFromDB and IsNeedShowInUI into one ActionOfSetting. Both helpers return Nothing when
' license presence is unknown, and GetAllowedAction then falls back to load and show. Addition
' merges two actions by bitwise And, so a flag survives only if both sides have it.
Imports System

Namespace Fundamentals.Model.License
    Public Class SettingLicenseDependence

        ''' <summary>
        ''' Not loading wins: a setting that is not loaded is never shown, whatever the show answer
        ''' is. Example: LoadButNotShowIfExistsLic with the license present gives load True and show
        ''' False, so LoadFromDB; with the license absent it gives NotLoadAndNotShow.
        ''' </summary>
        Public Shared Function GetAllowedAction(licneseTypeDepence As LicenseTypeDependence, isPresentLic As Boolean?, loggedUserUsed As Boolean, licenseType As LicenseType) As SettingLicenseDependence.ActionOfSetting
            Dim needLoadFromDB As Boolean? = SettingLicenseDependence.IsNeedLoadFromDB(licneseTypeDepence, isPresentLic)
            Dim needShowInUI As Boolean? = SettingLicenseDependence.IsNeedShowInUI(licneseTypeDepence, isPresentLic, loggedUserUsed, licenseType)

            ' Both helpers return Nothing only when isPresentLic is Nothing, so an unknown license
            ' state means LoadAndShow.
            If Not needLoadFromDB.HasValue Then needLoadFromDB = True  'default is load
            If Not needShowInUI.HasValue Then needShowInUI = True 'default is show

            If needLoadFromDB Then
                If needShowInUI Then
                    Return ActionOfSetting.LoadAndShow
                Else
                    Return ActionOfSetting.LoadFromDB
                End If
            Else
                Return ActionOfSetting.NotLoadAndNotShow
            End If
        End Function

        Public Shared Function IsNeedLoadFromDB(licneseTypeDepence As LicenseTypeDependence, isPresentLic As Boolean?) As Boolean?
            If isPresentLic Is Nothing Then
                Return Nothing
            End If


            ' These two rules load whatever the license state is.
            If (licneseTypeDepence = LicenseTypeDependence.Undefined) Or (licneseTypeDepence = LicenseTypeDependence.LoadButNotShowIndependOnLic) Then
                Return True
            End If


            ' The two IfExistsLic rules load only when the license is present;
            ' IfExistsOnlyLoadOtherwiseLoadAndShow always loads; any other dependence value
            ' throws.
            Select Case licneseTypeDepence
                Case LicenseTypeDependence.LoadButNotShowIfExistsLic,
                     LicenseTypeDependence.LoadAndShowIfExistsLic
                    If isPresentLic IsNot Nothing Then
                        Return CBool(isPresentLic)

                    Else
                        Return Nothing
                    End If
                Case LicenseTypeDependence.IfExistsOnlyLoadOtherwiseLoadAndShow
                    Return True
                Case Else
                    Throw New NotImplementedException("IsNeedLoadFromDB not implemented case")
            End Select
        End Function

        Public Shared Function IsNeedShowInUI(licneseTypeDepence As LicenseTypeDependence, isPresentLic As Boolean?, loggedUserUsed As Boolean, licenseType As LicenseType) As Boolean?
            If isPresentLic Is Nothing Then
                Return Nothing
            End If

            ' Undefined always shows, and LoadButNotShowIndependOnLic below never does.
            If (licneseTypeDepence = LicenseTypeDependence.Undefined) Then
                Return True
            End If

            If (licneseTypeDepence = LicenseTypeDependence.LoadButNotShowIndependOnLic) Then
                Return False
            End If


            ' LoadAndShowIfExistsLic shows only when the license exists; LoadButNotShowIfExistsLic
            ' never shows.
            Select Case licneseTypeDepence
                Case LicenseTypeDependence.LoadAndShowIfExistsLic
                    If isPresentLic IsNot Nothing Then
                        Return CBool(isPresentLic)

                    Else
                        Return Nothing
                    End If
                Case LicenseTypeDependence.LoadButNotShowIfExistsLic
                    Return False
                Case LicenseTypeDependence.IfExistsOnlyLoadOtherwiseLoadAndShow
                    If isPresentLic IsNot Nothing Then
                        ' For CloudSolution both branches return True, so the setting is shown.
                        ' For other license types it is shown only when the license is absent;
                        ' with the license present the result is False, and GetAllowedAction
                        ' returns LoadFromDB.
                        Select Case licenseType
                            Case LicenseType.CloudSolution
                                If loggedUserUsed Then
                                    Return True
                                Else
                                    'Owner could switch on/off 
                                    Return True
                                End If

                        End Select

                        Return Not CBool(isPresentLic)
                    Else
                        Return Nothing
                    End If
                Case Else
                    Throw New NotImplementedException("IsNeedLoadFromDB not implemented case")
            End Select
        End Function

        ''' <summary>
        ''' Nothing acts as the identity: one side Nothing returns the other, and both Nothing
        ''' returns Nothing. Otherwise flags are intersected, e.g. LoadAndShow (3) And LoadFromDB
        ''' (1) gives LoadFromDB (1).
        ''' </summary>
        Public Shared Function Addition(x As Nullable(Of ActionOfSetting), y As Nullable(Of ActionOfSetting)) As Nullable(Of ActionOfSetting)
            If Not x.HasValue And Not y.HasValue Then
                Return Nothing
            End If

            If Not x.HasValue And y.HasValue Then
                Return y
            End If

            If x.HasValue And Not y.HasValue Then
                Return x
            End If

            Return x.Value And y.Value

        End Function


        ''' <summary>
        ''' LoadAndShow is LoadFromDB Or ShowInUI (1 Or 2 = 3); No has the same value as
        ''' NotLoadAndNotShow (0); Hide (4) and Unknow (8) are separate bits.
        ''' </summary>
        <Flags>
        Public Enum ActionOfSetting
            NotLoadAndNotShow = 0
            LoadFromDB = 1
            ShowInUI = 2
            LoadAndShow = 3
            ' Further members that callers use, numbered after the last value in order of first use.
            No = NotLoadAndNotShow
            Hide = 4
            Unknow = 8
        End Enum

        ''' <summary>
        ''' One bit per member (1, 2, 4, 8), so values combine without overlap.
        ''' </summary>
        <Flags>
        Friend Enum LicenseSybTypeDependence
            LicensePresent = 1
            LicenseAbsent = 2
            LoadFromDB = 4
            ShowOnUI = 8
        End Enum

    End Class
End Namespace
