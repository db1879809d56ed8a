Namespace Model.LicenseManager.Reporting
''' <summary>
''' Base of the report parameters whose value comes from a source object of the running program
''' (the current user's id or name) rather than from the person running the report. Written from
''' its subclasses.
''' </summary>
Public MustInherit Class ReportParameterSourceObject
	Inherits ReportParameter

	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(reportParameterName As String)
		MyBase.New(reportParameterName)
	End Sub
End Class
End Namespace
