' Stands in for the maker's licence service: the web service that 009's LicenseServiceClient posts
' JSON to (base url/Method, "St" ending the methods whose values it encrypts) at the administrator's
' address of the ServerConnections setting (980), which the data points here. It answers the calls
' of the client as that service answers an installation it does not know: no survey, no message, no
' newer version, no extended text, no update path, and nothing stored (the version's store: the
' installation is not found). Its licence check (CheckLicense) is not served: no licence is passed.
' Also the application server's analyzer of unused database indexes, whose findings the client sends
' to that service: the data file has no database indexes, so it finds none.
Imports Newtonsoft.Json.Linq

Partial Public Class JobHandler

    ''' <summary>
    ''' The answer (the reply's "d") to the licence service's method as posted; Nothing for a
    ''' method not served.
    ''' </summary>
    Public Function RunLicenseService(ByVal method As String) As JToken
        Select Case method
            Case "GetSurveySt", "GetMyAdsSt", "CheckIfNewerVersionExists", "LoadExtendedTextSt", "GetUpdatePathSt", "LogUnusedIndexesSt"
                Return String.Empty
            Case "StorePerfomanceTestResultsSt", "StoreEnvironmentStatisticsSt"
                Return 0
            Case "StoreGartaNiaVersionNewSt"
                Return CInt(GartaNia.Fundamentals.Model.License.ResultOfStoreVersion.Result_InstallationNotFound)
            Case "StoreFeatureTrackByInstallationIdSt"
                Return False
            Case "StoreLogExceptionByInstallationIdSt"
                Return JValue.CreateNull()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The unused-indexes job of RunJob's Select.
    ''' </summary>
    Private Function RunUnusedIndexesJob(ByVal name As String) As String
        If name = "Indexing_UnusedIndexes_RunAnalyzer" Then Return ListAnswer(Enumerable.Empty(Of XElement)())
        Return Nothing
    End Function

End Class
