Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds a reference to Boolean, DateTime, Integer, Float or String value.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterSimple
	Inherits ReportParameter

	''' <summary>
	''' The setter discards any value, so this type always reads SimpleType.
	''' </summary>
	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.SimpleType
		End Get
		Set(ByVal Value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Unlike the other parameter kinds, this constructor never sets DependsOnParameterId.
	''' </summary>
	Public Sub New(reportParameterName As String)
		MyBase.New(reportParameterName)
	End Sub
End Class
End Namespace
