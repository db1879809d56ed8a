' Shared helpers for statistics and environment info: format constants, the version of the running
' assembly, version comparison, and whether a date is too old to keep. CheckVersionFromXML joins
' them: it parses a version string from XML, compares it with MergedVersion by major and minor
' only, and then lets a debug hook force the result to FirstLess. Both debug routines act only
' when General.Debug_CheckExistsDebugFile finds their named file, and they swallow their own
' exceptions.
Imports System.Reflection
Imports GartaNia.Fundamentals.Model.Configuration

Namespace Model.PerfomanceTest
  Public Class Common

    Public Const TEST_PC_NAME As String = "testpc.example"
    Public Const TEST_SERVICE_SLEEP_SECONDS As Integer = 20
    Public Const ENVIRONMENT_INFO_TEST_FILE_PATH As String = "C:\Documents and Settings\TestUser\Desktop\GartaNia\20120713\SystemInfoUTF16.XML"
    Public Const ANK_PC_C_DISK_INFO_XPATH As String = "//EnvironmentInfo/CurrentDomainComputersInfo/ComputerInfo[ComputerName = ""testpc.example""]/DisksInfo/Disk[DiskName = ""C:""]/FreeSpace"
    Public Const VB_TAB As String = "    "
    Public Const TEST_SOURCE_SERVICE_TYPE As ConfigurationEnum = ConfigurationEnum.IntegrationService

    ''' <summary>
    ''' Ten digits, from a two-digit year down to minutes, with no seconds.
    ''' </summary>
    Public Const FORMAT_OF_DATE As String = "yyMMddHHmm"
    Public Const DIVIDER_OF_GETSTATISTICS As String = "|^|"
    Public Const DIVIDER_OF_PARTS_INFO As String = "|#|"
    Public Const MAX_LENGHT_OF_ADDITIONAL_INFO As Integer = 500
    Public Const FREE_DISC_SPACE_IF_DBNULL As Integer = -1
    ''' <summary>
    ''' Used by IsObsoleteDate: dates more than this many days in the past count as obsolete.
    ''' </summary>
    Public Const COUNT_DAYS_FOR_DELETE_OBSOLETE_COMPUTERINFO As Integer = 30


    Public Shared ReadOnly VERSION_OF_GETSTATISTICS As New Version(26, 1, 0, 0)
    Private Const DEBUG_MIN_REVISION_VERSION_OF_GETSTATISTICS As Integer = 1707000
    Private Const DEBUG_MAX_REVISION_VERSION_OF_GETSTATISTICS As Integer = 1707999

    ''' <summary>
    ''' The values -1, 0 and 1 follow the sign convention of CompareTo. FirstVersionBig is an alias
    ''' with the same value as FirstMore, so code cannot tell the two apart.
    ''' </summary>
    Public Enum ResultCompare
      FirstLess = -1
      Equals = 0
      FirstMore = 1
        ' Further members that callers use, numbered after the last value in order of first use.
        FirstVersionBig = FirstMore
    End Enum

    Public Shared ReadOnly Property MergedVersion() As System.Version
      Get
        Dim applicationVersionString As String = String.Empty
        Try
          ' If the attribute is absent, DirectCast yields Nothing and reading .Version throws. The
          ' Catch keeps the string empty, which sends the code to the fallback.
          applicationVersionString = (DirectCast(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly, GetType(AssemblyFileVersionAttribute)), AssemblyFileVersionAttribute)).Version
        Catch ex As Exception
        End Try

        Dim currentVersion As Version = Nothing
        If Not String.IsNullOrEmpty(applicationVersionString) Then
          If Version.TryParse(applicationVersionString, currentVersion) = False Then
            currentVersion = Assembly.GetExecutingAssembly.GetName.Version
          End If
        End If
        If currentVersion Is Nothing Then
          currentVersion = Assembly.GetExecutingAssembly.GetName.Version
        End If

        If VERSION_OF_GETSTATISTICS.Major = currentVersion.Major Then
          Dim minor As Integer = VERSION_OF_GETSTATISTICS.Minor
          Dim revision As Integer = currentVersion.Minor

          Return currentVersion
        Else
          Return currentVersion
        End If
      End Get
    End Property


    Public Shared Function CompareVersion(version1 As Version, version2 As Version) As ResultCompare
      ' Runs before the null checks. Because getInfoAlways is False, it only writes output when
      ' its debug file exists.
      Debug_GetInfoAboutVersions(False, version1, version2)

      If version1 Is Nothing And version2 Is Nothing Then
        Return ResultCompare.Equals
      ElseIf version1 Is Nothing And version2 IsNot Nothing Then
        Return ResultCompare.FirstLess
      ElseIf version1 IsNot Nothing And version2 Is Nothing Then
        Return ResultCompare.FirstMore
      End If

      If version1.Major > version2.Major Then
        Return ResultCompare.FirstMore
      ElseIf version1.Major < version2.Major Then
        Return ResultCompare.FirstLess
      ElseIf version1.Minor > version2.Minor Then
        Return ResultCompare.FirstMore
      ElseIf version1.Minor < version2.Minor Then
        Return ResultCompare.FirstLess
      Else
        Return ResultCompare.Equals
      End If
    End Function

    Public Shared Function CheckVersionFromXML(versionStringFromXML As String) As ResultCompare
      ' An empty string is treated as older than the assembly, the same as an unparsable one.
      If String.IsNullOrEmpty(versionStringFromXML) Then Return ResultCompare.FirstLess

      Dim pcVersion As Version

      Try
        ' The Version constructor needs at least major.minor. A bare "5" or any non-numeric text
        ' throws, and that counts as FirstLess.
        pcVersion = New Version(versionStringFromXML)
      Catch ex As Exception
        Return ResultCompare.FirstLess
      End Try

      If pcVersion Is Nothing Then Return ResultCompare.FirstLess

      Dim fundamentalsVersion As Version = MergedVersion
      ' The XML version goes first, so FirstMore means the XML carries a newer version than this
      ' assembly.
      Dim result As ResultCompare = CompareVersion(pcVersion, fundamentalsVersion)

      ' Passed ByRef, so the debug hook can overwrite the comparison before it is returned.
      Debug_ForcibleEraseEnvironmentInfo(result)

      Return result
    End Function

    Public Shared Function IsObsoleteDate(dt As Date) As Boolean
      ' A date that fails the database-date check is treated as obsolete without looking at its
      ' age.
      If Not GartaNia.Fundamentals.General.IsCorrectDBDate(dt) Then Return True

      Dim diff As New TimeSpan
      diff = Date.Now.Subtract(dt)

      ' Strictly greater than: an age of 30.5 days is obsolete, exactly 30 is not, and future
      ' dates give a negative age, so they are never obsolete.
      If diff.TotalDays > COUNT_DAYS_FOR_DELETE_OBSOLETE_COMPUTERINFO Then Return True

      Return False
    End Function

