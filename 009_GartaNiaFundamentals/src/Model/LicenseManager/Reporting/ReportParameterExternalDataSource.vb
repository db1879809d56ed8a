Namespace Model.LicenseManager.Reporting
''' <summary>
''' The class holds a reference to the collection of external report parameters.
''' </summary>
''' <remarks></remarks>
Public Class ReportParameterExternalDataSource
	Inherits ReportParameter

	''' <summary>
	''' The setter discards any value, so this type always reads ExternalDataSource.
	''' </summary>
	Public Overrides Property ReportParameterType() As ReportParameterType
		Get
			Return Reporting.ReportParameterType.ExternalDataSource
		End Get
		Set(value As ReportParameterType)
			' Do nothing
		End Set
	End Property

	''' <summary>
	''' Stored in DefaultValue; if DefaultValue is Nothing, the ToString call throws.
	''' </summary>
	Public Property ExternalDataSourceName() As String
		Get
			' This parameter contains an collection of the report parameter of this type.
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
	Public Sub New(reportParameterName As String, externalDataSourceName As String)
		Me.New(reportParameterName, externalDataSourceName, -1)
	End Sub

	Public Sub New(reportParameterName As String, externalDataSourceName As String, denpendsOnParameterId As Integer)
		' The base constructor runs first, then the name and dependency are set.
		MyBase.New(reportParameterName)
		Me.ExternalDataSourceName = externalDataSourceName
		Me.DependsOnParameterId = denpendsOnParameterId
	End Sub

End Class

End Namespace
