' Caches reports by id for the whole process and loads each one through Report.LoadById on first
' request. Lookups, loads and clearing share one lock, so a miss is checked, loaded and stored as
' a single step.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.LicenseManager.Reporting

Public Class ReportCache
    Private Shared _ReportCache As GartaNiaDictionary(Of Integer, Report)
    Private Shared ReadOnly _CacheLock As New Object()

    Public Shared Property ReportCache As GartaNiaDictionary(Of Integer, Report)
        Get
            If IsNothing(_ReportCache) Then _ReportCache = New GartaNiaDictionary(Of Integer, Report)
            Return _ReportCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, Report))
            _ReportCache = value
        End Set
    End Property

    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            _ReportCache = Nothing
        End SyncLock
    End Sub

    Public Shared Function LoadReportById(provider As Provider, reportId As Integer) As Report
        SyncLock _CacheLock
            If ReportCache.ContainsKey(reportId) Then Return ReportCache(reportId)

            Dim loadedReport As Report = Report.LoadById(provider, reportId)

            ' Only non-Nothing results are stored, so a report that fails to load is tried again
            ' on the next call; the key is the loaded ReportId.
            If Not IsNothing(loadedReport) Then ReportCache.Add(loadedReport.ReportId, loadedReport)

            Return loadedReport
        End SyncLock
    End Function
End Class
