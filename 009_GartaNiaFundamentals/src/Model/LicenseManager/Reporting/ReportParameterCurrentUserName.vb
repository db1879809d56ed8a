' A report parameter fixed to CurrentUserName with a String value type. Setters on both type
' properties discard their input, so the types stay constant.
Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds the reference to the User object.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterCurrentUserName
	Inherits ReportParameterSourceObject

	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.CurrentUserName
		End Get
		Set(value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' This is always String, unlike the user-id parameter, which defers to the base class.
	''' </summary>
	Public Overrides Property SimpleReportParameterType() As Reporting.SimpleReportParameterType
		Get
			Return Reporting.SimpleReportParameterType.[String]
		End Get
		Set(value As SimpleReportParameterType)
			'do nothing
		End Set
	End Property

	Public Sub New()
	End Sub

	Public Sub New(reportParameterName As String)
		' Passes -1 as DependsOnParameterId when the caller gives none.
		Me.New(reportParameterName, -1)
	End Sub

	Public Sub New(reportParameterName As String, denpendsOnParameterId As Integer)
		MyBase.New(reportParameterName)
		Me.DependsOnParameterId = denpendsOnParameterId
	End Sub
End Class
End Namespace
