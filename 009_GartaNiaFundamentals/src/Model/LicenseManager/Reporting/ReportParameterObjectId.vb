Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds the reference to the external object id.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterObjectId
	Inherits ReportParameter

	''' <summary>
	''' The setter discards any value, so this type always reads ObjectId.
	''' </summary>
	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.ObjectId
		End Get
		Set(value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Passes -1 as DependsOnParameterId when no parameter id is given.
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
