' Turns calls on a remote license, update and telemetry service into blocking method calls. Each
' public method copies its arguments into one of the request classes nested here and passes it to
' the inherited SendJsonPostRequestAsync. Most string values first go through the EncryptToBase64
' extension from Gartania.StringHelperFunctions, byte arrays through plain Base64, and integers
' are sent either as JSON numbers or as encoded text. The running method's own name, read by
' reflection, is always the first argument, so renaming a public method changes what is sent. Each
' call waits for its task and returns the Value of the result, and no call depends on another
' having run first.
Imports Gartania.StringHelperFunctions
Imports Newtonsoft.Json

Namespace WebServiceClient

    Public Class LicenseServiceClient
        Inherits ServiceClient

        ''' <summary>
        ''' These request classes are serialized by Newtonsoft.Json, and the JsonProperty attributes
        ''' fix the camelCase names on the wire. Renaming a Visual Basic property leaves the JSON
        ''' unchanged, but editing an attribute string changes it.
        ''' </summary>
        Public Class LoadReportHeadersRequest
            <JsonProperty("installationId")>
            Public Property InstallationId As Integer
            <JsonProperty("version")>
            Public Property Version As String
        End Class

        Public Class StoreGartaNiaVersionNewRequest
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("encryptedDatabaseName")>
            Public Property EncryptedDatabaseName As String
            <JsonProperty("version")>
            Public Property Version As String
        End Class

        Public Class LoadExtendedTextRequest
            <JsonProperty("customerName")>
            Public Property CustomerName As String
        End Class

        Public Class LogUnusedIndexesRequest
            <JsonProperty("indexNames")>
            Public Property IndexNames As String
            <JsonProperty("installationId")>
            Public Property InstallationId As Integer
        End Class

        Public Class StoreFeatureTrackByInstallationIdRequest
            ''' <summary>
            ''' This is a String, unlike the Integer InstallationId in the other requests, because
            ''' it holds the encoded text of the number. It therefore serializes as a JSON string,
            ''' not a JSON number.
            ''' </summary>
            <JsonProperty("installationId")>
            Public Property InstallationId As String
            <JsonProperty("featureTrackList")>
            Public Property FeatureTrackList As String
        End Class

        Public Class StoreLogExceptionByInstallationIdRequest
            ''' <summary>
            ''' This is a String for the same reason as in StoreFeatureTrackByInstallationIdRequest:
            ''' it carries the encoded text of the integer id.
            ''' </summary>
            <JsonProperty("installationId")>
            Public Property InstallationId As String
            <JsonProperty("exception")>
            Public Property Exception As String
        End Class

        Public Class CheckLicenseRequest
            <JsonProperty("ticket")>
            Public Property Ticket As String
        End Class

        Public Class GetUpdatePathRequest
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("encryptedDatabaseNameHash")>
            Public Property EncryptedDatabaseNameHash As String
            <JsonProperty("version")>
            Public Property Version As String
        End Class

        Public Class CheckIfNewerVersionExistsRequest
            <JsonProperty("version")>
            Public Property Version As String
        End Class

        Public Class GetMyAdsRequest
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("encryptedDatabaseNameHash")>
            Public Property EncryptedDatabaseNameHash As String
            ''' <summary>
            ''' This holds the encoded text of the Integer languageId that GetMyAds receives, not
            ''' the number itself.
            ''' </summary>
            <JsonProperty("languageId")>
            Public Property LanguageId As String
        End Class

        Public Class GetSurveyRequest
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("encryptedDatabaseNameHash")>
            Public Property EncryptedDatabaseNameHash As String
            ''' <summary>
            ''' As in GetMyAdsRequest, this carries the encoded text of the integer passed to
            ''' GetSurvey.
            ''' </summary>
            <JsonProperty("languageId")>
            Public Property LanguageId As String
        End Class

        Public Class CheckIfSpecialModuleEnabledByInstallationIdRequest
            <JsonProperty("installationId")>
            Public Property InstallationId As Integer
            <JsonProperty("moduleId")>
            Public Property ModuleId As Integer
        End Class

        Public Class StorePerfomanceTestResultsRequest
            <JsonProperty("testResults")>
            Public Property TestResults As String
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("dataBaseName")>
            Public Property DataBaseName As String
        End Class

        Public Class LoadReportDefinitionByInstallationIdRequest
            <JsonProperty("reportId")>
            Public Property ReportId As Integer
            <JsonProperty("installationId")>
            Public Property InstallationId As Integer
            <JsonProperty("version")>
            Public Property Version As String
        End Class

        Public Class GetIconByNameRequest
            <JsonProperty("iconName")>
            Public Property IconName As String
        End Class

        Public Class GetIconsByPageIndexRequest
            <JsonProperty("pageIndex")>
            Public Property PageIndex As Integer
        End Class

        Public Class SearchIconsRequest
            <JsonProperty("searchString")>
            Public Property SearchString As String
        End Class

        Public Class StoreEnvironmentStatisticsRequest
            <JsonProperty("environmentStatistics")>
            Public Property EnvironmentStatistics As String
            <JsonProperty("customerName")>
            Public Property CustomerName As String
            <JsonProperty("dataBaseName")>
            Public Property DataBaseName As String
        End Class

        ''' <summary>
        ''' The base class gets anonymous authentication, the given URL and Nothing for its third
        ''' argument. This client keeps no state of its own beyond that.
        ''' </summary>
        Public Sub New(serviceUrl As String)

            MyBase.New(AuthenticationType.Anonymous, serviceUrl, Nothing)
        End Sub

        ''' <summary>
        ''' Both values are sent as they are, and False is the third argument. Across this class
        ''' that flag is True exactly in the methods that pass at least one field through
        ''' EncryptToBase64, and False in those that pass none.
        ''' </summary>
        Public Function LoadReportHeadersByInstallationId(installationId As Integer, version As String) As String

            Dim request As New LoadReportHeadersRequest With {.InstallationId = installationId,
                                                              .Version = version}
            ' Here GetCurrentMethod().Name yields "LoadReportHeadersByInstallationId", not the
            ' request class name. GetAwaiter().GetResult() blocks the calling thread until the
            ' task ends and rethrows a failure as its original exception, not wrapped in an
            ' AggregateException.
            Return SendJsonPostRequestAsync(Of LoadReportHeadersRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' The two strings are encoded with EncryptToBase64 and the byte array only with Base64.
        ''' The reply is read as an Integer.
        ''' </summary>
        Public Function StoreGartaNiaVersionNew(customerName As String, encryptedDatabaseName() As Byte, version As String) As Integer

            ' The database name arrives as bytes and is only Base64-encoded, not passed through
            ' EncryptToBase64. A Nothing array makes System.Convert.ToBase64String throw
            ' ArgumentNullException. A 32-byte array becomes a 44-character string.
            Dim request As New StoreGartaNiaVersionNewRequest With {.CustomerName = customerName.EncryptToBase64,
                                                                    .EncryptedDatabaseName = System.Convert.ToBase64String(encryptedDatabaseName),
                                                                    .Version = version.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of StoreGartaNiaVersionNewRequest, Integer)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        Public Function LoadExtendedText(customerName As String) As String

            Dim request As New LoadExtendedTextRequest With {.CustomerName = customerName.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of LoadExtendedTextRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' The list is flattened into one comma-separated string before encoding, while the
        ''' installation id goes as a plain JSON number.
        ''' </summary>
        Public Function LogUnusedIndexes(indexNames As List(Of String), installationId As Integer) As String

            ' For example, the list {"IX_A", "IX_B"} becomes "IX_A,IX_B" and an empty list becomes
            ' an empty string. A Nothing list makes String.Join throw ArgumentNullException before
            ' anything is sent.
            Dim request As New LogUnusedIndexesRequest With {.IndexNames = String.Join(",", indexNames).EncryptToBase64,
                                                             .InstallationId = installationId}
            Return SendJsonPostRequestAsync(Of LogUnusedIndexesRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' The integer id is turned into text first, so 42 goes out as the encoded form of "42".
        ''' The reply is read as a Boolean.
        ''' </summary>
        Public Function StoreFeatureTrackByInstallationId(installationId As Integer, featureTrackList As String) As Boolean

            Dim request As New StoreFeatureTrackByInstallationIdRequest With {.InstallationId = installationId.ToString.EncryptToBase64,
                                                                              .FeatureTrackList = featureTrackList.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of StoreFeatureTrackByInstallationIdRequest, Boolean)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' Only completion matters here, so the response type is DummyType and the result is
        ''' discarded. GetResult still blocks until the request finishes and rethrows any failure to
        ''' the caller.
        ''' </summary>
        Public Sub StoreLogExceptionByInstallationId(installationId As Integer, exception As String)

            Dim request As New StoreLogExceptionByInstallationIdRequest With {.InstallationId = installationId.ToString.EncryptToBase64,
                                                                             .Exception = exception.EncryptToBase64}
            SendJsonPostRequestAsync(Of StoreLogExceptionByInstallationIdRequest, DummyType)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult()
        End Sub
        ''' <summary>
        ''' The single ticket value is always encoded before sending, and the reply comes back as a
        ''' String.
        ''' </summary>
        Public Function CheckLicense(ticket As String) As String

            Dim request As New CheckLicenseRequest With {.Ticket = ticket.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of CheckLicenseRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The hash bytes get plain Base64 as in StoreGartaNiaVersionNew, while the name and
        ''' version get EncryptToBase64. A Nothing array throws before any request is made.
        ''' </summary>
        Public Function GetUpdatePath(customerName As String, encryptedDatabaseNameHash() As Byte, version As String) As String

            Dim request As New GetUpdatePathRequest With {.CustomerName = customerName.EncryptToBase64,
                                                          .EncryptedDatabaseNameHash = System.Convert.ToBase64String(encryptedDatabaseNameHash),
                                                          .Version = version.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of GetUpdatePathRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The version goes out unencoded, so this is one of the calls that pass False.
        ''' </summary>
        Public Function CheckIfNewerVersionExists(version As String) As String

            Dim request As New CheckIfNewerVersionExistsRequest With {.Version = version}
            Return SendJsonPostRequestAsync(Of CheckIfNewerVersionExistsRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' languageId is converted to text, for example 2 to "2", and then encoded. The hash bytes
        ''' are only Base64-encoded.
        ''' </summary>
        Public Function GetMyAds(customerName As String, encryptedDatabaseNameHash() As Byte, languageId As Integer) As String

            Dim request As New GetMyAdsRequest With {.CustomerName = customerName.EncryptToBase64,
                                                     .EncryptedDatabaseNameHash = System.Convert.ToBase64String(encryptedDatabaseNameHash),
                                                     .LanguageId = languageId.ToString.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of GetMyAdsRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The body has the same shape as GetMyAds. On the wire the two differ only in the method
        ''' name sent and the request class used.
        ''' </summary>
        Public Function GetSurvey(customerName As String, encryptedDatabaseNameHash() As Byte, languageId As Integer) As String

            Dim request As New GetSurveyRequest With {.CustomerName = customerName.EncryptToBase64,
                                                      .EncryptedDatabaseNameHash = System.Convert.ToBase64String(encryptedDatabaseNameHash),
                                                      .LanguageId = languageId.ToString.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of GetSurveyRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' Both ids travel as plain JSON numbers with the flag False, and the answer is read as a
        ''' Boolean.
        ''' </summary>
        Public Function CheckIfSpecialModuleEnabledByInstallationId(installationId As Integer, moduleId As Integer) As Boolean

            Dim request As New CheckIfSpecialModuleEnabledByInstallationIdRequest With {.InstallationId = installationId,
                                                                                        .ModuleId = moduleId}
            Return SendJsonPostRequestAsync(Of CheckIfSpecialModuleEnabledByInstallationIdRequest, Boolean)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' All three strings are encoded with EncryptToBase64, and the reply is read as an Integer.
        ''' </summary>
        Public Function StorePerfomanceTestResults(testResults As String, customerName As String, dataBaseName As String) As Integer

            Dim request As New StorePerfomanceTestResultsRequest With {.TestResults = testResults.EncryptToBase64,
                                                                       .CustomerName = customerName.EncryptToBase64,
                                                                       .DataBaseName = dataBaseName.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of StorePerfomanceTestResultsRequest, Integer)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' All three values are sent unencoded with the flag False.
        ''' </summary>
        Public Function LoadReportDefinitionByInstallationId(reportId As Integer, installationId As Integer, version As String) As String

            Dim request As New LoadReportDefinitionByInstallationIdRequest With {.ReportId = reportId,
                                                                                 .InstallationId = installationId,
                                                                                 .Version = version}
            Return SendJsonPostRequestAsync(Of LoadReportDefinitionByInstallationIdRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' The body matches LoadReportDefinitionByInstallationId line for line. The only difference
        ''' in what is sent is the name from reflection, "LoadReportDefinitionByInstallationId_2",
        ''' so the suffix must stay on this method.
        ''' </summary>
        Public Function LoadReportDefinitionByInstallationId_2(reportId As Integer, installationId As Integer, version As String) As String

            Dim request As New LoadReportDefinitionByInstallationIdRequest With {.ReportId = reportId,
                                                                                 .InstallationId = installationId,
                                                                                 .Version = version}
            Return SendJsonPostRequestAsync(Of LoadReportDefinitionByInstallationIdRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The icon name is encoded, so this call passes True, and the reply is a String.
        ''' </summary>
        Public Function GetIconByName(iconName As String) As String
            Dim request As New GetIconByNameRequest With {.IconName = iconName.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of GetIconByNameRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The page index goes as a plain JSON number with the flag False.
        ''' </summary>
        Public Function GetIconsByPageIndex(pageIndex As Integer) As String
            Dim request As New GetIconsByPageIndexRequest With {.PageIndex = pageIndex}
            Return SendJsonPostRequestAsync(Of GetIconsByPageIndexRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, False, "d", Nothing).GetAwaiter.GetResult.Value
        End Function

        ''' <summary>
        ''' The search text is encoded with EncryptToBase64 before sending.
        ''' </summary>
        Public Function SearchIcons(searchString As String) As String
            Dim request As New SearchIconsRequest With {.SearchString = searchString.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of SearchIconsRequest, String)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
        ''' <summary>
        ''' This mirrors StorePerfomanceTestResults: all three strings are encoded, the flag is True
        ''' and the reply is an Integer. Only the name sent and the request class differ.
        ''' </summary>
        Public Function StoreEnvironmentStatistics(environmentStatistics As String, customerName As String, dataBaseName As String) As Integer
            Dim request As New StoreEnvironmentStatisticsRequest With {.EnvironmentStatistics = environmentStatistics.EncryptToBase64,
                                                                       .CustomerName = customerName.EncryptToBase64,
                                                                       .DataBaseName = dataBaseName.EncryptToBase64}
            Return SendJsonPostRequestAsync(Of StoreEnvironmentStatisticsRequest, Integer)(System.Reflection.MethodBase.GetCurrentMethod().Name, request, True, "d", Nothing).GetAwaiter.GetResult.Value
        End Function
    End Class
End Namespace
