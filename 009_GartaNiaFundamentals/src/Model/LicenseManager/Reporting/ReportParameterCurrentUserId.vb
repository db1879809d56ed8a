' A report parameter whose kind is fixed to CurrentUserId. Both type properties ignore assignment,
' so their values cannot be changed after construction.
Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds the reference to the User object.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterCurrentUserId
	Inherits ReportParameterSourceObject

	''' <summary>
	''' The getter always returns CurrentUserId, and the setter discards the value.
	''' </summary>
	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.CurrentUserId
		End Get
		Set(value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' The getter returns whatever the base class returns, and the setter discards the value.
	''' </summary>
	Public Overrides Property SimpleReportParameterType() As Reporting.SimpleReportParameterType
		Get
			Return MyBase.SimpleReportParameterType
		End Get
		Set(value As SimpleReportParameterType)
			'do nothing
		End Set
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' DependsOnParameterId defaults to -1 when no dependency is given.
	''' </summary>
	Public Sub New(reportParameterName As String)
		Me.New(reportParameterName, -1)
	End Sub

	Public Sub New(reportParameterName As String, denpendsOnParameterId As Integer)
		MyBase.New(reportParameterName)
		Me.DependsOnParameterId = denpendsOnParameterId
	End Sub
End Class
End Namespace
