' Declares the abstract provider that loads the customer links of one report.
Namespace Model.Providers
Public MustInherit Class ReportCustomer
    Inherits ProviderBase(Of Model.LicenseManager.Reporting.ReportCustomer)

    ''' <summary>
    ''' Returns a list for a single report id.
    ''' </summary>
    Public MustOverride Function LoadByReportId(ByVal reportId As Integer) As GartaNiaObjectList(Of Model.LicenseManager.Reporting.ReportCustomer)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
End Class
End Namespace