#Region "Debug"

    ''' <summary>
    ''' Builds the report only when getInfoAlways is True or the check file exists. It also passes
    ''' the text to a second debug file and returns it. Any exception, including a failed settings
    ''' read, yields an empty string.
    ''' </summary>
    Public Shared Function Debug_GetInfoAboutVersions(getInfoAlways As Boolean, version1 As Version, version2 As Version) As String
      Try
        Dim s As New System.Text.StringBuilder

        If getInfoAlways OrElse General.Debug_CheckExistsDebugFile("DEBUG_124195.txt") Then
          s.AppendLine()

          s.AppendLine("~~~~~~~~~~~~~~ version1 (from XML) ~~~~~~~~~~~~~~~")
          If version1 IsNot Nothing Then
            s.AppendLine(String.Format("version1 (from XML): {0}", version1.ToString()))
          Else
            s.AppendLine("version1 (from XML) is null")
          End If

          s.AppendLine("~~~~~~~~~~~~~~ version2 (from MergedVersion) ~~~~~~~~~~~~~~~")
          If version2 IsNot Nothing Then
            s.AppendLine(String.Format("version2 (from MergedVersion): {0}", version2.ToString()))
          Else
            s.AppendLine("version2 (from MergedVersion) is null")
          End If

          s.AppendLine("~~~~~~~~~~~~~~ Fundamentals ~~~~~~~~~~~~~~~")
          Dim fundamentalsVersion As Version = Assembly.GetExecutingAssembly.GetName.Version
          If fundamentalsVersion IsNot Nothing Then
            s.AppendLine(String.Format("FundamentalsVersion: {0}", fundamentalsVersion.ToString()))
          Else
            s.AppendLine("FundamentalsVersion is null")
          End If

          Try
            Dim FundamentalsAssemblyVersionString As String = String.Empty
            FundamentalsAssemblyVersionString = (DirectCast(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly, GetType(AssemblyFileVersionAttribute)), AssemblyFileVersionAttribute)).Version
            If FundamentalsAssemblyVersionString IsNot Nothing Then
              s.AppendLine(String.Format("FundamentalsVersion (AssemblyFileVersion): {0}", FundamentalsAssemblyVersionString.ToString()))
            Else
              s.AppendLine("FundamentalsVersion (AssemblyFileVersion) is null")
            End If
          Catch ex As Exception
          End Try

          Dim fundamentalsPath As String = Assembly.GetExecutingAssembly.GetName.CodeBase
          fundamentalsPath = fundamentalsPath.Replace("file:///", "")
          fundamentalsPath = fundamentalsPath.Replace("\", "/")
          s.AppendLine(String.Format("Fundamentals - path: {0}", fundamentalsPath))

          s.AppendLine("~~~~~~~~~~~~~~~ VERSION_OF_GETSTATISTICS ~~~~~~~~~~~~~~")
          s.AppendLine(String.Format("VERSION_OF_GETSTATISTICS: {0}", VERSION_OF_GETSTATISTICS.ToString()))

          s.AppendLine("~~~~~~~~~~~~~~~ MergedVersion ~~~~~~~~~~~~~~")
          s.AppendLine(String.Format("MergedVersion: {0}", MergedVersion.ToString()))

          s.AppendLine("~~~~~~~~~~~~~~~ CheckVersion_Database ~~~~~~~~~~~~~~")
          ' Reads the SoftwareVersion setting as a user setting so the stored version can be
          ' compared with the assembly versions listed above.
          Dim versionDB As String = Settings.AllSettings(Setting.SettingEnum.SoftwareVersion).Value(Setting.TypeSetting.UserSetting, False)
          s.AppendLine(String.Format("CheckVersion_Database (setting 8): {0}", versionDB))

          Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFileAndTrackToIt(s.ToString(), "DEBUG_1241951.txt")

          Return s.ToString()
        End If
      Catch ex As Exception
        Return String.Empty
      End Try

      Return String.Empty
    End Function

    Private Shared Sub Debug_ForcibleEraseEnvironmentInfo(ByRef resultCompare As ResultCompare)
      Try
        ' When this debug file exists, the XML version is reported as older whatever the
        ' comparison found. If the check fails, the result is left unchanged.
        If Global.GartaNia.Fundamentals.Model.General.Debug_CheckExistsDebugFile("DEBUG_1241952.txt") Then resultCompare = ResultCompare.FirstLess
      Catch ex As Exception
      End Try
    End Sub

#End Region

  End Class

End Namespace
