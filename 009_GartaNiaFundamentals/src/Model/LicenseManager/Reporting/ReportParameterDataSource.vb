Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds a reference to the custom data source filling code.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterDataSource
	Inherits ReportParameter

	''' <summary>
	''' The setter discards any value, so this type always reads DataSource.
	''' </summary>
	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.DataSource
		End Get
		Set(value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' Stored in DefaultValue; if DefaultValue is Nothing, the ToString call throws.
	''' </summary>
	Public Property DataSourceExpression() As String
		Get
			' This parameter contains an ID of the function to create ReportParameterValue for
			' Values of the report parameter of this type.
			Return DefaultValue.ToString()
		End Get
		Set(value As String)
			DefaultValue = value
		End Set
	End Property

	Public Sub New()
	End Sub

	''' <summary>
	''' Passes -1 as DependsOnParameterId when no parameter id is given.
	''' </summary>
	Public Sub New(reportParameterName As String, createFunctionId As String)
		Me.New(reportParameterName, createFunctionId, -1)
	End Sub

	Public Sub New(reportParameterName As String, createFunctionId As String, denpendsOnParameterId As Integer)
		' The base constructor runs first, then the expression and dependency are set.
		MyBase.New(reportParameterName)
		Me.DataSourceExpression = createFunctionId
		Me.DependsOnParameterId = denpendsOnParameterId
	End Sub

End Class
End Namespace
