' Declares the abstract provider that loads the versions recorded for one report.
Namespace Model.Providers
Public MustInherit Class ReportVersion
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.ReportVersion)

    ''' <summary>
    ''' Returns a list for one report id.
    ''' </summary>
    Public MustOverride Function LoadByReportId(ByVal reportId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportVersion)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
