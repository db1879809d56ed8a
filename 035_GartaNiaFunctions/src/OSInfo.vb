''' <summary>
''' Reports the OS name and whether the process runs as 64-bit.
''' </summary>
Public Class OSInfo

  Public Shared Function GetOSVersion() As String
    Return OSVersionInfo.Name
  End Function

  Public Shared Function IsRunningOnWin64() As Boolean
    'OSBit (32 or 64)
    Return IntPtr.Size = 8
  End Function

End Class
