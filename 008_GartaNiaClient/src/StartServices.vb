' Services the client's start calls (My/MyApplication.vb, My/MyApplication.UpdateAndProviderEvents.vb), written from those
' callers: starting the workflows the server hands to the client, and the cloud update of the client
' from the customer's FTP/HTTPS update location.

Namespace ActionModel
    ''' <summary>Jobs on workflows.</summary>
    Public NotInheritable Class WorkFlowAction
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Starts the workflow on the record (of node type nodeType) for the user startedBy. The
        ''' workflow's start-up form (startUpFormId) is filled in by the workflow itself once started.
        ''' </summary>
        Public Shared Function StartWorkflow(workflowId As Integer, startUpFormId As Integer, recordId As Integer, nodeType As Fundamentals.Enums.NodeType, startedBy As Integer) As Integer
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return 0
            Dim tableId As Fundamentals.Enums.TableId = Fundamentals.Enums.Convert.NodeTypeToTableId(nodeType)
            Return Fundamentals.Model.Workflow.Workflow.Start(provider, workflowId, recordId, tableId, If(startedBy > 0, startedBy, provider.UserId))
        End Function
    End Class
End Namespace

''' <summary>
''' The update of a cloud client from the update location in updateInfo (Path, Login, Password): the
''' location holds version.txt (the client version it offers) and the setup GartaNiaSetup.exe.
''' </summary>
Public Class UpdateCloudGartaNia
    Private ReadOnly _UpdateInfo As Fundamentals.Model.LicenseManager.UpdateInfo

    Public Sub New(updateInfo As Fundamentals.Model.LicenseManager.UpdateInfo)
        _UpdateInfo = updateInfo
    End Sub

    Private Function CreateClient() As Net.WebClient
        Dim client As New Net.WebClient()
        If Not String.IsNullOrEmpty(_UpdateInfo.Login) Then client.Credentials = New Net.NetworkCredential(_UpdateInfo.Login, _UpdateInfo.Password)
        Return client
    End Function

    Private Function LocationOf(fileName As String) As String
        Return _UpdateInfo.Path.TrimEnd("/"c, "\"c) & "/" & fileName
    End Function

    ''' <summary>The client version the update location offers (empty when it names none).</summary>
    Public Function CheckHotFixVersion() As String
        Using client As Net.WebClient = CreateClient()
            Return client.DownloadString(LocationOf("version.txt")).Trim()
        End Using
    End Function

    ''' <summary>Downloads the setup into the temp folder and starts it; the client then ends.</summary>
    Public Sub PerformUpdate()
        Dim setupPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "GartaNiaSetup.exe")
        Using client As Net.WebClient = CreateClient()
            client.DownloadFile(LocationOf("GartaNiaSetup.exe"), setupPath)
        End Using
        Process.Start(setupPath)
        Application.Exit()
    End Sub
End Class

Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The custom web server (the one logins with account and password go to): the address the
        ''' start read from the settings (GartaNiaCustomServer); empty when none is set.
        ''' </summary>
        Private Function GetCurrentCustomWebServer() As String
            Return If(CustomWebServerUrlFromSettings, String.Empty)
        End Function

        ''' <summary>
        ''' Sends the environment statistics to the licence service, at most once in
        ''' intervalSeconds (the time of the last sending is kept in the user's application data).
        ''' </summary>
        Private Shared Sub SendStatisticsToTemporaryLicenseService(provider As Fundamentals.Model.Provider, environmentStatistics As Fundamentals.Model.PerfomanceTest.EnvironmentStatistics, intervalSeconds As Integer)
            If provider Is Nothing OrElse environmentStatistics Is Nothing OrElse Common.MyApplication.LicenseServiceClient Is Nothing Then Return
            Dim stampFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "GartaNia", "EnvironmentStatistics.sent")
            If IO.File.Exists(stampFile) AndAlso (Date.UtcNow - IO.File.GetLastWriteTimeUtc(stampFile)).TotalSeconds < intervalSeconds Then Return
            Dim license As Fundamentals.Model.License.License = Fundamentals.Model.License.License.GetLicense(provider)
            If license Is Nothing Then Return
            Dim statistics As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PerfomanceTest.EnvironmentStatistics) From {environmentStatistics}
            Common.MyApplication.LicenseServiceClient.StoreEnvironmentStatistics(statistics.ToXmlString(), license.CustomerName, license.DataBaseName)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(stampFile))
            IO.File.WriteAllText(stampFile, Date.UtcNow.ToString("o"))
        End Sub
    End Class
End Namespace
