Namespace Fundamentals.Model.License

  ''' <summary>
  ''' Success is -20, so a result cannot be tested for success by its sign. Only the comparison
  ''' results use -1 and 0.
  ''' </summary>
  Public Enum ResultOfStoreVersion
    Result_Unknown = -99
    Result_InputVersionInvalid = -11
    Result_CustomerNotFound = -12
    Result_InstallationNotFound = -13
    Result_WrongMultiplayUpdated = -14
    Result_SuccessUpdated = -20
    ResultCompare_FirstLess = -1
    ResultCompare_BothEqual = 0
    ' Further members that callers use, numbered after the last value in order of first use.
    VersionUpdated = Result_SuccessUpdated
    InstallationDateExpired = 2
    NoUpdateNeeded = ResultCompare_BothEqual
  End Enum

End Namespace
