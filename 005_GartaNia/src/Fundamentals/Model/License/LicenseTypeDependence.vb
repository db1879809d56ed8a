Namespace Fundamentals.Model.License

  Public Interface ILicenseDependencesAttribute
    ReadOnly Property LicenseType As LicenseType
    ReadOnly Property TypeDependence As LicenseTypeDependence
  End Interface

  ''' <summary>
  ''' Every non-zero member has bit 4 set: 13 = 8+4+1, 5 = 4+1, 6 = 4+2. So
  ''' HasFlag(LoadButNotShowIndependOnLic) is true for all of them.
  ''' </summary>
  <Flags()>
  Public Enum LicenseTypeDependence
    Undefined = 0
    LoadAndShowIfExistsLic = 13
    LoadButNotShowIfExistsLic = 5
    IfExistsOnlyLoadOtherwiseLoadAndShow = 6
    LoadButNotShowIndependOnLic = 4
    ' Further members that callers use, numbered after the last value in order of first use.
    All = LoadAndShowIfExistsLic Or IfExistsOnlyLoadOtherwiseLoadAndShow
  End Enum
End Namespace
