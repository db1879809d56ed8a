Namespace Model.PerfomanceTest

    ''' <summary>
    ''' Gathers what the environment statistics record about this computer: its name, system,
    ''' address, memory and the gathering runs. Client is the program on the user's computer; every
    ''' other configuration type is a service. Written from its callers.
    ''' </summary>
    Public NotInheritable Class EnvironmentStatisticsHelper

        Private Sub New()
        End Sub

        ''' <summary>The source types of the desktop client.</summary>
        Public Shared ReadOnly Property ListSourceTypeForClient As List(Of Configuration.ConfigurationEnum)
            Get
                Return New List(Of Configuration.ConfigurationEnum) From {Configuration.ConfigurationEnum.Client}
            End Get
        End Property

        ''' <summary>The source types of the services: every configuration type but the client.</summary>
        Public Shared ReadOnly Property ListSourceTypeForService As List(Of Configuration.ConfigurationEnum)
            Get
                Dim result As New List(Of Configuration.ConfigurationEnum)
                For Each value As Configuration.ConfigurationEnum In System.Enum.GetValues(GetType(Configuration.ConfigurationEnum))
                    If value <> Configuration.ConfigurationEnum.NotDefined AndAlso value <> Configuration.ConfigurationEnum.Client AndAlso Not result.Contains(value) Then result.Add(value)
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' The first IPv4 address of this computer, or an empty text when it has none.
        ''' </summary>
        Public Shared Function GetIPv4Address() As String
            Try
                For Each address As System.Net.IPAddress In System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName())
                    If address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then Return address.ToString()
                Next
            Catch ex As System.Net.Sockets.SocketException
                ' no name resolution: no address
            End Try
            Return String.Empty
        End Function

        ''' <summary>A new description of this computer.</summary>
        Public Shared Function ComputerInfo(ByVal provider As Provider) As ComputerInfo
            Dim result As New ComputerInfo With {.ComputerName = Environment.MachineName, .Created = DateTime.Now}
            UpdateComputerInfo(result)
            Return result
        End Function

        ''' <summary>
        ''' Fills in the system data of this computer: system and version, architecture, Windows
        ''' folder, address and memory.
        ''' </summary>
        Public Shared Sub UpdateComputerInfo(ByVal computerInfo As ComputerInfo)
            If computerInfo Is Nothing Then Return
            If String.IsNullOrEmpty(computerInfo.ComputerName) Then computerInfo.ComputerName = Environment.MachineName
            computerInfo.OperatingSystem = Environment.OSVersion.VersionString
            computerInfo.Version = Environment.OSVersion.Version.ToString()
            computerInfo.OSArchitecture = If(Environment.Is64BitOperatingSystem, "64-bit", "32-bit")
            computerInfo.WindowsDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            computerInfo.IPAddress = GetIPv4Address()
            Try
                computerInfo.TotalMemory = New Microsoft.VisualBasic.Devices.ComputerInfo().TotalPhysicalMemory
            Catch ex As Exception
                ' the memory size cannot be read here; it stays as it was
            End Try
        End Sub

        ''' <summary>
        ''' Brings the description of the client's computer up to date and records the run. False
        ''' when there is nothing to update.
        ''' </summary>
        Public Shared Function UpdateComputerInfoForClient(ByVal provider As Provider, ByVal computerInfo As ComputerInfo) As Boolean
            If computerInfo Is Nothing Then Return False
            UpdateComputerInfo(computerInfo)
            computerInfo.VersionOfGetStatistics = Common.MergedVersion.ToString()
            computerInfo.ComputerRoleAddNewRole(ComputerInfo.ComputerRoleEnum.GartaNiaClient)
            AddHistoryRecordToComputerInfo(provider, computerInfo, Configuration.ConfigurationEnum.Client)
            Return True
        End Function

        ''' <summary>Records a gathering run from sourceServiceType, now.</summary>
        Public Shared Sub AddHistoryRecordToComputerInfo(ByVal provider As Provider, ByVal computerInfo As ComputerInfo, ByVal sourceServiceType As Configuration.ConfigurationEnum)
            If computerInfo Is Nothing Then Return
            If computerInfo.HistoryGetStatistics Is Nothing Then computerInfo.HistoryGetStatistics = New List(Of SeanceOfGetStatistics)
            Dim seance As New SeanceOfGetStatistics()
            seance.DateGetStatistics = DateTime.Now
            seance.SourceServiceType = sourceServiceType
            computerInfo.HistoryGetStatistics.Add(seance)
        End Sub

    End Class

End Namespace
