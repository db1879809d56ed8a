' Declares the abstract provider that loads the download log for a report, one page at a time.
Namespace Model.Providers
Public MustInherit Class ReportDownloadsLog
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.ReportDownloadsLog)

    ''' <summary>
    ''' Paging is controlled by itemsPerPage and pageIndex, and referenceRecordId is passed along
    ''' with them; whether pageIndex starts at zero or one is decided by the implementation.
    ''' </summary>
    Public MustOverride Function LoadReportDownloadsLog(ByVal reportId As Integer, ByVal customerId As Integer,
                                                        ByVal itemsPerPage As Integer,
                                                        ByVal pageIndex As Integer,
                                                        ByVal referenceRecordId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportDownloadsLog)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
