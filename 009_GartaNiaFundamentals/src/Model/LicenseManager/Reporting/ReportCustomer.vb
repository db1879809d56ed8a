Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.LicenseManager.Users
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.LicenseManager.Reporting
	''' <summary>
	''' Represents a report / customer
	''' </summary>
	Public Class ReportCustomer
		Inherits GartaNiaObject

#Region "Fields"
		Private _ReportCustomerId As Integer
		Private _CustomerId As Integer
		Private _ReportId As Integer
#End Region

#Region "Constructors"
		''' <summary>
		''' Creates a new empty instance
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
#End Region

#Region "Exposed methods"
		''' <summary>
		''' Dummy implementation
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reload()
		End Sub

		''' <summary>
		''' Creates a new instance of this class
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Public Shared Function Create(provider As Provider) As ReportCustomer
			' Create refuses a Nothing provider here, so the new object is never built without
			' one.
			CheckProvider(provider, "Create")
			Return New ReportCustomer(provider)
		End Function
#End Region

#Region "Get; Set; properties"

		''' <summary>
		''' The unique identifier for this object
		''' </summary>
		Public Property ReportCustomerId As Integer
			Get
				Return _ReportCustomerId
			End Get
			Set(value As Integer)
				_ReportCustomerId = value
			End Set
		End Property

		''' <summary>
		''' The id of the Customer
		''' </summary>
		Public Property CustomerId As Integer
			Get
				Return _CustomerId
			End Get
			Set(value As Integer)
				_CustomerId = value
			End Set
		End Property
		''' <summary>
		''' The id of the Report
		''' </summary>
		Public Property ReportId As Integer
			Get
				Return _ReportId
			End Get
			Set(value As Integer)
				_ReportId = value
			End Set
		End Property



#End Region

#Region "Public Shared functions"

		''' <summary>
		''' Fails with ArgumentNullException for a Nothing provider before the provider's
		''' ReportCustomer accessor is touched.
		''' </summary>
		Public Shared Function LoadByReportId(provider As Provider, reportId As Integer) As GartaNiaObjectList(Of ReportCustomer)
			CheckProvider(provider, "LoadByReportId")

			Return provider.ReportCustomer.LoadByReportId(reportId)
		End Function

#End Region

#Region "Internal helper functions"
		''' <summary>
		''' Helper method for simple provider check
		''' </summary>
		''' <param name="provider"></param>
		Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
			' With the single-string constructor this text becomes the exception's ParamName. It
			' names the calling method, such as "provider is empty in Create".
			If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " + nameOfMethod)
		End Sub


#End Region
	End Class

	
End Namespace
